' Converts a pair of input files, an .aci and a .hot with the same base name, into an EDR file,
' and writes a .log file beside the .aci. GenerateEdrFile drives the work: it opens the logger,
' checks that both inputs exist, reads the ACI file and then the HOT file, and saves through the
' writer that m_unit selects. Class-level fields carry file names, the unit choice and the process
' values between the read and save steps. The interpolation, density and enthalpy helpers work
' from the TT, TC, ZZ4 and WT fields. Delete_Repeated_Data compacts a temperature series held on a
' late-bound application object.
Imports System.IO
Imports System.Windows.Forms
Partial Public Class CAcxFileConvertor
    Dim m_filename_aci As String
    Dim m_filename_hot As String
    ''' <summary>
    ''' Selects the writer in SaveAsEdrFile: 1 gives SI, 2 gives English, and any other value gives
    ''' Metric.
    ''' </summary>
    Dim m_unit As Short
    Dim m_filename_log As String
    Dim m_objLogger As Object


    Dim m_check_zero_msg As String

    Private Fileversion As Short
    Private units_Aci As Short

    Private j0 As String
    Private job As String
    Private item As String
    Private casec, tsname As String
    Private des, eng As String
    Private i_rfi, i_nr, i_bunmx, i_ubmax As Double
    Private i_baymx, i_ntpmin As Double
    Private i_zpass, i_varypas As String
    Private i_oddeve As Double
    Private i_ntpmx As Short
    Private i_hdrmat As String
    Private i_nin, i_non As Short
    Private i_tubcod As String
    Private i_L, i_dto, i_xt, i_pt, i_tubek As Double
    Private i_fincod, i_fintyp As String
    Private i_nf, i_fh, i_ft, i_fink, i_vfs As Double
    Private i_tgin, i_elev, i_sp As Double
    Private i_fantyp As String
    Private i_dpwrmx, i_fpb, i_fdiamx, i_faneff, i_drveff As Double
    Private i_unevepas As String
    Private i_nr1, i_nr2 As Double
    Private i_tape As String
    Private i_ytwist, i_del, i_baypar, i_ntp, i_ntt As Double
    Private i_bnpby, i_diain, i_diaout, i_fdia, i_dpwr As Double
    Private i_pctfab, i_rfo, i_zhob, i_sfgh, i_sfgp As Double
    Private i_zhof, i_rbond, i_plnhgt, i_flthk, i_zhimax As Double
    Private i_sftp, i_sfth, i_zhi, i_zhci, i_pctube, i_finsrf As Double
    Private i_aslib As String
    Private i_hofr2, i_spr1, i_vfr1, i_hofr1, i_vfr2, i_spr2, i_aslib_not_sure As Double 'end format(i2,i_aslib) 'end format(i1,5A1,11f8.2)
    'format(i3,a15,26f8.2) 'fortan control list
    Private i_tubedesc As String
    Private i_adtub_cst, i_cntub_cst, i_cstub_cst, i_sstub_cst As Double
    Private i_titub_cst, i_nitub_cst, i_cufin_cst, i_sshdr_cst As Double
    Private i_cutub_cst, i_cshdr_cst, i_nihdr_cst, i_alfin_cst As Double
    Private i_fintub_cst, i_baretub_cst, i_struc_cst As Double
    Private i_baretub_wgt, i_fintub_wgt As Double
    Private i_drvunt_cst, i_fanunt_cst, i_mtrunt_cst, i_elecunt_cst As Double
    Private i_bug, i_louvre, i_hail, i_steam As String
    Private i_bugunt_cst, i_louvunt_cst, i_hailunt_cst As Double
    Private i_stmunt_cst As Double
    '--  format(i4,a13,f3.1,2a1,6f8.2) !end fortran control list
    Private ReadOnly strArr(90) As String
    Private i_wgt, i_cur As String
    Private i_xpn, i_lgn As String
    Private i_paint_cst, i_lab_cst, i_shopeff, i_hdrstr As Double

    Private ii As Short

    Private String2 As String
    Private String3 As String
    Private String4 As String
    Private String5 As String

    Private dInletGaugePres As Double
    Private dTubePitRD As Double
    Private dFlRaAirSide As Double
    Private dRatioHumidity As Double
    Private sFluidNameOT As String
    Private dTempOT_1 As Double
    Private dTempOT_2 As Double
    Private dSpHtVapOT_1 As Double
    Private dSpHtVapOT_2 As Double
    Private dViscVapOT_1 As Double
    Private dViscVapOT_2 As Double
    Private dThCoVapOT_1 As Double
    Private dThCoVapOT_2 As Double
    Private dMolWtVapOT As Double

    ''' <summary>
    ''' TT1/TT2 bound liquid interpolation, TT4/TT5 vapour interpolation, and TC1/TT5 dew-point
    ''' interpolation; ZZ4 is the compressibility used by every density helper, and WT divides duty
    ''' in Enthalpy.
    ''' </summary>
    Dim TIN As Double
    Dim units As Double
    Dim WT As Double
    Dim TOUT As Double
    Dim LH As Double
    Dim QTP As Double
    Dim QV As Double
    Dim QL As Double
    Dim PCRIT As Double
    Dim QT As Double
    Dim TC1 As Double
    Dim QC1 As Double
    Dim YC1 As Double
    Dim TC2 As Double
    Dim QC2 As Double
    Dim YC2 As Double
    Dim TC3 As Double
    Dim QC3 As Double
    Dim YC3 As Double
    Dim TC4 As Double
    Dim QC4 As Double
    Dim YC4 As Double
    Dim TC5 As Double
    Dim QC5 As Double
    Dim YC5 As Double
    Dim KK1 As Double
    Dim CC1 As Double
    Dim TT1 As Double
    Dim UU1 As Double
    Dim RR1 As Double
    Dim TT3 As Double
    Dim KK2 As Double
    Dim CC2 As Double
    Dim TT2 As Double
    Dim UU2 As Double
    Dim RR2 As Double
    Dim UU3 As Double
    Dim MW4 As Double
    Dim UU4 As Double
    Dim TT4 As Double
    Dim PP1 As Double
    Dim CC4 As Double
    Dim KK4 As Double
    Dim ZZ4 As Double
    Dim PD As Double
    Dim KK5 As Double
    Dim CC5 As Double
    Dim TT5 As Double
    Dim UU5 As Double
    Dim MW5 As Double
    Dim SLBP As Double
    Dim PressureOut As Double

    Private variable_place_holder As Short

    ''' <summary>
    ''' Sets m_filename_aci and m_filename_hot as side effects. errorMsg is set only when a file is
    ''' missing. If an exception is caught, the function returns False and errorMsg keeps whatever
    ''' it held before.
    ''' </summary>
    Public Function AllFilesExist(ByRef AciFileName As String, ByRef errorMsg As String) As Boolean


        Dim Found As Boolean = False
        Dim file_position As Short
        Dim msg As String

        m_filename_aci = AciFileName
        file_position = m_filename_aci.Length
        ' Assumes a three-character extension: the last three characters are replaced, so
        ' "job.aci" becomes "job.hot".
        m_filename_hot = Left(m_filename_aci, file_position - 3) + "hot"
        Try
            If Not File.Exists(m_filename_aci) Then

                errorMsg = "  .aci  file dose not exist  "
                AllFilesExist = Found
                Exit Function

            End If

            If Not File.Exists(m_filename_hot) Then
                errorMsg = "  .hot  file dose not exist  "
                AllFilesExist = Found
                Exit Function

            End If
            errorMsg = ""
            Found = True


        Catch Excep As Exception
            Found = False
        End Try
        AllFilesExist = Found

    End Function

    ''' <summary>
    ''' Returns -1 on any failure, otherwise the status from SaveAsEdrFile. Because the early
    ''' Returns sit inside the Try, the Finally block still logs, restores the cursor and closes the
    ''' logger.
    ''' </summary>
    Public Function GenerateEdrFile(ByRef AciFileName As String, ByRef EdrFileName As String, ByRef errorMsg As String) As Integer
        Dim Status As Integer = 0
        Dim file_position As Short

        file_position = AciFileName.Length
        ' Derives the log name the same way as the .hot name, so "job.aci" gives "job.log".
        m_filename_log = AciFileName.Substring(0, file_position - 3) + "log"

        ' write here to log 
        Try
            m_objLogger = New CFileLogger()

            m_objLogger.OpenLogFile(m_filename_log)
            'convert log start here
            If AllFilesExist(AciFileName, errorMsg) Then
                Cursor.Current = Cursors.WaitCursor
                If ReadAciFile(errorMsg) = -1 Then
                    Return -1
                End If
                If ReadHotFile(errorMsg) = -1 Then
                    Return -1
                End If

                Status = SaveAsEdrFile(EdrFileName, errorMsg)
            Else

                Status = -1
            End If

        Catch ex As Exception
            Status = -1
            errorMsg = ex.Message
        Finally
            ' An empty errorMsg is taken to mean success, so main information is logged only then;
            ' otherwise the message is appended under an "Error:" line.
            If errorMsg = "" Then
                LogMainInformation(AciFileName, EdrFileName)
            Else
                m_objLogger.AppendNewLine("Error:")
                m_objLogger.AppendNewLine(errorMsg)

            End If
            Cursor.Current = Cursors.Default
            m_objLogger.CloseLogFile()
            m_objLogger = Nothing
        End Try
        GenerateEdrFile = Status
    End Function
    ''' <summary>
    ''' Dispatches on m_unit, which must already hold the unit code before this call.
    ''' </summary>
    Private Function SaveAsEdrFile(ByRef EdrFileName As String, ByRef errorMsg As String) As Integer

        If m_unit = 1 Then
            SaveAsEdrFile = SaveAsEdrFile_SI(EdrFileName, errorMsg)
        ElseIf m_unit = 2 Then
            SaveAsEdrFile = SaveAsEdrFile_English(EdrFileName, errorMsg)
        Else
            SaveAsEdrFile = SaveAsEdrFile_Metric(EdrFileName, errorMsg)
        End If

    End Function
    ''' <summary>
    ''' Linear interpolation between (TT1, var1) and (TT2, var2). For example, TT1=100, TT2=200,
    ''' T=150, var1=2 and var2=4 give 0.5*2+2 = 3. If TT1 equals TT2, Double division yields
    ''' Infinity or NaN rather than throwing.
    ''' </summary>
    Private Function Formula_Liquid(ByRef T As Double, ByRef var1 As Double, ByRef var2 As Double) As Double
        Formula_Liquid = (T - TT1) / (TT2 - TT1) * (var2 - var1) + var1

    End Function
    ''' <summary>
    ''' Uses the same straight-line form as Formula_Liquid, but spans the vapour end points TT4 to
    ''' TT5.
    ''' </summary>
    Private Function Formula_Vapor(ByRef T As Double, ByRef var1 As Double, ByRef var2 As Double) As Double
        Formula_Vapor = (T - TT4) / (TT5 - TT4) * (var2 - var1) + var1

    End Function
    ''' <summary>
    ''' Interpolates from the dew point TC1 up to the vapour temperature TT5.
    ''' </summary>
    Private Function Formula_DewPoint(ByRef T As Double, ByRef var1 As Double, ByRef var2 As Double) As Double
        Formula_DewPoint = (T - TC1) / (TT5 - TC1) * (var2 - var1) + var1

    End Function
    ''' <summary>
    ''' Real-gas density P*MW/(Z*R*T) with R = 8.314 J/(mol K). The 1/1000 turns g/mol into kg/mol,
    ''' so the result is kg/m3 once bar and Celsius are converted to Pa and K.
    ''' </summary>
    Private Function Density_Metric(ByRef Temperature As Double, ByRef MoleWeight As Double, ByRef Pressure As Double) As Double
        Dim Temp As Double
        Dim Pres As Double

        Temp = Temperature + g_Unit_C_2_K_Add
        Pres = g_Unit_bar_2_Pa_Coef * Pressure
        Density_Metric = 1.0 / 1000.0 * (Pres * MoleWeight) / (ZZ4 * 8.314 * Temp)
    End Function
    Private Function Density_SI(ByRef Temperature As Double, ByRef MoleWeight As Double, ByRef Pressure As Double) As Double
        Dim Temp As Double
        Dim Pres As Double

        Temp = Temperature + g_Unit_C_2_K_Add
        Pres = g_Unit_kpa_2_Pa_Coef * Pressure
        Density_SI = 1.0 / 1000.0 * (Pres * MoleWeight) / (ZZ4 * 8.314 * Temp)
    End Function
    ''' <summary>
    ''' 0.5555556*F + 255.3722 converts Fahrenheit to kelvin, and 6894.8 converts psi to Pa. For
    ''' example, 14.7 psi, 32 F, MW 28.97 and ZZ4 = 1 give 101353.6*28.97/(8.314*273.15)/1000 ≈
    ''' 1.293 kg/m3.
    ''' </summary>
    Private Function Density_English(ByRef Temperature As Double, ByRef MoleWeight As Double, ByRef Pressure As Double) As Double
        Dim Temp As Double
        Dim Pres As Double

        Temp = 0.5555556 * Temperature + 255.3722
        Pres = 6894.8 * Pressure
        Density_English = 1.0 / 1000.0 * (Pres * MoleWeight) / (ZZ4 * 8.314 * Temp)
    End Function
    ''' <summary>
    ''' Duty per unit of the flow in WT; a zero WT yields Infinity or NaN.
    ''' </summary>
    Private Function Enthalpy(ByRef Duty As Double) As Double
        Enthalpy = Duty / WT
    End Function
    ''' <summary>
    ''' Walks entries 2 to nIndex. When both TempTS and VapFrcTS equal the previous entry, it calls
    ''' MoveOnePosition with that index and the count of entries after it, then re-checks the same
    ''' index against one fewer entry. The return value is True only when an exception occurred.
    ''' nTotalLeft receives the reduced count even then, so nTempIndex 4 with one repeat gives 3.
    ''' </summary>
    Public Function Delete_Repeated_Data(ByRef ObjApp As Object, ByRef nTempIndex As Short, ByRef nTotalLeft As Short) As Boolean
        Dim szTempTS As String
        Dim i As Short
        Dim ierr As Integer = 0
        Dim nIndex As Short = nTempIndex

        Try
            For i = 2 To nIndex
                ' The For bound is evaluated once, so this test is what stops the loop after
                ' nIndex shrinks.
                If i > nIndex Then
                    Exit For
                End If

                szTempTS = "TempTS"

                If ObjApp.Arrays(szTempTS).szValuesPureSI(i) = ObjApp.Arrays(szTempTS).szValuesPureSI(i - 1) Then
                    szTempTS = "VapFrcTS"

                    If ObjApp.Arrays(szTempTS).szValuesPureSI(i) = ObjApp.Arrays(szTempTS).szValuesPureSI(i - 1) Then
                        MoveOnePosition(ObjApp, i, nIndex - i)
                        ' Steps back so that Next revisits this index, which now holds the entry
                        ' that followed the removed one.
                        i = i - 1
                        nIndex = nIndex - 1
                    End If
                End If

            Next i

        Catch ex As Exception

            ierr = -1
        End Try

        nTotalLeft = nIndex

        Delete_Repeated_Data = (ierr <> 0)

    End Function
End Class
