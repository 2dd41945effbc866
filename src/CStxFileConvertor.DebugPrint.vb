Option Strict Off
Option Explicit On

Imports ATVDataServer
Imports System.Windows.Forms

Partial Public Class CStxFileConvertor

	' ---------------------------------------------------------------
	' Program Name: DEBUG_PRINT_HOT_SIDE
	' ---------------------------------------------------------------
	Public Function DEBUG_PRINT_HOT_SIDE(ByRef ObjApp As Object, ByRef j As Short) As Boolean

	End Function


	' ---------------------------------------------------------------
	' Program Name: DEBUG_PRINT_COLD_SIDE
	' ---------------------------------------------------------------
	Public Function DEBUG_PRINT_COLD_SIDE(ByRef ObjApp As Object, ByRef j As Short) As Boolean

	End Function

End Class
