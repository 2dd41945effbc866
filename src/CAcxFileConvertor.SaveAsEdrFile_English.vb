' Builds a new ATV application from the case data held in this class's fields and saves it as an
' EDR file. SaveAsEdrFile_English first runs Special_Code. It then fills the TS table column by
' column: an inlet and an outlet column when QV, QL and QTP select one of three cases, and, in the
' QTP case, up to five more columns at TC1 to TC5, each from two end values through Formula_Liquid
' or Formula_Vapor. Tube, fin, fan, nozzle, OT and fouling items follow, then sort, duplicate and
' clean-up calls run before Ve.SaveApp. Any failure returns -1 with a message naming the item
' being written.
Partial Public Class CAcxFileConvertor

    ''' <summary>
    ''' Returns ErrNo, which is -1 after any exception and otherwise whatever Special_Code returned.
    ''' On success errorMsg ends as an empty string; on failure it holds a message naming the item
    ''' being written. EdrFileName is only read in this method, as the target path handed to
    ''' SaveApp.
    ''' </summary>
    Private Function SaveAsEdrFile_English(ByRef EdrFileName As String, ByRef errorMsg As String) As Integer
        Dim Ve As ATVDataServer.ATVService
        Dim m_App As ATVDataServer.ATVApp
        ' Declared without a type, so Convertor is an Object and every UnitConvert call below is
        ' bound at run time. A misspelt member or an unsuitable argument fails only when that line
        ' runs, and the failure then lands in the Catch.
        Dim Convertor
        ' Starts at 0 and is then replaced by Special_Code's result. Only the Catch sets it to -1,
        ' so on success the method returns whatever code Special_Code produced.
        Dim ErrNo As Integer = 0
        ' Given no value in this method; it is only passed to Delete_Repeated_Data and then to
        ' ClearRedundantData near the end.
        Dim retVal As Int16
        ' Holds the name of the ATV item about to be written, set just before each write so that
        ' the Catch can report which item failed. After a failed Special_Code it holds that
        ' routine's error text instead.
        Dim item_id As String
        ' Counts the TS table columns. It is raised before each new point, so the first column
        ' lands at index 1, and its final value tells the post-processing calls how many columns
        ' exist. Example: the QTP case with TC1 ≠ TIN, QC2 and QC3 non-zero, QC4 zero and TC5 ≠
        ' TOUT gives 2 + 1 + 2 + 1 = 6.
        Dim col_count As Int16 = 0

        ' Everything from creating the service to the save sits in this one Try, so a failure at
        ' any step, even the first call, turns into ErrNo -1.
        Try
            Ve = New ATVDataServer.ATVService
            ' The service version is kept in the class-level ATVService_Version_Number field
            ' rather than in a local.
            ATVService_Version_Number = Ve.VersionPub
            ' All scalar and array writes below go through m_App; the file itself is written at
            ' the end by Ve.SaveApp.
            m_App = Ve.LoadNewApp(g_ProgramName_ACX, 1, 1)

            Convertor = New CUnitConvertor()
            ' Special_Code runs with the application and the converter before any TS data is
            ' written. A result of -1 means failure: its errorMsg text is copied into item_id and
            ' the throw jumps to the Catch, so the final message is the fixed prefix followed by
            ' Special_Code's own text.
            ErrNo = Special_Code(m_App, Convertor, item_id, errorMsg)
            If ErrNo = -1 Then
                item_id = errorMsg
                Throw New Exception
            End If

            item_id = "NumCurvTS"
            ' The TS curve count is set to "1" before the table is built; it is written again
            ' after the post-processing calls.
            m_App.Scalars.Item(item_id).ValuePureSI = "1"
            ' Marking the Source as ATVUserInput right after the value is the pattern used for
            ' most items in this method.
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            '01/07/2013 Check IM/Sensible only, IM/LATENT only, IM/LS only, IIM/Sensible only, IIM/Latent only, III/Sensible only, and III/Latent only
            If (QV = 0# And QTP = 0#) Then
                ' The cases are tested in order. QV and QTP both zero selects this first case, QL
                ' and QTP both zero the second, and any non-zero QTP the third. If all three are
                ' zero, this first case still runs. If QTP is zero but QV and QL are both
                ' non-zero, no case runs and col_count stays 0.
                col_count = col_count + 1
                item_id = "TempTS"
                ' Column 1 is the TIN point. Every column of the table gets a TempTS entry
                ' converted with the F-to-K setting.
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TIN, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "HtLdEnthTS"
                ' The inlet column's HtLdEnthTS comes from Enthalpy(QL). The outlet column
                ' receives 0, so each non-zero heat load in the table is tied to a point other
                ' than the outlet.
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Enthalpy(QL), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg)
                ' When TIN is below TOUT, a minus sign is prefixed to the stored value; otherwise
                ' the value is left as computed. Example: TIN 100, TOUT 200 and a stored value of
                ' 5000 leave the cell holding "-5000". The same test follows every Enthalpy-based
                ' entry in this method.
                If TIN < TOUT Then m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = "-" + m_App.Arrays.Item(item_id).szValuesPureSI(col_count)
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                '   Liquid specific Heat and viscosity IM/LS, IIM/LS and III/LS
                '   UU1,UU2,RR1,RR2,CC1,CC2,KK1 and KK2 used in LATENT/LS and LS has 
                '      same physical properties
                If TT1 <> TT2 Then
                    ' Liquid items are written only when TT1 and TT2 differ, and each item only
                    ' when both of its end values are non-zero. An item that fails its test is
                    ' left unset in this column, which is not treated as an error.
                    If CC1 <> 0# And CC2 <> 0# Then
                        item_id = "SpHtLiqTS"
                        ' Formula_Liquid turns the two end values into a value at this column's
                        ' temperature. Specific heat and thermal conductivity pass their ends
                        ' straight through; viscosity and density transform them first.
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TIN, CC1, CC2), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (UU1 <> 0#) And (UU2 <> 0#) Then
                        item_id = "ViscLiqTS"
                        ' Viscosity is blended in log space: the logs of UU1 and UU2 go into
                        ' Formula_Liquid and Math.Exp undoes the log afterwards. If the formula
                        ' returned the halfway value, ends of 1 and 4 would give exp((0 +
                        ' 1.386)/2) = 2 rather than 2.5. The non-zero guard keeps Math.Log away
                        ' from zero.
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Liquid(TIN, Math.Log(UU1), _
                            Math.Log(UU2))), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (KK1 <> 0#) And (KK2 <> 0#) Then
                        item_id = "ThCoLiqTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TIN, KK1, KK2), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (RR1 <> 0#) And (RR2 <> 0#) Then
                        item_id = "DensLiqTS"
                        ' Density goes through its reciprocal: 1/RR1 and 1/RR2 are blended and the
                        ' result is inverted back. If the formula returned the halfway value,
                        ' densities 50 and 40 would give 1/((0.02 + 0.025)/2) ≈ 44.4 rather than
                        ' 45. The non-zero guard keeps both reciprocals finite.
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(1.0# / Formula_Liquid(TIN, (1.0# / RR1), (1.0# / RR2)), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                End If

                ' Column 2 is the TOUT point, written with the same items as column 1 but
                ' evaluated at TOUT.
                col_count = col_count + 1

                item_id = "TempTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TOUT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "HtLdEnthTS"
                ' The outlet heat load is a plain 0 in all three cases, so no minus-sign test
                ' follows it.
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 0
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                '   Liquid specific Heat and viscosity IM/LS, IIM/LS and III/LS
                '   UU1,UU2,RR1,RR2,CC1,CC2,KK1 and KK2 used in LATENT/LS and LS has 
                '      same physical properties
                If TT1 <> TT2 Then
                    ' This is the same liquid block as for column 1, now at TOUT. This first case
                    ' never writes VapFrcTS for either column.
                    If CC1 <> 0# And CC2 <> 0# Then
                        item_id = "SpHtLiqTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TOUT, CC1, CC2), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (UU1 <> 0#) And (UU2 <> 0#) Then
                        item_id = "ViscLiqTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Liquid(TOUT, Math.Log(UU1), _
                            Math.Log(UU2))), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (KK1 <> 0#) And (KK2 <> 0#) Then
                        item_id = "ThCoLiqTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TOUT, KK1, KK2), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (RR1 <> 0#) And (RR2 <> 0#) Then
                        item_id = "DensLiqTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(1.0# / Formula_Liquid(TOUT, (1.0# / RR1), (1.0# / RR2)), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                End If

            ElseIf (QL = 0# And QTP = 0#) Then
                ' Second case: again two columns, TIN then TOUT, each with VapFrcTS set to 1 and
                ' only the Formula_Vapor based items.
                col_count = col_count + 1

                item_id = "TempTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TIN, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "VapFrcTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "HtLdEnthTS"
                ' The inlet load uses Enthalpy(QV), with the same minus-sign rule when TIN is
                ' below TOUT.
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Enthalpy(QV), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg)
                If TIN < TOUT Then m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = "-" + m_App.Arrays.Item(item_id).szValuesPureSI(col_count)
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                '   Vapor specific Heat and viscosity IM/LS, IIM/LS and III/LS
                If TT4 <> TT5 Then
                    ' Vapor items need TT4 and TT5 to differ and use the CC4/CC5, UU4/UU5 and
                    ' KK4/KK5 pairs through Formula_Vapor. They mirror the liquid block, with
                    ' viscosity again blended on logs.
                    If CC4 <> 0# And CC5 <> 0# Then
                        item_id = "SpHtVapTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TIN, CC4, CC5), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (UU4 <> 0#) And (UU5 <> 0#) Then
                        item_id = "ViscVapTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Vapor(TIN, Math.Log(UU4), _
                            Math.Log(UU5))), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (KK4 <> 0#) And (KK5 <> 0#) Then
                        item_id = "ThCoVapTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TIN, KK4, KK5), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    ' Vapor density is built from Density_English at each end: TT4 with MW4 and
                    ' TT5 with MW5, both at PP1. All five inputs must be non-zero before any is
                    ' used. The two results are inverted, blended by Formula_Vapor, and the blend
                    ' is inverted back.
                    If (PP1 <> 0#) And (TT4 <> 0#) And (TT5 <> 0#) And (MW4 <> 0#) And (MW5 <> 0#) Then
                        item_id = "DensVapTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1.0# / Formula_Vapor(TIN, (1.0# / Density_English(TT4, MW4, PP1)), (1.0# / Density_English(TT5, MW5, PP1)))
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    item_id = "MolWtVapTS"
                    ' When MW4 and MW5 differ, the molecular weight is blended with Formula_Vapor,
                    ' but only if both are non-zero; when they are equal, MW4 is stored as is.
                    ' Example: MW4 = MW5 = 44 stores 44, while MW4 = 44 with MW5 = 0 writes no
                    ' value for this column.
                    If (MW4 <> MW5) Then
                        If (MW4 <> 0#) And (MW5 <> 0#) Then
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_Vapor(TIN, MW4, MW5)
                        End If
                    Else
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = MW4
                    End If
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If

                ' This is the outlet column of the second case: the same items at TOUT, VapFrcTS 1
                ' and a zero heat load.
                col_count = col_count + 1

                item_id = "TempTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TOUT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "VapFrcTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "HtLdEnthTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 0
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                '   Vapor specific Heat and viscosity IM/LS, IIM/LS and III/LS
                If TT4 <> TT5 Then
                    If CC4 <> 0# And CC5 <> 0# Then
                        item_id = "SpHtVapTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TOUT, CC4, CC5), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (UU4 <> 0#) And (UU5 <> 0#) Then
                        item_id = "ViscVapTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Vapor(TOUT, Math.Log(UU4), _
                            Math.Log(UU5))), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (KK4 <> 0#) And (KK5 <> 0#) Then
                        item_id = "ThCoVapTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TOUT, KK4, KK5), _
                            ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If (PP1 <> 0#) And (TT4 <> 0#) And (TT5 <> 0#) And (MW4 <> 0#) And (MW5 <> 0#) Then
                        item_id = "DensVapTS"
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1.0# / Formula_Vapor(TOUT, (1.0# / Density_English(TT4, MW4, PP1)), (1.0# / Density_English(TT5, MW5, PP1)))
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    item_id = "MolWtVapTS"
                    ' The outlet molecular weight follows the same equal/unequal rule as the
                    ' inlet, evaluated at TOUT.
                    If (MW4 <> MW5) Then
                        If (MW4 <> 0#) And (MW5 <> 0#) Then
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_Vapor(TOUT, MW4, MW5)
                        End If
                    Else
                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = MW4
                    End If
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If

            ElseIf (QTP <> 0#) Then
                ' Third case: the inlet and outlet columns take their VapFrcTS from YC1 and YC5.
                ' Up to five further columns for TC1 to TC5 may follow, each added under its own
                ' test.
                col_count = col_count + 1

                item_id = "TempTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TIN, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "VapFrcTS"
                ' YC1 is stored as given. It also decides which item sets this column receives
                ' below.
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = YC1
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "HtLdEnthTS"
                ' The inlet heat load here comes from Enthalpy(QT); QTP only selects this case and
                ' is not used as a value.
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Enthalpy(QT), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg)
                If TIN < TOUT Then m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = "-" + m_App.Arrays.Item(item_id).szValuesPureSI(col_count)
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                ' Liquid specific Heat and viscosity IM/L, IIM/L and III/L
                '   UU1,UU2,RR1,RR2,CC1,CC2,KK1 and KK2 used in LATENT/LS and LS has 
                '      same physical properties
                If (YC1 < 1.0#) Then
                    ' Liquid items apply only when YC1 is below 1, and vapor items only when YC1
                    ' is above 0. A fraction of 0.3 therefore gets both sets in the same column, 0
                    ' gets liquid items only, and 1 gets vapor items only.
                    If TT1 <> TT2 Then
                        If CC1 <> 0# And CC2 <> 0# Then
                            item_id = "SpHtLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TIN, CC1, CC2), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (UU1 <> 0#) And (UU2 <> 0#) Then
                            item_id = "ViscLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Liquid(TIN, Math.Log(UU1), _
                                Math.Log(UU2))), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (KK1 <> 0#) And (KK2 <> 0#) Then
                            item_id = "ThCoLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TIN, KK1, KK2), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (RR1 <> 0#) And (RR2 <> 0#) Then
                            item_id = "DensLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(1.0# / Formula_Liquid(TIN, (1.0# / RR1), (1.0# / RR2)), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                    End If
                End If

                ' Vapor specific Heat and viscosity IM/L, IIM/L and III/L
                '   UU1,UU2,RR1,RR2,CC1,CC2,KK1 and KK2 used in LATENT/LS and LS has 
                '      same physical properties
                If (YC1 > 0.0#) Then
                    ' The vapor set at TIN is guarded exactly as in the second case.
                    If TT4 <> TT5 Then
                        If CC4 <> 0# And CC5 <> 0# Then
                            item_id = "SpHtVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TIN, CC4, CC5), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (UU4 <> 0#) And (UU5 <> 0#) Then
                            item_id = "ViscVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Vapor(TIN, Math.Log(UU4), _
                                Math.Log(UU5))), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (KK4 <> 0#) And (KK5 <> 0#) Then
                            item_id = "ThCoVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TIN, KK4, KK5), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (PP1 <> 0#) And (TT4 <> 0#) And (TT5 <> 0#) And (MW4 <> 0#) And (MW5 <> 0#) Then
                            item_id = "DensVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1.0# / Formula_Vapor(TIN, (1.0# / Density_English(TT4, MW4, PP1)), (1.0# / Density_English(TT5, MW5, PP1)))
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        item_id = "MolWtVapTS"
                        ' Both molecular weights must be non-zero, or the MolWtVapTS cell for this
                        ' column is left unset.
                        If (MW4 <> 0#) And (MW5 <> 0#) Then
                            ' When TC1 lies strictly between TT5 and TT4, Formula_DewPoint is used
                            ' with the temperature capped at TC1; otherwise plain Formula_Vapor is
                            ' used. Example: with TT4 300, TT5 200 and TC1 250, a TIN of 270 is
                            ' not below 250, so Formula_DewPoint(250, …) is used, while a TIN of
                            ' 230 uses Formula_DewPoint(230, …).
                            If (TT4 > TC1) And (TT5 < TC1) Then
                                If (TIN < TC1) Then
                                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TIN, MW4, MW5)
                                Else
                                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TC1, MW4, MW5)
                                End If
                            Else
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_Vapor(TIN, MW4, MW5)
                            End If
                        End If
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                End If

                ' This is the outlet column of the third case, with VapFrcTS from YC5 and a zero
                ' heat load.
                col_count = col_count + 1

                item_id = "TempTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TOUT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "VapFrcTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = YC5
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "HtLdEnthTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 0
                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                '   Liquid specific Heat and viscosity IM/LS, IIM/LS and III/LS
                '   UU1,UU2,RR1,RR2,CC1,CC2,KK1 and KK2 used in LATENT/LS and LS has 
                '      same physical properties
                If (YC5 < 1.0#) Then
                    ' The liquid set at TOUT is written when YC5 is below 1; the vapor set that
                    ' follows is written when YC5 is above 0.
                    If TT1 <> TT2 Then
                        If CC1 <> 0# And CC2 <> 0# Then
                            item_id = "SpHtLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TOUT, CC1, CC2), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (UU1 <> 0#) And (UU2 <> 0#) Then
                            item_id = "ViscLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Liquid(TOUT, Math.Log(UU1), _
                                Math.Log(UU2))), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (KK1 <> 0#) And (KK2 <> 0#) Then
                            item_id = "ThCoLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TOUT, KK1, KK2), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (RR1 <> 0#) And (RR2 <> 0#) Then
                            item_id = "DensLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(1.0# / Formula_Liquid(TOUT, (1.0# / RR1), (1.0# / RR2)), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                    End If
                End If

                '   Vapor specific Heat and viscosity IM/L, IIM/L and III/L
                '   UU1,UU2,RR1,RR2,CC1,CC2,KK1 and KK2 used in LATENT/LS and LS has 
                '      same physical properties
                If (YC5 > 0.0#) Then
                    If TT4 <> TT5 Then
                        If CC4 <> 0# And CC5 <> 0# Then
                            item_id = "SpHtVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TOUT, CC4, CC5), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (UU4 <> 0#) And (UU5 <> 0#) Then
                            item_id = "ViscVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Vapor(TOUT, Math.Log(UU4), _
                                Math.Log(UU5))), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (KK4 <> 0#) And (KK5 <> 0#) Then
                            item_id = "ThCoVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TOUT, KK4, KK5), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (PP1 <> 0#) And (TT4 <> 0#) And (TT5 <> 0#) And (MW4 <> 0#) And (MW5 <> 0#) Then
                            item_id = "DensVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1.0# / Formula_Vapor(TOUT, (1.0# / Density_English(TT4, MW4, PP1)), (1.0# / Density_English(TT5, MW5, PP1)))
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        item_id = "MolWtVapTS"
                        If (MW4 <> 0#) And (MW5 <> 0#) Then
                            ' This uses the same dew-point rule as the inlet column, with TOUT
                            ' compared against TC1.
                            If (TT4 > TC1) And (TT5 < TC1) Then
                                If (TOUT < TC1) Then
                                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TOUT, MW4, MW5)
                                Else
                                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TC1, MW4, MW5)
                                End If
                            Else
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_Vapor(TOUT, MW4, MW5)
                            End If
                        End If
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                End If

                ' This is the extra point at TC1. It is skipped when TC1 equals TIN, which would
                ' otherwise repeat the inlet temperature in a second column. It has VapFrcTS fixed
                ' at 1 and Enthalpy(QC1), and it receives vapor items only, without any fraction
                ' test.
                If (TC1 <> TIN) Then
                    col_count = col_count + 1

                    item_id = "TempTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TC1, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    item_id = "VapFrcTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    item_id = "HtLdEnthTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Enthalpy(QC1), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg)
                    If TIN < TOUT Then m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = "-" + m_App.Arrays.Item(item_id).szValuesPureSI(col_count)
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    '   Vapor specific Heat and viscosity IM/LS, IIM/LS and III/LS
                    If TT4 <> TT5 Then
                        If CC4 <> 0# And CC5 <> 0# Then
                            item_id = "SpHtVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TC1, CC4, CC5), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (UU4 <> 0#) And (UU5 <> 0#) Then
                            item_id = "ViscVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Vapor(TC1, Math.Log(UU4), _
                                Math.Log(UU5))), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (KK4 <> 0#) And (KK5 <> 0#) Then
                            item_id = "ThCoVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TC1, KK4, KK5), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (PP1 <> 0#) And (TT4 <> 0#) And (TT5 <> 0#) And (MW4 <> 0#) And (MW5 <> 0#) Then
                            item_id = "DensVapTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1.0# / Formula_Vapor(TC1, (1.0# / Density_English(TT4, MW4, PP1)), (1.0# / Density_English(TT5, MW5, PP1)))
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        item_id = "MolWtVapTS"
                        If (MW4 <> 0#) And (MW5 <> 0#) Then
                            ' At TC1 itself no cap is needed for the dew-point formula, since the
                            ' temperature already is TC1.
                            If (TT4 > TC1) And (TT5 < TC1) Then
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TC1, MW4, MW5)
                            Else
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_Vapor(TC1, MW4, MW5)
                            End If
                        End If
                        m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                End If

                ' TC2, TC3 and TC4 are added only when QC2, QC3 or QC4 is non-zero, whereas TC1
                ' and TC5 are gated on temperature. Each of these points carries its own YC2, YC3
                ' or YC4 and the same liquid/vapor split by fraction as the inlet column.
                If QC2 <> 0# Then
                    col_count = col_count + 1
                    item_id = "TempTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TC2, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    item_id = "VapFrcTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = YC2
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    item_id = "HtLdEnthTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Enthalpy(QC2), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg)
                    If TIN < TOUT Then m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = "-" + m_App.Arrays.Item(item_id).szValuesPureSI(col_count)
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    ' Liquid specific Heat and viscosity IM/L, IIM/LS and III/L
                    If (YC2 < 1.0#) Then
                        ' The liquid set at TC2 is written for YC2 below 1, under the same TT1/TT2
                        ' and non-zero end tests as elsewhere.
                        If TT1 <> TT2 Then
                            If CC1 <> 0# And CC2 <> 0# Then
                                item_id = "SpHtLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TC2, CC1, CC2), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (UU1 <> 0#) And (UU2 <> 0#) Then
                                item_id = "ViscLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Liquid(TC2, Math.Log(UU1), _
                                    Math.Log(UU2))), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (KK1 <> 0#) And (KK2 <> 0#) Then
                                item_id = "ThCoLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TC2, KK1, KK2), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (RR1 <> 0#) And (RR2 <> 0#) Then
                                item_id = "DensLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(1.0# / Formula_Liquid(TC2, (1.0# / RR1), (1.0# / RR2)), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                        End If
                    End If

                    ' Vapor specific Heat and viscosity IM/L, IIM/LS and III/LS
                    If (YC2 > 0.0#) Then
                        If TT4 <> TT5 Then
                            If CC4 <> 0# And CC5 <> 0# Then
                                item_id = "SpHtVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TC2, CC4, CC5), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (UU4 <> 0#) And (UU5 <> 0#) Then
                                item_id = "ViscVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Vapor(TC2, Math.Log(UU4), _
                                    Math.Log(UU5))), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (KK4 <> 0#) And (KK5 <> 0#) Then
                                item_id = "ThCoVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TC2, KK4, KK5), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (PP1 <> 0#) And (TT4 <> 0#) And (TT5 <> 0#) And (MW4 <> 0#) And (MW5 <> 0#) Then
                                item_id = "DensVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1.0# / Formula_Vapor(TC2, (1.0# / Density_English(TT4, MW4, PP1)), (1.0# / Density_English(TT5, MW5, PP1)))
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            item_id = "MolWtVapTS"
                            If (MW4 <> 0#) And (MW5 <> 0#) Then
                                ' The dew-point molecular weight is capped at TC1 as for the
                                ' inlet, so a TC2 above TC1 is evaluated at TC1.
                                If (TT4 > TC1) And (TT5 < TC1) Then
                                    If (TC2 < TC1) Then
                                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TC2, MW4, MW5)
                                    Else
                                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TC1, MW4, MW5)
                                    End If
                                Else
                                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_Vapor(TC2, MW4, MW5)
                                End If
                            End If
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                    End If
                End If

                ' The third optional point has the same layout as the TC2 block, using TC3, YC3
                ' and QC3.
                If QC3 <> 0# Then
                    col_count = col_count + 1
                    item_id = "TempTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TC3, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    item_id = "VapFrcTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = YC3
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    item_id = "HtLdEnthTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Enthalpy(QC3), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg)
                    If TIN < TOUT Then m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = "-" + m_App.Arrays.Item(item_id).szValuesPureSI(col_count)
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    ' Liquid specific Heat and viscosity IM/L, IIM/LS and III/L
                    If (YC3 < 1.0#) Then
                        If TT1 <> TT2 Then
                            If CC1 <> 0# And CC2 <> 0# Then
                                item_id = "SpHtLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TC3, CC1, CC2), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (UU1 <> 0#) And (UU2 <> 0#) Then
                                item_id = "ViscLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Liquid(TC3, Math.Log(UU1), _
                                    Math.Log(UU2))), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (KK1 <> 0#) And (KK2 <> 0#) Then
                                item_id = "ThCoLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TC3, KK1, KK2), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (RR1 <> 0#) And (RR2 <> 0#) Then
                                item_id = "DensLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(1.0# / Formula_Liquid(TC3, (1.0# / RR1), (1.0# / RR2)), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                        End If
                    End If

                    ' Vapor specific Heat and viscosity IM/L, IIM/LS and III/LS
                    If (YC3 > 0.0#) Then
                        If TT4 <> TT5 Then
                            If CC4 <> 0# And CC5 <> 0# Then
                                item_id = "SpHtVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TC3, CC4, CC5), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (UU4 <> 0#) And (UU5 <> 0#) Then
                                item_id = "ViscVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Vapor(TC3, Math.Log(UU4), _
                                    Math.Log(UU5))), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (KK4 <> 0#) And (KK5 <> 0#) Then
                                item_id = "ThCoVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TC3, KK4, KK5), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (PP1 <> 0#) And (TT4 <> 0#) And (TT5 <> 0#) And (MW4 <> 0#) And (MW5 <> 0#) Then
                                item_id = "DensVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1.0# / Formula_Vapor(TC3, (1.0# / Density_English(TT4, MW4, PP1)), (1.0# / Density_English(TT5, MW5, PP1)))
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            item_id = "MolWtVapTS"
                            If (MW4 <> 0#) And (MW5 <> 0#) Then
                                If (TT4 > TC1) And (TT5 < TC1) Then
                                    If (TC3 < TC1) Then
                                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TC3, MW4, MW5)
                                    Else
                                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TC1, MW4, MW5)
                                    End If
                                Else
                                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_Vapor(TC3, MW4, MW5)
                                End If
                            End If
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                    End If
                End If

                ' The fourth optional point uses TC4, YC4 and QC4, laid out like TC2 and TC3.
                If QC4 <> 0# Then
                    col_count = col_count + 1
                    item_id = "TempTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TC4, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    item_id = "VapFrcTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = YC4
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    item_id = "HtLdEnthTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Enthalpy(QC4), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg)
                    If TIN < TOUT Then m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = "-" + m_App.Arrays.Item(item_id).szValuesPureSI(col_count)
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    ' Liquid specific Heat and viscosity IM/L, IIM/L and III/L
                    If (YC4 < 1.0#) Then
                        If TT1 <> TT2 Then
                            If CC1 <> 0# And CC2 <> 0# Then
                                item_id = "SpHtLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TC4, CC1, CC2), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (UU1 <> 0#) And (UU2 <> 0#) Then
                                item_id = "ViscLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Liquid(TC4, Math.Log(UU1), _
                                    Math.Log(UU2))), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (KK1 <> 0#) And (KK2 <> 0#) Then
                                item_id = "ThCoLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TC4, KK1, KK2), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (RR1 <> 0#) And (RR2 <> 0#) Then
                                item_id = "DensLiqTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(1.0# / Formula_Liquid(TC4, (1.0# / RR1), (1.0# / RR2)), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                        End If
                    End If

                    ' Vapor specific Heat and viscosity IM/L, IIM/LS and III/LS
                    If (YC4 > 0.0#) Then
                        If TT4 <> TT5 Then
                            If CC4 <> 0# And CC5 <> 0# Then
                                item_id = "SpHtVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TC4, CC4, CC5), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (UU4 <> 0#) And (UU5 <> 0#) Then
                                item_id = "ViscVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Vapor(TC4, Math.Log(UU4), _
                                    Math.Log(UU5))), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (KK4 <> 0#) And (KK5 <> 0#) Then
                                item_id = "ThCoVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Vapor(TC4, KK4, KK5), _
                                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (PP1 <> 0#) And (TT4 <> 0#) And (TT5 <> 0#) And (MW4 <> 0#) And (MW5 <> 0#) Then
                                item_id = "DensVapTS"
                                m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 1.0# / Formula_Vapor(TC4, (1.0# / Density_English(TT4, MW4, PP1)), (1.0# / Density_English(TT5, MW5, PP1)))
                                m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            item_id = "MolWtVapTS"
                            If (MW4 <> 0#) And (MW5 <> 0#) Then
                                If (TT4 > TC1) And (TT5 < TC1) Then
                                    If (TC4 < TC1) Then
                                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TC4, MW4, MW5)
                                    Else
                                        m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_DewPoint(TC1, MW4, MW5)
                                    End If
                                Else
                                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Formula_Vapor(TC4, MW4, MW5)
                                End If
                            End If
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                    End If
                End If

                ' This is the last extra point, at TC5. It is skipped when TC5 equals TOUT. It has
                ' VapFrcTS 0 and Enthalpy(QC5), and it receives liquid items only.
                If TC5 <> TOUT Then
                    col_count = col_count + 1
                    item_id = "TempTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(TC5, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    item_id = "VapFrcTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = 0
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    item_id = "HtLdEnthTS"
                    m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Enthalpy(QC5), ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg)
                    If TIN < TOUT Then m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = "-" + m_App.Arrays.Item(item_id).szValuesPureSI(col_count)
                    m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    ' Liquid specific Heat and viscosity IM/L, IIM/L and III/L
                    If TT1 <> TT2 Then
                        If CC1 <> 0# And CC2 <> 0# Then
                            item_id = "SpHtLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TC5, CC1, CC2), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (UU1 <> 0#) And (UU2 <> 0#) Then
                            item_id = "ViscLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Math.Exp(Formula_Liquid(TC5, Math.Log(UU1), _
                                Math.Log(UU2))), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (KK1 <> 0#) And (KK2 <> 0#) Then
                            item_id = "ThCoLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(Formula_Liquid(TC5, KK1, KK2), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (RR1 <> 0#) And (RR2 <> 0#) Then
                            item_id = "DensLiqTS"
                            m_App.Arrays.Item(item_id).szValuesPureSI(col_count) = Convertor.UnitConvert(1.0# / Formula_Liquid(TC5, (1.0# / RR1), (1.0# / RR2)), _
                                ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)
                            m_App.Arrays.Item(item_id).Source(col_count) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                    End If
                End If
            End If

            item_id = "PrDrAlloOT"
            ' PrDrAlloOT is written from i_sp even when i_sp is zero. Guarded items further down
            ' are left unset by this method when their field is zero.
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_sp, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            '   Fan
            If i_fdiamx <> 0# Then
                ' FanOD is written from i_fdiamx only when it is non-zero.
                item_id = "FanOD"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_fdiamx, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            '   Tube
            'TwistTapeThk is written only when not zero, to show twist tape input
            If (i_del <> 0#) Then
                item_id = "TwistTapeThk"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_del, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If (i_dto <> 0#) Then
                item_id = "arFinTipDia"
                ' The fin tip diameter is the tube OD plus two i_fh. For example, i_dto 1.0 with
                ' i_fh 0.625 gives 1.0 + 2 × 0.625 = 2.25 before conversion. Only i_dto is
                ' checked, so a zero i_fh stores the bare OD.
                m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(i_dto + 2.0# * i_fh, _
                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If (i_dto <> 0#) And (i_xt <> 0) Then
                item_id = "TwistTapePit"
                ' The pitch is i_ytwist times the bore, which is OD minus two wall thicknesses.
                ' For example, i_dto 1.0, i_xt 0.083 and i_ytwist 5 give 5 × 0.834 = 4.17 before
                ' conversion. i_dto and i_xt must be non-zero; i_ytwist is not checked.
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_ytwist * (i_dto - 2.0 * i_xt), _
                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' BundWidMax and BayWidMax are written unconditionally, with the ft-to-m setting.
            item_id = "BundWidMax"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_bunmx, ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft_2_m)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            item_id = "BayWidMax"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_baymx, ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft_2_m)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' i_dto is written both as the TubeOD scalar and as element 1 of arTubeOD, each under
            ' the same non-zero test.
            If (i_dto <> 0#) Then
                item_id = "TubeOD"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_dto, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If (i_dto <> 0#) Then
                item_id = "arTubeOD"
                m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(i_dto, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' The TubeWallThk scalar is written even when i_xt is zero, while the arTubeWallThk
            ' copy below is skipped for zero.
            item_id = "TubeWallThk"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_xt, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If i_xt <> 0# Then
                item_id = "arTubeWallThk"
                m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(i_xt, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' TubeLng is always written from i_L.
            item_id = "TubeLng"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_L, ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft_2_m)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' TubePitFR, TubeThCo and FinThk each go in only when their field is non-zero. Fin
            ' thickness, like OD, has both a scalar and an array copy.
            If i_pt <> 0# Then
                item_id = "TubePitFR"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_pt, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If i_tubek <> 0# Then
                item_id = "TubeThCo"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_tubek, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If i_ft <> 0# Then
                item_id = "FinThk"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_ft, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_ft <> 0# Then
                item_id = "arFinThk"
                m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(i_ft, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_nf <> 0# Then
                item_id = "FinFrequency"
                ' Fin frequency goes through Value and szValues rather than the PureSI members,
                ' and without UnitConvert, so i_nf is stored exactly as held, in the scalar and in
                ' element 1 of the array.
                m_App.Scalars.Item(item_id).Value() = i_nf
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_nf <> 0# Then
                item_id = "arFinFrequency"
                m_App.Arrays.Item(item_id).szValues(1) = i_nf
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' i_fink fills element 1 of arTubeFinThCo only; there is no scalar copy.
            If i_fink <> 0# Then
                item_id = "arTubeFinThCo"
                m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(i_fink, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            '   HX Air inlet cooling
            item_id = "TempAirInlet"
            ' TempAirInlet is always written. VelXside, FlRaAirSide, InletGaugePres and FanPwMax
            ' below are each written only when their field is non-zero.
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_tgin, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If (i_vfs <> 0#) Then
                item_id = "VelXside"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_vfs, ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft_s_2_m_s)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If dFlRaAirSide <> 0# Then
                item_id = "FlRaAirSide"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(dFlRaAirSide, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_hr_2_kg_s)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If dInletGaugePres <> 0# Then
                item_id = "InletGaugePres"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(dInletGaugePres, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If (i_dpwrmx <> 0#) Then
                item_id = "FanPwMax"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_dpwrmx, ENUM_UNIT_CONVERT_TYPE.enum_Unit_hp_2_W)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' Both nozzle diameters share one array: i_diain goes in element 1 and i_diaout in
            ' element 2. Each is set independently, so a zero i_diain with a non-zero i_diaout
            ' leaves element 1 unset.
            If i_diain <> 0# Then
                item_id = "NozActualODTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(i_diain, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_diaout <> 0# Then
                item_id = "NozActualODTS"
                m_App.Arrays.Item(item_id).szValuesPureSI(2) = Convertor.UnitConvert(i_diaout, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Arrays.Item(item_id).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' The integer literal 0 is widened for the comparison, so this test behaves like the
            ' 0# tests around it.
            If (dTubePitRD <> 0) Then
                item_id = "TubePitRD"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(dTubePitRD, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' TubesideFoulThk is written from i_flthk even when it is zero.
            item_id = "TubesideFoulThk"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_flthk, ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            item_id = "TempOT"
            ' TempOT elements 1 and 2 are always written. The SpHtVapOT, ViscVapOT and ThCoVapOT
            ' entries for each element are added only when the matching field is non-zero.
            m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(dTempOT_1, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' Only a non-zero dSpHtVapOT_1 sets NumCurvOT to "1" and puts "1" in VapFrcOT element
            ' 1. A non-zero dSpHtVapOT_2 sets VapFrcOT element 2 the same way but leaves NumCurvOT
            ' alone.
            If (dSpHtVapOT_1 <> 0#) Then
                item_id = "NumCurvOT"
                m_App.Scalars.Item(item_id).ValuePureSI = "1"
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "SpHtVapOT"
                m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(dSpHtVapOT_1, _
                    ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "VapFrcOT"
                m_App.Arrays.Item(item_id).szValuesPureSI(1) = "1"
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            ' The viscosity and conductivity for element 1 do not depend on the specific-heat test
            ' above.
            If dViscVapOT_1 <> 0# Then
                item_id = "ViscVapOT"
                m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(dViscVapOT_1, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If dThCoVapOT_1 <> 0# Then
                item_id = "ThCoVapOT"
                m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(dThCoVapOT_1, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            item_id = "TempOT"
            m_App.Arrays.Item(item_id).szValuesPureSI(2) = Convertor.UnitConvert(dTempOT_2, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            m_App.Arrays.Item(item_id).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If dSpHtVapOT_2 <> 0# Then
                item_id = "SpHtVapOT"
                m_App.Arrays.Item(item_id).szValuesPureSI(2) = Convertor.UnitConvert(dSpHtVapOT_2, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
                m_App.Arrays.Item(item_id).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                item_id = "VapFrcOT"
                m_App.Arrays.Item(item_id).szValuesPureSI(2) = "1"
                m_App.Arrays.Item(item_id).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If dViscVapOT_2 <> 0# Then
                item_id = "ViscVapOT"
                m_App.Arrays.Item(item_id).szValuesPureSI(2) = Convertor.UnitConvert(dViscVapOT_2, ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)
                m_App.Arrays.Item(item_id).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If
            If dThCoVapOT_2 <> 0# Then
                item_id = "ThCoVapOT"
                m_App.Arrays.Item(item_id).szValuesPureSI(2) = Convertor.UnitConvert(dThCoVapOT_2, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
                m_App.Arrays.Item(item_id).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' FlRaTS is written from WT only when it is non-zero.
            If (WT <> 0#) Then
                item_id = "FlRaTS"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(WT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_hr_2_kg_s)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' TIN and TOUT are also written as the TempInTS and TempOutTS scalars,
            ' unconditionally, alongside the TempTS columns.
            item_id = "TempInTS"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(TIN, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' PresOperInTS needs a non-zero PP1, whereas PresRefTS at the end takes PP1 with no
            ' such test.
            If PP1 <> 0# Then
                item_id = "PresOperInTS"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(PP1, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            item_id = "TempOutTS"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(TOUT, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' EstPrDrTS is written from PD only when it is non-zero.
            If PD <> 0# Then
                item_id = "EstPrDrTS"
                m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(PD, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
                m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' FoulResTS, AltdAbvSea, HTCSpecOT and FoulResOT are all written unconditionally.
            item_id = "FoulResTS"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_rfi, ENUM_UNIT_CONVERT_TYPE.enum_Unit_hrft2F_Btu_2_m2K_W)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            item_id = "AltdAbvSea"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_elev, ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft_2_m)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            item_id = "HTCSpecOT"
            m_App.Scalars.Item(item_id).ValuePureSI = _
                Convertor.UnitConvert(i_zhob, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            item_id = "FoulResOT"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_rfo, ENUM_UNIT_CONVERT_TYPE.enum_Unit_hrft2F_Btu_2_m2K_W)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' The single field i_zhi feeds HTCSpecVapTS, HTCSpec2pTS and HTCSpecLiqTS alike.
            item_id = "HTCSpecVapTS"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_zhi, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            item_id = "HTCSpec2pTS"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_zhi, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            item_id = "HTCSpecLiqTS"
            m_App.Scalars.Item(item_id).ValuePureSI = Convertor.UnitConvert(i_zhi, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K)
            m_App.Scalars.Item(item_id).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' These calls run only after every column is in place and receive the final col_count.
            ' The columns were appended in case order (TIN, TOUT, then TC1 to TC5), not by
            ' temperature.
            Insertion_Sorting(m_App, col_count)
            ' retVal, never given a value in this method, is passed here and then to
            ' ClearRedundantData. The call order puts Delete_Repeated_Data before
            ' ClearRedundantData.
            Delete_Repeated_Data(m_App, col_count, retVal)
            ClearRedundantData(m_App, retVal, col_count)

            item_id = "NumCurvTS"
            ' The curve count is set back to 1 after the post-processing, through Value and with
            ' no Source line, so the saved file holds 1 whatever those calls left there.
            m_App.Scalars.Item(item_id).Value() = 1

            'Zero reference pressure for Latent only, Liquid only, Latent/liquid and latent many liquid many
            item_id = "PresRefTS"
            ' Element 1 of PresRefTS takes the converted PP1 directly, including when PP1 is zero.
            m_App.Arrays.Item(item_id).szValuesPureSI(1) = Convertor.UnitConvert(PP1, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa)
            m_App.Arrays.Item(item_id).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' Clearing item_id means an exception from SaveApp yields a message with nothing after
            ' the fixed prefix.
            item_id = ""
            Ve.SaveApp(EdrFileName, 0)
            ' This line is reached only when SaveApp returned normally. It also discards any text
            ' Special_Code left in errorMsg.
            errorMsg = ""

        Catch exp As Exception
            ErrNo = -1
            ' Every exception ends here: the -1 path from Special_Code, a missing item, a failed
            ' conversion or the save. The exception object is dropped, and only item_id survives
            ' in the message.
            errorMsg = "Error occurs when assigning value to " & item_id
        Finally
            ' The three references are released whether or not an error occurred; no other release
            ' of the application or the service happens in this method.
            m_App = Nothing
            Ve = Nothing
            Convertor = Nothing
        End Try

        SaveAsEdrFile_English = ErrNo
    End Function

End Class
