' Copies values from class fields into the scalar and array entries of an application object,
' translating short text codes from the input into numeric codes and flagging each entry it writes
' by setting Source to 1. Control runs straight from top to bottom. Before each write, the method
' stores the target entry's name in strHtfsVariableName, so if a write throws, the Catch block can
' report which entry failed. Many fields are written only when nonzero, which leaves those targets
' untouched. Order matters where a later block writes an entry that an earlier one already set, as
' TubePassBundMax shows.
Imports System.Math
Imports DORLAZADataServer.CHTFSServer

Partial Public Class CAcxFileConvertor
    ''' <summary>
    ''' Returns 0 when every write succeeds and -1 on any exception. On failure, errorMsg and the
    ''' ByRef strHtfsVariableName both give the caller the name of the entry being written.
    ''' </summary>
    Private Function Special_Code(ByRef ObjApp As Object, ByRef objUnitConverter As Object, ByRef strHtfsVariableName As String, ByRef errorMsg As String) As Integer

        ' The function starts at 0 and stays there unless the Catch block runs.
        Special_Code = 0

        Try

            ' Program mode mapping: D gives 1, R gives 3, and both E and N give 4. For any other
            ' value of des, the mode value is left as it was, but its Source is still set to 1
            ' further down.
            strHtfsVariableName = "AcolProgMode"
            ''************ACOL1**********
            If des = "D" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf des = "R" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 3
            ElseIf des = "E" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 4
            ElseIf des = "N" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 4
                ' In the N case, the name is switched to SimOption so that SimOption also gets
                ' value 4 with Source 1.
                strHtfsVariableName = "SimOption"
                ObjApp.Scalars(strHtfsVariableName).Value = 4
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If
            ''************ACOL1**********
            strHtfsVariableName = "AcolProgMode"
            ' The name was reset to AcolProgMode just above because the N branch left SimOption in
            ' strHtfsVariableName. Without that reset, this Source flag would land on SimOption
            ' and the mode entry would stay unflagged.
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            'line-1
            strHtfsVariableName = "Heading"
            ' Heading entries 1 to 5 each hold a fixed label with field text appended. For
            ' example, if String3 holds "X", entry 1 becomes "Company:X".
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = "Company:" & String3
            ObjApp.Arrays(strHtfsVariableName).Source(1) = 1

            'line-2
            strHtfsVariableName = "Heading"
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(2) = "Location:" & String4
            ObjApp.Arrays(strHtfsVariableName).Source(2) = 1

            'line-3
            strHtfsVariableName = "Heading"
            ' The run of spaces in the literal lays out the second label on the same heading line.
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(3) = "Service of unit:" & casec & "                       Our reference:" & String5
            ObjApp.Arrays(strHtfsVariableName).Source(3) = 1


            'line-4
            strHtfsVariableName = "Heading"
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(4) = "Item No.:" & item & "     Your reference:"
            ObjApp.Arrays(strHtfsVariableName).Source(4) = 1

            'line-5
            strHtfsVariableName = "Heading"
            ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(5) = "Date: " & String2 & "            Rev No.:             Job No.:" & job
            ObjApp.Arrays(strHtfsVariableName).Source(5) = 1


            'Section 1- for process side
            '_______1_1Name of tube Side fluid 
            strHtfsVariableName = "FluidNameTS"
            ObjApp.Scalars(strHtfsVariableName).Value = tsname
            ObjApp.Scalars(strHtfsVariableName).Source = 1


            'Assignting outer tube side fluid first
            '_______1_2Name of outer tube side fluid 
            strHtfsVariableName = "FluidNameOT"
            ObjApp.Scalars(strHtfsVariableName).Value = sFluidNameOT
            ObjApp.Scalars(strHtfsVariableName).Source = 1


            '_______1_3inlet vapor fraction as kg/kg
            strHtfsVariableName = "VapFrcInTS"
            ObjApp.Scalars(strHtfsVariableName).Value = YC1
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            '_______1_4outlet vapor fraction as kg/kg
            strHtfsVariableName = "VapFrcOutTS"
            ObjApp.Scalars(strHtfsVariableName).Value = YC5
            ObjApp.Scalars(strHtfsVariableName).Source = 1


            '_______1_5Flow orientation
            strHtfsVariableName = "FlowOrientation"
            ' Counter gives 1 and Side-side gives 3. Any other text leaves the value unchanged,
            ' but Source is still set to 1.
            If i_zpass = "Counter" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf i_zpass = "Side-side" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 3
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1
            '_______1_6Molecular weight of Inlet vapor fraction
            If dMolWtVapOT <> 0.0 Then
                strHtfsVariableName = "MolWtVapOT"
                ObjApp.Arrays(strHtfsVariableName).Values(1) = dMolWtVapOT
                ObjApp.Arrays(strHtfsVariableName).Source(1) = 1
            End If

            '_______1_7Type of draft
            strHtfsVariableName = "DraftType"
            If i_fantyp = "F" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf i_fantyp = "I" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            '_______1_8Number of tube rows deep (for aircooled) (may be optional)
            If i_nr <> 0.0 Then
                strHtfsVariableName = "TubeRowDeep"
                ObjApp.Scalars(strHtfsVariableName).ValuePureSI = i_nr
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            '_______1_9Maximum Number of tube passes in a bundle
            strHtfsVariableName = "TubePassBundMax"
            ' This is written unconditionally from i_ntpmx, but the block further down overwrites
            ' the same entry with i_ntp whenever i_ntp is nonzero. So i_ntp wins when it is set.
            ObjApp.Scalars(strHtfsVariableName).ValuePureSI = i_ntpmx
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            '_______1_10Header Material 
            strHtfsVariableName = "HdMtl"
            ' With no Else branch, a code other than CS, SS or NI leaves the header value as it
            ' was.
            If i_hdrmat = "CS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf i_hdrmat = "SS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 6
            ElseIf i_hdrmat = "NI" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 14
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            '_______1_11tube_material 
            strHtfsVariableName = "TubeMtl"
            ' Unlike the header mapping, the Else branch here means any unrecognised or empty code
            ' gets 41.
            If i_tubcod = "CS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 1
            ElseIf i_tubcod = "SS" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 6
            ElseIf i_tubcod = "NI" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 14
            ElseIf i_tubcod = "TI" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 24
            ElseIf i_tubcod = "CU" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 36
            Else
                ObjApp.Scalars(strHtfsVariableName).Value = 41
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            '_______1_12Number of inner nozzle
            If i_nin <> 0 Then
                strHtfsVariableName = "NozNumTS"
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = i_nin
                ObjApp.Arrays(strHtfsVariableName).Source(1) = 1
            End If

            '_______1_13Number of outer nozzle
            If i_non <> 0 Then
                strHtfsVariableName = "NozNumTS"
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(2) = i_non
                ObjApp.Arrays(strHtfsVariableName).Source(2) = 1
            End If


            '_______1_16Pass partition plates for bundle enhancements
            strHtfsVariableName = "EnhanceTypeTS"
            ' Y gives 3 and N gives 0. Other text leaves the value and only sets Source.
            If i_unevepas = "Y" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 3
            ElseIf i_unevepas = "N" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 0
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            '_______1_17Type of Fin
            strHtfsVariableName = "FinType"
            ' The scalar FinType and the first slot of arFinType use the same mapping, with 2 for
            ' anything unlisted. Change both chains together to keep them consistent.
            If i_fintyp = "LOFIN" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 10
            ElseIf i_fintyp = "PLAIN" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 8
            ElseIf i_fintyp = "PLATE" Then
                ObjApp.Scalars(strHtfsVariableName).Value = 7
            Else
                ObjApp.Scalars(strHtfsVariableName).Value = 2
            End If
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            '_______1_18Fin Type 
            strHtfsVariableName = "arFinType"
            If i_fintyp = "LOFIN" Then
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = 10
            ElseIf i_fintyp = "PLAIN" Then
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = 8
            ElseIf i_fintyp = "PLATE" Then
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = 7

            Else
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = 2
            End If
            ObjApp.Arrays(strHtfsVariableName).Source(1) = 1

            '_______1_21Fan per bay
            If i_fpb <> 0.0 Then
                strHtfsVariableName = "FanPerBay"
                ObjApp.Scalars(strHtfsVariableName).Value = i_fpb
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            '_______1_22number_of_tubes_per_bundle
            If i_ntt <> 0.0 Then
                strHtfsVariableName = "TubePerBund"
                ObjApp.Scalars(strHtfsVariableName).Value = i_ntt
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            '_______1_23fin_material
            strHtfsVariableName = "arTubeFinMtl"
            ' AL gives 54, CU gives 36 and SS gives 6. CS and any other code both give 1.
            If i_fincod = "AL" Then
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = 54
            ElseIf i_fincod = "CU" Then
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = 36
            ElseIf i_fincod = "CS" Then
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = 1
            ElseIf i_fincod = "SS" Then
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = 6
            Else
                ObjApp.Arrays(strHtfsVariableName).szValuesPureSI(1) = 1
            End If
            ObjApp.Arrays(strHtfsVariableName).Source(1) = 1


            '_______1_19Humidity ratio
            strHtfsVariableName = "RatioHumidity"
            ' Written without a zero check, so a zero humidity ratio is passed through as a real
            ' value.
            ObjApp.Scalars(strHtfsVariableName).Value = dRatioHumidity
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            '_______1_20fan_efficiency
            If i_faneff <> 0.0 Then
                strHtfsVariableName = "FanStatEffy"
                ObjApp.Scalars(strHtfsVariableName).Value = i_faneff
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            '_______1_21fan_drive_efficiency
            If i_drveff <> 0.0 Then
                strHtfsVariableName = "FanDvEffy"
                ObjApp.Scalars(strHtfsVariableName).Value = i_drveff
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            '_______1_22Maximum Number of passes in a bundle
            If i_ntp <> 0.0 Then
                ' This overrides the value set from i_ntpmx earlier, and does so only when i_ntp
                ' is nonzero.
                strHtfsVariableName = "TubePassBundMax"
                ObjApp.Scalars(strHtfsVariableName).Value = i_ntp
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If

            '_______1_25Minimum number of bundles in parallel
            If i_bnpby <> 0.0 Then
                strHtfsVariableName = "BundParMin"
                ObjApp.Scalars(strHtfsVariableName).Value = i_bnpby
                ObjApp.Scalars(strHtfsVariableName).Source = 1
            End If
            'WRITE IN OUT AND OT ONLY
            strHtfsVariableName = "ApplTypeOT"
            ' The last three entries get fixed codes regardless of any input field.
            ObjApp.Scalars(strHtfsVariableName).Value = 3
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "DBToBeUsedTS"
            ObjApp.Scalars(strHtfsVariableName).Value = 4
            ObjApp.Scalars(strHtfsVariableName).Source = 1

            strHtfsVariableName = "DBToBeUsedOT"
            ObjApp.Scalars(strHtfsVariableName).Value = 4
            ObjApp.Scalars(strHtfsVariableName).Source = 1


            ' Reached only if every write above succeeded, so an empty errorMsg signals success to
            ' the caller.
            errorMsg = ""
        Catch ex As Exception
            ' strHtfsVariableName still holds the name set just before the failing write. For
            ' example, a failure while setting DraftType makes errorMsg "DraftType". The
            ' exception's own message is not kept.
            errorMsg = strHtfsVariableName
            Special_Code = -1
        Finally
        End Try

    End Function

End Class
