' Converts a set of three input files sharing one base name (.sti, .hot and .cld) into a single
' EDR output file, and writes a log named after the same base. GenerateEdrFile drives the run: it
' derives the log path, checks that all three inputs exist, reads them in the fixed order .sti,
' .hot, .cld, and then writes the output in SI or English units according to m_unit. The many
' private fields hold the values the helpers work from; for example, the interpolation helpers
' take their temperature end points from TT1, TT2, TT4, TT5, TC1 and their _cld twins, so those
' must be set before the helpers are called. The helpers interpolate properties linearly, compute
' ideal-gas density with a compressibility factor, and remove consecutive duplicate hot-side
' points from a late-bound arrays object.
Imports System
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports ATVConstants
Imports ATVInterfaces
Imports EngineCalculations
Imports DataStructures
Imports Utilities
Imports ATVConstantsSubset
Imports ATVConstants_v2

Partial Public Class CStxFileConvertor

#Region "Member Variables"

    ''' <summary>
    ''' The .sti path is stored here by AllFilesExist, and the .hot and .cld paths are built from it
    ''' by swapping the last three characters, so all three share one base name.
    ''' </summary>
    Private m_filename_sti As String
    Private m_filename_hot As String
    Private m_filename_cld As String
    Private m_filename_log As String
    ''' <summary>
    ''' SaveAsEdrFile treats 1 as SI and every other value, including the default 0, as English
    ''' units.
    ''' </summary>
    Private m_unit As Short

    ''' <summary>
    ''' Late-bound logger created at the start of each GenerateEdrFile call and released in its
    ''' Finally block, so it exists only during that call.
    ''' </summary>
    Private m_objLogger As Object

    Private unit_type As Short
    Private j0 As String
    Private job As String
    Private item As String
    Private casec As String
    Private hotname As String
    Private cldname As String
    Private des As String
    Private eng As String
    Private HOTFF As Double
    Private CLDFF As Double
    Private tema As String
    Private thk As Double
    Private tubel As Double
    Private minsp As Double
    Private minss As Double
    Private mintp As Double
    Private tod As Double
    Private pitch As Double
    Private ca As Double
    Private clddp As Double
    Private tla As Double
    Private hotdp As Double
    Private vibcalc As String
    Private hotfl As String
    Private ttyp As String
    Private horver As String
    Private baftyp As String
    Private bcvh As String
    Private maxsp As Double
    Private maxbp As Double
    Private bc As Double
    Private maxdia As Double
    Private maxss As Double
    Private maxu As Double
    Private fixtp As String
    Private fixbp As String
    Private sid As Double
    Private mxcts As Double
    Private obp As Double
    Private sodia As Double
    Private codia As Double
    Private cbp As Double
    Private nts As Double
    Private cidia As Double
    Private sidia As Double
    Private ibp As Double
    Private mxits As Double
    Private mxots As Double
    Private dsotl As Double
    Private vapblts As String
    Private imppl As String
    Private inf As Double
    Private onf As Double
    Private clanes As String
    Private SAME As String
    Private symm As String
    Private inbub As String
    Private onbub As String
    Private tubden As Double
    Private kdia As Double
    Private nin As Double
    Private minrad As Double
    Private non As Double
    Private tubek As Double
    Private tubmod As Double
    Private abstr As Double
    Private tsstr As Double
    Private tubstr As Double
    Private spstr As Double
    Private obstr As Double
    Private gsksc As String
    Private gskty As Double
    Private gsktm As Double
    Private bsclr As Double
    Private tprib As Double
    Private gsktb As Double
    Private TFHC As Double
    Private bafthk As Double
    Private tbclr As Double
    Private tucnt As String
    Private ssmult As Double
    Private tsmult As Double
    Private incnc As String
    Private himax As Double
    Private HI As Double
    Private ho As Double
    Private homax As Double
    Private FF As Double
    Private beta As Double
    Private hnb As Double
    Private hci As Double
    Private hco As Double
    Private qamax As Double
    Private lgdecr As Double
    Private dti As Double
    Private kvert As Double
    Private SURF As Double
    Private deq As Double
    Private finthk As Double
    Private khorz As Double
    Private poolcon As Object
    Private incnb As String
    Private curvb As Double
    Private curva As Double
    Private VTR1 As String
    Private crvfl As String
    Private vtr As String
    Private pvc As Double
    Private LL As Double
    Private leq As Double
    Private cocf As String
    Private hotev As String
    Private cldev As String
    Private tubmat As String
    Private chmat As String
    Private shmat As String
    Private tsmat As String
    Private wgt As String
    Private cur As String
    Private xpn As String
    Private lgn As String
    Private CNTUB_CS As Double
    Private CSTUB_CS As Double
    Private SSTUB_CS As Double
    Private TITUB_CS As Double
    Private CSFRG_CS As Double
    Private TIPL_CS As Double
    Private SSPL_CS As Double
    Private ADTUB_CS As Double
    Private CSPL_CS As Double
    Private CNPL_CS As Double
    Private NRBPL_CS As Double
    Private SSFRG_CS As Double
    Private maclab_ml As Double
    Private maclab_cs As Double
    Private SSPIPE_CS As Double
    Private CSPIPE_CS As Double
    Private tublen_cs As Double
    Private fablab_cs As Double
    Private fablab_ml As Double
    ''' <summary>
    ''' ReadOnly fixes the array reference only; its 50 elements (indices 0 to 49) can still be
    ''' assigned.
    ''' </summary>
    Private ReadOnly strArr(49) As String
    Private String3 As String
    Private String4 As String
    Private String5 As String
    Private String6 As String
    Private String7 As String
    Private String8 As String
    Private String9 As String
    Private String46 As String
    Private String47 As String
    Private String48 As String
    Private ii As Short
    Private s_ver_1 As String
    Private MaxInletSpan As Double
    Private MaxOutletSpan As Double
    Private SpecZone1Incr As Double
    Private SpecZone2Incr As Double
    Private SpecZone3Incr As Double
    Private Tape As String
    Private yTwist As Double
    Private TapeThk As Double
    Private sfpdts As Double
    Private sfpdss As Double
    Private flblkts As Double
    Private flblkss As Double
    Private UseBendArea As String
    Private VapBeltAreaIN As Double
    Private VapBeltAreaOut As Double
    Private TubesheetThk As Double
    Private CorrAllowTS As Double
    Private FinHgt As Double
    Private TubeCount As Double
    Private ShroudFins As String
    Private s_ver_2 As String
    Private AcousticDimension As Double
    Private BypassDrywall As String
    Private s_ver_3 As String
    Private ShellSideLaminarFlow As String
    Private s_ver_4 As String
    Private TubesideCorrelation As String
    Private KettleLiqLevel As Double
    Private TIN As Double
    Private units As Double
    Private WT As Double
    Private TOUT As Double
    Private LH As Double
    Private QTP As Double
    Private QV As Double
    Private QL As Double
    Private PCRIT As Double
    Private QT As Double
    Private QT_cld As Double
    Private TC1 As Double
    Private QC1 As Double
    Private YC1 As Double
    Private TC2 As Double
    Private QC2 As Double
    Private YC2 As Double
    Private TC3 As Double
    Private QC3 As Double
    Private YC3 As Double
    Private TC4 As Double
    Private QC4 As Double
    Private YC4 As Double
    Private TC5 As Double
    Private QC5 As Double
    Private YC5 As Double
    ''' <summary>
    ''' TT1 and TT2 bound the hot-side liquid interpolation, and TT4 and TT5 the vapor one; TC1 to
    ''' TT5 is the dew-point span.
    ''' </summary>
    Private KK1 As Double
    Private CC1 As Double
    Private TT1 As Double
    Private UU1 As Double
    Private RR1 As Double
    Private TT3 As Double
    Private KK2 As Double
    Private CC2 As Double
    Private TT2 As Double
    Private UU2 As Double
    Private RR2 As Double
    Private UU3 As Double
    Private MW4 As Double
    Private UU4 As Double
    Private TT4 As Double
    Private PP1 As Double
    Private CC4 As Double
    Private KK4 As Double
    Private ZZ4 As Double
    Private PD As Double
    Private KK5 As Double
    Private CC5 As Double
    Private TT5 As Double
    Private UU5 As Double
    Private MW5 As Double
    Private SLBP As Double
    ''' <summary>
    ''' Cold-side mirror of the hot-side fields above; the ColdSide formulas read the _cld end
    ''' points in the same roles.
    ''' </summary>
    Private TIN_cld As Double
    Private UNITS_cld As Double
    Private WT_cld As Double
    Private TOUT_cld As Double
    Private LH_cld As Double
    Private QTP_cld As Double
    Private QV_cld As Double
    Private QL_cld As Double
    Private PCRIT_cld As Double
    Private TC1_cld As Double
    Private QC1_cld As Double
    Private YC1_cld As Double
    Private TC2_cld As Double
    Private QC2_cld As Double
    Private YC2_cld As Double
    Private TC3_cld As Double
    Private QC3_cld As Double
    Private YC3_cld As Double
    Private TC4_cld As Double
    Private QC4_cld As Double
    Private YC4_cld As Double
    Private TC5_cld As Double
    Private QC5_cld As Double
    Private YC5_cld As Double
    Private KK1_cld As Double
    Private CC1_cld As Double
    Private TT1_cld As Double
    Private UU1_cld As Double
    Private RR1_cld As Double
    Private TT3_cld As Double
    Private KK2_cld As Double
    Private CC2_cld As Double
    Private TT2_cld As Double
    Private UU2_cld As Double
    Private RR2_cld As Double
    Private UU3_cld As Double
    Private MW4_cld As Double
    Private UU4_cld As Double
    Private TT4_cld As Double
    Private PP1_cld As Double
    Private CC4_cld As Double
    Private KK4_cld As Double
    Private ZZ4_cld As Double
    Private MW5_cld As Double
    Private UU5_cld As Double
    Private TT5_cld As Double
    Private CC5_cld As Double
    Private KK5_cld As Double
    Private PD_cld As Double
    Private SLBP_cld As Double
    Private dCorrCS As Double
    Private dTempDsgnHS As Double
    Private dTempDsgnCS As Double
    Private PressureOut_Hot As Double
    Private PressureOut_Cold As Double
    Private variable_place_holder As Short

