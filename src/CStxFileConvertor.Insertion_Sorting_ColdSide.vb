' Sorts the rows of a set of parallel named arrays reached through ObjApp.Arrays, ordering them by
' the "TempCS" values. It uses an in-place insertion sort, and every swap on the key array is
' repeated on eleven companion arrays so that each row stays together. Every element touched by a
' swap is also flagged in its array's Source. ObjApp is typed as Object, so every member access is
' late-bound and resolved at run time.
Partial Public Class CStxFileConvertor

#Region "Sorting function"
    ''' <summary>
    ''' nTempIndex is the highest index that takes part in the sort. Rows run from 1 to nTempIndex,
    ''' and index 0 is never read or written. If nTempIndex is below 2, the outer loop does not run
    ''' and nothing changes.
    ''' </summary>
    Public Function Insertion_Sorting_ColdSide(ByRef ObjApp As Object, ByRef nTempIndex As Short) As Boolean
        Dim TempSource As String
        Dim i As Short
        Dim j As Short
        Dim szDum As String
        Dim nAryDim As Short

        nAryDim = nTempIndex
        TempSource = "TempCS"
        ' Each pass inserts element i into the already ordered run from 1 to i-1. For example,
        ' keys 30, 10, 20 at indices 1 to 3 become 10, 30, 20 when i is 2, and 10, 20, 30 when i
        ' is 3.
        For i = 2 To nAryDim Step 1
            ' Walks the new element downward one slot at a time until it meets a key that is not
            ' greater than it.
            For j = i To 2 Step -1
                ' This reset is required on each inner step because a swap leaves TempSource
                ' holding "MolWtVapCS". Without it, the next comparison would read the wrong
                ' array.
                TempSource = "TempCS"
                ' The comparison is a strict less-than, so equal keys are never swapped and keep
                ' their original order. Because of late binding, the ordering follows the run-time
                ' type of the stored values.
                If ObjApp.Arrays(TempSource).szValuesPureSI(j) < ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) Then
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ' Both positions of a swap get Source set to 1 in every array that is moved,
                    ' whichever of the two values changed.
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1
                    ' From here on, each block repeats the same exchange at j and j-1 on one
                    ' companion array. A new array added to the group needs its own identical
                    ' block here, or its rows will drift out of line with the key.
                    TempSource = "VapFrcCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1

                    TempSource = "HtLdEnthCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1

                    TempSource = "SpHtLiqCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1

                    TempSource = "ViscLiqCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1
                    TempSource = "ThCoLiqCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1
                    TempSource = "DensLiqCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1

                    TempSource = "SpHtVapCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1
                    TempSource = "ViscVapCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1
                    TempSource = "ThCoVapCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1
                    TempSource = "DensVapCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1
                    ' This is the last companion array in the group. After it, TempSource still
                    ' names it until the reset at the top of the next inner step.
                    TempSource = "MolWtVapCS"
                    szDum = ObjApp.Arrays(TempSource).szValuesPureSI(j)
                    ObjApp.Arrays(TempSource).szValuesPureSI(j) = ObjApp.Arrays(TempSource).szValuesPureSI(j - 1)
                    ObjApp.Arrays(TempSource).Source(j) = 1
                    ObjApp.Arrays(TempSource).szValuesPureSI(j - 1) = szDum
                    ObjApp.Arrays(TempSource).Source(j - 1) = 1
                Else
                    ' This leaves only the inner loop. Everything below j is already in order, so
                    ' once the element is not smaller than its neighbour it has reached its place,
                    ' and the next i begins.
                    Exit For
                End If
            Next j
        Next i
    End Function
#End Region

End Class
