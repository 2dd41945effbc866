Option Strict Off
Option Explicit On
Imports ATVDataServer

Partial Public Class CStxFileConvertor

	''' <summary>
	''' Reads the .cld file into the _cld fields. It returns 0 on success and -1 on any failure.
	''' Values read before a failure stay in their fields, so on -1 the fields may hold a mix of old
	''' and new values.
	''' </summary>
	Private Function ReadCldFile(ByRef errorMsg As String) As Integer

		Dim fileHandle As Integer
		Dim readFlag As String
		Dim ErrorCheck As Integer

		'initialize error flag
		readFlag = ""
		errorMsg = ""
		ErrorCheck = 0

		' FreeFile gives a file number not yet in use. The same number must be passed to every
		' later Input and FileClose call.
		fileHandle = FreeFile
		' Use Try block to catch file not found errors
		Try
			' If the open fails, readFlag is still "", so the catch reports the exception's message.
			FileOpen(fileHandle, m_filename_cld, OpenMode.Input)
			'Opens cold side spec file as an input or read file

			'Units designation and feed stream properties to make line up with STEX-DTL output
			
			readFlag = "Code for units file is in: 2 for English, 1 for SI"
			' Input reads the file's values one after another. The order of these calls must match
			' the field order in the file exactly. Moving, adding or dropping one call shifts
			' every value after it into the wrong field.
			Input(fileHandle, UNITS_cld) 'Not used for .cld file
			readFlag = "Total mass flowrate"
			Input(fileHandle, WT_cld) 'Not used for .cld file
			readFlag = "Inlet temperature"
			Input(fileHandle, TIN_cld) 'Not used for .cld file
			readFlag = "Outlet temperature"
			Input(fileHandle, TOUT_cld) 'Not used for .cld file

			' The code is compared as a Double, so it must be exactly 1 or 2. For example, 1.5 is
			' rejected here.
			If UNITS_cld <> 1 And UNITS_cld <> 2 Then
				' Clearing readFlag keeps the catch from replacing the unit message with a
				' read-error message.
				readFlag = ""
				errorMsg = "the unit of the data in .cld file is invalid,it should be 1 or 2" '100 chinese
				Throw New Exception
			End If

			readFlag = "Superheated vapor duty (above dew point*)"
			Input(fileHandle, QV_cld)
			readFlag = "Two phase region duty"
			Input(fileHandle, QTP_cld)
			readFlag = "Sub-cooled liquid duty (below bubble point*)"
			Input(fileHandle, QL_cld)
			readFlag = "Average latent heat"
			Input(fileHandle, LH_cld)
			readFlag = "Psuedo critical pressure of stream (absolute)"
			Input(fileHandle, PCRIT_cld)

			'Enthalpy at hot end of two phase zone (= QT - QV)
			readFlag = "Enthalpy at hot end of two phase zone (= QT - QV)"
			Input(fileHandle, QC1_cld)

			'Temp (dew point*) at hot end of two phase zone
			readFlag = "Temp (dew point*) at hot end of two phase zone"
			Input(fileHandle, TC1_cld)

			'Weight fraction vapor at TC1
			readFlag = "Weight fraction vapor at TC1"
			Input(fileHandle, YC1_cld)

			'2nd enthalpy point from hot end of two phase zone
			readFlag = "2nd enthalpy point from hot end of two phase zone"
			Input(fileHandle, QC2_cld)

			'2nd temperature point from hot end of two phase zone
			readFlag = "2nd temperature point from hot end of two phase zone"
			Input(fileHandle, TC2_cld)

			'Weight fraction vapor at TC2
			readFlag = "Weight fraction vapor at TC2"
			Input(fileHandle, YC2_cld)

			'3rd enthalpy point from hot end of two phase zone
			readFlag = "3rd enthalpy point from hot end of two phase zone"
			Input(fileHandle, QC3_cld)

			'3rd temperature point from hot end of two phase zone
			readFlag = "3rd temperature point from hot end of two phase zone"
			Input(fileHandle, TC3_cld)

			'Weight fraction vapor at TC3
			readFlag = "Weight fraction vapor at TC3"
			Input(fileHandle, YC3_cld)

			'4th enthalpy point from hot end of two phase zone
			readFlag = "4th enthalpy point from hot end of two phase zone"
			Input(fileHandle, QC4_cld)

			'4th temperature point from hot end of two phase zone
			readFlag = "4th temperature point from hot end of two phase zone"
			Input(fileHandle, TC4_cld)

			'Weight fraction vapor at TC4
			readFlag = "Weight fraction vapor at TC4"
			Input(fileHandle, YC4_cld)

			'Enthalpy at cold end of two phase zone (= QL)
			readFlag = "Enthalpy at cold end of two phase zone (= QL)"
			Input(fileHandle, QC5_cld)

			'Temp (bubble point*) at cold end of two phase zone
			readFlag = "Temp (bubble point*) at cold end of two phase zone"
			Input(fileHandle, TC5_cld)

			'Weight fraction vapor at TC5
			readFlag = "Weight fraction vapor at TC 5"
			Input(fileHandle, YC5_cld)

			'Liquid properties: Temp, Cp, Viscosity, thermal conductivity, density
			'TT1 - in general identical to QC5 
			readFlag = "Liquid reference temperature"
			Input(fileHandle, TT1_cld)
			readFlag = "Liquid specific heat at TT1"
			Input(fileHandle, CC1_cld)
			readFlag = "Liquid viscosity at TT1"
			Input(fileHandle, UU1_cld)
			readFlag = "Liquid thermal conductivity at TT1"
			Input(fileHandle, KK1_cld)
			readFlag = "Liquid density at TT1"
			Input(fileHandle, RR1_cld)

			'Liquid properties: Temp, Cp, Viscosity, thermal conductivity, density
			'TT2 - in general identical to TC5
			readFlag = "Liquid reference temperature"
			Input(fileHandle, TT2_cld)
			readFlag = "Liquid specific heat at TT2"
			Input(fileHandle, CC2_cld)
			readFlag = "Liquid viscosity at TT2"
			Input(fileHandle, UU2_cld)
			readFlag = "Liquid thermal conductivity at TT2"
			Input(fileHandle, KK2_cld)
			readFlag = "Liquid density at TT2"
			Input(fileHandle, RR2_cld)

			'TT3 - in general identical to liquid temp at end of the two phase region 
            'except when Tin < TC5; then TT3 = TIN  
            'for a purely boiling fluid TBP = Tin
			readFlag = "Liquid reference temperature"
			Input(fileHandle, TT3_cld)
			'Liquid viscosity at TT3
			readFlag = "Liquid viscosity at TT3"
			Input(fileHandle, UU3_cld)

			'PP1 - Inlet pressure - absolute value needed here.
			readFlag = "Stream inlet pressure, absolute"
			Input(fileHandle, PP1_cld)

			'Vapor properties: Temp, Cp, Visc, thermal conduct, avg mol weight, compresibility factor
			'TT4 - inlet temperature.  For HEATX, vapor out temp may be greater than inlet temp
			readFlag = "Vapor reference temperature"
			Input(fileHandle, TT4_cld)
			readFlag = "Vapor specific heat at TT4"
			Input(fileHandle, CC4_cld)
			readFlag = "Vapor viscosity at TT4"
			Input(fileHandle, UU4_cld)
			readFlag = "Vapor thermal conductivity at TT4"
			Input(fileHandle, KK4_cld)
			readFlag = "Vapor molecular weight at TT4"
			Input(fileHandle, MW4_cld)
			readFlag = "Average compressibility factor"
			Input(fileHandle, ZZ4_cld)

			'Vapor reference temperature, 
			'TT5 - outlet vapor temp
			readFlag = "Vapor reference temperature"
			Input(fileHandle, TT5_cld)
			readFlag = "Vapor specific heat at TT4"
			Input(fileHandle, CC5_cld)
			readFlag = "Vapor viscosity at TT4"
			Input(fileHandle, UU5_cld)
			readFlag = "Vapor thermal conductivity at TT4"
			Input(fileHandle, KK5_cld)
			readFlag = "Vapor molecular weight at TT4"
			Input(fileHandle, MW5_cld)

			'PD - Pressure drop.  Value used in sizing calculations
			'We just need the allowable pressure drop which the original calculations
			'Took from the .cld file.
			readFlag = "Allowable pressure drop for design case, estimated"
			' PD_cld is the last value read. The totals come next. For example, QV 100 + QTP 250 +
			' QL 50 gives QT_cld 400. PP1 500 minus PD 35 gives PressureOut_Cold 465. A PD larger
			' than PP1 is kept as a negative outlet pressure.
			Input(fileHandle, PD_cld)

			'Total Exchanger duty; Sum of QV, QTP, Ql
			QT_cld = QV_cld + QTP_cld + QL_cld

			'Calculates outlet pressure for the cold side
			PressureOut_Cold = PP1_cld - PD_cld


			FileClose(fileHandle)
            errorMsg = ""


        Catch ex As Exception
            ' The caller sees -1 and, where readFlag was set, which value failed; an open failure
            ' reports the exception's message.
            ErrorCheck = -1
            If (readFlag <> "") Then
                errorMsg = "error happened when reading the data ( " & readFlag & " ) from .cld file"
            ElseIf errorMsg = "" Then
                errorMsg = ex.Message
            End If
        Finally
            ' The Finally block closes the handle on both the success path and the failure path.
            FileClose(fileHandle)
        End Try
        ReadCldFile = ErrorCheck
    End Function
    ''' <summary>
    ''' Reads the .hot file into the hot-side fields and sets m_unit. It returns 0 on success and -1
    ''' on any failure. Values read before a failure stay in their fields.
    ''' </summary>
    Private Function ReadHotFile(ByRef errorMsg As String) As Integer
        Dim fileHandle As Integer
        Dim ErrorCheck As Integer
        ErrorCheck = 0
        errorMsg = ""
        Dim readFlag As String = ""

        fileHandle = FreeFile

        ' Use Try block to catch file not found errors
        Try
            ' If the open fails, readFlag is still "", so the catch reports the exception's message.
            FileOpen(fileHandle, m_filename_hot, OpenMode.Input)
            'Opens hotspec file as an input or read file

            'Units designation and feed stream properties to make line up with STEX-DTL output
            readFlag = "units, WT, TIN, TOUT"
            ' The read order must match the file layout, just as in ReadCldFile. Both files share
            ' the same field sequence.
            Input(fileHandle, units)
            Input(fileHandle, WT)
            Input(fileHandle, TIN)
            Input(fileHandle, TOUT)

            ' CShort rounds to the nearest whole number, with halves going to the even value. So
            ' 1.4 becomes 1 and passes the check, unlike on the cold side. A value outside the
            ' Short range throws here and is reported under the combined label above.
            m_unit = CShort(units)
            ' m_unit is already assigned by this point. An invalid code stays in m_unit after the
            ' method returns -1.
            If m_unit <> 1 And m_unit <> 2 Then
                ' Clearing readFlag keeps the catch from replacing the unit message.
                readFlag = ""
                errorMsg = "the unit of the data in .hot file is invalid,it should be 1 or 2" '101 chinese
                Throw New Exception
            End If

            readFlag = "Superheated vapor duty (above dew point*)"
            Input(fileHandle, QV)
            readFlag = "Two phase region duty"
            Input(fileHandle, QTP)
            readFlag = "Sub-cooled liquid duty (below bubble point*)"
            Input(fileHandle, QL)
            readFlag = "Average latent heat"
            Input(fileHandle, LH)
            readFlag = "Psuedo critical pressure of stream (absolute)"
            Input(fileHandle, PCRIT)

            'Enthalpy at hot end of two phase zone (= QT - QV)
            readFlag = "Enthalpy at hot end of two phase zone (= QT - QV)"
            Input(fileHandle, QC1)

            'Temp (dew point*) at hot end of two phase zone
            readFlag = "Temp (dew point*) at hot end of two phase zone"
            Input(fileHandle, TC1)

            'Weight fraction vapor at TC1
            readFlag = "Weight fraction vapor at TC1"
            Input(fileHandle, YC1)

            'extract data
            'first transfer to QC2,TC2,yc2,qc3tc3yc3 qc4tc4yc4 

            '2nd enthalpy point from hot end of two phase zone
            readFlag = "2nd enthalpy point from hot end of two phase zone"
            Input(fileHandle, QC2)

            '2nd temperature point from hot end of two phase zone
            readFlag = "2nd temperature point from hot end of two phase zone"
            Input(fileHandle, TC2)

            'Weight fraction vapor at TC2
            readFlag = "Weight fraction vapor at TC2"
            Input(fileHandle, YC2)

            '3rd enthalpy point from hot end of two phase zone
            readFlag = "3rd enthalpy point from hot end of two phase zone"
            Input(fileHandle, QC3)

            '3rd temperature point from hot end of two phase zone
            readFlag = "3rd temperature point from hot end of two phase zone"
            Input(fileHandle, TC3)

            'Weight fraction vapor at TC3
            readFlag = "Weight fraction vapor at TC3"
            Input(fileHandle, YC3)

            '4th enthalpy point from hot end of two phase zone
            readFlag = "4th enthalpy point from hot end of two phase zone"
            Input(fileHandle, QC4)

            '4th temperature point from hot end of two phase zone
            readFlag = "4th temperature point from hot end of two phase zone"
            Input(fileHandle, TC4)

            'Weight fraction vapor at TC4
            readFlag = "Weight fraction vapor at TC4"
            Input(fileHandle, YC4)

            '-------------------------------------------

            'Enthalpy at cold end of two phase zone (= QL)
            readFlag = "Enthalpy at cold end of two phase zone (= QL)"
            Input(fileHandle, QC5)

            'Temp (bubble point*) at cold end of two phase zone
            readFlag = "Temp (bubble point*) at cold end of two phase zone"
            Input(fileHandle, TC5)

            'Weight fraction vapor at TC5
            readFlag = "Weight fraction vapor at TC 5"
            Input(fileHandle, YC5)

            'Liquid properties: Temp, Cp, Viscosity, thermal conductivity, density
            'TT1 - in general identical to QC5 
            readFlag = "Liquid reference temperature"
            Input(fileHandle, TT1)
            readFlag = "Liquid specific heat at TT1"
            Input(fileHandle, CC1)
            readFlag = "Liquid viscosity at TT1"
            Input(fileHandle, UU1)
            readFlag = "Liquid thermal conductivity at TT1"
            Input(fileHandle, KK1)
            readFlag = "Liquid density at TT1"
            Input(fileHandle, RR1)

            'Liquid properties: Temp, Cp, Viscosity, thermal conductivity, density
            'TT2 - in general identical to TC5
            readFlag = "Liquid reference temperature"
            Input(fileHandle, TT2)
            readFlag = "Liquid specific heat at TT2"
            Input(fileHandle, CC2)
            readFlag = "Liquid viscosity at TT2"
            Input(fileHandle, UU2)
            readFlag = "Liquid thermal conductivity at TT2"
            Input(fileHandle, KK2)
            readFlag = "Liquid density at TT2"
            Input(fileHandle, RR2)

            'TT3 - in general identical to liquid temp at end of the two phase region 
            'except when Tin < TC5; then TT3 = TIN  
            'for a purely boiling fluid TBP = Tin
            readFlag = "Liquid reference temperature"
            Input(fileHandle, TT3)
            'Liquid viscosity at TT3
            readFlag = "Liquid viscosity at TT3"
            Input(fileHandle, UU3)

            'PP1 - Inlet pressure - absolute value needed here.
            readFlag = "Stream inlet pressure, absolute"
            Input(fileHandle, PP1)

            'Vapor properties: Temp, Cp, Visc, thermal conduct, avg mol weight, compresibility factor
            'TT4 - inlet temperature.  For HEATX, vapor out temp may be greater than inlet temp
            readFlag = "Vapor reference temperature"
            Input(fileHandle, TT4)
            readFlag = "Vapor specific heat at TT4"
            Input(fileHandle, CC4)
            readFlag = "Vapor viscosity at TT4"
            Input(fileHandle, UU4)
            readFlag = "Vapor thermal conductivity at TT4"
            Input(fileHandle, KK4)
            readFlag = "Vapor molecular weight at TT4"
            Input(fileHandle, MW4)
            readFlag = "Average compressibility factor"
            Input(fileHandle, ZZ4)

            'Vapor reference temperature, 
            'TT5 - outlet vapor temp
            readFlag = "Vapor reference temperature"
            Input(fileHandle, TT5)
            readFlag = "Vapor specific heat at TT4"
            Input(fileHandle, CC5)
            readFlag = "Vapor viscosity at TT4"
            Input(fileHandle, UU5)
            readFlag = "Vapor thermal conductivity at TT4"
            Input(fileHandle, KK5)
            readFlag = "Vapor molecular weight at TT4"
            Input(fileHandle, MW5)

            'PD - Pressure drop.  Value that we use to size the unit
            'We just need the allowable pressure drop which the original calculations
            'Took from the .cld file.
            readFlag = "Allowable pressure drop for design case, estimated"
            ' PD is the last value in the file. Nothing after it is read. The total duty is QV +
            ' QTP + QL, for example 100 + 250 + 50 = 400. PressureOut_Hot is PP1 - PD, for example
            ' 500 - 35 = 465. A negative result is kept as is.
            Input(fileHandle, PD)


            'Total Exchanger duty; Sum of QV, QTP, Ql
            QT = QV + QTP + QL

            'Calculates outlet pressure for the hot side
            PressureOut_Hot = PP1 - PD

            errorMsg = ""

        Catch ex As Exception
            ' Any failure, including the unit check, ends up here. When readFlag is empty, errorMsg
            ' keeps the unit message, or takes the exception's message after a failed open.
            ErrorCheck = -1
            If (readFlag <> "") Then
                errorMsg = "error happened when reading the data ( " & readFlag & " ) from .hot file"
            ElseIf errorMsg = "" Then
                errorMsg = ex.Message
            End If
        Finally
            ' The handle is closed only here. Unlike ReadCldFile, this method has no close inside
            ' the Try.
            FileClose(fileHandle)
        End Try
        ReadHotFile = ErrorCheck
    End Function


End Class
