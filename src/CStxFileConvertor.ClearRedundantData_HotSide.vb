' Overwrites a block of rows in twelve hot-side property arrays of the late-bound application
' object with the row just after that block, and sets each overwritten row's Source entry to 1.
' The result is True on success and False if any access raises an error.
Option Strict Off
Option Explicit On

Partial Public Class CStxFileConvertor

    ''' <summary>
    ''' Rows nBegin+1 through nEnd are filled from row nEnd+1; for example nBegin=2 and nEnd=5
    ''' copies row 6 into rows 3, 4 and 5. If nBegin is not below nEnd, the loop never runs and the
    ''' result stays True.
    ''' </summary>
    Private Function ClearRedundantData_HotSide(ByRef ObjApp As Object, ByRef nBegin As Short, ByRef nEnd As Short) As Boolean
        Dim iBegin As Short
        Dim iRow As Short
        Dim szHSName As String
        Dim iEnd As Short

        ' The offset keeps row nBegin itself untouched.
        iBegin = nBegin + 1
        ' iEnd is the source row, one past the last row that gets overwritten.
        iEnd = nEnd + 1

        ' True is the default result; only the error handler changes it.
        ClearRedundantData_HotSide = True

        On Error GoTo Out_Of_order
        ' The loop stops at nEnd rather than iEnd, so the source row is never written over.
        For iRow = iBegin To nEnd
            '+++ CHS
            szHSName = "TempHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ' Each array gets the same copy-then-mark pair, and any failing lookup or index jumps
            ' straight to the handler.
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "VapFrcHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "HtLdEnthHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "SpHtLiqHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "ViscLiqHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "ThCoLiqHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "DensLiqHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "SpHtVapHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "ViscVapHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "ThCoVapHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "DensVapHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

            szHSName = "MolWtVapHS"
            ObjApp.Arrays(szHSName).szValuesPureSI(iRow) = ObjApp.Arrays(szHSName).szValuesPureSI(iEnd)
            ObjApp.Arrays(szHSName).Source(iRow) = 1

        Next
        Exit Function
' False is returned without undoing the rows already copied before the error.
Out_Of_order:
        ClearRedundantData_HotSide = False
    End Function

End Class
