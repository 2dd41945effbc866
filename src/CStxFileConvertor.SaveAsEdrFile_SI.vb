' Builds a data-server application from values already held by the converter, converts each value
' through CUnitConvertor into the unit its ENUM_UNIT_CONVERT_TYPE names, and saves the application
' as an EDR file. SaveAsEdrFile_SI first runs two helper passes, Special_Code_No_Unit and
' Properties_Translate_SI, and then writes scalar and array entries section by section, each
' looked up by a name string and marked as user input. Most entries are written only when their
' source field is non-zero, while the TempIn, TempLow, TempOut, TempHigh, FoulRes, Corr and
' TempDsgn entries are always written. The hot and cold side tables are then sorted, de-duplicated
' and cleared in a fixed order before the reference pressures are set and the file is saved. Any
' exception makes the function return -1 with a message that names the entry being written.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.IO
Imports System
Imports ATVDataServer
Imports ATVInterfacesVB


Partial Public Class CStxFileConvertor
    '****************************************************************
    'Purpose: Save STX condition to EDR file and convert SI units to customary units
    '****************************************************************
    Private Function SaveAsEdrFile_SI(ByRef EdrFileName As String, ByRef errorMsg As String) As Integer
        ' FunName holds the name of the entry about to be written, so it must be set before each
        ' Scalars or Arrays lookup. The Catch block appends it to the error message, and after a
        ' helper failure it carries that helper's error text instead.
        Dim FunName As String = vbNullString
        ' These counters start at zero. They are passed to the duplicate-removal calls near the
        ' end and then to the clearing calls that follow them.
        Dim ColdDelRowCount As Short = 0
        Dim HotDelRowCount As Short = 0
        ' A k of -1 from either helper, or from the Catch block, marks failure, and k is what the
        ' function returns.
        Dim k As Integer = 0
        Dim HotArrayLast As Short = 0
        Dim ColdArrayLast As Short = 0
        ' theService creates the application and performs the final save. theApp is the object
        ' whose Scalars and Arrays collections receive every value below.
        Dim theService As ATVService
        Dim theApp As ATVApp
        ' Each *_2_* enum names the unit of the source variable and the SI unit stored.
        Dim objUnitConvert As Object

        ' All steps share one Try block. The deliberate Throw statements after helper failures end
        ' at the same Catch as any exception raised by a lookup, a conversion or the save.
        Try
            theService = New ATVService()
            ' ATVService_Version_Number is assigned from the service here, and this method does
            ' not read it again.
            ATVService_Version_Number = theService.VersionPub
            ' LoadNewApp returns the application this method fills. Any entry skipped below by a
            ' zero test keeps whatever value it had when created.
            theApp = theService.LoadNewApp(g_ProgramName_STX, 1, 1)

            ' objUnitConvert is declared As Object, so every UnitConvert call below is bound at
            ' run time. A wrong member or argument therefore fails only when that line runs, and
            ' it is then reported through the Catch block.
            objUnitConvert = New CUnitConvertor

            '---------Special Properties, assign values in SI units----------------------------------------------
            k = Special_Code_No_Unit(theApp, objUnitConvert, FunName, errorMsg)
            ' On failure the helper's errorMsg is copied into FunName. The bare exception then
            ' sends control to the Catch, which rebuilds errorMsg around that text.
            If k = -1 Then
                FunName = errorMsg
                Throw New Exception
            End If
            ' This call must run before the sorting steps below, because HotArrayLast and
            ' ColdArrayLast are passed here and then used for sorting. On success its k becomes
            ' the function's return value.
            k = Properties_Translate_SI(theApp, objUnitConvert, FunName, errorMsg, HotArrayLast, ColdArrayLast)
            ' Same failure path as above. A successful result here replaces the k returned by
            ' Special_Code_No_Unit.
            If k = -1 Then
                FunName = errorMsg
                Throw New Exception
            End If


            '------------Hot Side Detailed Geometry-----------------------------------
            If vapblts = "Y" Then
                ' Both belt areas are written only when vapblts equals "Y". They share one array:
                ' VapBeltAreaIN goes to index 1 and VapBeltAreaOut to index 2. Values are stored
                ' as text through CStr, and Source is set per index, so a single non-zero input
                ' marks only its own slot.
                If VapBeltAreaIN <> 0.0 Then
                    FunName = "NozVapBltSlotAreaSS"
                    theApp.Arrays(FunName).szValuesPureSI(1) = CStr(objUnitConvert.UnitConvert( _
                                           VapBeltAreaIN, ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2_2_m2))
                    theApp.Arrays(FunName).Source(1) = ATVDataSource.ATVUserInput
                End If

                If VapBeltAreaOut <> 0.0 Then
                    FunName = "NozVapBltSlotAreaSS"
                    theApp.Arrays(FunName).szValuesPureSI(2) = CStr(objUnitConvert.UnitConvert( _
                                           VapBeltAreaOut, ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2_2_m2))
                    theApp.Arrays(FunName).Source(2) = ATVDataSource.ATVUserInput
                End If
            End If


            ' Both tape entries depend on Tape equalling "Y". Any other value leaves TwstTapeThk
            ' and TwstTape360DegPitch untouched, even when the tape fields are non-zero.
            If Tape = "Y" Then
                If TapeThk <> 0.0 Then
                    FunName = "TwstTapeThk"
                    theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                           TapeThk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                    theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
                End If


                ' The pitch is derived rather than copied: tod minus twice thk (the same thk later
                ' written as TubeWallThk), times yTwist, times 2, and the product is converted as
                ' millimetres. For example, tod = 25, thk = 2 and yTwist = 3 give 3 × (25 − 4) × 2
                ' = 126 before conversion. Because the test requires all three fields to be
                ' non-zero, a missing one skips the entry rather than storing a zero pitch.
                If thk <> 0.0 And yTwist <> 0.0 And tod <> 0.0 Then
                    FunName = "TwstTape360DegPitch"
                    theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert(
                                                            yTwist * (tod - 2 * thk) * 2, _
                                                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                    theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
                End If


            End If

            ' In this and most blocks below, a zero source field means the value was not supplied:
            ' the entry is neither converted nor marked as user input, so its created value stays.
            If tubmod <> 0.0 Then
                FunName = "TubeModElast"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert(tubmod, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If
            '------------Hot Side Operating Conditions-----------------------------------
            If WT <> 0.0 Then
                ' The hot-side flow entry is converted with the kg/h to kg/s type and, like the
                ' other optional fields, is skipped when WT is zero.
                FunName = "FlRaHS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       WT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_h_2_kg_s)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If

            ' The four temperature entries on each side have no zero test, so a source value of 0
            ' is still converted and stored as user input. TIN fills both TempInHS and TempLowHS,
            ' and TOUT fills both TempOutHS and TempHighHS.
            FunName = "TempInHS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   TIN, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            FunName = "TempLowHS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   TIN, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            FunName = "TempOutHS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   TOUT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            FunName = "TempHighHS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   TOUT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            ' Both pressure entries on this side are optional and use the kPa to Pa type. PP1 is
            ' also used again near the end for PresRefHS.
            If PP1 <> 0.0 Then
                FunName = "PresOperInHS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   PP1, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            If PD <> 0.0 Then
                FunName = "EstPrDrHS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   PD, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            ' FoulResHS is written unconditionally from HOTFF with the m2·°C/W to m2·K/W
            ' conversion type.
            FunName = "FoulResHS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   HOTFF, ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2c_w_2_m2K_W)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            'Optional
            '------------Cold Side Operating Conditions-----------------------------------
            If WT_cld <> 0.0 Then
                ' The cold side follows the hot side's layout field for field, using the _cld
                ' variables and the CS entry names.
                FunName = "FlRaCS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       WT_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_h_2_kg_s)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If

            ' As on the hot side, TIN_cld fills both TempInCS and TempLowCS and TOUT_cld fills
            ' both TempOutCS and TempHighCS, with no zero test.
            FunName = "TempInCS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   TIN_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            FunName = "TempLowCS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   TIN_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            FunName = "TempOutCS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   TOUT_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            FunName = "TempHighCS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   TOUT_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            ' PP1_cld feeds PresOperInCS here and PresRefCS near the end; both are skipped when it
            ' is zero.
            If PP1_cld <> 0.0 Then
                FunName = "PresOperInCS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   PP1_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If


            If PD_cld <> 0.0 Then
                FunName = "EstPrDrCS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   PD_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            ' FoulResCS is unconditional, like its hot-side counterpart.
            FunName = "FoulResCS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   CLDFF, ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2c_w_2_m2K_W)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            '------------Enclosure Geoemtry-----------------------------------

            If maxdia <> 0.0 Then
                ' The enclosure limits, like most lengths in this method, are converted with the
                ' mm to m type, so maxdia and maxbp are expected in millimetres.
                FunName = "ShlDiaMax"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       maxdia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If


            If maxbp <> 0.0 Then
                FunName = "BafSpcCCMax"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       maxbp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            '------------Tube Bank ------------------------------------------------------
            If tubel <> 0.0 Then
                ' TubeLng is the one length converted with the m to m type, so tubel is expected
                ' in metres, while tod, thk and pitch below are expected in millimetres.
                FunName = "TubeLng"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       tubel, ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If
            If tod <> 0.0 Then
                ' TubeOD is written here and again in the tubesheet section from the same tod with
                ' the same conversion.
                FunName = "TubeOD"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   tod, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            If thk <> 0.0 Then
                FunName = "TubeWallThk"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       thk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            If pitch <> 0.0 Then
                FunName = "TubePitch"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       pitch, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            ' The design pressures use the kPa to Pa type and are skipped when zero.
            If hotdp <> 0.0 Then
                FunName = "PresDsgnHS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       hotdp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If
            If clddp <> 0.0 Then
                FunName = "PresDsgnCS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       clddp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If

            ' CorrCS and CorrHS take dCorrCS and ca without a zero test, so a zero allowance is
            ' stored as user input.
            FunName = "CorrCS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   dCorrCS, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            FunName = "CorrHS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   ca, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            '------------Spacing-----------------------------------
            If cbp <> 0.0 Then
                ' The three baffle spacings and the shell inside diameter below are independent
                ' optional writes; any subset may be supplied.
                FunName = "BafSpcCC"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       cbp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If
            If ibp <> 0.0 Then
                FunName = "BafSpcIn"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       ibp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            If obp <> 0.0 Then
                FunName = "BafSpcOut"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       obp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If
            If sid <> 0.0 Then
                FunName = "ShlID"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       sid, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            ' ClrShlOTL is written only when dsotl is non-zero.
            If dsotl <> 0.0 Then
                FunName = "ClrShlOTL"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       dsotl, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            ' KetlID follows the same pattern, written from kdia only when it is non-zero.
            If kdia <> 0.0 Then
                FunName = "KetlID"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       kdia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If
            ' Both design temperatures are written unconditionally with the °C to K type, like the
            ' operating temperatures.
            FunName = "TempDsgnCS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   dTempDsgnCS, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            FunName = "TempDsgnHS"
            theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                   dTempDsgnHS, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            ' Baffle-to-shell and baffle-to-tube clearances are optional millimetre values.
            If bsclr <> 0.0 Then
                FunName = "ClrBafShl"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert(
                                           bsclr, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If

            If tbclr <> 0.0 Then
                FunName = "ClrBafTube"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert(
                                           tbclr, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If


            '------------Tubesheet-----------------------------------
            'reinstated



            If bafthk <> 0.0 Then
                ' BafThk is written only when bafthk is non-zero.
                FunName = "BafThk"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       bafthk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            ' This second write of TubeOD stores the same converted tod as the earlier one, so the
            ' result is unchanged whichever write runs last.
            If tod <> 0.0 Then
                FunName = "TubeOD"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       tod, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If

            ' TubeFinThk is written only when finthk is non-zero.
            If finthk <> 0.0 Then
                FunName = "TubeFinThk"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       finthk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput

            End If

            ' Thermal conductivity uses the W/m·°C to W/m·K type, and density uses a kg/m3 to
            ' kg/m3 type.
            If tubek <> 0.0 Then
                FunName = "TubeThCond"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       tubek, ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If

            If tubden <> 0.0 Then
                FunName = "TubeDensity"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       tubden, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If

            '------------Nozzle----------------------

            If cidia <> 0.0 Then
                ' Each nozzle array has two slots. NozActualIDTS takes cidia in index 1 and codia
                ' in index 2, and NozActualIDSS takes sidia in index 1 and sodia in index 2. Each
                ' slot is written and marked only when its own field is non-zero.
                FunName = "NozActualIDTS"
                theApp.Arrays(FunName).szValuesPureSI(1) = CStr(objUnitConvert.UnitConvert( _
                                       cidia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m))
                theApp.Arrays(FunName).Source(1) = ATVDataSource.ATVUserInput
            End If


            If codia <> 0.0 Then
                FunName = "NozActualIDTS"
                theApp.Arrays(FunName).szValuesPureSI(2) = CStr(objUnitConvert.UnitConvert( _
                                       codia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m))
                theApp.Arrays(FunName).Source(2) = ATVDataSource.ATVUserInput
            End If

            If sidia <> 0.0 Then
                FunName = "NozActualIDSS"
                theApp.Arrays(FunName).szValuesPureSI(1) = CStr(objUnitConvert.UnitConvert( _
                                       sidia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m))
                theApp.Arrays(FunName).Source(1) = ATVDataSource.ATVUserInput
            End If

            If sodia <> 0.0 Then
                FunName = "NozActualIDSS"
                theApp.Arrays(FunName).szValuesPureSI(2) = CStr(objUnitConvert.UnitConvert( _
                                          sodia, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m))
                theApp.Arrays(FunName).Source(2) = ATVDataSource.ATVUserInput

            End If

            '------------Heat Transfer Coefficient----------------------

            If HI <> 0.0 Then
                ' The single value HI fills the liquid, two-phase and vapour fields on this side.
                FunName = "HTCSpecLiqHS"
                ' The three hot-side entries are written back to back from the same conversion of
                ' HI, so they always hold equal values.
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                                       HI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
                FunName = "HTCSpec2PhHS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                                       HI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
                FunName = "HtcSpecVapHS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                                       HI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If
            ' The cold side mirrors the HI block: ho fills its liquid, two-phase and vapour
            ' entries with one conversion type.
            If ho <> 0.0 Then
                FunName = "HTCSpecLiqCS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                                       ho, ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
                FunName = "HTCSpec2PhCS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                                       ho, ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
                FunName = "HTCSpecVapCS"
                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                                       ho, ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If

            '------------Thickness------------------------
            'reinstated
            If TubesheetThk <> 0.0 Then
                ' One TubesheetThk fills both TshFrThk and TshReThk. The two tests are identical,
                ' so either both entries are written or neither is.
                FunName = "TshFrThk"

                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       TubesheetThk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If

            If TubesheetThk <> 0.0 Then
                FunName = "TshReThk"

                theApp.Scalars(FunName).ValuePureSI = objUnitConvert.UnitConvert( _
                                       TubesheetThk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                theApp.Scalars(FunName).Source = ATVDataSource.ATVUserInput
            End If

            '********************set Tee data to datasever*************************************************************************************
            Call Insertion_Sorting_HotSide(theApp, HotArrayLast)
            ' The hot and cold tables each pass through three stages: sort, remove repeated rows,
            ' then clear what is left. HotDelRowCount and ColdDelRowCount go from the delete call
            ' into the clear call, and all three stages use the ArrayLast values filled by
            ' Properties_Translate_SI. The stages must therefore stay in this order, after that
            ' helper has run.
            Call Insertion_Sorting_ColdSide(theApp, ColdArrayLast)
            Call Delete_Repeated_Data_HotSide(theApp, HotArrayLast, HotDelRowCount)
            Call Delete_Repeated_Data_ColdSide(theApp, ColdArrayLast, ColdDelRowCount)
            Call ClearRedundantData_HotSide(theApp, HotDelRowCount, HotArrayLast)
            Call ClearRedundantData_ColdSide(theApp, ColdDelRowCount, ColdArrayLast)


            ' Both curve counts are set to 1 through Value rather than ValuePureSI, with no unit
            ' conversion and no Source assignment. They are written after the table clean-up.
            FunName = "NumCurvHS"
            theApp.Scalars(FunName).Value() = 1
            FunName = "NumCurvCS"
            theApp.Scalars(FunName).Value() = 1

            '-----Pressure Reference-----------

            If PP1 <> 0 Then
                ' PresRefHS repeats the PP1 conversion used for PresOperInHS and stores it in
                ' index 1 of an array. Unlike the earlier array writes there is no CStr, so the
                ' number reaches the string slot through Visual Basic's implicit conversion.
                FunName = "PresRefHS"
                theApp.Arrays(FunName).szValuesPureSI(1) = objUnitConvert.UnitConvert( _
                                            PP1, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)
                theApp.Arrays(FunName).Source(1) = ATVDataSource.ATVUserInput
            End If

            ' Cold-side counterpart, written only when PP1_cld is non-zero.
            If PP1_cld <> 0 Then
                FunName = "PresRefCS"
                theApp.Arrays(FunName).szValuesPureSI(1) = objUnitConvert.UnitConvert( _
                                            PP1_cld, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)
                theApp.Arrays(FunName).Source(1) = ATVDataSource.ATVUserInput
            End If

            ' FunName is cleared before saving, so a failure inside SaveApp produces the error
            ' prefix with no entry name.
            FunName = ""
            ' All the values above were written into theApp, and this call writes the EDR file to
            ' EdrFileName.
            theService.SaveApp(EdrFileName)
            ' errorMsg is cleared only after a successful save. Any earlier failure reaches the
            ' Catch and leaves its rebuilt message in place instead.
            errorMsg = ""
        Catch ex As Exception
            ' Every exception ends here with k set to -1, whether it was thrown on purpose or
            ' raised by a lookup, a conversion or the save. The exception object is dropped, so
            ' FunName is the only detail kept.
            k = -1
            errorMsg = """Error occurs when assigning value to " & FunName
        Finally
            ' Runs on success and on failure alike. The three references are released by setting
            ' them to Nothing; no close or dispose call is made.
            theApp = Nothing
            theService = Nothing
            objUnitConvert = Nothing
        End Try

        ' Callers should test for -1. On success errorMsg is empty and k holds the value
        ' Properties_Translate_SI returned.
        Return k
    End Function

End Class
