' Builds a new case from heat-exchanger values already parsed into class fields, converts each
' imperial value to SI, and saves the case to the requested path. Two helpers run first,
' Special_Code_No_Unit and then Properties_Translate_English, and the second one is given the hot-
' and cold-side last-row indexes. The method then writes scalars and array slots by name on the
' shared theApp case, converting each value through the late-bound CUNIT object and tagging it as
' user input. After that it runs the sort, duplicate-delete and clear passes on the property data,
' and then saves. xArrayName is set before each named write, so the single Catch can report which
' item the run stopped on.
Option Strict Off
Option Explicit On

Imports ATVDataServer
Imports ATVInterfacesVB

Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Public Class CStxFileConvertor
    ''' <summary>
    ''' Fills a new case from values already read into class fields and converts each one from
    ''' imperial to SI. Every assignment also marks its source as user input, and the case is saved
    ''' to EdrFileName. Returns 0 on success, or -1 with errorMsg naming the item that failed.
    ''' Nothing is saved when any step fails.
    ''' </summary>
    Private Function SaveAsEdrFile_English(ByRef EdrFileName As String, ByRef errorMsg As String) As Integer
        '---------------------------------------------------------------------------------------------
        ' This subroutine maps data from .STX files into the appropriate databanks of the .edr file
        '---------------------------------------------------------------------------------------------
        Dim xArrayName As String

        ' HotArrayLast and ColdArrayLast start at 0 and go to Properties_Translate_English first.
        ' The sort, delete and clear passes later take them in whatever state that call leaves
        ' them.
        Dim HotArrayLast As Short 'indicates index of last row containing data in array
        Dim ColdArrayLast As Short 'indicates index of last row containing data in array
        ' These counts start at the default 0. The delete passes receive them before the clear
        ' passes do, so each clear pass gets the count as it stands after its delete pass.
        Dim HotDelRowCount As Short 'indicates number of repeated data rows deleted from array
        Dim ColdDelRowCount As Short 'indicates number of repeated data rows deleted from array
        ' ATVSer loads and saves the case, and theApp is the loaded case whose Scalars and Arrays
        ' are filled by name. The Finally block releases both on every path.
        Dim ATVSer As ATVService
        Dim theApp As ATVApp

        ' CUNIT is declared As Object, so under Option Strict Off each UnitConvert call is bound
        ' at run time. A wrong member or argument shows up only as an exception inside the Try
        ' block.
        Dim CUNIT As Object 'unit conversion object

        ' Only -1 from a helper counts as failure. On success the function returns whatever
        ' Properties_Translate_English returned, because iReturn is not reset afterwards.
        Dim iReturn As Integer
        HotArrayLast = 0
        ColdArrayLast = 0
        iReturn = 0

        ' Every exception below ends in the one Catch, including the deliberate throws after a
        ' helper fails. That Catch replaces errorMsg with a message built from xArrayName.
        Try
            ATVSer = New ATVService()
            ' The start-up mode is set on the service before any case is loaded through it.
            ATVSer.StartUpMode = 2

            ' Stores the service version in the class-level ATVService_Version_Number field, so
            ' the value outlives ATVSer, which is released in Finally.
            ATVService_Version_Number = ATVSer.VersionPub

            ' Loads a fresh case for the program named by g_ProgramName_STX. Every later write
            ' goes into this in-memory case, and nothing reaches disk until SaveApp.
            theApp = ATVSer.LoadNewApp(g_ProgramName_STX, 1, 1)
            CUNIT = New CUnitConvertor

            'app code
            ' /* Place the special_code( ) function here as the first (special) code executed because users 
            ' will typically have no control over the choice of units */

            iReturn = Special_Code_No_Unit(theApp, CUNIT, xArrayName, errorMsg)
            ' The helper leaves its own message in errorMsg. Copying that message into xArrayName
            ' makes the Catch report it, for example "Error occurs when assigning value to "
            ' followed by the helper's text.
            If iReturn = -1 Then
                xArrayName = errorMsg
                Throw New System.Exception() 'error in calculations
            Else 'success
            End If

            ' Runs only after the unit-free step succeeded. It receives HotArrayLast and
            ' ColdArrayLast, which the sort, delete and clear passes take next.
            iReturn = Properties_Translate_English(theApp, CUNIT, xArrayName, errorMsg, HotArrayLast, ColdArrayLast)
            ' Uses the same failure handoff as the first helper: its message becomes the name
            ' reported by the Catch.
            If iReturn = -1 Then
                xArrayName = errorMsg
                Throw New System.Exception() 'error in calculations
            Else 'success
            End If

            'Vaporizer Belt Slot
            If vapblts = "Y" Then
                ' For vaporizer belt slot area
                If VapBeltAreaIN <> 0 Then
                    ' Slot 1 of this array takes the inlet area and slot 2 the outlet area, each
                    ' under its own zero test. A file with only an outlet area leaves slot 1 at
                    ' the case default. For example, 2 ft² becomes about 0.1858 m².
                    xArrayName = "NozVapBltSlotAreaSS"
                    theApp.Arrays(xArrayName).szValuesPureSI(1) = CUNIT.UnitConvert(VapBeltAreaIN, ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft2_2_m2)
                    theApp.Arrays(xArrayName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
                ' For vaporizer belt slot area
                If VapBeltAreaOut <> 0 Then
                    xArrayName = "NozVapBltSlotAreaSS"
                    theApp.Arrays(xArrayName).szValuesPureSI(2) = CUNIT.UnitConvert(VapBeltAreaOut, ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft2_2_m2)
                    theApp.Arrays(xArrayName).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            End If

            'Twisted Tape
            ' to check for twisted tapes in exchanger
            If Tape = "Y" Then
                ' tape thickness
                If TapeThk <> 0 Then
                    ' Written only when Tape is "Y" and the thickness is nonzero. The value is
                    ' converted from inches to metres.
                    xArrayName = "TwstTapeThk"
                    theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TapeThk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                    theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
                'Calculate Twist Ratio (pitch of tape every 360 in tube length(translated from file))
                If (thk <> 0 And yTwist <> 0 And tod <> 0) Then
                    ' The pitch is yTwist × (tod − 2 × thk) × 2 in inches, then converted to
                    ' metres. With tod 1.0, thk 0.1 and yTwist 5, this gives 5 × 0.8 × 2 = 8 in,
                    ' which is 0.2032 m. All three inputs must be nonzero, so a zero wall
                    ' thickness skips this item entirely.
                    xArrayName = "TwstTape360DegPitch"
                    theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(yTwist * (tod - 2 * thk) * 2, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                    theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If
            End If
            'tube wall elastic modulus
            If tubmod <> 0 Then
                ' Converted from psi to Pa. For example, 29,000,000 psi becomes about 2.0e11 Pa.
                xArrayName = "TubeModElast"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(tubmod, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'Hot Side Inputs
            ' Total mass flow rate
            If WT <> 0 Then
                ' Throughout this method a zero test treats 0 as "no value" and leaves the case's
                ' own value in place. The example: 10,000 lb/hr becomes about 1.26 kg/s.
                xArrayName = "FlRaHS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(WT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_hr_2_kg_s)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' hot side inlet temp
            xArrayName = "TempInHS"
            ' The temperature writes below have no zero test. A 0 °F field is therefore stored as
            ' a real value of about 255.37 K.
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TIN, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            ' lowest allowed outlet temperature
            xArrayName = "TempLowHS"
            ' TempLowHS receives the same TIN value as TempInHS, and TempHighHS below receives the
            ' same TOUT value as TempOutHS. For example, TIN 212 °F puts 373.15 K into both the
            ' inlet and the low item.
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TIN, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            ' outlet temperature
            xArrayName = "TempOutHS"
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TOUT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            ' maximum allowed outlet temperature
            xArrayName = "TempHighHS"
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TOUT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            ' inlet pressure
            If PP1 <> 0 Then
                ' The same PP1 value is written again later to slot 1 of PresRefHS, under the same
                ' zero test.
                xArrayName = "PresOperInHS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(PP1, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' estimated pressure drop
            If PD <> 0 Then
                ' Converted from psi to Pa and written only when PD is nonzero.
                xArrayName = "EstPrDrHS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(PD, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' equivalent thermal fouling resistance allowance
            xArrayName = "FoulResHS"
            ' Fouling resistance has no zero test either, so an empty entry is written as 0 with
            ' the user-input source.
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(HOTFF, ENUM_UNIT_CONVERT_TYPE.enum_Unit_hrft2F_Btu_2_m2K_W)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            'Cold Side Inputs
            ' Total mass flow rate
            If WT_cld <> 0 Then
                ' The cold side mirrors the hot side item for item, using the _cld fields. It has
                ' the same zero tests and the same unconditional temperature and fouling writes.
                xArrayName = "FlRaCS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(WT_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_hr_2_kg_s)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' cold side inlet temp
            xArrayName = "TempInCS"
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TIN_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            'lowest allowed outlet temp
            xArrayName = "TempLowCS"
            ' As on the hot side, the low item repeats the inlet temperature and the high item
            ' below repeats the outlet temperature.
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TIN_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            ' outlet temperature
            xArrayName = "TempOutCS"
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TOUT_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            ' maximum allowed outlet temperature
            xArrayName = "TempHighCS"
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TOUT_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            ' inlet pressure
            If PP1_cld <> 0 Then
                xArrayName = "PresOperInCS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(PP1_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' estimated pressure drop
            If PD_cld <> 0 Then
                xArrayName = "EstPrDrCS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(PD_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            'equivalent thermal fouling resistance allowance
            xArrayName = "FoulResCS"
            ' Converted from hr·ft²·°F/Btu to m²·K/W. For example, 0.001 becomes about 0.000176.
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(CLDFF, ENUM_UNIT_CONVERT_TYPE.enum_Unit_hrft2F_Btu_2_m2K_W)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' TIME TO START DUMPING THE DATA

            'Geometry
            If maxdia <> 0 Then
                ' maximum allowed shell diameter
                xArrayName = "ShlDiaMax"
                ' Shell and spacing limits are converted from inches to metres. For example, 36 in
                ' becomes 0.9144 m.
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(maxdia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If maxbp <> 0 Then
                ' maximum allowed center-to-center baffle spacing
                xArrayName = "BafSpcCCMax"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(maxbp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' TUBELENGTH   - tube length
            If tubel <> 0 Then
                xArrayName = "TubeLng"
                ' Tube length is read in feet, unlike the inch-based lengths around it. For
                ' example, 20 ft becomes 6.096 m.
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(tubel, ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If tod <> 0 Then
                xArrayName = "TubeOD"
                ' TubeOD and TubeWallThk come from the same tod and thk fields that fed the
                ' twist-pitch formula. Because that formula reads the fields and not these items,
                ' the write order does not matter.
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(tod, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If thk <> 0 Then
                'wall thickness
                xArrayName = "TubeWallThk"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(thk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If pitch <> 0 Then
                ' center-to-center separation (ie) triangular pitch, pitch dim, etc
                xArrayName = "TubePitch"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(pitch, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            'Operating Conditions
            ' Design Pressure including pressure margin
            If hotdp <> 0 Then
                xArrayName = "PresDsgnHS"
                ' Design pressures are converted from psi to Pa, and a zero field leaves the case
                ' value untouched.
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(hotdp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If clddp <> 0 Then
                xArrayName = "PresDsgnCS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(clddp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'Corrosion allowances
            xArrayName = "CorrHS"
            ' The corrosion allowances have no zero test. The hot side reads ca and the cold side
            ' reads dCorrCS. For example, 0.125 in becomes 0.003175 m.
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(ca, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            xArrayName = "CorrCS"
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(dCorrCS, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            'Baffle Spacings
            ' Average spacing between baffles, center to center
            If cbp <> 0 Then
                ' The three baffle spacings are tested separately, so any one of them can be
                ' written while the others keep their case values.
                xArrayName = "BafSpcCC"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(cbp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' Inlet baffle spacing (from center of baffle to face of TUBE or TUBESHEET
            If ibp <> 0 Then
                xArrayName = "BafSpcIn"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(ibp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If obp <> 0 Then
                ' Outlet baffle spacing (from center of baffle to face of TUBE or TUBESHEET
                xArrayName = "BafSpcOut"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(obp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'Shell 
            ' shell ID - for data table only, not engine
            If sid <> 0 Then
                xArrayName = "ShlID"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(sid, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' shell to outer tube limit clearance
            If dsotl <> 0 Then
                xArrayName = "ClrShlOTL"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(dsotl, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' kettle/U-bend bundle shell ID- for data table only, not engine
            If kdia <> 0 Then
                xArrayName = "KetlID"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(kdia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'design temperatures
            xArrayName = "TempDsgnCS"
            ' Design temperatures are written without a zero test, like the operating temperatures
            ' above.
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(dTempDsgnCS, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            xArrayName = "TempDsgnHS"
            theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(dTempDsgnHS, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            'baffles
            If bsclr <> 0 Then
                ' Clearances and baffle thickness are converted from inches to metres, each
                ' skipped when zero.
                xArrayName = "ClrBafShl"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(bsclr, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If tbclr <> 0 Then
                xArrayName = "ClrBafTube"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(tbclr, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If bafthk <> 0 Then
                'baffle thickness
                xArrayName = "BafThk"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(bafthk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'Low Finned Tubes
            If finthk <> 0 Then
                xArrayName = "TubeFinThk"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(finthk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            'Tubes
            If tubek <> 0 Then
                ' Converted from Btu/hr·ft·°F to W/m·K. For example, 26 becomes about 45.
                xArrayName = "TubeThCond"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(tubek, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            'When there is no value input at screen (=nothing in EDR file) the 
            'value is shown as "0" in the .stx/.edr file.
            If tubden <> 0 Then
                xArrayName = "TubeDensity"
                ' Converted from lb/ft³ to kg/m³. For example, 555 becomes about 8890.
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(tubden, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' Nozzles
            If cidia <> 0 Then
                ' inlet nozzle inside diameter: set by the user.
                xArrayName = "NozActualIDTS"
                ' For both nozzle arrays, slot 1 takes the inlet diameter and slot 2 the outlet
                ' diameter, each under its own zero test.
                theApp.Arrays(xArrayName).szValuesPureSI(1) = CUNIT.UnitConvert(cidia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Arrays(xArrayName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If codia <> 0 Then
                xArrayName = "NozActualIDTS"
                theApp.Arrays(xArrayName).szValuesPureSI(2) = CUNIT.UnitConvert(codia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Arrays(xArrayName).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If sidia <> 0 Then
                xArrayName = "NozActualIDSS"
                theApp.Arrays(xArrayName).szValuesPureSI(1) = CUNIT.UnitConvert(sidia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Arrays(xArrayName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If sodia <> 0 Then
                xArrayName = "NozActualIDSS"
                theApp.Arrays(xArrayName).szValuesPureSI(2) = CUNIT.UnitConvert(sodia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Arrays(xArrayName).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'Heat Transfer Coefficients
            If HI <> 0 Then
                ' The single HI value is copied into all three hot-side coefficient items. For
                ' example, 100 Btu/hr·ft²·°F becomes about 567.8 W/m²·K in each.
                xArrayName = "HTCSpecLiqHS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(HI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
                xArrayName = "HTCSpec2PhHS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(HI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
                xArrayName = "HtcSpecVapHS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(HI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If ho <> 0 Then
                ' The ho value is likewise copied into all three cold-side coefficient items.
                xArrayName = "HTCSpecLiqCS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(ho, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
                xArrayName = "HTCSpec2PhCS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(ho, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
                xArrayName = "HTCSpecVapCS"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(ho, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'Tubesheet
            If TubesheetThk <> 0 Then
                ' TubesheetThk feeds both TshFrThk and TshReThk under the same test, so either
                ' both items are written or neither is.
                xArrayName = "TshFrThk"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TubesheetThk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If TubesheetThk <> 0 Then
                xArrayName = "TshReThk"
                theApp.Scalars(xArrayName).ValuePureSI = CUNIT.UnitConvert(TubesheetThk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                theApp.Scalars(xArrayName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' These passes run only after every field write, in a fixed order: both sorts, then
            ' both deletes, then both clears. If one of them throws, the Catch reports whichever
            ' item name xArrayName still holds from the last write.
            Insertion_Sorting_HotSide(theApp, HotArrayLast)
            Insertion_Sorting_ColdSide(theApp, ColdArrayLast)
            Delete_Repeated_Data_HotSide(theApp, HotArrayLast, HotDelRowCount)
            Delete_Repeated_Data_ColdSide(theApp, ColdArrayLast, ColdDelRowCount)
            ClearRedundantData_HotSide(theApp, HotDelRowCount, HotArrayLast)
            ClearRedundantData_ColdSide(theApp, ColdDelRowCount, ColdArrayLast)

            'Advanced Shell & Tube
            'number of geometrically congruent curves in the heat flow path through the shell
            xArrayName = "NumCurvHS"
            ' This constant 1 is written through Value rather than ValuePureSI. It is not
            ' unit-converted and no Source is set.
            theApp.Scalars(xArrayName).Value("") = 1
            xArrayName = "NumCurvCS"
            theApp.Scalars(xArrayName).Value("") = 1

            'Shared GasBanks
            If PP1 <> 0 Then
                ' Only slot 1 of each reference-pressure array is written, and it reuses the inlet
                ' pressure already written to PresOperInHS or PresOperInCS.
                xArrayName = "PresRefHS"
                theApp.Arrays(xArrayName).szValuesPureSI(1) = CUNIT.UnitConvert(PP1, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                theApp.Arrays(xArrayName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If PP1_cld <> 0 Then
                xArrayName = "PresRefCS"
                theApp.Arrays(xArrayName).szValuesPureSI(1) = CUNIT.UnitConvert(PP1_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                theApp.Arrays(xArrayName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' Clearing the name before saving keeps a SaveApp failure from being reported under
            ' the last data item.
            xArrayName = ""
            ATVSer.SaveApp(EdrFileName, 0)
            ' errorMsg is emptied only after the save returns. Any text the helpers left in it on
            ' success therefore does not reach the caller.
            errorMsg = ""

        Catch ex As System.Exception
            ' The exception object itself is dropped. The caller sees only -1 and the message
            ' built from xArrayName.
            iReturn = -1
            errorMsg = "Error occurs when assigning value to " & xArrayName
        Finally
            ' The case, the service and the converter references are dropped on both the success
            ' and the failure path.
            theApp = Nothing
            ATVSer = Nothing
            CUNIT = Nothing
        End Try

        ' Returns the helper's result after a successful save, or -1 from the Catch.
        SaveAsEdrFile_English = iReturn

    End Function 'SaveAsEdrFile_English
End Class