#End Region

#Region "Public Method"

    Public Function GenerateEdrFile(ByRef StiFileName As String, ByRef EdrFileName As String, ByRef errorMsg As String) As Integer

        GenerateEdrFile = 0

        Dim lengthFileName As Short = Len(StiFileName)
        ' The last three characters are taken as the extension, so C:\jobs\a.sti gives
        ' C:\jobs\a.log; this runs before the Try, so an exception raised here reaches the caller
        ' instead of errorMsg.
        m_filename_log = Left(StiFileName, lengthFileName - 3) & "log"
        Try

            m_objLogger = New CFileLogger()
            m_objLogger.OpenLogFile(m_filename_log)

            ' When a file is missing, -1 is returned and errorMsg names the file.
            If AllFilesExist(StiFileName, errorMsg) Then
                Cursor.Current = Cursors.WaitCursor

                ' The reads run in this order and the first one returning -1 ends the run; Exit
                ' Function inside Try still passes through Finally, so the error is logged and the
                ' logger closed.
                If ReadStiFile(errorMsg) = -1 Then
                    GenerateEdrFile = -1
                    Exit Function
                End If
                If ReadHotFile(errorMsg) = -1 Then
                    GenerateEdrFile = -1
                    Exit Function
                End If
                If ReadCldFile(errorMsg) = -1 Then
                    GenerateEdrFile = -1
                    Exit Function
                End If

                ' Reached only when all three reads succeed; the result of the write becomes the
                ' return value, replacing the initial 0.
                GenerateEdrFile = SaveAsEdrFile(EdrFileName, errorMsg)

            Else
                GenerateEdrFile = -1
            End If
        Catch ex As Exception
            GenerateEdrFile = -1
            errorMsg = ex.Message
        Finally
            ' An empty errorMsg is the only success test here, so a failing step is logged as an
            ' error only if it put text into errorMsg.
            If errorMsg = "" Then
                LogMainInformation(StiFileName, EdrFileName)
            Else
                m_objLogger.AppendNewLine("Error:")
                m_objLogger.AppendNewLine(errorMsg)
            End If
            ' The wait cursor set above is always restored here, whether the run succeeded, failed
            ' or threw.
            Cursor.Current = Cursors.Default

            m_objLogger.CloseLogFile()
            m_objLogger = Nothing

        End Try

    End Function

    Public Function AllFilesExist(ByRef StiFileName As String, ByRef errorMsg As String) As Boolean
        Dim res As Boolean

        res = False
        errorMsg = ""

        m_filename_sti = StiFileName

        Dim lengthFileName As Short = m_filename_sti.Length
        ' Both companion paths reuse everything but the last three characters of the .sti path, so
        ' the .sti name must end in a three-character extension.
        m_filename_hot = m_filename_sti.Substring(0, lengthFileName - 3) & "hot"
        m_filename_cld = m_filename_sti.Substring(0, lengthFileName - 3) & "cld"

        Try
            ' Files are checked in the order .sti, .hot, .cld, and only the first missing one is
            ' named in errorMsg.
            If Not File.Exists(m_filename_sti) Then
                errorMsg = "  .sti  file dose not exist  "
                Return res
            End If
            If Not File.Exists(m_filename_hot) Then
                errorMsg = "  .hot  file dose not exist  "
                Return res
            End If
            If Not File.Exists(m_filename_cld) Then
                errorMsg = "  .cld  file dose not exist  "
                Return res
            End If

            res = True
            errorMsg = ""
        Catch ex As Exception
            ' An exception from the checks gives False with errorMsg still empty, so
            ' GenerateEdrFile then returns -1 but logs main information rather than an error.
            res = False
        End Try

        Return res

    End Function

