' Deletes the entry at one position in twelve named property arrays on a late-bound application
' object. Later entries move down one slot and the last slot of the range is zeroed. Every touched
' slot has its Source flag set to 1. Each array is looked up by name through ObjApp.Arrays on
' every access. The arrays stay aligned because every array is shifted by the same amount at the
' same indices.
Imports ATVDataServer

Partial Public Class CAcxFileConvertor

    ''' <summary>
    ''' For nNewPos=3 and n=2, slot 3 takes slot 4, slot 4 takes slot 5, and slot 5 becomes 0; slots
    ''' 3, 4 and 5 get Source=1. Indices up to nNewPos+n must exist in every array. Neither ByRef
    ''' argument is changed.
    ''' </summary>
    Public Function MoveOnePosition(ByRef ObjApp As Object, ByRef nNewPos As Short, ByRef n As Short) As Boolean
        ' ECode starts at 0 and only becomes -1 when an exception is caught.
        Dim ECode As Integer, Str As String, i As Short

        Try

            ' Copying in ascending order reads each slot before it is overwritten, so every value
            ' moves down exactly once. When n is 0 the loop body never runs.
            For i = 0 To n - 1

                Str = "TempTS"
                ' Each destination slot is filled from the slot just above it, so nNewPos+n is the
                ' highest index that is read.
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ' Source is set to 1 for each rewritten slot, in step with the value moved into
                ' it.
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                Str = "VapFrcTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                Str = "HtLdEnthTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                Str = "SpHtLiqTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                Str = "ViscLiqTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                Str = "ThCoLiqTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                Str = "DensLiqTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                'Moving vapor phase properties as single valued timeseries

                Str = "SpHtVapTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                Str = "ViscVapTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                Str = "ThCoVapTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                Str = "DensVapTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

                Str = "MolWtVapTS"
                ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(Str).szValuesPureSI(nNewPos + i + 1)
                ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Next


            ' The top slot of the range now holds a duplicate of the value below it, so it is
            ' zeroed.
            Str = "TempTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ' After a completed loop i equals n, so this marks the same slot nNewPos+n that was
            ' just zeroed. When n is 0, i is 0 and it marks slot nNewPos.
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Str = "VapFrcTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Str = "HtLdEnthTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Str = "SpHtLiqTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Str = "ViscLiqTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Str = "ThCoLiqTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Str = "DensLiqTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1


            Str = "SpHtVapTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Str = "ViscVapTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Str = "ThCoVapTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Str = "DensVapTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1

            Str = "MolWtVapTS"
            ObjApp.Arrays(Str).szValuesPureSI(nNewPos + n) = 0
            ObjApp.Arrays(Str).Source(nNewPos + i) = 1


        Catch ex As Exception
            ' An out-of-range index or a missing array name lands here. Arrays already shifted
            ' before the failure keep their changes, so the twelve arrays can be left misaligned.
            ECode = -1
        End Try

        ' The Integer is converted to Boolean, so a normal run returns False and a caught
        ' exception (-1) returns True.
        MoveOnePosition = ECode
    End Function

End Class
