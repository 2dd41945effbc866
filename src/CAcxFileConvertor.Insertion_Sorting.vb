' Sorts the rows of a property table held in ObjApp.Arrays into ascending order of the "TempTS"
' values, using an in-place insertion sort over indexes 1 to nTempIndex. Each time two "TempTS"
' entries are swapped, the entries at the same two indexes are swapped in eleven other arrays, so
' every index keeps describing one row. Both swapped positions get a Source flag of 1 in every
' array touched. With Option Strict Off, every member of ObjApp is resolved by late binding at run
' time.
Option Strict Off
Option Explicit On

Imports System
Imports ATVDataServer
Imports System.Windows.Forms


Partial Public Class CAcxFileConvertor

    ''' <summary>
    ''' nTempIndex is the last used index, and index 1 holds the first row. If nTempIndex is below
    ''' 2, the outer loop never runs and nothing changes. Every key used below must exist in
    ''' ObjApp.Arrays, or the late-bound lookup fails at run time.
    ''' </summary>
    Public Function Insertion_Sorting(ByRef ObjApp As Object, ByRef nTempIndex As Short) As Boolean
        Dim i, j As Short
        Dim tempx As String
        Dim TempKey As String

        'sort array with insertion sorting
        For i = 2 To nTempIndex 'index start from 2
            ' Walks the element that was at position i leftward, one swap per step, until it meets
            ' a value that is not larger. Positions 1 to i-1 are already in order when this
            ' starts.
            For j = i To 2 Step -1
                TempKey = "TempTS"
                ' Equal values stop the walk, so rows with the same "TempTS" keep their relative
                ' order. For example, values 30, 10, 20 become 10, 30, 20 when i=2. Then they
                ' become 10, 20, 30 when i=3, and the loop exits at j=2 because 20 is not below
                ' 10.
                If Not (ObjApp.Arrays(TempKey).szValuesPureSI(j) < ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)) Then
                    Exit For
                End If
                ' tempx holds one side of the swap. Each array's element passes through this
                ' String variable.
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ' Both positions are marked with 1 on every swap, so a row can be flagged more
                ' than once. The flag stays 1 even if the row ends up back at its starting index.
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                ' Only "TempTS" is compared, so the row-companion arrays can be swapped in any
                ' order. Each one must be swapped at the same j and j-1 as "TempTS", or its values
                ' would shift into the wrong rows.
                TempKey = "VapFrcTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                TempKey = "HtLdEnthTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                TempKey = "SpHtLiqTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                TempKey = "ViscLiqTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                TempKey = "ThCoLiqTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                TempKey = "DensLiqTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                TempKey = "SpHtVapTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                TempKey = "ViscVapTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                TempKey = "ThCoVapTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                TempKey = "DensVapTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

                ' This is the last companion array. Any new per-row array added to the table needs
                ' its own swap block here, or its values will stay in place while the other arrays
                ' are reordered.
                TempKey = "MolWtVapTS"
                tempx = ObjApp.Arrays(TempKey).szValuesPureSI(j)
                'swap elements
                ObjApp.Arrays(TempKey).szValuesPureSI(j) = ObjApp.Arrays(TempKey).szValuesPureSI(j - 1)
                ObjApp.Arrays(TempKey).szValuesPureSI(j - 1) = tempx
                ObjApp.Arrays(TempKey).Source(j) = 1
                ObjApp.Arrays(TempKey).Source(j - 1) = 1

            Next j
        Next i
    End Function

End Class
