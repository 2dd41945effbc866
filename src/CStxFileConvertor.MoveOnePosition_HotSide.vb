' Deletes the entry at index nNewPos from a set of twelve hot-side property arrays reached through
' the late-bound ObjApp.Arrays collection, and closes the gap by moving the n entries that follow
' it down one slot. Every array gets the same index operations, so entries at the same index in
' different arrays stay together. Each slot that is written also has its Source entry set to 1.
' The freed last slot is zeroed. The Boolean result reports failure rather than success.
Option Strict Off
Option Explicit On

Imports ATVInterfacesVB

Partial Public Class CStxFileConvertor
	''' <summary>
	''' The result is True only when an error was raised, and False otherwise. The caller must
	''' supply an n that keeps nNewPos + n inside every array.
	''' </summary>
	Public Function MoveOnePosition_HotSide(ByRef ObjApp As Object, ByRef nNewPos As Short, ByRef n As Short) As Boolean
		' Any error jumps straight to ErrLine, so arrays already written stay shifted while later
		' ones do not.
		On Error GoTo ErrLine
		Dim i As Short
		Dim TempName As String
		' Example: with nNewPos = 3 and n = 2, slot 3 takes slot 4 and slot 4 takes slot 5. Slot 5
		' is then zeroed below. With n = 0 nothing is shifted.
		For i = 0 To n - 1
			' Every array name is resolved again on each pass. A name missing from Arrays raises
			' an error and ends the move.
			TempName = "TempHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			' The same Source flag is written for every array and slot touched, both in this loop
			' and in the block below.
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "VapFrcHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "HtLdEnthHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "SpHtLiqHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "ViscLiqHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "ThCoLiqHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "DensLiqHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "SpHtVapHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "ViscVapHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "ThCoVapHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "DensVapHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
			
			TempName = "MolWtVapHS"
			ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i) = ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + i + 1)
			ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		Next i
		
		' With n of 1 or more, i holds n once the loop ends, so the Source index here matches the
		' slot that was zeroed. In the example that slot is 5.
		TempName = "TempHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "VapFrcHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "HtLdEnthHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "SpHtLiqHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "ViscLiqHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "ThCoLiqHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "DensLiqHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "SpHtVapHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "ViscVapHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "ThCoVapHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "DensVapHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		TempName = "MolWtVapHS"
		ObjApp.Arrays(TempName).szValuesPureSI(nNewPos + n) = 0
		ObjApp.Arrays(TempName).Source(nNewPos + i) = 1
		
		' Leaving here skips ErrLine, so the function returns its default value, False.
		Exit Function
		
ErrLine: 
		' True tells the caller the shift may be incomplete.
		MoveOnePosition_HotSide = True
		Exit Function
	End Function
End Class