#End Region

#Region "Calculate Density & Enthalpy"

    Private Function SaveAsEdrFile(ByRef EdrFileName As String, ByRef errorMsg As String) As Integer
        ' Only exactly 1 selects the SI writer.
        If m_unit = 1 Then
            SaveAsEdrFile = SaveAsEdrFile_SI(EdrFileName, errorMsg)
        Else
            SaveAsEdrFile = SaveAsEdrFile_English(EdrFileName, errorMsg)
        End If
    End Function

    ' If the temp falls between T1 and T2, the the prop (such as density, enthalpy, ect..) falls
    ' between value1 and value2 linearly. use the temp to calc the prop
    Private Function Formula_HotSide_Liquid(ByRef T As Double, ByRef value1 As Double, ByRef value2 As Double) As Double
        Dim v As Double

        ' Linear interpolation and extrapolation between TT1 and TT2: with TT1 = 100, TT2 = 200, T
        ' = 150, value1 = 10 and value2 = 30, v = 0.5 x 20 + 10 = 20; T outside the span is not
        ' clamped, and equal end points divide by zero, giving Infinity or NaN.
        v = ((T - TT1) / (TT2 - TT1)) * (value2 - value1) + value1
        Formula_HotSide_Liquid = v
    End Function
    Private Function Formula_HotSide_Vapor(ByRef T As Double, ByRef value1 As Double, ByRef value2 As Double) As Double
        Dim v As Double

        ' Same interpolation over the TT4 to TT5 span.
        v = ((T - TT4) / (TT5 - TT4)) * (value2 - value1) + value1
        Formula_HotSide_Vapor = v
    End Function
    Private Function Formula_HotSide_DewPoint(ByRef T As Double, ByRef value1 As Double, ByRef value2 As Double) As Double
        Dim v As Double

        ' Starts the span at TC1 rather than TT4, so T = TC1 gives value1 and T = TT5 gives
        ' value2.
        v = ((T - TC1) / (TT5 - TC1)) * (value2 - value1) + value1
        Formula_HotSide_DewPoint = v

    End Function

    ' If the temp falls between T1 and T2, the the prop (such as density, enthalpy, ect..) falls
    ' between value1 and value2 linearly. use the temp to calc the prop
    Private Function Formula_ColdSide_Liquid(ByRef T As Double, ByRef value1 As Double, ByRef value2 As Double) As Double
        Dim v As Double

        ' Cold-side twin of the hot-side liquid formula, using the _cld end points.
        v = ((T - TT1_cld) / (TT2_cld - TT1_cld)) * (value2 - value1) + value1
        Formula_ColdSide_Liquid = v
    End Function
    Private Function Formula_ColdSide_Vapor(ByRef T As Double, ByRef value1 As Double, ByRef value2 As Double) As Double
        Dim v As Double

        ' Cold-side twin of the vapor formula, over TT4_cld to TT5_cld.
        v = ((T - TT4_cld) / (TT5_cld - TT4_cld)) * (value2 - value1) + value1
        Formula_ColdSide_Vapor = v
    End Function
    Private Function Formula_ColdSide_DewPoint(ByRef T As Double, ByRef value1 As Double, ByRef value2 As Double) As Double
        Dim v As Double

        ' Cold-side dew-point span, from TC1_cld to TT5_cld.
        v = ((T - TC1_cld) / (TT5_cld - TC1_cld)) * (value2 - value1) + value1
        Formula_ColdSide_DewPoint = v

    End Function

    ' rho = P x MW  / (Z x R x T)
    ' P is pressure in Pa, MW is molecular weight in kg/kg.mol. R is universal gas constant in SI * units J/(kg.mol k). T is temp in Kelvin
    ' here we use R = 8.314 J/(Kg-mol K), and Z = 1 when no positive compressibility is given
    Private Function Density_SI(ByRef Temperature As Double, ByRef MoleWeight As Double, ByRef Pressure As Double, ByRef ZComp As Double) As Double
        Dim den, T, P, Z As Double
        Dim R As Double = 8.314

        T = Temperature + g_Unit_C_2_K_Add
        P = g_Unit_kpa_2_Pa_Coef * Pressure
        Z = ZComp
        ' A zero or negative Z falls back to 1, which treats the gas as ideal.
        If Z <= 0 Then Z = 1

        ' R = 8.314 is per mol, while MoleWeight is per kg.mol, so dividing by 1000 gives kg/m3;
        ' for example P = 101325 Pa, MW = 28.97, T = 288.15 K and Z = 1 give 2935385 / 2395.68 /
        ' 1000, about 1.225.
        den = (1 / 1000) * (P * MoleWeight) / (Z * R * T)
        Return den

    End Function
    Private Function Density_English(ByRef Temperature As Double, ByRef MoleWeight As Double, ByRef Pressure As Double, ByRef ZComp As Double) As Double
        Dim den, T, P, Z As Double
        Dim R As Double = 8.314

        ' Fahrenheit to Kelvin as (F - 32) x 5/9 + 273.15 folded into one step; 59 F gives about
        ' 288.15 K.
        T = 0.5555556 * Temperature + 255.3722
        ' Converts psi to Pa, so 14.7 psi becomes about 101354 Pa; the result below is therefore
        ' still in kg/m3, as in Density_SI.
        P = 6894.8 * Pressure
        Z = ZComp
        If Z <= 0 Then Z = 1

        den = (1 / 1000) * (P * MoleWeight) / (Z * R * T)
        Return den

    End Function
    Private Function Enthalpy(ByRef Duty As Double, ByRef FlowRate As Double) As Double

        ' Duty per unit flow; a zero FlowRate yields Infinity or NaN from Double division rather
        ' than an error.
        Return Duty / FlowRate

    End Function

    ''' <summary>
    ''' Returns True when the scan completes; nTempIndex is taken as the 1-based index of the last
    ''' hot-side point, and fewer than 2 points leave the loop unrun with nTotalLeft equal to
    ''' nTempIndex.
    ''' </summary>
    Public Function Delete_Repeated_Data_HotSide(ByRef ObjApp As Object, ByRef nTempIndex As Short, ByRef nTotalLeft As Short) As Boolean
        Dim nIndex As Short
        Dim strName As String
        Dim nCount As Short = nTempIndex

        Delete_Repeated_Data_HotSide = False
        ' Any runtime error jumps to L0, so the function returns False and nTotalLeft gets
        ' whatever count was reached.
        On Error GoTo L0
        For nIndex = 2 To nCount
            ' The For bound is evaluated once on entry, but nCount shrinks as duplicates are
            ' removed, so this check stops the loop at the current count.
            If (nIndex > nCount) Then
                Exit For
            End If
            strName = "TempHS"
            ' Comparison is exact, so only identical values count as repeats; a point is removed
            ' only when both its temperature and its vapor fraction equal those of the point
            ' before it.
            If (ObjApp.Arrays(strName).szValuesPureSI(nIndex) = ObjApp.Arrays(strName).szValuesPureSI(nIndex - 1)) Then
                strName = "VapFrcHS"
                If (ObjApp.Arrays(strName).szValuesPureSI(nIndex) = ObjApp.Arrays(strName).szValuesPureSI(nIndex - 1)) Then
                    ' The third argument is the number of points after nIndex; for temperatures
                    ' 10, 20, 20, 30 with vapor fractions 0, 0.5, 0.5, 1 and nCount = 4, index 3
                    ' matches and 1 is passed.
                    MoveOnePosition_HotSide(ObjApp, nIndex, nCount - nIndex)
                    ' Stepping back makes the Next revisit the same index, which now holds the
                    ' next point, so runs of three or more identical points are also removed.
                    nIndex = nIndex - 1
                    nCount = nCount - 1
                End If
            End If
        Next nIndex
        ' Falls through into L0, so nTotalLeft is set on success as well as on error.
        Delete_Repeated_Data_HotSide = True

L0:
        ' nCount is a local copy, so the caller's count still marks the old end for
        ' ClearRedundantData_HotSide.
        nTotalLeft = nCount

    End Function

#End Region

End Class
