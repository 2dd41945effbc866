' Sorts the hot-side temperature array TempHS into descending order with an in-place insertion
' sort, working through the late-bound ObjApp.Arrays collection. Every swap is mirrored onto
' eleven parallel hot-side property arrays, so each index keeps describing the same point. In
' every array, both swapped slots get Source set to 1. Option Strict Off is what lets these member
' calls on a plain Object compile.
Option Strict Off
Option Explicit On

Imports ATVDATASERVERLib
Partial Public Class CStxFileConvertor

	''' <summary>
	''' Positions 1 through nTempIndex are sorted. nTempIndex is read but never changed, and when it
	''' is below 2 the outer loop never runs and nothing moves.
	''' </summary>
	Public Function Insertion_Sorting_HotSide(ByRef ObjApp As Object, ByRef nTempIndex As Short) As Boolean

		'This Sub reads the hot side temperature values and sorts them in descending order,
		'moving the values of the corresponding property arrays along with them; does not return error

		Dim Temproot As String = "TempHS"
		Dim i As Short
		Dim j As Short
		Dim nCount As Short
		Dim sTempArray As String

		nCount = nTempIndex

		' Entries before position i are already in descending order, and each pass slides the
		' entry at i left until it meets a value that is not smaller. For example, with 100, 150,
		' 120 and nCount 3, i=2 swaps to 150, 100, 120. Then i=3 swaps 120 past 100 and stops at
		' 150, giving 150, 120, 100.
		For i = 2 To nCount
			For j = i To 2 Step -1
				' Reset on each step because the previous swap leaves Temproot naming the last
				' property array.
				Temproot = "TempHS"
				' Exit For leaves only the inner loop. Equal values are not swapped, so ties keep
				' their original order.
				If Not (ObjApp.Arrays(Temproot).szValuesPureSI(j) > ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)) Then
					Exit For
				End If
				' The value is held in a String while the two slots trade places.
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)
				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1

				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1
				'Sorting again with corresponding property array
				Temproot = "VapFrcHS"
				' The same exchange of positions j and j-1 is applied to the vapor fraction array
				' to keep it aligned with the temperatures, and each block that follows repeats it
				' for one more property.
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1

				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

				'Sorting again with corresponding property array

				Temproot = "HtLdEnthHS"
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1

				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

				'Sorting again with corresponding property array

				Temproot = "SpHtLiqHS"
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1

				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

				'Sorting again with corresponding property array

				Temproot = "ViscLiqHS"
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1

				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

				'Sorting again with corresponding property array

				Temproot = "ThCoLiqHS"
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1


				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

				'Sorting again with corresponding property array

				Temproot = "DensLiqHS"
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1


				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

				'Sorting again with corresponding property array

				Temproot = "SpHtVapHS"
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1


				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

				'Sorting again with corresponding property array

				Temproot = "ViscVapHS"
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1


				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

				'Sorting again with corresponding property array

				Temproot = "ThCoVapHS"
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1


				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

				'Sorting again with corresponding property array

				Temproot = "DensVapHS"
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1


				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

				'Sorting again with corresponding property array

				Temproot = "MolWtVapHS"
				' MolWtVapHS is the last parallel array handled. A new hot-side property needs its
				' own block like this one, or its values would drift out of line with the sorted
				' temperatures.
				sTempArray = ObjApp.Arrays(Temproot).szValuesPureSI(j)

				ObjApp.Arrays(Temproot).szValuesPureSI(j) = ObjApp.Arrays(Temproot).szValuesPureSI(j - 1)
				ObjApp.Arrays(Temproot).Source(j) = 1


				ObjApp.Arrays(Temproot).szValuesPureSI(j - 1) = sTempArray
				ObjApp.Arrays(Temproot).Source(j - 1) = 1

			Next j

		Next i


	End Function

End Class
