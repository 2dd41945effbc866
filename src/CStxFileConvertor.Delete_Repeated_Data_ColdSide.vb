' Drops each cold-side point whose TempCS and VapFrcCS values both equal those of the point before
' it. Each drop goes through MoveOnePosition_ColdSide, and the shrinking count comes back in
' nTotalLeft, while nTempIndex is left as passed.
Imports System.Runtime.InteropServices
Imports ATVDataServer


Partial Public Class CStxFileConvertor
#Region "Delete_Repeated_Data_ColdSide"
    Public Function Delete_Repeated_Data_ColdSide(ByRef ObjApp As Object, _
                           ByRef nTempIndex As Short, ByRef nTotalLeft As Short) As Boolean
        Dim nMark As Integer = 0
        Dim strTemp As String
        Dim nIndex As Short
        Dim nTempIndexSave As Short

        nTempIndexSave = nTempIndex

        On Error GoTo TryExit

        ' A For bound is read only once, so the check below stops the loop when removals shrink
        ' nTempIndexSave.
        For nIndex = 2 To nTempIndexSave
            If nIndex > nTempIndexSave Then
                Exit For
            End If
            '1. Check Temperature Data
            strTemp = "TempCS"
            If ObjApp.Arrays(strTemp).szValuesPureSI(nIndex) = ObjApp.Arrays(strTemp).szValuesPureSI(nIndex - 1) Then
                '[VapFrcCS]
                strTemp = "VapFrcCS"

                If ObjApp.Arrays(strTemp).szValuesPureSI(nIndex) = ObjApp.Arrays(strTemp).szValuesPureSI(nIndex - 1) Then
                    'Remove.
                    Call MoveOnePosition_ColdSide(ObjApp, nIndex, nTempIndexSave - nIndex)
                    ' Rechecks the same index. For example, if points 3 and 4 both repeat point 2,
                    ' both are removed.
                    nIndex = nIndex - 1
                    nTempIndexSave = nTempIndexSave - 1
                End If

            End If
        Next nIndex
        ' nMark is nonzero only when the loop finishes, so the function returns True.
        nMark = -1

TryExit:
        ' False when an error jumps here; nTotalLeft then counts only removals made so far.
        Delete_Repeated_Data_ColdSide = (nMark <> 0)
        nTotalLeft = nTempIndexSave
        Exit Function
    End Function
#End Region

End Class
