' Shifts a block of cold-side values down by one slot in twelve named arrays held by ObjApp, then
' zeroes the slot that was freed at the end of the block. Every slot that is written is also
' flagged with Source = 1. Option Strict Off lets the Arrays, szValuesPureSI and Source members be
' resolved at run time on the untyped ObjApp.
Option Strict Off
Option Explicit On

Partial Public Class CStxFileConvertor



    ''' <summary>
    ''' Returns False when every write succeeds and True when any of them raises an error, so
    ''' callers test for True to detect failure. For example, nNewPos = 3 and n = 2 copy slot 4 into
    ''' slot 3 and slot 5 into slot 4, then set slot 5 to 0.
    ''' </summary>
    Function MoveOnePosition_ColdSide(ByRef ObjApp As Object, ByRef nNewPos As Short, ByRef n As Short) As Boolean
        ' A failure such as an unknown array name or an index out of range jumps straight to the
        ' handler. Any writes made before that point are left as they are.
        On Error GoTo ErrHandler
        Dim i As Short
        Dim str As String
        ' The loop runs in ascending order so each slot is read before it is overwritten. With n =
        ' 0 the loop does not run and only the final clearing happens.
        For i = 0 To n - 1
            ' Each array gets the same copy-and-flag step, so all twelve stay aligned by index.
            str = "TempCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "VapFrcCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "HtLdEnthCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "SpHtLiqCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "ViscLiqCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "ThCoLiqCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "DensLiqCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "SpHtVapCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "ViscVapCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "ThCoVapCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "DensVapCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
            str = "MolWtVapCS"
            ObjApp.Arrays(str).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(str).szValuesPureSI(nNewPos + i + 1)
            ObjApp.Arrays(str).Source(nNewPos + i) = 1
        Next i
        ' Slot nNewPos + n held the last value moved down and now becomes empty.
        str = "TempCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ' After the loop, i equals n (or 0 when n = 0), so for any n of zero or more this flags
        ' the same slot nNewPos + n that was just cleared.
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "VapFrcCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "HtLdEnthCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "SpHtLiqCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "ViscLiqCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "ThCoLiqCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "DensLiqCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "SpHtVapCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "ViscVapCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "ThCoVapCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "DensVapCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        str = "MolWtVapCS"
        ObjApp.Arrays(str).szValuesPureSI(nNewPos + n) = 0
        ObjApp.Arrays(str).Source(nNewPos + i) = 1
        ' Leaving here keeps the return value at its default of False.
        Exit Function
ErrHandler:
        MoveOnePosition_ColdSide = True
    End Function


End Class
