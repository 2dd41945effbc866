' Fills a span of entries in twelve named arrays on a late-bound application object with the value
' that follows the span, so each array holds a repeated run in place of the entries being cleared.
' The single function takes the span ends and walks the indices between them, and for each index
' it copies the value and sets a source flag array by array. Option Strict Off is what lets the
' late-bound ObjApp.Arrays calls compile.
Option Strict Off
Option Explicit On

Imports System.Security.Permissions

Imports VB = Microsoft.VisualBasic

Partial Public Class CAcxFileConvertor
    '=======================================================================
    '   Clear the arrays, which are marked as zeros. In ACX we do not use 
    '       zero in the array otherwise it will be considered as range.
    '=======================================================================
    Private Function ClearRedundantData(ByRef ObjApp As Object, ByRef nBegin As Short, ByRef nEnd As Short) As Boolean
        Dim bResult As Boolean
        bResult = True
        Dim nIndex As Short
        Dim strArrayID As String
        Dim nIndex2 As Short
        Dim nEndIndex As Short
        ' The copy starts one past nBegin and reads from one past nEnd; for example, nBegin 2 and
        ' nEnd 5 rewrite indices 3, 4 and 5 with the value at 6. These sums are computed before
        ' the Try, so a Short overflow reaches the caller instead of yielding False.
        nIndex2 = nBegin + 1
        nEndIndex = nEnd + 1
        Try
            ' If nEnd is not above nBegin, the loop body never runs and the function returns True
            ' with nothing changed.
            For nIndex = nIndex2 To nEnd
                strArrayID = "TempTS" 'THERMO1
                ' Each value is copied first and then Source at that index is set to 1; the same
                ' pair of steps repeats for every array below.
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "VapFrcTS" 'FVAPOUR2
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "HtLdEnthTS" 'HEATFLOW1
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "SpHtLiqTS" 'LCP1
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "ViscLiqTS" 'LVIS1
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "ThCoLiqTS" 'LTC1
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "DensLiqTS" 'LRHO1
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "SpHtVapTS" 'VCP1
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "ViscVapTS" 'VVIS1
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "ThCoVapTS" 'VTC1
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "DensVapTS" 'VRHO1
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
                strArrayID = "MolWtVapTS" 'VMLWT1
                ObjApp.Arrays(strArrayID).szValuesPureSI(nIndex) = ObjApp.Arrays(strArrayID).szValuesPureSI(nEndIndex)
                ObjApp.Arrays(strArrayID).Source(nIndex) = 1
            Next
        Catch ex As Exception
            ' A failure stops the work midway, and the arrays and indices already written keep
            ' their new values.
            bResult = False
        End Try
        ClearRedundantData = bResult
    End Function
End Class
