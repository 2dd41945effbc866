' Converts an XML shell-and-tube exchanger data sheet into a case file written through the
' ATVDataServer object model, and logs the run to a file whose name comes from the input path.
' GenerateEdrFile drives the run. ReadHtriFile loads the XML, sets m_unit from the root's unitSet
' attribute and fills the class fields through readProcessDetails, readThermodynamicProps and
' readGeometryDetails. SaveAsEdrFile then picks the SI or English path, and saveCaseDetails writes
' those fields into a new application object, which is then saved. The fields are the only link
' between reading and writing, so the read must finish before any save. Most unit-bearing values
' pass through ToSI, and zero numbers and empty texts are mostly treated as not given and skipped
' on save.
Imports System.Windows.Forms

Public Class CHtriFileConvertor

    ''' <summary>
    ''' Path of the input XML file. GenerateEdrFile sets it before ReadHtriFile loads it, and read
    ''' error messages quote it.
    ''' </summary>
    Dim m_filename_htri As String
    ''' <summary>
    ''' The prefixes declared with xmlns: on the loaded document's root, for every XPath selection.
    ''' </summary>
    Dim m_nsManager As Xml.XmlNamespaceManager
    ''' <summary>
    ''' 1 when the root's unitSet attribute is exactly "SI" and 2 for any other value. It stays 0
    ''' until ReadHtriFile runs. SaveAsEdrFile and ToSI both branch on it, so a save on an unread
    ''' instance would take the English path.
    ''' </summary>
    Dim m_unit As Short
    ''' <summary>
    ''' The logger is held as Object, so its OpenLogFile, AppendNewLine and CloseLogFile calls bind
    ''' late at run time. It exists only from the start of GenerateEdrFile to its Finally block,
    ''' which sets it back to Nothing. LogMainInformation uses it inside that window.
    ''' </summary>
    Dim m_objLogger As Object
    ''' <summary>
    ''' The English path's converter, read by ToSI.
    ''' </summary>
    Dim m_objConvert As CUnitConvertor


    ''' <summary>
    ''' Cold-stream conditions. readProcessDetails fills them from materialStream positions 1 and 2,
    ''' and saveProcessDetails writes them under CS ids. A zero or empty value counts as not given
    ''' and is skipped on save.
    ''' </summary>
    Dim coldStreamName As String
    Dim coldStreamFlowRate As Double
    Dim coldStreamInPress As Double
    Dim coldStreamInTemp As Double
    Dim coldStreamOutPress As Double
    Dim coldStreamOutTemp As Double
    Dim coldStreamInPhaseFrac As Double
    Dim coldStreamOutPhaseFrac As Double

    ''' <summary>
    ''' Hot-stream counterparts, read from positions 3 and 4 and written under HS ids. The same rule
    ''' applies: zero means absent.
    ''' </summary>
    Dim hotStreamName As String
    Dim hotStreamFlowRate As Double
    Dim hotStreamInPress As Double
    Dim hotStreamInTemp As Double
    Dim hotStreamOutPress As Double
    Dim hotStreamOutTemp As Double
    Dim hotStreamInPhaseFrac As Double
    Dim hotStreamOutPhaseFrac As Double


    ''' <summary>
    ''' Property tables indexed (curve, row, stream). The curve index is 0-11, taken from two digits
    ''' of a row label. The row index is 0-29, taken from the number after "Row". The stream index
    ''' is 0 for the cold table and 1 for the hot. readThermodynamicProps fills them, and
    ''' saveThermodynamicProps reads only curves 0-4 and rows 0-23. ReadOnly fixes the arrays but
    ''' not their elements, and the read does not clear the elements.
    ''' </summary>
    Dim ReadOnly Pressure(11, 29, 1) As Double
    Dim ReadOnly Temperature(11, 29, 1) As Double
    Dim ReadOnly EnthalpyAtPT(11, 29, 1) As Double
    Dim ReadOnly VaporWtFrac(11, 29, 1) As Double
    Dim ReadOnly LiquidThermalConductivityAtPT(11, 29, 1) As Double
    Dim ReadOnly LiquidDensityAtPT(11, 29, 1) As Double
    Dim ReadOnly LiquidCpAtPT(11, 29, 1) As Double
    Dim ReadOnly LiquidViscosityAtPT(11, 29, 1) As Double
    Dim ReadOnly LiquidCriticalPAtPT(11, 29, 1) As Double
    Dim ReadOnly LiquidCriticalTAtPT(11, 29, 1) As Double
    Dim ReadOnly LiquidEnthalpyAtPT(11, 29, 1) As Double
    Dim ReadOnly LiquidLatentHeatAtPT(11, 29, 1) As Double
    Dim ReadOnly LiquidSurfaceTensionAtPT(11, 29, 1) As Double
    Dim ReadOnly VaporThermalConductivityAtPT(11, 29, 1) As Double
    Dim ReadOnly VaporDensityAtPT(11, 29, 1) As Double
    Dim ReadOnly VaporCpAtPT(11, 29, 1) As Double
    Dim ReadOnly VaporViscosityAtPT(11, 29, 1) As Double
    Dim ReadOnly VaporEnthalpyAtPT(11, 29, 1) As Double

    ''' <summary>
    ''' Design values read by ReadHtriFile. In saveCaseDetails, hotSideType decides whether the
    ''' shell-side or the tube-side allowances and fouling factors go to the hot-side ids.
    ''' </summary>
    Dim mtrlUtilServType As String
    Dim hotSideType As String
    Dim effectiveMTD As Double
    Dim mtdCorrection As Double
    Dim shellFoulingFactor As Double, tubeFoulingFactor As Double
    Dim shellSide_AllowPressDrop As Double, shellSide_designP As Double
    Dim shellSide_fluidVol As Double, shellSide_maxWallT As Double, shellSide_minWallT As Double
    Dim tubeSide_AllowPressDrop As Double, tubeSide_designP As Double
    Dim tubeSide_fluidVol As Double, tubeSide_maxWallT As Double, tubeSide_minWallT As Double

    Dim totalNumTubes As Short
    Dim totalStraightLength As Double
    Dim tubeExtChar As String
    Dim tubeOutDia As Double, tubeThickness As Double, tubePitchRatio As Double
    Dim tubePattern As String
    Dim frontEndType As String
    Dim rearEndType As String
    Dim shellType As String
    Dim exchangerPos As String
    Dim flowDir As String
    Dim shellInDia As Double
    Dim tubeSheetType As String
    Dim tubeSheetThickness As Double
    Dim baffleType As String
    Dim baffleCutHeightDiameterPercent As Double
    Dim baffleThickness As Double, baffleSpacing As Double, inletBaffleSpacing As Double
    Dim shellBaffleClearance As Double, tubeBaffleClearance As Double
    Dim numberTubePassPerShell As Short
    Dim tubePassLayout As String
    Dim numberSealStripPair As Short
    Dim numberTubeRemovalTieRod As Short
    Dim shellInletNozzleInDia As Double, shellOutletNozzleInDia As Double, shellDrainNozzleInDia As Double
    Dim tubeInletNozzleInDia As Double, tubeOutletNozzleInDia As Double, tubeDrainNozzleInDia As Double
    Dim shellInletNozzleNumber As Short, shellOutletNozzleNumber As Short, shellDrainNozzleNumber As Short
    Dim tubeInletNozzleNumber As Short, tubeOutletNozzleNumber As Short, tubeDrainNozzleNumber As Short
    ''' <summary>
    ''' Impingement data for nozzle positions 1-3, stored at indices 0-2. Every read resets the
    ''' flag. The type, diameter and thickness keep their earlier values when their nodes are
    ''' absent.
    ''' </summary>
    Dim ReadOnly impingementProtection(3) As Boolean
    Dim ReadOnly impingementProtectionType(3) As String
    Dim ReadOnly impingementProtectionOutDia(3) As Double
    Dim ReadOnly impingementProtectionThickness(3) As Double

    Dim unit_type As Short
    Dim j0 As String
    Dim job As String
    Dim item As String
    Dim casec As String
    Dim hotname As String
    Dim cldname As String
    Dim des As String
    Dim eng As String
    Dim HOTFF As Double
    Dim CLDFF As Double
    Dim tema As String
    Dim thk As Double
    Dim tubel As Double
    Dim minsp As Double
    Dim minss As Double
    Dim mintp As Double
    Dim tod As Double
    Dim pitch As Double
    Dim ca As Double
    Dim clddp As Double
    Dim tla As Double
    Dim hotdp As Double
    Dim vibcalc As Double
    Dim hotfl As String
    Dim ttyp As String
    Dim horver As String
    ''' <summary>
    ''' LogMainInformation compares this with "G" and "T" to add a baffle line to the log.
    ''' </summary>
    Dim baftyp As String
    Dim bcvh As String
    Dim maxsp As Double
    Dim maxbp As Double
    Dim bc As Double
    Dim maxdia As Double
    Dim maxss As Double
    Dim maxu As Double
    Dim fixtp As String
    Dim fixbp As String
    Dim sid As Double
    Dim mxcts As Double
    Dim obp As Double
    Dim sodia As Double
    Dim codia As Double
    Dim cbp As Double
    Dim nts As Double
    Dim cidia As Double
    Dim sidia As Double
    Dim ibp As Double
    Dim mxits As Double
    Dim mxots As Double
    Dim dsotl As Double
    Dim vapblts As String
    Dim imppl As String
    Dim inf As Double
    Dim onf As Double
    Dim clanes As String
    Dim SAME As String
    Dim symm As String
    Dim inbub As String
    Dim onbub As String
    Dim tubden As Double
    Dim kdia As Double
    Dim nin As Double
    Dim minrad As Double
    Dim non As Double
    Dim tubek As Double
    Dim tubmod As Double
    Dim abstr As Double
    Dim tsstr As Double
    Dim tubstr As Double
    Dim spstr As Double
    Dim obstr As Double
    Dim gsksc As String
    Dim gskty As Double
    Dim gsktm As Double
    Dim bsclr As Double
    Dim tprib As Double
    Dim gsktb As Double
    Dim TFHC As Double
    Dim bafthk As Double
    Dim tbclr As Double
    Dim tucnt As String
    Dim ssmult As Double
    Dim tsmult As Double
    Dim incnc As String
    Dim himax As Double
    Dim HI As Double
    Dim ho As Double
    Dim homax As Double
    Dim FF As Double
    Dim beta As Double
    Dim hnb As Double
    Dim hci As Double
    Dim hco As Double
    Dim qamax As Double
    Dim lgdecr As Double
    Dim dti As Double
    Dim kvert As Double
    Dim SURF As Double
    Dim deq As Double
    Dim finthk As Double
    Dim khorz As Double
    Dim poolcon As Object
    Dim incnb As String
    Dim curvb As Double
    Dim curva As Double
    Dim crvfl As Double
    Dim VTR1 As String
    Dim vtr As String
    Dim pvc As Double
    Dim LL As Double
    Dim leq As Double
    Dim cocf As String
    Dim hotev As String
    Dim cldev As String
    Dim tubmat As String
    Dim chmat As String
    Dim shmat As String
    Dim tsmat As String
    Dim wgt As String
    Dim cur As String
    Dim xpn As String
    Dim lgn As String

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

    Private Dim strArr(49) As String

    Private Dim String3 As String
    Private Dim String4 As String
    Private Dim String5 As String
    Private Dim String6 As String
    Private Dim String7 As String
    Private Dim String8 As String
    Private Dim String9 As String
    Private Dim String46 As String
    Private Dim String47 As String
    Private Dim String48 As String
    Private Dim ii As Short
    ''' <summary>
    ''' LogMainInformation compares s_ver_1 to s_ver_4, starting with s_ver_4, to choose the source
    ''' line in the log header.
    ''' </summary>
    Private Dim s_ver_1 As String

    Dim MaxInletSpan As Double
    Dim MaxOutletSpan As Double
    Dim SpecZone1Incr As Double
    Dim SpecZone2Incr As Double
    Dim SpecZone3Incr As Double
    Dim Tape As String
    Dim yTwist As Double
    Dim TapeThk As Double
    Dim sfpdts As Double
    Dim sfpdss As Double
    Dim flblkts As Double
    Dim flblkss As Double
    Dim UseBendArea As Double
    Dim VapBeltAreaIN As Double
    Dim VapBeltAreaOut As Double
    Dim TubesheetThk As Double
    Dim CorrAllowTS As Double
    Dim FinHgt As Double
    Dim TubeCount As Double
    Dim ShroudFins As Double
    Dim s_ver_2 As String
    Dim AcousticDimension As Double
    Dim BypassDrywall As String
    Dim s_ver_3 As String
    Dim ShellSideLaminarFlow As String
    Dim s_ver_4 As String
    Dim TubesideCorrelation As Double
    Dim KettleLiqLevel As Double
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
    Dim QT_cld As Double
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
    Dim TIN_cld As Double
    Dim UNITS_cld As Double
    Dim WT_cld As Double
    Dim TOUT_cld As Double
    Dim LH_cld As Double
    Dim QTP_cld As Double
    Dim QV_cld As Double
    Dim QL_cld As Double
    Dim PCRIT_cld As Double
    Dim TC1_cld As Double
    Dim QC1_cld As Double
    Dim YC1_cld As Double
    Dim TC2_cld As Double
    Dim QC2_cld As Double
    Dim YC2_cld As Double
    Dim TC3_cld As Double
    Dim QC3_cld As Double
    Dim YC3_cld As Double
    Dim TC4_cld As Double
    Dim QC4_cld As Double
    Dim YC4_cld As Double
    Dim TC5_cld As Double
    Dim QC5_cld As Double
    Dim YC5_cld As Double
    Dim KK1_cld As Double
    Dim CC1_cld As Double
    Dim TT1_cld As Double
    Dim UU1_cld As Double
    Dim RR1_cld As Double
    Dim TT3_cld As Double
    Dim KK2_cld As Double
    Dim CC2_cld As Double
    Dim TT2_cld As Double
    Dim UU2_cld As Double
    Dim RR2_cld As Double
    Dim UU3_cld As Double
    Dim MW4_cld As Double
    Dim UU4_cld As Double
    Dim TT4_cld As Double
    Dim PP1_cld As Double
    Dim CC4_cld As Double
    Dim KK4_cld As Double
    Dim ZZ4_cld As Double
    Dim MW5_cld As Double
    Dim UU5_cld As Double
    Dim TT5_cld As Double
    Dim CC5_cld As Double
    Dim KK5_cld As Double
    Dim PD_cld As Double
    Dim SLBP_cld As Double
    Dim dCorrCS As Double
    Dim dTempDsgnHS As Double
    Dim dTempDsgnCS As Double
    Dim PressureOut_Hot As Double
    Dim PressureOut_Cold As Double
    Dim variable_place_holder As Short

    ''' <summary>
    ''' Returns 0 on success and -1 on failure, with any text in errorMsg. A missing input file
    ''' returns -1 and says so in errorMsg.
    ''' </summary>
    Public Function GenerateEdrFile(ByRef HtriFileName As String, ByRef EdrFileName As String, ByRef errorMsg As String) As Integer
        ' Stays 0 unless a step below reports or throws a failure.
        Dim returnValue As Integer = 0
        ' Assigning Length to a Short throws for a path over 32767 characters. This line and the
        ' next sit outside the Try, so their errors reach the caller and no log is written.
        Dim tempLen As Short = HtriFileName.Length
        ' The log path replaces the last three characters of the input path with "log". "case.xml"
        ' becomes "case.log", while "case.htri" (9 characters, keeping 6) becomes "case.hlog". A
        ' path shorter than three characters throws here.
        Dim HtriLogFileName As String = HtriFileName.Substring(0, tempLen - 3) + "log"
        Try
            ' Each call gets a fresh logger. The Finally block closes it and drops the reference.
            m_objLogger = New CFileLogger()
            m_objLogger.OpenLogFile(HtriLogFileName)
            ' ReadHtriFile takes the path from this field rather than from a parameter, so the
            ' field must be set first.
            m_filename_htri = HtriFileName
            If System.IO.File.Exists(HtriFileName) Then
                ' Finally resets the wait cursor to the default on every path.
                Cursor.Current = Cursors.WaitCursor
                ' A read failure skips the save entirely. errorMsg already holds the read's
                ' message, and that message decides what Finally logs.
                If ReadHtriFile(errorMsg) = -1 Then
                    returnValue = -1
                    Return returnValue
                End If
                ' The save path's result, 0 or -1, becomes the result here, with its message in
                ' errorMsg.
                returnValue = SaveAsEdrFile(EdrFileName, errorMsg)
            Else
                ' Finally also writes this message to the log under "Error:".
                errorMsg = "  .htri  file dose not exist  "
                returnValue = -1
            End If
        Catch ex As Exception
            ' This catches what the read and save methods do not catch themselves. Its message
            ' replaces any earlier text.
            returnValue = -1
            errorMsg = ex.Message
        Finally
            ' This runs on every path, including the early Return, so the log is always written
            ' and closed and the wait cursor is always cleared.
            If errorMsg = "" Then
                ' Success is judged by errorMsg alone. An empty string or Nothing logs the
                ' summary, and anything else logs the error. The Boolean that LogMainInformation
                ' returns is not checked.
                LogMainInformation(HtriFileName, EdrFileName)
            Else
                m_objLogger.AppendNewLine("Error:")
                m_objLogger.AppendNewLine(errorMsg)
            End If
            Cursor.Current = Cursors.Default
            ' Closing the logger and dropping it leaves the instance ready for another call, which
            ' opens a new log.
            m_objLogger.CloseLogFile()
            m_objLogger = Nothing
        End Try
        Return returnValue
    End Function


    ''' <summary>
    ''' Writes the names and conditions read by readProcessDetails to the cold (CS) and hot (HS)
    ''' scalar ids. Each item is written only when it is nonzero or non-empty. A real zero, such as
    ''' a 0 °F inlet or a vapor fraction of 0, therefore leaves the target's default in place. Every
    ''' write also marks the item's Source as user input.
    ''' </summary>
    Private Sub saveProcessDetails(ByRef ObjApp As ATVDataServer.ATVApp)
        Dim aspenId As String
        If coldStreamName <> "" Then

            aspenId = "FluidNamCS"
            ' Names and vapor fractions go through Value("") with no unit conversion. Flow,
            ' pressure and temperature go through ToSI into ValuePureSI.
            ObjApp.Scalars.Item(aspenId).Value("") = coldStreamName
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

        End If
        If coldStreamFlowRate <> 0 Then
            aspenId = "FlRaCS"
            ' On the English path the flow converts from lb/hr to kg/s. On the SI path it is
            ' stored as read.
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(coldStreamFlowRate, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_hr_2_kg_s)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If coldStreamInPress <> 0 Then
            aspenId = "PresOperInCS"
            ' On the English path pressures convert from psi (lb/in2) to Pa.
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(coldStreamInPress, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If coldStreamOutPress <> 0 Then
            aspenId = "PresOperOutCS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(coldStreamOutPress, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If coldStreamInTemp <> 0 Then
            aspenId = "TempInCS"
            ' On the English path temperatures convert from °F to K.
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(coldStreamInTemp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If coldStreamOutTemp <> 0 Then
            aspenId = "TempOutCS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(coldStreamOutTemp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If

        If coldStreamInPhaseFrac <> 0 Then
            aspenId = "VapFrcInCS"
            ' The fraction is dimensionless, so it bypasses ToSI on both paths.
            ObjApp.Scalars.Item(aspenId).Value("") = coldStreamInPhaseFrac
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If coldStreamOutPhaseFrac <> 0 Then
            aspenId = "VapFrcOutCS"
            ObjApp.Scalars.Item(aspenId).Value("") = coldStreamOutPhaseFrac
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If

        ' The hot-side block mirrors the cold one, using HS ids.
        If hotStreamName <> "" Then
            aspenId = "FluidNamHS"
            ObjApp.Scalars.Item(aspenId).Value("") = hotStreamName
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If hotStreamFlowRate <> 0 Then
            aspenId = "FlRaHS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(hotStreamFlowRate, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_hr_2_kg_s)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If hotStreamInPress <> 0 Then
            aspenId = "PresOperInHS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(hotStreamInPress, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If hotStreamOutPress <> 0 Then
            aspenId = "PresOperOutHS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(hotStreamOutPress, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If hotStreamInTemp <> 0 Then
            aspenId = "TempInHS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(hotStreamInTemp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If hotStreamOutTemp <> 0 Then
            aspenId = "TempOutHS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(hotStreamOutTemp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If

        If hotStreamInPhaseFrac <> 0 Then
            aspenId = "VapFrcInHS"
            ObjApp.Scalars.Item(aspenId).Value("") = hotStreamInPhaseFrac
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If hotStreamOutPhaseFrac <> 0 Then
            aspenId = "VapFrcOutHS"
            ObjApp.Scalars.Item(aspenId).Value("") = hotStreamOutPhaseFrac
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
    End Sub

    ''' <summary>
    ''' Writes the case on the SI path. It differs from SaveAsEdrFile_English only in two ways: it
    ''' clears errorMsg up front, and it creates no m_objConvert, which ToSI never touches when
    ''' m_unit is 1. It returns 0, or -1 with a message naming the id being assigned.
    ''' </summary>
    Private Function SaveAsEdrFile_SI(ByRef EdrFileName As String, ByRef errorMsg As String) As Integer
        'Objects
        Dim ObjApp As ATVDataServer.ATVApp
        'Variables
        Dim aspenId As String
        Dim returnValue As Integer = 0

        errorMsg = ""
        Try
            Dim service1 As New ATVDataServer.ATVService
            service1.StartUpMode = 2

            ' The version goes into ATVService_Version_Number, and LogMainInformation later writes
            ' it into the log's "To:" line.
            ATVService_Version_Number = service1.VersionPub()
            ' A new, empty application object. Every value set below goes into it.
            ObjApp = service1.LoadNewApp(g_ProgramName_Tasc, 1, 1)


            ' aspenId is passed ByRef so that after an exception it still holds the last id
            ' saveCaseDetails set. The helpers that saveCaseDetails calls keep their own local
            ' ids, so a failure inside them reports that last id. If the failure comes before this
            ' line, aspenId is Nothing and the message ends after "to ".
            saveCaseDetails(ObjApp, aspenId)

            ' This is reached only after every assignment has succeeded, so no file is saved from
            ' this call after a failed write.
            service1.SaveApp(EdrFileName, 0)

        Catch ex As Exception
            returnValue = -1
            ' The exception's own message is dropped. Only the id reaches the caller and the log.
            errorMsg = "Error occurs when assigning value to " & aspenId
        Finally

            ' Only the application reference is released here. service1 goes out of scope with the
            ' Try block.
            ObjApp = Nothing

        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Writes every item of the case. On the SI path the values go in as read; on the English
    ''' path ToSI converts each one first.
    ''' </summary>
    Private Sub saveCaseDetails(ByRef ObjApp As ATVDataServer.ATVApp, ByRef aspenId As String)
        ' Written first and unconditionally, with a fixed value.
        aspenId = "TascProgMode"
        ObjApp.Scalars.Item(aspenId).ValuePureSI = 2
        ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput


        ' Stream names and conditions come first. Each one is skipped when it is zero or empty.
        saveProcessDetails(ObjApp)

        ' One of the two branches below always replaces this first write, choosing by hotSideType.
        ' Unlike the process and geometry items, the allowances and fouling factors are written
        ' even when zero.
        aspenId = "PrDrAlloHS"
        ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(shellSide_AllowPressDrop, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
        ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

        ' Only the exact text "shell" sends the shell-side values to HS. Any other value,
        ' including an empty one, treats the tubes as the hot side. Example: with hotSideType
        ' "tube", a shell drop of 10 and a tube drop of 5 give PrDrAlloHS from 5 and PrDrAlloCS
        ' from 10.
        If hotSideType = "shell" Then
            aspenId = "PrDrAlloHS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(shellSide_AllowPressDrop, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            aspenId = "PrDrAlloCS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(tubeSide_AllowPressDrop, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            aspenId = "FoulResHS"
            ' On the English path fouling resistance converts from hr·ft²·°F/Btu to m²·K/W.
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(shellFoulingFactor, ENUM_UNIT_CONVERT_TYPE.enum_Unit_hrft2F_Btu_2_m2K_W)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            aspenId = "FoulResCS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(tubeFoulingFactor, ENUM_UNIT_CONVERT_TYPE.enum_Unit_hrft2F_Btu_2_m2K_W)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        Else
            aspenId = "PrDrAlloCS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(shellSide_AllowPressDrop, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            aspenId = "PrDrAlloHS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(tubeSide_AllowPressDrop, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            aspenId = "FoulResCS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(shellFoulingFactor, ENUM_UNIT_CONVERT_TYPE.enum_Unit_hrft2F_Btu_2_m2K_W)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            aspenId = "FoulResHS"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(tubeFoulingFactor, ENUM_UNIT_CONVERT_TYPE.enum_Unit_hrft2F_Btu_2_m2K_W)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If

        ' Cold table first (index 0, CS ids), then hot table (index 1, HS ids).
        saveThermodynamicProps(ObjApp, 0)
        saveThermodynamicProps(ObjApp, 1)


        ' Geometry comes last. An exception there leaves every earlier item already set but the
        ' file unsaved.
        saveGeometryDetails(ObjApp)
    End Sub

    ''' <summary>
    ''' Returns the value as read on the SI path, else converted to SI with the English path's
    ''' CUnitConvertor.
    ''' </summary>
    Private Function ToSI(ByVal value As Double, ByVal convertType As ENUM_UNIT_CONVERT_TYPE) As Double
        ' On the SI path the value is returned as read, and m_objConvert, which may be Nothing
        ' there, is never touched.
        If m_unit = 1 Then Return value
        ' On the English path this needs m_objConvert, which SaveAsEdrFile_English creates just
        ' before saveCaseDetails. Calling ToSI earlier with m_unit other than 1 fails on a Nothing
        ' reference.
        Return m_objConvert.UnitConvert(value, convertType)
    End Function

    ''' <summary>
    ''' Runs the same steps as SaveAsEdrFile_SI, plus a CUnitConvertor for ToSI.
    ''' </summary>
    Private Function SaveAsEdrFile_English(ByRef EdrFileName As String, ByRef errorMsg As String) As Integer
        'Objects
        Dim ObjApp As ATVDataServer.ATVApp
        'Variables
        Dim aspenId As String
        Dim returnValue As Integer = 0
        Try
            Dim service1 As New ATVDataServer.ATVService
            service1.StartUpMode = 2

            ATVService_Version_Number = service1.VersionPub()
            ObjApp = service1.LoadNewApp(g_ProgramName_Tasc, 1, 1)

            ' This must come before saveCaseDetails, because ToSI uses it for every converted
            ' value on this path. It stays in m_objConvert after the call.
            m_objConvert = New CUnitConvertor

            saveCaseDetails(ObjApp, aspenId)

            service1.SaveApp(EdrFileName, 0)
            ' errorMsg is cleared only after a successful save. On failure the Catch overwrites
            ' it, so the caller sees the same outcomes as on the SI path.
            errorMsg = ""
        Catch ex As Exception
            returnValue = -1
            errorMsg = "Error occurs when assigning value to " & aspenId
        Finally

            ObjApp = Nothing

        End Try
        Return returnValue
    End Function

    Private Function SaveAsEdrFile(ByRef EdrFileName As String, ByRef errorMsg As String) As Integer
        'check unit
        If m_unit = 1 Then
            Return SaveAsEdrFile_SI(EdrFileName, errorMsg)
        Else
            Return SaveAsEdrFile_English(EdrFileName, errorMsg)
        End If
    End Function

    '***************************************************************************
    '* Routine name :   Formula_HotSide_Liquid                                 *
    '* Purpose      :   Calculate hotside liquid properties                    *
    '***************************************************************************
    Private Function Formula_HotSide_Liquid(ByRef T As Double, ByRef var1 As Double, ByRef var2 As Double) As Double
        Dim ReturnValue As Double
        ' Straight-line interpolation between (TT1, var1) and (TT2, var2). Example: TT1 = 100, TT2
        ' = 200, var1 = 10, var2 = 30 and T = 150 give 0.5 × 20 + 10 = 20. A T outside the range
        ' extrapolates. Equal TT1 and TT2 divide by zero, which in Double arithmetic gives an
        ' infinity or NaN rather than an exception.
        ReturnValue = ((T - TT1) / (TT2 - TT1)) * (var2 - var1) + var1
        Return ReturnValue
    End Function

    '***************************************************************************
    '* Routine name :   Formula_HotSide_Vapor                                  *
    '* Purpose      :   Calculate hotside vapor properties.                    *
    '***************************************************************************
    Private Function Formula_HotSide_Vapor(ByRef T As Double, ByRef var1 As Double, ByRef var2 As Double) As Double
        Dim ReturnValue As Double
        ' The same interpolation as Formula_HotSide_Liquid, anchored at TT4 and TT5 instead.
        ReturnValue = ((T - TT4) / (TT5 - TT4)) * (var2 - var1) + var1
        Return ReturnValue
    End Function
    '***************************************************************************
    '* Routine name :   Formula_HotSide_DewPoint                               *
    '* Purpose      :   To calculate Dewpoint                                  *
    '***************************************************************************
    Private Function Formula_HotSide_DewPoint(ByRef T As Double, ByRef var1 As Double, ByRef var2 As Double) As Double
        Dim ReturnValue As Double
        ' The span starts at TC1 but ends at the same TT5 as the vapor formula.
        ReturnValue = ((T - TC1) / (TT5 - TC1)) * (var2 - var1) + var1
        Return ReturnValue
    End Function
    '***************************************************************************
    '* Routine name :   Formula_ColdSide_Liquid                                *
    '* Purpose      :   Calculate coldside liquid properties                   *
    '***************************************************************************
    Private Function Formula_ColdSide_Liquid(ByRef T As Double, ByRef var1 As Double, ByRef var2 As Double) As Double
        Dim ReturnValue As Double
        ' Cold-side copy of Formula_HotSide_Liquid, using TT1_cld and TT2_cld.
        ReturnValue = ((T - TT1_cld) / (TT2_cld - TT1_cld)) * (var2 - var1) + var1
        Return ReturnValue
    End Function

    '***************************************************************************
    '* Routine name :   Formula_ColdSide_Vapor                                 *
    '* Purpose      :   Calculate coldside vapor properties.                   *
    '***************************************************************************
    Private Function Formula_ColdSide_Vapor(ByRef T As Double, ByRef var1 As Double, ByRef var2 As Double) As Double
        Dim ReturnValue As Double
        ' Cold-side copy of Formula_HotSide_Vapor, anchored at TT4_cld and TT5_cld.
        ReturnValue = ((T - TT4_cld) / (TT5_cld - TT4_cld)) * (var2 - var1) + var1
        Return ReturnValue
    End Function

    '***************************************************************************
    '* Routine name :   Formula_ColdSide_DewPoint                              *
    '* Purpose      :   To calculate Dewpoint                                  *
    '***************************************************************************
    Private Function Formula_ColdSide_DewPoint(ByRef T As Double, ByRef var1 As Double, ByRef var2 As Double) As Double
        Dim ReturnValue As Double
        ' Cold-side copy of the dew-point interpolation, from TC1_cld to TT5_cld.
        ReturnValue = ((T - TC1_cld) / (TT5_cld - TC1_cld)) * (var2 - var1) + var1
        Return ReturnValue
    End Function
    Private Function Density_SI(ByRef Temperature As Double, ByRef MoleWeight As Double, ByRef Pressure As Double, ByRef ZComp As Double) As Double
        Dim ReturnValue As Double
        Dim TempUnits As Double, PressureNow As Double, Z As Double
        ' Temperature is taken in °C and shifted to K by g_Unit_C_2_K_Add. Pressure is taken in
        ' kPa and scaled to Pa by g_Unit_kpa_2_Pa_Coef.
        TempUnits = Temperature + g_Unit_C_2_K_Add
        PressureNow = g_Unit_kpa_2_Pa_Coef * Pressure
        Z = ZComp
        ' A zero or negative compressibility falls back to 1, the ideal-gas value, so Z never
        ' makes the divisor zero.
        If Z <= 0.0# Then Z = 1.0#
        ' Real-gas density ρ = P·M/(Z·R·T), with R = 8.314 J/(mol·K). With M in g/mol the quotient
        ' is in g/m³, and the 0.001 factor turns it into kg/m³.
        ReturnValue = 0.001 * (PressureNow * MoleWeight) / (Z * 8.314 * TempUnits)
        Return ReturnValue
    End Function
    Private Function Density_English(ByRef Temperature As Double, ByRef MoleWeight As Double, ByRef Pressure As Double, ByRef ZComp As Double) As Double
        Dim ReturnValue As Double
        Dim TempUnits As Double, PressureNow As Double, Z As Double
        ' Converts °F to K in one step: (T − 32) × 5/9 + 273.15 = 0.5555556·T + 255.3722.
        TempUnits = 0.5555556 * Temperature + 255.3722
        ' Converts psi to Pa at 6894.8 Pa per psi.
        PressureNow = 6894.8 * Pressure
        Z = ZComp
        If Z <= 0.0# Then Z = 1.0#
        ' The same formula as Density_SI. Example: 77 °F gives 298.15 K, and 14.696 psi gives
        ' about 101,326 Pa. With M = 28.97 and Z = 1 the result is 0.001 × 101,326 × 28.97 /
        ' (8.314 × 298.15) ≈ 1.184 kg/m³.
        ReturnValue = 0.001 * (PressureNow * MoleWeight) / (Z * 8.314 * TempUnits)
        Return ReturnValue
    End Function

    Private Function Enthalpy(ByRef Duty As Double, ByRef FlowRate As Double) As Double
        Dim ReturnValue As Double
        ' Duty per unit flow. Example: 1000 over 4 gives 250. Both values are Double, so a zero
        ' flow gives an infinity or NaN rather than an exception.
        ReturnValue = Duty / FlowRate
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Writes the success summary. It starts with a header naming the source and target, then lists
    ''' the source items that have no counterpart in the output, plus a few lines that depend on
    ''' field values. GenerateEdrFile calls it from Finally only when errorMsg is empty, while
    ''' m_objLogger is still open.
    ''' </summary>
    Private Function LogMainInformation(ByRef HtriFileName As String, ByRef EdrFileName As String) As Boolean
        Dim ReturnValue As Boolean = True
        Try
            With m_objLogger
                ' Now() puts the local date and time of the run in the header.
                .AppendNewLine("BelneLia,File Converter For HTFS+ ,Date: " & Now())
                ' The version fields are checked from s_ver_4 down to s_ver_1. The first one that
                ' equals its expected text chooses the "From" line, and when none match, the
                ' innermost Else line is written.
                If s_ver_4 = "#Version 3.5.0" Then
                    .AppendNewLine("From : " & HtriFileName & ", STX #Version 3.6")
                Else
                    If s_ver_3 = "#Version 3.1.56" Then
                        .AppendNewLine("From : " & HtriFileName & ", STX #Version 3.5.0")
                    Else
                        If s_ver_2 = "#Version 3.1" Then
                            .AppendNewLine("From : " & HtriFileName & ", STX #Version 3.1.56")
                        Else
                            If s_ver_1 = "#Version 3.0.55" Then
                                .AppendNewLine("From : " & HtriFileName & ", STX #Version 3.1")
                            Else
                                .AppendNewLine("From : " & HtriFileName & "#Version 3.0.55")
                            End If
                        End If
                    End If
                End If
                ' When this is called from GenerateEdrFile, the save has already run and stored
                ' ATVService_Version_Number.
                .AppendNewLine("To: " & EdrFileName & ", HTFS+ Version: " & ATVService_Version_Number)
                .AppendNewLine(" ")
                .AppendNewLine("Following items in STX  have no match in HTFS+  ")
                .AppendNewLine("  ")
                .AppendNewLine("=== HOT SIDE UNMATCHED DATA ===")
                .AppendNewLine("  ")

                .AppendNewLine("[Process] --> Duty:(Vapor)")
                .AppendNewLine("[Process] --> Duty:(Two phase)")
                .AppendNewLine("[Process] --> Duty:(Liquid)")
                .AppendNewLine("[Process] --> Duty:(Total)")
                .AppendNewLine("[Process] --> Dew point")
                .AppendNewLine("[Process] --> bubble point")
                .AppendNewLine("[Properties] --> Compr.")
                .AppendNewLine("[Properties] --> Lat.heat(Compr./Lat.heat)")
                ' UU1, UU2, UU4 and UU5 are each checked on their own, so two zeros on one side
                ' write the same viscosity line twice.
                If UU1 = 0 Then
                    .AppendNewLine("[Properties] --> Hot side liquid viscosity missing")
                End If
                If UU2 = 0 Then
                    .AppendNewLine("[Properties] --> Hot side liquid viscosity missing")
                End If

                If UU4 = 0 Then
                    .AppendNewLine("[Properties] --> Hot side vapor viscosity missing")
                End If
                If UU5 = 0 Then
                    .AppendNewLine("[Properties] --> Hot side vapor viscosity missing")
                End If

                .AppendNewLine("[Duty] --> Duty(0)")
                .AppendNewLine("[Duty] --> Temp.(0)")
                .AppendNewLine("[Duty] --> Vap.Frac.(0)")
                .AppendNewLine("[Duty] --> Duty(1)")
                .AppendNewLine("[Duty] --> Temp.(1)")
                .AppendNewLine("[Duty] --> Vap.Frac.(1)")
                .AppendNewLine("[Duty] --> Duty(2)")
                .AppendNewLine("[Duty] --> Temp.(2)")
                .AppendNewLine("[Duty] --> Vap.Frac.(2)")
                .AppendNewLine("[Duty] --> Duty(3)")
                .AppendNewLine("[Duty] --> Temp.(3)")
                .AppendNewLine("[Duty] --> Vap.Frac.(3)")
                .AppendNewLine("[Duty] --> Duty(4)")
                .AppendNewLine("[Duty] --> Temp.(4)")
                .AppendNewLine("[Duty] --> Vap.Frac.(4)")
                .AppendNewLine("[Option 1] --> Maximum film coefficient")
                .AppendNewLine("[Option 1] --> Condensing film coefficient")
                .AppendNewLine("[Option 1] --> %Flow area blockage,fouling")
                .AppendNewLine("  ")

                .AppendNewLine("=== COLD SIDE UNMATCHED DATA ===")
                .AppendNewLine("  ")
                .AppendNewLine("[Process] --> Duty:(Vapor)")
                .AppendNewLine("[Process] --> Duty:(Two phase)")
                .AppendNewLine("[Process] --> Duty:(Liquid)")
                .AppendNewLine("[Process] --> Duty:(Total)")
                .AppendNewLine("[Process] --> Dew point")
                .AppendNewLine("[Process] --> bubble point")
                .AppendNewLine("[Properties] --> Compr.")
                .AppendNewLine("[Properties] --> Lat.heat(Compr./Lat.heat)")
                .AppendNewLine("[Properties] --> Psuedo critical pressure of stream")
                .AppendNewLine("[Properties] --> BP Slope")

                .AppendNewLine("[Duty] --> Duty(0)")
                .AppendNewLine("[Duty] --> Temp.(0)")
                .AppendNewLine("[Duty] --> Vap.Frac.(0)")
                .AppendNewLine("[Duty] --> Duty(1)")
                .AppendNewLine("[Duty] --> Temp.(1)")
                .AppendNewLine("[Duty] --> Vap.Frac.(1)")
                .AppendNewLine("[Duty] --> Duty(2)")
                .AppendNewLine("[Duty] --> Temp.(2)")
                .AppendNewLine("[Duty] --> Vap.Frac.(2)")
                .AppendNewLine("[Duty] --> Duty(3 )")
                .AppendNewLine("[Duty] --> Temp.(3)")
                .AppendNewLine("[Duty] --> Vap.Frac.(3)")
                .AppendNewLine("[Duty] --> Duty(4)")
                .AppendNewLine("[Duty] --> Temp.(4)")
                .AppendNewLine("[Duty] --> Vap.Frac.(4)")


                .AppendNewLine("[Option 1] --> Maximum film coefficient")
                .AppendNewLine("[Option 1] --> Condensing film coefficient")
                .AppendNewLine("[Option 1] --> %Flow area blockage,fouling")
                .AppendNewLine("  ")

                .AppendNewLine("=== OTHER UNMATCHED DATA ===")
                .AppendNewLine("  ")
                .AppendNewLine("[Exchanger] --> Case description")
                .AppendNewLine("[Exchanger] --> Max overall U-value")
                .AppendNewLine("[Exchanger] --> Fix tube passes?")
                .AppendNewLine("[Exchanger] --> Fix baffle spacing? ")
                ' Nested If: "G" writes the grid line, "T" writes the triple-segmental line, and
                ' any other value writes neither.
                If baftyp = "G" Then
                    .AppendNewLine("[Exchanger] --> Grid baffle")
                Else
                    If baftyp = "T" Then
                        .AppendNewLine("[Exchanger] --> Triple Segmental ")
                    End If
                End If
                If ttyp = "S" Then
                    .AppendNewLine("[Exchanger] --> User Specified ")
                End If
                If fixtp = "N" Then
                    .AppendNewLine("[Exchanger] --> Not Fixed tube pass")
                End If
                .AppendNewLine("[Geometry] --> Inlet nozzle factor ")
                .AppendNewLine("[Geometry] --> Outlet nozzle factor ")
                .AppendNewLine("[Geometry] --> Include U-bends area in total surface? ")
                .AppendNewLine("[Geometry] --> Minimum bend radius ")
                .AppendNewLine("[Geometry] --> Tube- pass rib")
                .AppendNewLine("[Geometry] --> Tube inner diameter")
                .AppendNewLine("[Geometry] --> Equivalent diameter")
                .AppendNewLine("[Geometry] --> External surface/unit length")
                .AppendNewLine("[Geometry] --> Tube- floating head")
                If vapblts = "N" Then
                    .AppendNewLine("[Geometry] --> NO distributor belts")
                End If
                .AppendNewLine("[Mat_Bud] --> Max tube stress")
                .AppendNewLine("[Mat_Bud] --> Tubesheet stress")
                .AppendNewLine("[Mat_Bud] --> Shell pipe stress")
                .AppendNewLine("[Mat_Bud] --> Atm. bolt stress")
                .AppendNewLine("[Mat_Bud] --> Opr. bolt stress")
                .AppendNewLine("[Mat_Bud] --> Gasket sel code?")
                .AppendNewLine("[Mat_Bud] --> Gasket¡°Y¡±")
                .AppendNewLine("[Mat_Bud] --> Gasket¡°M¡±")
                .AppendNewLine("[Mat_Bud] --> Gasket¡°B¡±")
                .AppendNewLine("[Mat_Bud] --> Currency")
                .AppendNewLine("[Mat_Bud] --> xE")
                .AppendNewLine("[Mat_Bud] --> Weight")
                .AppendNewLine("[Mat_Bud] --> Length")
                .AppendNewLine("[Mat_Bud] --> Tubing/C.Stl")
                .AppendNewLine("[Mat_Bud] --> Tubing/304SS")
                .AppendNewLine("[Mat_Bud] --> Tubing/Cu-Ni")
                .AppendNewLine("[Mat_Bud] --> Tubing/Ti")
                .AppendNewLine("[Mat_Bud] --> Tubing/Adm")
                .AppendNewLine("[Mat_Bud] --> Plate/C.Stl ")
                .AppendNewLine("[Mat_Bud] --> Plate/304SS")
                .AppendNewLine("[Mat_Bud] --> Plate/Cu-Ni")
                .AppendNewLine("[Mat_Bud] --> Plate/Ti")
                .AppendNewLine("[Mat_Bud] --> Plate/NRB")
                .AppendNewLine("[Mat_Bud] --> Forging/C.Stl ")
                .AppendNewLine("[Mat_Bud] --> Forging/304SS")
                .AppendNewLine("[Mat_Bud] --> Pipe/C.Stl ")
                .AppendNewLine("[Mat_Bud] --> Pipe/304SS")
                .AppendNewLine("[Mat_Bud] --> Tubing cost")
                .AppendNewLine("[Mat_Bud] --> Cost/Manhour/Machine")
                .AppendNewLine("[Mat_Bud] --> Cost/Manhour/Fabrication")
                .AppendNewLine("[Mat_Bud] --> Manhour mult./Machine")
                .AppendNewLine("[Mat_Bud] --> Manhour mult./ Fabrication")

                .AppendNewLine("[Option 1] --> Bypass exact count?")
                .AppendNewLine("[Option 1] --> Nuc.boiling coef ")
                .AppendNewLine("[Option 1] --> Max heat flux")
                .AppendNewLine("[Option 1] --> Shellside boiling?")
                .AppendNewLine("[Option 1] --> Tube boiling?")
                .AppendNewLine("[Option 1] --> Curve fit A ")
                .AppendNewLine("[Option 1] --> Curve fit B ")
                .AppendNewLine("[Option 1] --> Curve fit fluid")
                .AppendNewLine("[Option 1] --> K-vertica")
                .AppendNewLine("[Option 1] --> K-horizontal ")
                .AppendNewLine("[Option 1] --> Vary hot flow?")
                .AppendNewLine("[Option 1] --> Vary cold flow?")
                .AppendNewLine("[Option 1] --> Bypass exact count")
                .AppendNewLine("[Option 1] --> Liquid level")
                .AppendNewLine("[Option 1] --> Bypass drywall calc?")
                .AppendNewLine("[Option 1] --> Buddle flow fraction")


                .AppendNewLine("[Option 2] --> Do calculations?")
                .AppendNewLine("[Option 2] --> Manx entrance span")
                .AppendNewLine("[Option 2] --> Max inlet span")
                .AppendNewLine("[Option 2] --> Max central  span")
                .AppendNewLine("[Option 2] --> Max outlet span")
                .AppendNewLine("[Option 2] --> Max exit span")
                .AppendNewLine("[Option 2] --> Stability constant ")
                .AppendNewLine("[Option 2] --> Log decrement")
                .AppendNewLine("[Option 2] --> Acoustic Dimension")
                .AppendNewLine("[Option 2] --> VTR case")
                .AppendNewLine("[Option 2] --> P or F Calc?")
                .AppendNewLine("[Option 2] --> LL above T.S")
                .AppendNewLine("[Option 2] --> Inlet valve %")
                .AppendNewLine("[Option 2] --> Equiv. length ")
                .AppendNewLine("[Option 2] --> Co-current  ?")
                .AppendNewLine("[Option 2] --> Twist ratio")
                .AppendNewLine("[Option 2] --> Zone Increments")
                .AppendNewLine("[Option 2] --> Zone #1")
                .AppendNewLine("[Option 2] --> Zone #2")
                .AppendNewLine("[Option 2] --> Zone #3")
                .AppendNewLine("[Option 2] --> Tubeside Correlations")
                .AppendNewLine("[Option 2] --> Two Phase")
                .AppendNewLine("[Option 2] --> Laminar Flow")
                .AppendNewLine("[Option 2] --> Shellside")
                .AppendNewLine("[Option 2] --> Natural conv. Tubes?")
                ' The two extra lines appear only when Tape is exactly "N".
                If Tape = "N" Then
                    .AppendNewLine("[Option 2] --> Tape Thickness")
                    .AppendNewLine("[Option 2] --> Twist Ratio")
                End If

            End With

            ' LogCheckZeroInformation only returns True, and its result is ignored here.
            LogCheckZeroInformation()
        Catch ex As Exception
            ' Any logging failure is swallowed and the method reports False. GenerateEdrFile does
            ' not check that, so the conversion result is unaffected.
            ReturnValue = False
        End Try

        Return ReturnValue
    End Function


    Private Function LogCheckZeroInformation() As Boolean
        ' Returns True and has no other effect.
        Dim ReturnValue As Boolean = True
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Fills the geometry fields from the unit's assembly element. Required items are read without
    ''' a Nothing check, so a missing one throws and ReadHtriFile stops under the "geometry" flag.
    ''' Nozzle and impingement items are optional. Text fields are stored raw and mapped to codes
    ''' later in saveGeometryDetails.
    ''' </summary>
    Private Sub readGeometryDetails(ByRef xDoc As Xml.XmlDocument)
        Dim childNode As Object
        Dim childNodes As Xml.XmlNodeList
        Dim aString As String

        ' The common prefix for every path below. Prefixes such as eqHx, eq and etl must be
        ' declared on the root so that they resolve through m_nsManager.
        aString = "/shellTubeExchangerDataSheet/eqHx:shellTubeHeatExchangerUnit"
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:totalNumberTube", m_nsManager)
        ' Val reads only the leading number and ignores the rest, so "12 tubes" gives 12 and text
        ' with no leading digits gives 0. Val always uses "." as the decimal point. CShort then
        ' rounds to a whole number and throws above 32767. A missing element leaves childNode as
        ' Nothing, so .InnerText throws and reading stops.
        totalNumTubes = CShort(Val(childNode.InnerText))
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:tube/eqHx:straightLength", m_nsManager)
        ' Val here, CDbl below. Val stops at the first non-numeric character. CDbl parses the
        ' whole text with the current culture's number format and throws on anything it cannot
        ' parse, including an empty element.
        totalStraightLength = Val(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:tube/eqHx:externalCharacteristic/eqHx:tubeExternalCharacteristicType", m_nsManager)
        ' Kept as text. saveGeometryDetails maps only the exact value "Plain".
        tubeExtChar = childNode.InnerText
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:tube/eq:shape/eq:shapeItem/etl:outsideDiameter", m_nsManager)
        tubeOutDia = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:tube/eq:shape/eq:shapeItem/etl:thickness", m_nsManager)
        tubeThickness = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:tube/eqHx:tubePitchRatio", m_nsManager)
        ' A ratio. On save it is multiplied by tubeOutDia to give the pitch as a length.
        tubePitchRatio = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:tubeSheet/eqHx:tubePattern", m_nsManager)
        ' Kept as text. saveGeometryDetails writes Val of its first two characters.
        tubePattern = childNode.InnerText
        childNode = Nothing
        ' Each end element is sorted by its first child's text: exactly "Front" sets the front
        ' type and anything else sets the rear type, both from the last child's text. With several
        ' non-front ends the last one wins. With none, both fields keep their earlier values.
        childNodes = xDoc.SelectNodes(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:end", m_nsManager)
        For Each childNode In childNodes
            ' firstChild and lastChild bind late because childNode is Object. XmlDocument drops
            ' whitespace-only text by default, so these are the first and last child elements when
            ' the end element holds only elements.
            If childNode.firstChild.InnerText = "Front" Then
                frontEndType = childNode.lastChild.InnerText
            Else
                rearEndType = childNode.lastChild.InnerText
            End If
        Next
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:shell/eqHx:temaShellType", m_nsManager)
        shellType = childNode.InnerText
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eq:shape/eq:inclinationAngle", m_nsManager)
        ' Only the exact texts "0" and "90" are mapped. Any other angle, such as "0.0" or "45",
        ' leaves exchangerPos as it was, which is empty on a fresh instance, and ExchPosi is then
        ' not written.
        If childNode.InnerText = "0" Then exchangerPos = "Horizontal"
        If childNode.InnerText = "90" Then exchangerPos = "Vertical"
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:flowDirection", m_nsManager)
        ' Compared with "countercurrent" on save, and only when the shell type is E.
        flowDir = childNode.InnerText
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:shell/etl:insideDiameter", m_nsManager)
        shellInDia = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:tubeSheet/eqHx:tubesheetType", m_nsManager)
        ' "Single" is renamed so that saveGeometryDetails' case-insensitive search for "Normal"
        ' maps it to code 1. Other texts are searched as they come.
        If childNode.InnerText = "Single" Then
            tubeSheetType = "Normal"
        Else
            tubeSheetType = childNode.InnerText
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:tubeSheet/etl:thickness", m_nsManager)
        tubeSheetThickness = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:crossBaffleRegion/eqHx:crossBaffleType", m_nsManager)
        baffleType = childNode.InnerText
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:crossBaffleRegion/eqHx:cut1HeightDiameterPercent", m_nsManager)
        ' A percentage of the diameter. It is written only for single-segmental baffles, with no
        ' unit conversion.
        baffleCutHeightDiameterPercent = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:crossBaffleRegion/eqHx:thickness", m_nsManager)
        baffleThickness = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:crossBaffleRegion/eqHx:spacing", m_nsManager)
        baffleSpacing = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:inletBaffleSpacing", m_nsManager)
        inletBaffleSpacing = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:crossBaffleRegion/eqHx:shellBaffleClearance", m_nsManager)
        shellBaffleClearance = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:crossBaffleRegion/eqHx:tubeBaffleClearance", m_nsManager)
        tubeBaffleClearance = CDbl(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:numberTubePassPerShell", m_nsManager)
        ' Same Val-then-CShort rule as the tube count: leading digits only, rounded, and 0 when
        ' there are none.
        numberTubePassPerShell = CShort(Val(childNode.InnerText))
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:tubeSheet/eqHx:tubePassLayout", m_nsManager)
        tubePassLayout = childNode.InnerText
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:numberSealStripPair", m_nsManager)
        numberSealStripPair = CShort(Val(childNode.InnerText))
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:bundle/eqHx:tubeSheet/eqHx:numberTubeRemovalTieRod", m_nsManager)
        numberTubeRemovalTieRod = CShort(Val(childNode.InnerText))
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[1]/eq:endDescription/eq:endConnectionItem/eq:shape/eq:shapeItem/etl:insideDiameter", m_nsManager)
        ' Nozzle elements are optional. A missing one leaves the field at its earlier value, which
        ' is 0 on a fresh instance and is then skipped on save. XPath positions count from 1:
        ' 1-3 are read as shell inlet, outlet and drain, and 4-6 as tube inlet, outlet and drain.
        If Not childNode Is Nothing Then shellInletNozzleInDia = Val(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[2]/eq:endDescription/eq:endConnectionItem/eq:shape/eq:shapeItem/etl:insideDiameter", m_nsManager)
        If Not childNode Is Nothing Then shellOutletNozzleInDia = Val(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[3]/eq:endDescription/eq:endConnectionItem/eq:shape/eq:shapeItem/etl:insideDiameter", m_nsManager)
        If Not childNode Is Nothing Then shellDrainNozzleInDia = Val(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[4]/eq:endDescription/eq:endConnectionItem/eq:shape/eq:shapeItem/etl:insideDiameter", m_nsManager)
        If Not childNode Is Nothing Then tubeInletNozzleInDia = Val(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[5]/eq:endDescription/eq:endConnectionItem/eq:shape/eq:shapeItem/etl:insideDiameter", m_nsManager)
        If Not childNode Is Nothing Then tubeOutletNozzleInDia = Val(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[6]/eq:endDescription/eq:endConnectionItem/eq:shape/eq:shapeItem/etl:insideDiameter", m_nsManager)
        If Not childNode Is Nothing Then tubeDrainNozzleInDia = Val(childNode.InnerText)
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[1]/eq:numberAtPosition", m_nsManager)
        ' Counts use the same position mapping and the same Val-then-CShort rule as the pass
        ' count.
        If Not childNode Is Nothing Then shellInletNozzleNumber = CShort(Val(childNode.InnerText))
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[2]/eq:numberAtPosition", m_nsManager)
        If Not childNode Is Nothing Then shellOutletNozzleNumber = CShort(Val(childNode.InnerText))
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[3]/eq:numberAtPosition", m_nsManager)
        If Not childNode Is Nothing Then shellDrainNozzleNumber = CShort(Val(childNode.InnerText))
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[4]/eq:numberAtPosition", m_nsManager)
        If Not childNode Is Nothing Then tubeInletNozzleNumber = CShort(Val(childNode.InnerText))
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[5]/eq:numberAtPosition", m_nsManager)
        If Not childNode Is Nothing Then tubeOutletNozzleNumber = CShort(Val(childNode.InnerText))
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[6]/eq:numberAtPosition", m_nsManager)
        If Not childNode Is Nothing Then tubeDrainNozzleNumber = CShort(Val(childNode.InnerText))
        childNode = Nothing
        ' The mere presence of an impingementProtection element sets the flag, whatever its
        ' content. Its absence clears the flag.
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[1]/eqHx:impingementProtection", m_nsManager)
        If Not childNode Is Nothing Then
            impingementProtection(0) = True
        Else
            impingementProtection(0) = False
        End If
        childNode = Nothing
        '**********
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[1]/eqHx:impingementProtection/eqHx:nozzleImpingementProtectionType", m_nsManager)
        If Not childNode Is Nothing Then
            ' Stored as text. On save, a case-insensitive "circular" or "rectang" substring
            ' selects the code.
            impingementProtectionType(0) = childNode.InnerText
        End If
        childNode = Nothing
        ' Diameter and thickness are read only for the exact type "CircularPlate". A type left
        ' over from an earlier read also takes part in this check.
        If impingementProtectionType(0) = "CircularPlate" Then
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[1]/eqHx:impingementProtection/eqHx:shape/eqHx:circular/etl:outsideDiameter", m_nsManager)
            If Not childNode Is Nothing Then
                ' Unlike the Val used for nozzle diameters, CDbl here throws on non-numeric text
                ' and stops the whole read.
                impingementProtectionOutDia(0) = CDbl(childNode.InnerText)
            End If
            childNode = Nothing
        End If
        '**********
        childNode = Nothing
        If impingementProtectionType(0) = "CircularPlate" Then
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[1]/eqHx:impingementProtection/eqHx:shape/eqHx:circular/etl:thickness", m_nsManager)
            If Not childNode Is Nothing Then
                impingementProtectionThickness(0) = CDbl(childNode.InnerText)
            End If
            childNode = Nothing
        End If
        childNode = Nothing
        '**********
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[2]/eqHx:impingementProtection", m_nsManager)
        If Not childNode Is Nothing Then
            impingementProtection(1) = True
        Else
            impingementProtection(1) = False
        End If
        childNode = Nothing
        '**********
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[2]/eqHx:impingementProtection/eqHx:nozzleImpingementProtectionType", m_nsManager)
        If Not childNode Is Nothing Then
            impingementProtectionType(1) = childNode.InnerText
        End If
        childNode = Nothing
        If impingementProtectionType(1) = "CircularPlate" Then
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[2]/eqHx:impingementProtection/eqHx:shape/eqHx:circular/etl:outsideDiameter", m_nsManager)
            If Not childNode Is Nothing Then
                impingementProtectionOutDia(1) = CDbl(childNode.InnerText)
            End If
            childNode = Nothing
        End If
        '**********
        childNode = Nothing
        If impingementProtectionType(1) = "CircularPlate" Then
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[2]/eqHx:impingementProtection/eqHx:shape/eqHx:circular/etl:thickness", m_nsManager)
            If Not childNode Is Nothing Then
                impingementProtectionThickness(1) = CDbl(childNode.InnerText)
            End If
            childNode = Nothing
        End If
        childNode = Nothing
        '**********
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[3]/eqHx:impingementProtection", m_nsManager)
        If Not childNode Is Nothing Then
            impingementProtection(2) = True
        Else
            impingementProtection(2) = False
        End If
        childNode = Nothing
        '**********
        childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[3]/eqHx:impingementProtection/eqHx:nozzleImpingementProtectionType", m_nsManager)
        If Not childNode Is Nothing Then
            impingementProtectionType(2) = childNode.InnerText
        End If
        childNode = Nothing
        If impingementProtectionType(2) = "CircularPlate" Then
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[3]/eqHx:impingementProtection/eqHx:shape/eqHx:circular/etl:outsideDiameter", m_nsManager)
            If Not childNode Is Nothing Then
                impingementProtectionOutDia(2) = CDbl(childNode.InnerText)
            End If
            childNode = Nothing
        End If
        '**********
        childNode = Nothing
        If impingementProtectionType(2) = "CircularPlate" Then
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellTubeExchangerAssembly/eqHx:exchangerNozzle[3]/eqHx:impingementProtection/eqHx:shape/eqHx:circular/etl:thickness", m_nsManager)
            If Not childNode Is Nothing Then
                impingementProtectionThickness(2) = CDbl(childNode.InnerText)
            End If
            childNode = Nothing
        End If
        childNode = Nothing
    End Sub

    ''' <summary>
    ''' Loads the XML file named by m_filename_htri and fills the fields group by group. readFlag is
    ''' set before each group so that a failure message says which group was being read. Returns 0,
    ''' or -1 with the message in errorMsg. It must run before SaveAsEdrFile, which depends on
    ''' m_unit and hotSideType from here.
    ''' </summary>
    Private Function ReadHtriFile(ByRef errorMsg As String) As Integer
        Dim xDoc As New Xml.XmlDocument
        Dim childNode As Object
        Dim aString As String
        ' Starts as "xml document", so a load failure, such as a missing or malformed file, is
        ' reported under that name.
        Dim readFlag As String = "xml document"
        Dim ErrorCheck As Integer = 0
        Try
            ' With no resolver, Load fetches no external DTDs or entities, and the file is read on
            ' its own.
            xDoc.XmlResolver = Nothing
            xDoc.Load(m_filename_htri)
            ' Built over the document's name table and filled just below. Every XPath call in the
            ' read methods passes this manager.
            m_nsManager = New Xml.XmlNamespaceManager(xDoc.NameTable)
            For Each attr As Xml.XmlAttribute In xDoc.DocumentElement.Attributes
                ' Only prefixed declarations on the root element are registered. A default xmlns
                ' has an empty prefix and is skipped, so unprefixed names in the paths, such as
                ' shellTubeExchangerDataSheet, match only elements in no namespace. A prefix
                ' declared only on an inner element makes any path that uses it throw.
                If attr.Prefix = "xmlns" Then m_nsManager.AddNamespace(attr.LocalName, attr.Value)
            Next

            readFlag = "unitSet"

            'Return unit set
            childNode = xDoc.SelectSingleNode("/shellTubeExchangerDataSheet", m_nsManager)
            ' A missing root or unitSet attribute leaves a Nothing reference, which throws under
            ' the "unitSet" flag. Only the exact text "SI" selects the SI path.
            If childNode.getAttributeNode("unitSet").Value = "SI" Then
                m_unit = 1
            Else
                ' 2 covers every non-SI unit set, which the save then converts through
                ' CUnitConvertor.
                m_unit = 2
            End If

            readFlag = "process conditions"
            ' Process details check each node for Nothing, so a missing stream does not stop the
            ' read.
            Call readProcessDetails(xDoc)
            readFlag = "property tables"

            ' 0 selects the cold table and 1 the hot one.
            Call readThermodynamicProps(xDoc, 0)
            Call readThermodynamicProps(xDoc, 1)
            readFlag = "design data"
            aString = "/shellTubeExchangerDataSheet/eqHx:shellTubeHeatExchangerUnit"
            childNode = xDoc.SelectSingleNode(aString & "/eq:materialUtilityService/eq:materialUtilityServiceType", m_nsManager)
            ' From here on every element is required. A missing one throws on .InnerText, and a
            ' non-numeric one throws in CDbl.
            mtrlUtilServType = childNode.InnerText
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:hotSide/eqHx:sideType", m_nsManager)
            ' Kept as read. saveCaseDetails compares it with "shell" to route the allowances and
            ' fouling factors.
            hotSideType = childNode.InnerText
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:effectiveMTD", m_nsManager)
            effectiveMTD = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:mtdCorrection", m_nsManager)
            mtdCorrection = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:shellFoulingFactor", m_nsManager)
            shellFoulingFactor = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:tubeFoulingFactor", m_nsManager)
            tubeFoulingFactor = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:shellSide/eqHx:allowablePressureDrop", m_nsManager)
            shellSide_AllowPressDrop = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:shellSide/eqHx:designP", m_nsManager)
            shellSide_designP = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:shellSide/eqHx:fluidVolume", m_nsManager)
            shellSide_fluidVol = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:shellSide/eqHx:maxWallT", m_nsManager)
            shellSide_maxWallT = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:shellSide/eqHx:minWallT", m_nsManager)
            shellSide_minWallT = CDbl(childNode.InnerText)
            childNode = Nothing
            '*****
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:tubeSide/eqHx:allowablePressureDrop", m_nsManager)
            tubeSide_AllowPressDrop = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:tubeSide/eqHx:designP", m_nsManager)
            tubeSide_designP = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:tubeSide/eqHx:fluidVolume", m_nsManager)
            tubeSide_fluidVol = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:tubeSide/eqHx:maxWallT", m_nsManager)
            tubeSide_maxWallT = CDbl(childNode.InnerText)
            childNode = Nothing
            childNode = xDoc.SelectSingleNode(aString & "/eqHx:design/eqHx:tubeSide/eqHx:minWallT", m_nsManager)
            tubeSide_minWallT = CDbl(childNode.InnerText)
            childNode = Nothing
            ' Geometry is read last. An exception anywhere in this method stops reading at that
            ' point and returns -1 with the group being read. Fields not yet reached keep whatever
            ' values they held before this call.
            readFlag = "geometry"
            Call readGeometryDetails(xDoc)
            ' Cleared only when every group has been read.
            errorMsg = ""
        Catch ex As Exception
            ErrorCheck = -1
            ' The message names the group from readFlag, the file path and the exception text. For
            ' example, a missing tube count is reported under the "geometry" group.
            errorMsg = "error happened when reading the data ( " & readFlag & " ) from " & m_filename_htri & ": " & ex.Message
        Finally
            ' The document is not kept. Only the fields carry data on to the save.
            xDoc = Nothing
        End Try
        Return ErrorCheck
    End Function
    ''' <summary>
    ''' Cold-stream conditions come from materialStream positions [1] and [2], and hot-stream
    ''' conditions from [3] and [4], XPath counting from 1. A missing node leaves its field unchanged. A present node with
    ''' non-numeric text throws in CDbl.
    ''' </summary>
    Private Sub readProcessDetails(ByRef xDoc As Xml.XmlDocument)
        Dim childNode As Xml.XmlNode
        Dim aString As String

        aString = "/shellTubeExchangerDataSheet"
        ' Name and flow are read for streams [1] and [3] only. Streams [2] and [4] supply outlet
        ' pressure, temperature and vapor fraction.
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[1]/objb:name", m_nsManager)
        If Not childNode Is Nothing Then
            coldStreamName = childNode.InnerText
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[1]/uo:materialFlow", m_nsManager)
        If Not childNode Is Nothing Then
            ' The flow value is the text of materialFlow's first child, whatever that child is
            ' named.
            coldStreamFlowRate = CDbl(childNode.FirstChild.InnerText)
        End If
        childNode = Nothing
        ' SelectSingleNode returns the first match in document order. When materialProperty holds
        ' several property elements, p, t and phaseReference may each come from a different one.
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[1]/mtrl:materialProperty/mtrl:property/mtrl:p", m_nsManager)
        If Not childNode Is Nothing Then
            coldStreamInPress = CDbl(childNode.InnerText)
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[1]/mtrl:materialProperty/mtrl:property/mtrl:t", m_nsManager)
        If Not childNode Is Nothing Then
            coldStreamInTemp = CDbl(childNode.InnerText)
        End If
        childNode = Nothing

        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[1]/mtrl:materialProperty/mtrl:property/mtrl:context/mtrl:phaseReference", m_nsManager)
        If Not childNode Is Nothing Then
            ' Only the first phaseReference found is checked. If it is not exactly "Vapor", the
            ' fraction is not read, even if a later property has one.
            If childNode.InnerText = "Vapor" Then
                ' Two levels up from phaseReference (context, then property); that element's first
                ' child holds the fraction.
                coldStreamInPhaseFrac = CDbl(childNode.ParentNode.ParentNode.FirstChild.InnerText)
            End If
        End If

        childNode = Nothing

        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[2]/mtrl:materialProperty/mtrl:property/mtrl:p", m_nsManager)
        If Not childNode Is Nothing Then
            coldStreamOutPress = CDbl(childNode.InnerText)
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[2]/mtrl:materialProperty/mtrl:property/mtrl:t", m_nsManager)
        If Not childNode Is Nothing Then
            coldStreamOutTemp = CDbl(childNode.InnerText)
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[2]/mtrl:materialProperty/mtrl:property/mtrl:context/mtrl:phaseReference", m_nsManager)
        If Not childNode Is Nothing Then
            If childNode.InnerText = "Vapor" Then
                coldStreamOutPhaseFrac = CDbl(childNode.ParentNode.ParentNode.FirstChild.InnerText)
            End If
        End If
        childNode = Nothing

        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[3]/objb:name", m_nsManager)
        If Not childNode Is Nothing Then
            hotStreamName = childNode.InnerText
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[3]/uo:materialFlow", m_nsManager)
        If Not childNode Is Nothing Then
            hotStreamFlowRate = CDbl(childNode.FirstChild.InnerText)
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[3]/mtrl:materialProperty/mtrl:property/mtrl:p", m_nsManager)
        If Not childNode Is Nothing Then
            hotStreamInPress = CDbl(childNode.InnerText)
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[3]/mtrl:materialProperty/mtrl:property/mtrl:t", m_nsManager)
        If Not childNode Is Nothing Then
            hotStreamInTemp = CDbl(childNode.InnerText)
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[3]/mtrl:materialProperty/mtrl:property/mtrl:context/mtrl:phaseReference", m_nsManager)
        If Not childNode Is Nothing Then
            If childNode.InnerText = "Vapor" Then
                hotStreamInPhaseFrac = CDbl(childNode.ParentNode.ParentNode.FirstChild.InnerText)
            End If
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[4]/mtrl:materialProperty/mtrl:property/mtrl:p", m_nsManager)
        If Not childNode Is Nothing Then
            hotStreamOutPress = CDbl(childNode.InnerText)
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[4]/mtrl:materialProperty/mtrl:property/mtrl:t", m_nsManager)
        If Not childNode Is Nothing Then
            hotStreamOutTemp = CDbl(childNode.InnerText)
        End If
        childNode = Nothing
        childNode = xDoc.SelectSingleNode(aString & "/uo:materialStream[4]/mtrl:materialProperty/mtrl:property/mtrl:context/mtrl:phaseReference", m_nsManager)
        If Not childNode Is Nothing Then
            If childNode.InnerText = "Vapor" Then
                hotStreamOutPhaseFrac = CDbl(childNode.ParentNode.ParentNode.FirstChild.InnerText)
            End If
        End If
        childNode = Nothing

    End Sub

    ''' <summary>
    ''' Copies one property table into the (curve, row, stream) arrays, using strm_index as the
    ''' third index. Cells whose name matches none of the known property names are skipped. A later
    ''' cell for the same name, curve and row overwrites an earlier one.
    ''' </summary>
    Private Sub readThermodynamicProps(ByRef xDoc As Xml.XmlDocument, ByRef strm_index As Object)
        Dim childNode As Xml.XmlNode
        Dim childNodes As Xml.XmlNodeList
        Dim tmpStr As String
        Dim tmpPropId As Object
        Dim tmpRowNum As Short

        ' The index also picks the table: 0 reads propertyDataTable[1], and any other value reads
        ' [2].
        If strm_index = 0 Then
            childNodes = xDoc.SelectNodes("/shellTubeExchangerDataSheet/thmo:propertyDataTable[1]/thmo:propertyTable/thmo:row/thmo:cell", m_nsManager)
        Else
            childNodes = xDoc.SelectNodes("/shellTubeExchangerDataSheet/thmo:propertyDataTable[2]/thmo:propertyTable/thmo:row/thmo:cell", m_nsManager)
        End If

        For Each childNode In childNodes
            ' The row's first child is its label, which encodes both curve and row.
            tmpStr = childNode.ParentNode.FirstChild.InnerText
            ' Characters 2-3 of the label give the curve number. Example: for a label "X01Row12",
            ' Left gives "X01", Right gives "01" and Val gives 1, so the curve index is 0.
            tmpPropId = Val(Right(Left(tmpStr, 3), 2))
            ' The text after "Row" gives the row number. "X01Row12" has length 8 with "Row" at
            ' position 4, so Right takes 8 − 4 − 2 = 2 characters, "12", stored at row index 11.
            ' Without "Row", InStr returns 0 and the last Len − 2 characters are converted
            ' instead. The implicit conversion to Short throws on non-numeric text.
            tmpRowNum = Right(tmpStr, Len(tmpStr) - InStr(tmpStr, "Row") - 2)
            ' The cell's first child names the property. Its value is the first child of its last
            ' child, parsed with CDbl.
            If childNode.FirstChild.InnerText = "Pressure" Then
                ' Curve numbers must be 1-12 and row numbers 1-30. Anything outside, including 0,
                ' throws IndexOutOfRangeException and stops the whole read under the "property
                ' tables" flag.
                Pressure(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "Temperature" Then
                Temperature(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            ' EnthalpyAtPT is the array saveThermodynamicProps writes as HtLdEnth.
            ' LiquidEnthalpyAtPT is a separate array.
            If childNode.FirstChild.InnerText = "EnthalpyAtPT" Then
                EnthalpyAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "VaporWtFrac" Then
                VaporWtFrac(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "LiquidThermalConductivityAtPT" Then
                LiquidThermalConductivityAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "LiquidDensityAtPT" Then
                LiquidDensityAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "LiquidCpAtPT" Then
                LiquidCpAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "LiquidViscosityAtPT" Then
                LiquidViscosityAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "LiquidCriticalPAtPT" Then
                LiquidCriticalPAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "LiquidCriticalTAtPT" Then
                LiquidCriticalTAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "LiquidEnthalpyAtPT" Then
                LiquidEnthalpyAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "LiquidLatentHeatAtPT" Then
                LiquidLatentHeatAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "LiquidSurfaceTensionAtPT" Then
                LiquidSurfaceTensionAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If
            '*********
            If childNode.FirstChild.InnerText = "VaporThermalConductivityAtPT" Then
                VaporThermalConductivityAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "VaporDensityAtPT" Then
                VaporDensityAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "VaporCpAtPT" Then
                VaporCpAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "VaporViscosityAtPT" Then
                VaporViscosityAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If

            If childNode.FirstChild.InnerText = "VaporEnthalpyAtPT" Then
                VaporEnthalpyAtPT(tmpPropId - 1, tmpRowNum - 1, strm_index) = CDbl(childNode.LastChild.FirstChild.InnerText)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the geometry fields, skipping zero numbers and empty texts. Text fields become the
    ''' target's numeric codes through fixed letter tables or substring searches. A text that
    ''' matches none of them still marks the item's Source as user input but sets no value.
    ''' </summary>
    Private Sub saveGeometryDetails(ByRef ObjApp As ATVDataServer.ATVApp)
        Dim aspenId As String
        'Tube Details
        If totalStraightLength <> 0 Then
            aspenId = "TubeLng"
            ' Tube length converts from feet to metres. The other lengths here are converted from
            ' inches.
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(totalStraightLength, ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If totalNumTubes <> 0 Then
            aspenId = "TubeNum"
            ' A count, written through Value("") with no unit conversion.
            ObjApp.Scalars.Item(aspenId).Value("") = totalNumTubes
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubeExtChar <> "" Then
            aspenId = "TubeType"
            ' Only "Plain" has a code. Other tube types set only the Source.
            If tubeExtChar = "Plain" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 1
            End If
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubeOutDia <> 0 Then
            aspenId = "TubeOD"
            ' On the English path diameters and thicknesses convert from inches to metres.
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(tubeOutDia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubeThickness <> 0 Then
            aspenId = "TubeWallThk"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(tubeThickness, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubePitchRatio <> 0 Then
            aspenId = "TubePitch"
            ' The pitch is the ratio times the outside diameter, e.g. 1.25 × 0.75 in = 0.9375 in
            ' before conversion. It is written whenever the ratio is nonzero, so a zero diameter
            ' gives a zero pitch.
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(tubePitchRatio * tubeOutDia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubePattern <> "" Then
            aspenId = "TubePattern"
            ' Val of the first two characters: "30" or "30deg" gives 30. Text without leading
            ' digits gives 0, which is still written.
            ObjApp.Scalars.Item(aspenId).Value("") = Val(Left(tubePattern, 2))
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If frontEndType <> "" Then
            aspenId = "HdFrType"
            ' The front-head letters A, B, C, N and D map to 1-5.
            If frontEndType = "A" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 1
            End If
            If frontEndType = "B" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 2
            End If
            If frontEndType = "C" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 3
            End If
            If frontEndType = "N" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 4
            End If
            If frontEndType = "D" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 5
            End If
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If rearEndType <> "" Then
            ' Truncating overwrites the field itself, so later code sees only the first letter.
            ' The letters L, M, N, P, S, T, U and W map to 1-8; for example, text starting with
            ' "U" gives 7.
            rearEndType = Left(rearEndType, 1)
            aspenId = "HdReType"
            If rearEndType = "L" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 1
            End If
            If rearEndType = "M" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 2
            End If
            If rearEndType = "N" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 3
            End If
            If rearEndType = "P" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 4
            End If
            If rearEndType = "S" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 5
            End If
            If rearEndType = "T" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 6
            End If
            If rearEndType = "U" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 7
            End If
            If rearEndType = "W" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 8
            End If
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If shellType <> "" Then
            aspenId = "ShlType"
            If shellType = "E" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 1
            End If
            If shellType = "F" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 2
            End If
            If shellType = "G" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 3
            End If
            If shellType = "H" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 4
            End If
            If shellType = "J" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 5
            End If
            If shellType = "I" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 6
            End If
            If shellType = "K" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 7
            End If
            If shellType = "X" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 8
            End If
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        ' Set only from the two exact inclination texts in readGeometryDetails.
        If exchangerPos <> "" Then
            aspenId = "ExchPosi"
            If exchangerPos = "Horizontal" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 1
            End If
            If exchangerPos = "Vertical" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 2
            End If
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        ' For an E shell only: exactly "countercurrent" gives 1, and any other flow direction,
        ' including an empty one, gives 2. Source is not set for this item.
        If shellType = "E" Then
            aspenId = "EShlInNozLoc"
            If flowDir = "countercurrent" Then
                ObjApp.Scalars.Item(aspenId).Value("") = 1
            Else
                ObjApp.Scalars.Item(aspenId).Value("") = 2
            End If
        End If
        If shellInDia <> 0 Then
            aspenId = "ShlID"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(shellInDia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubeSheetType <> "" Then
            aspenId = "TshType"
            ' The searches are case-insensitive and run in order, so a later match overwrites an
            ' earlier one. A nonzero InStr position counts as True.
            If InStr(1, tubeSheetType, "Normal", vbTextCompare) Then
                ObjApp.Scalars.Item(aspenId).Value("") = 1
            End If
            If InStr(1, tubeSheetType, "integral", vbTextCompare) Then
                ObjApp.Scalars.Item(aspenId).Value("") = 2
            End If
            ' "non-connected gap" contains "connected gap", so this test excludes it. Example:
            ' "non-connected gap" fails here and gets 4 below, while "connected gap" alone gets 3.
            If InStr(1, tubeSheetType, "connected gap", vbTextCompare) <> 0 And InStr(1, tubeSheetType, "non-connected gap", vbTextCompare) = 0 Then
                ObjApp.Scalars.Item(aspenId).Value("") = 3
            End If
            If InStr(1, tubeSheetType, "non-connected gap", vbTextCompare) Then
                ObjApp.Scalars.Item(aspenId).Value("") = 4
            End If
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubeSheetThickness <> 0 Then
            ' The single thickness goes to both the front and the rear tubesheet items.
            aspenId = "TshFrThk"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(tubeSheetThickness, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            aspenId = "TshReThk"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(tubeSheetThickness, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If baffleType <> "" Then
            aspenId = "BafType"
            ' The same ordered substring search: "single" gives 1, "double" 2, "unbaffled" 3 and
            ' "rod" 4, with later matches winning.
            If InStr(1, baffleType, "single", vbTextCompare) Then
                ObjApp.Scalars.Item(aspenId).Value("") = 1
            End If
            If InStr(1, baffleType, "double", vbTextCompare) Then
                ObjApp.Scalars.Item(aspenId).Value("") = 2
            End If
            If InStr(1, baffleType, "unbaffled", vbTextCompare) Then
                ObjApp.Scalars.Item(aspenId).Value("") = 3
            End If
            If InStr(1, baffleType, "rod", vbTextCompare) Then
                ObjApp.Scalars.Item(aspenId).Value("") = 4
            End If
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        ' The cut percentage is written only for single-segmental baffles, as read, on both paths.
        If InStr(1, baffleType, "single", vbTextCompare) <> 0 Then
            If baffleCutHeightDiameterPercent <> 0 Then
                aspenId = "BafCutPerc"
                ObjApp.Scalars.Item(aspenId).ValuePureSI = baffleCutHeightDiameterPercent
                ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
        End If
        If baffleThickness <> 0 Then
            aspenId = "BafThk"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(baffleThickness, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If baffleSpacing <> 0 Then
            aspenId = "BafSpcCC"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(baffleSpacing, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If inletBaffleSpacing <> 0 Then
            aspenId = "BafSpcIn"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(inletBaffleSpacing, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If shellBaffleClearance <> 0 Then
            aspenId = "ClrBafShl"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(shellBaffleClearance, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubeBaffleClearance <> 0 Then
            aspenId = "ClrBafTube"
            ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(tubeBaffleClearance, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If numberTubePassPerShell <> 0 Then
            aspenId = "TubePassNum"
            ObjApp.Scalars.Item(aspenId).Value("") = numberTubePassPerShell
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubePassLayout <> "" Then
            aspenId = "TubePassLayout"
            ' Ordered and case-insensitive: "quadrant" gives 1, "mixed" 2 and "ribbon" 3.
            If InStr(1, tubePassLayout, "quadrant", vbTextCompare) Then
                ObjApp.Scalars.Item(aspenId).Value("") = 1
            End If
            If InStr(1, tubePassLayout, "mixed", vbTextCompare) Then
                ObjApp.Scalars.Item(aspenId).Value("") = 2
            End If
            If InStr(1, tubePassLayout, "ribbon", vbTextCompare) Then
                ObjApp.Scalars.Item(aspenId).Value("") = 3
            End If
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If numberSealStripPair <> 0 Then
            aspenId = "SealStripNum"
            ObjApp.Scalars.Item(aspenId).Value("") = numberSealStripPair
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If numberTubeRemovalTieRod <> 0 Then
            aspenId = "TieRodNum"
            ObjApp.Scalars.Item(aspenId).Value("") = numberTubeRemovalTieRod
            ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If shellInletNozzleInDia <> 0 Then
            aspenId = "NozActualIDSS"
            ' Nozzle arrays are indexed from 1: 1 for inlet, 2 for outlet and 3 for drain.
            ' Shell-side positions use SS ids and tube-side positions use TS ids.
            ObjApp.Arrays.Item(aspenId).ValuesPureSI(1) = ToSI(shellInletNozzleInDia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Arrays.Item(aspenId).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If shellOutletNozzleInDia <> 0 Then
            aspenId = "NozActualIDSS"
            ObjApp.Arrays.Item(aspenId).ValuesPureSI(2) = ToSI(shellOutletNozzleInDia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Arrays.Item(aspenId).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If shellDrainNozzleInDia <> 0 Then
            aspenId = "NozActualIDSS"
            ObjApp.Arrays.Item(aspenId).ValuesPureSI(3) = ToSI(shellDrainNozzleInDia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Arrays.Item(aspenId).Source(3) = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubeInletNozzleInDia <> 0 Then
            aspenId = "NozActualIDTS"
            ObjApp.Arrays.Item(aspenId).ValuesPureSI(1) = ToSI(tubeInletNozzleInDia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Arrays.Item(aspenId).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubeOutletNozzleInDia <> 0 Then
            aspenId = "NozActualIDTS"
            ObjApp.Arrays.Item(aspenId).ValuesPureSI(2) = ToSI(tubeOutletNozzleInDia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Arrays.Item(aspenId).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If tubeDrainNozzleInDia <> 0 Then
            aspenId = "NozActualIDTS"
            ObjApp.Arrays.Item(aspenId).ValuesPureSI(3) = ToSI(tubeDrainNozzleInDia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            ObjApp.Arrays.Item(aspenId).Source(3) = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If shellInletNozzleNumber <> 0 Then
            aspenId = "NozNumSS"
            ' Only the shell-side counts are written here, into NozNumSS at the same indices.
            ObjApp.Arrays.Item(aspenId).Values(1, "") = shellInletNozzleNumber
            ObjApp.Arrays.Item(aspenId).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If shellOutletNozzleNumber <> 0 Then
            aspenId = "NozNumSS"
            ObjApp.Arrays.Item(aspenId).Values(2, "") = shellOutletNozzleNumber
            ObjApp.Arrays.Item(aspenId).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If
        If shellDrainNozzleNumber <> 0 Then
            aspenId = "NozNumSS"
            ObjApp.Arrays.Item(aspenId).Values(3, "") = shellDrainNozzleNumber
            ObjApp.Arrays.Item(aspenId).Source(3) = ATVInterfacesVB.ATVDataSource.ATVUserInput
        End If

        '*********************************************
        For i As Short = 0 To 2
            ' Nozzles 1-3 map to NozImpTypeSS elements 1-3, which are set to 2 where protection is
            ' present. ImpProtType, ImpPltDiam and ImpPltThk are single scalars, so when more than
            ' one nozzle carries them, the last nozzle in the loop wins. For example, diameters 6
            ' and 8 on nozzles 1 and 2 leave 8.
            If impingementProtection(i) Then
                aspenId = "NozImpTypeSS"
                ObjApp.Arrays.Item(aspenId).Values(i + 1, "") = 2
                ObjApp.Arrays.Item(aspenId).Source(i + 1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' Case-insensitive: "CircularPlate" contains "circular" and gives 1, and a type
            ' containing "rectang" gives 2.
            If InStr(1, impingementProtectionType(i), "circular", vbTextCompare) Then
                aspenId = "ImpProtType"
                ObjApp.Scalars.Item(aspenId).Value("") = 1
                ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If InStr(1, impingementProtectionType(i), "rectang", vbTextCompare) Then
                aspenId = "ImpProtType"
                ObjApp.Scalars.Item(aspenId).Value("") = 2
                ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If impingementProtectionOutDia(i) <> 0 Then
                aspenId = "ImpPltDiam"
                ObjApp.Scalars.Item(aspenId).ValuePureSI = ToSI(impingementProtectionOutDia(i), ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If impingementProtectionThickness(i) <> 0 Then
                aspenId = "ImpPltThk"
                ' Thickness goes through Value("") with the ToSI result, while the diameter above
                ' uses ValuePureSI.
                ObjApp.Scalars.Item(aspenId).Value("") = ToSI(impingementProtectionThickness(i), ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                ObjApp.Scalars.Item(aspenId).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes one stream's property curves: fixed settings, one reference pressure per curve, then
    ''' twelve arrays of 5 curves by 24 points each. Ids take the suffix CS for index 0 and HS
    ''' otherwise, e.g. "TempCS". Zero entries are skipped, so a real zero, such as 0 °F or a vapor
    ''' fraction of 0, leaves the target's default in place.
    ''' </summary>
    Private Sub saveThermodynamicProps(ByRef ObjApp As ATVDataServer.ATVApp, ByRef strm_index As Short)
        Dim i As Short, j As Short, nCurves As Short
        Dim prop_ID As String
        Dim strmSuffix As String

        nCurves = 5
        ' Every loop below overwrites this before it is used.
        j = 24
        If strm_index = 0 Then
            strmSuffix = "CS"
        Else
            strmSuffix = "HS"
        End If

        ' Four fixed settings are written on every call. NumPtsOnCrv (24) and NumCurv (5) match
        ' the loop bounds below.
        prop_ID = "DBToBeUsed" & strmSuffix
        ObjApp.Scalars.Item(prop_ID).Value("") = 4
        ObjApp.Scalars.Item(prop_ID).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        prop_ID = "TempRangeOpt" & strmSuffix
        ObjApp.Scalars.Item(prop_ID).Value("") = 2
        ObjApp.Scalars.Item(prop_ID).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        prop_ID = "NumPtsOnCrv" & strmSuffix
        ObjApp.Scalars.Item(prop_ID).Value("") = 24
        ObjApp.Scalars.Item(prop_ID).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
        prop_ID = "NumCurv" & strmSuffix
        ObjApp.Scalars.Item(prop_ID).Value("") = 5
        ObjApp.Scalars.Item(prop_ID).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

        'Pressure Reference
        For i = 1 To nCurves
            ' Each curve's reference pressure is row 0 of its Pressure table, stored at array
            ' index i (1-5). Pressures in other rows are not written.
            If Pressure(i - 1, 0, strm_index) <> 0 Then
                prop_ID = "PresRef" & strmSuffix
                ObjApp.Arrays.Item(prop_ID).ValuesPureSI(i) = ToSI(Pressure(i - 1, 0, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                ObjApp.Arrays.Item(prop_ID).Source(i) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
        Next

        'Temperature
        For i = 1 To nCurves
            For j = 1 To 24
                If Temperature(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "Temp" & strmSuffix
                    ' A flat 1-based index: curve 1 point 1 gives 1, curve 2 point 1 gives 25, and
                    ' curve 5 point 24 gives 120. Curves 6-12 and rows 25-30 of the read arrays
                    ' are not written.
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = ToSI(Temperature(i - 1, j - 1, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        'Liq Density
        For i = 1 To nCurves
            For j = 1 To 24
                If LiquidDensityAtPT(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "DensLiq" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ' On the English path densities convert from lb/ft³ to kg/m³.
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = ToSI(LiquidDensityAtPT(i - 1, j - 1, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        'Cpl
        For i = 1 To nCurves
            For j = 1 To 24
                If LiquidCpAtPT(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "SpHtLiq" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ' Specific heat converts from Btu/(lb·°F) to J/(kg·K).
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = ToSI(LiquidCpAtPT(i - 1, j - 1, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        'liquid viscosity
        For i = 1 To nCurves
            For j = 1 To 24
                If LiquidViscosityAtPT(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "ViscLiq" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ' On the English path viscosity converts from mPa·s to Pa·s.
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = ToSI(LiquidViscosityAtPT(i - 1, j - 1, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        ' liquid thermal conductivity
        For i = 1 To nCurves
            For j = 1 To 24
                If LiquidThermalConductivityAtPT(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "ThCoLiq" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ' Conductivity converts from Btu/(hr·ft·°F) to W/(m·K).
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = ToSI(LiquidThermalConductivityAtPT(i - 1, j - 1, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        ' liquid surface tension
        For i = 1 To nCurves
            For j = 1 To 24
                If LiquidSurfaceTensionAtPT(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "SuTeLiq" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ' Surface tension skips ToSI and goes into ValuePureSI as read, on both paths.
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = LiquidSurfaceTensionAtPT(i - 1, j - 1, strm_index)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        'Liquid Enthalpy
        For i = 1 To nCurves
            For j = 1 To 24
                If EnthalpyAtPT(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "HtLdEnth" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ' Enthalpy converts from Btu/lb to J/kg. The source is EnthalpyAtPT.
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = ToSI(EnthalpyAtPT(i - 1, j - 1, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        'Vapor Wt Fraction
        For i = 1 To nCurves
            For j = 1 To 24
                If VaporWtFrac(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "VapFrc" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ' Vapor weight fraction is dimensionless and is written as read.
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = VaporWtFrac(i - 1, j - 1, strm_index)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        'Vapor Density
        For i = 1 To nCurves
            For j = 1 To 24
                If VaporDensityAtPT(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "DensVap" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = ToSI(VaporDensityAtPT(i - 1, j - 1, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        'Vapor Cp
        For i = 1 To nCurves
            For j = 1 To 24
                If VaporCpAtPT(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "SpHtVap" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = ToSI(VaporCpAtPT(i - 1, j - 1, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        'Vapor Viscosity
        For i = 1 To nCurves
            For j = 1 To 24
                If VaporViscosityAtPT(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "ViscVap" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = ToSI(VaporViscosityAtPT(i - 1, j - 1, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

        'Vapor Thermal conductivity
        For i = 1 To nCurves
            For j = 1 To 24
                If VaporThermalConductivityAtPT(i - 1, j - 1, strm_index) <> 0 Then
                    prop_ID = "ThCoVap" & strmSuffix
                    Dim index As Short = CShort((((i - 1) * 24) + j))
                    ObjApp.Arrays.Item(prop_ID).ValuesPureSI(index) = ToSI(VaporThermalConductivityAtPT(i - 1, j - 1, strm_index), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                    ObjApp.Arrays.Item(prop_ID).Source(index) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            Next
        Next

    End Sub

End Class
