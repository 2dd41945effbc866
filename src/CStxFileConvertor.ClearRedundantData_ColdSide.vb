' Fills a band of cold-side property rows with copies of the row just after that band, across
' twelve named arrays reached late-bound through ObjApp.Arrays, and tags each filled row with
' Source 1. The Boolean result reports whether every copy finished without a runtime error.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports ATVSearchDataServer
Imports ATVSearchDataServer.EnumSTXColumn
Imports ATVSearchPropertiesServer
Imports System

Partial Public Class CStxFileConvertor

	Private Function ClearRedundantData_ColdSide(ByRef ObjApp As Object, ByRef nBegin As Short, ByRef nEnd As Short) As Boolean
		Dim nIndex As Short, nStartIndex As Short, sArrayName As String, nLastIndex As Short
		Dim bReturn As Boolean
		' The band is exclusive of nBegin and inclusive of nEnd; for example, nBegin = 2 and nEnd
		' = 5 fill rows 3, 4 and 5 from row 6.
		nStartIndex = nBegin + 1
		' This addition runs before On Error is set, so an nEnd of 32767 overflows Short and the
		' exception reaches the caller instead of returning False.
		nLastIndex = nEnd + 1
		bReturn = True
		On Error GoTo ErrorHandler
		' When nEnd is not greater than nBegin the loop body never runs and the function returns
		' True with nothing changed.
		For nIndex = nStartIndex To nEnd
			sArrayName = "TempCS"
			' The value and its Source flag are written as a pair, and each of the twelve arrays
			' repeats this pattern per row.
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "VapFrcCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "HtLdEnthCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "SpHtLiqCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "ViscLiqCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "ThCoLiqCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "DensLiqCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "SpHtVapCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "ViscVapCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "ThCoVapCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "DensVapCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1

			sArrayName = "MolWtVapCS"
			ObjApp.Arrays(sArrayName).szValuesPureSI(nIndex) = ObjApp.Arrays(sArrayName).szValuesPureSI(nLastIndex)
			ObjApp.Arrays(sArrayName).Source(nIndex) = 1
		Next
		GoTo NormalExit
ErrorHandler:
		' Copies already made before the failing one stay in place; nothing is rolled back.
		bReturn = False
NormalExit:
		ClearRedundantData_ColdSide = bReturn
		Exit Function
	End Function

End Class
