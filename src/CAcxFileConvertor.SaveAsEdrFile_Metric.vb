Imports ATVDataServer
Imports ATVInterfacesVB


Partial Public Class CAcxFileConvertor


    ''' <summary>
    ''' Writes the metric design into a new case and saves it to EdrFileName. Returns -1 on any
    ''' failure, with errorMsg naming the entry being written. On success it returns whatever
    ''' Special_Code returned.
    ''' </summary>
    Private Function SaveAsEdrFile_Metric(ByRef EdrFileName As String, ByRef errorMsg As String) As Integer

        ' strTemp is assigned an entry name before each write and is also the text the Catch block
        ' reports, so its last assignment before a throw decides the error message. Before the
        ' NumCurvTS assignment it holds only what Special_Code leaves in it, or Nothing.
        Dim strTemp As String

        ' vCount is a Short but never goes above 7 here. The liquid-only and vapour-only branches
        ' write two points each. The two-phase branch writes the inlet and outlet, plus at most
        ' one point each for TC1 to TC5.
        Dim vCount As Short
        ' lCount is never assigned in this method, so it keeps the Short default of 0 until it is
        ' handed to Delete_Repeated_Data and ClearRedundantData at the end.
        Dim lCount As Short
        Dim retValue As Integer
        ' acol creates the case through LoadNewApp and writes it out through SaveApp, so the same
        ' service object has to stay alive from the first call to the last.
        Dim acol As ATVService
        Dim ATVApp As ATVApp
        ' Because this is declared As Object, every UnitConvert call is late-bound and returns an
        ' Object. The curve-point writes wrap that result in CStr, while many scalar and array
        ' writes further down pass it straight through.
        Dim unit_conversion As Object

        retValue = 0

        ' vCount is the 1-based index of the last tube-side curve point. Each point increments it
        ' once and then writes all its properties at that index, so the property arrays stay
        ' aligned point by point.
        vCount = 0

        ' Everything from service creation to SaveApp sits in one Try. An exception in any single
        ' write abandons all later writes and skips SaveApp, so this method writes no file unless
        ' every step before the save succeeds.
        Try
            ' If this constructor throws, strTemp is still Nothing. Concatenating Nothing with &
            ' yields an empty string, so the reported message then ends right after "to ".
            acol = New ATVService()
            ' The version is stored in the class field ATVService_Version_Number rather than a
            ' local, so other members of the class can still read it after this method returns.
            ATVService_Version_Number = acol.VersionPub

            ' Every later read and write of case data goes through the ATVApp object returned
            ' here. acol itself is used again only for the final SaveApp.
            ATVApp = acol.LoadNewApp(g_ProgramName_ACX, 1, 1)

            ' Only UnitConvert is called on this object. In each call, the enum argument names the
            ' source and target units, and the first argument is the raw design value in the
            ' source unit.
            unit_conversion = New CUnitConvertor

            'Special Code by intial H3 value.
            retValue = Special_Code(ATVApp, unit_conversion, strTemp, errorMsg)

            ' A -1 from Special_Code stops the run before any curve data is written. Its message
            ' is moved into strTemp because the Catch block rebuilds errorMsg from strTemp.
            If retValue = -1 Then
                strTemp = errorMsg
                ' The thrown exception carries no message of its own. The Catch block ignores ex
                ' and reads only strTemp, which was just loaded with the Special_Code message.
                Throw New Exception
            End If

            ' The count is stored here as the string "1" through ValuePureSI, before any curve
            ' point exists. The later reset near the end uses Value with an integer instead.
            strTemp = "NumCurvTS"
            ATVApp.Scalars(strTemp).ValuePureSI = "1"
            ' Scalars and array entries both get an explicit user-input Source after their value
            ' is stored; the same value-then-Source pairing is kept for every entry in this
            ' method.
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput


            ' Choice of case: with no vapour and no two-phase load the stream is liquid only, and
            ' with no liquid and no two-phase load it is vapour only. Any two-phase load takes the
            ' third branch. With QV, QL and QTP all zero the liquid branch wins. With QV and QL
            ' both nonzero and QTP zero, no branch matches and vCount stays 0.
            If QV = 0# And QTP = 0# Then       'inlet liquid

                ' In the liquid-only branch the inlet point takes index 1 and the outlet point
                ' takes index 2, so vCount leaves this branch as 2.
                vCount = vCount + 1
                strTemp = "TempTS"
                ' TempTS takes kelvin, so 25 °C is written as 298.15 K.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TIN, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                ' Every value write is followed by a Source write at the same index. Keeping the
                ' pair together means no index carries a value without its user-input mark, as
                ' long as the write itself does not throw.
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                ' Enthalpy receives the liquid load QL here. The conversion applied to its result
                ' is named kcal/kg to J/kg, so Enthalpy's output is treated as kcal/kg.
                strTemp = "HtLdEnthTS"
                ' The inlet point carries the full heat load and the outlet point carries 0, so
                ' every load on the curve is measured from the outlet.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Enthalpy(QL), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kg_2_J_kg)))

                ' A stream that heats up (TIN < TOUT) gets a negative load. The sign is made by
                ' prefixing a minus to the value just written, so the plain value must be written
                ' first.
                If TIN < TOUT Then          'Inlet = water
                    ' get_szValuesPureSI reads back the already converted string, so the sign is
                    ' applied after unit conversion. For example, a stored 50000 becomes the
                    ' string "-50000".
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, "-" & ATVApp.Arrays(strTemp).get_szValuesPureSI(vCount))
                End If
                ' The Source is written only after the optional sign step, once the value at this
                ' index is final.
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                ' Liquid properties are written only when the two liquid reference temperatures
                ' TT1 and TT2 differ; when they are equal, the points carry no liquid properties.
                ' Each property also needs both of its reference values nonzero.
                If TT1 <> TT2 Then
                    ' Formula_Liquid receives the point temperature and the two reference values,
                    ' but not TT1 or TT2. The TT1 <> TT2 test above is the only place in this
                    ' method where the reference temperatures are checked.
                    If CC1 <> 0# And CC2 <> 0# Then
                        strTemp = "SpHtLiqTS"
                        ' The point temperature goes to Formula_Liquid unconverted, in the units
                        ' of the input fields; only the result goes through UnitConvert.
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TIN, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    If UU1 <> 0# And UU2 <> 0# Then
                        strTemp = "ViscLiqTS"
                        ' Viscosity is blended on logarithms and exponentiated back. If the
                        ' formula weights the two ends equally, 1 and 4 mPa s give 2 mPa s, not
                        ' 2.5. The nonzero check keeps Math.Log away from 0, where it returns
                        ' negative infinity.
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Liquid(TIN, Math.Log(UU1), Math.Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    ' Thermal conductivity is blended directly on KK1 and KK2, with no logarithm
                    ' or reciprocal step, unlike viscosity and density.
                    If KK1 <> 0# And KK2 <> 0# Then
                        strTemp = "ThCoLiqTS"
                        ' The W/mK to W/mK conversion leaves the number unchanged, but the value
                        ' still passes through UnitConvert and CStr like every other property.
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TIN, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    If RR1 <> 0# And RR2 <> 0# Then
                        strTemp = "DensLiqTS"
                        ' Density is blended as specific volume. If the formula weights the ends
                        ' equally, 800 and 1000 kg/m3 give 1/((1/800 + 1/1000)/2) ≈ 888.9 kg/m3,
                        ' not 900. The nonzero check keeps 1/RR finite.
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(1 / Formula_Liquid(TIN, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If
                End If


                ' The outlet point repeats the inlet's writes at the next index, with TOUT in
                ' place of TIN.
                vCount = vCount + 1
                strTemp = "TempTS"
                ' Same kelvin conversion as the inlet: an outlet of 40 °C is stored as 313.15 K.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TOUT, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                strTemp = "HtLdEnthTS"
                ' The outlet load is the zero reference for all other points.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, 0)
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)


                ' The guards here match the inlet's exactly. So for each liquid property, either
                ' both points carry it or neither does, and only the point temperature differs
                ' between them.
                If TT1 <> TT2 Then
                    If CC1 <> 0# And CC2 <> 0# Then
                        strTemp = "SpHtLiqTS"
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TOUT, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    If UU1 <> 0# And UU2 <> 0# Then
                        strTemp = "ViscLiqTS"
                        ' As at the inlet, the logarithms of UU1 and UU2 are blended at the point
                        ' temperature, here TOUT, and exponentiated back before mPa s is converted
                        ' to Pa s.
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Liquid(TOUT, Math.Log(UU1), Math.Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    End If

                    If KK1 <> 0# And KK2 <> 0# Then
                        strTemp = "ThCoLiqTS"
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TOUT, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    If RR1 <> 0# And RR2 <> 0# Then
                        strTemp = "DensLiqTS"
                        ' The reciprocal blend is evaluated at TOUT, then inverted back to a
                        ' density before the kg/m3 conversion, mirroring the inlet write.
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(1 / Formula_Liquid(TOUT, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If
                End If

            ElseIf QL = 0# And QTP = 0# Then        '(2) inlet vapor

                ' This branch is reached only when QV is nonzero and both QL and QTP are zero. As
                ' in the liquid branch, the inlet gets index 1 and the outlet index 2.
                vCount = vCount + 1
                strTemp = "TempTS"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TIN, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                strTemp = "VapFrcTS"
                ' Both points of the vapour-only case are marked fully vapour.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, 1)
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                strTemp = "HtLdEnthTS"
                ' The vapour-only inlet load comes from QV, where the liquid-only branch used QL.
                ' The same kcal/kg to J/kg conversion follows.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Enthalpy(QV), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kg_2_J_kg)))

                ' The same TIN < TOUT sign rule as the liquid branch applies, so a vapour being
                ' heated also gets a negative inlet load.
                If TIN < TOUT Then 'Vapor
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, "-" & ATVApp.Arrays(strTemp).get_szValuesPureSI(vCount))
                End If
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)


                ' Vapour properties are written only when the two vapour reference temperatures
                ' TT4 and TT5 differ.
                If TT4 <> TT5 Then
                    ' The vapour set mirrors the liquid set but uses CC4/CC5, UU4/UU5 and KK4/KK5
                    ' with Formula_Vapor, gated by TT4 <> TT5 instead of TT1 <> TT2.
                    If CC4 <> 0# And CC5 <> 0# Then
                        strTemp = "SpHtVapTS"
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TIN, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    If UU4 <> 0# And UU5 <> 0# Then
                        strTemp = "ViscVapTS"
                        ' Viscosity is blended on logarithms of UU4 and UU5 here too, so the
                        ' nonzero test keeps Math.Log away from 0.
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Vapor(TIN, Math.Log(UU4), Math.Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    If KK4 <> 0# And KK5 <> 0# Then
                        strTemp = "ThCoVapTS"
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TIN, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    ' This guard keeps a zero pressure, zero reference temperature or zero
                    ' molecular weight out of both Density_Metric calls on the next write.
                    If PP1 <> 0# And TT4 <> 0# And TT5 <> 0# And MW4 <> 0# And MW5 <> 0# Then
                        strTemp = "DensVapTS"
                        ' Vapour density comes from Density_Metric at each reference temperature
                        ' and the common pressure PP1, blended as specific volume. It is written
                        ' without UnitConvert, so the blended value goes in exactly as
                        ' Density_Metric returns it.
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(1 / Formula_Vapor(TIN, 1 / Density_Metric(TT4, MW4, PP1), 1 / Density_Metric(TT5, MW5, PP1))))   '2015 04 16
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    strTemp = "MolWtVapTS"
                    ' Equal reference molecular weights are copied unchanged. Different ones are
                    ' blended at the point temperature, and only when both are nonzero.
                    If MW4 <> MW5 Then
                        ' When MW4 and MW5 differ and either is 0, no molecular weight value is
                        ' written for this point.
                        If MW4 <> 0# And MW5 <> 0# Then
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_Vapor(TIN, MW4, MW5)))
                        End If
                    Else
                        ' When MW4 equals MW5, it is copied as is, with no unit conversion and no
                        ' nonzero test, so two zero values are written as 0.
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(MW4))
                    End If
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                End If


                ' The vapour-only outlet takes index 2 with TOUT, and its load below is the
                ' literal 0, as in the liquid branch.
                vCount = vCount + 1
                strTemp = "TempTS"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TOUT, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                ' The outlet is marked fully vapour with the integer 1, matching the inlet of this
                ' branch.
                strTemp = "VapFrcTS"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, 1)
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                strTemp = "HtLdEnthTS"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, 0)
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)


                ' The outlet point repeats the inlet's TT4 <> TT5 gate, so both points get vapour
                ' properties or neither does.
                If TT4 <> TT5 Then
                    If CC4 <> 0# And CC5 <> 0# Then
                        strTemp = "SpHtVapTS"
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TOUT, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    If UU4 <> 0# And UU5 <> 0# Then
                        strTemp = "ViscVapTS"
                        ' This uses the same logarithmic viscosity blend as the inlet, evaluated
                        ' at TOUT.
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Vapor(TOUT, Math.Log(UU4), Math.Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    If KK4 <> 0# And KK5 <> 0# Then
                        strTemp = "ThCoVapTS"
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TOUT, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    If MW4 <> 0# And MW5 <> 0# Then
                        strTemp = "DensVapTS"
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(1 / Formula_Vapor(TOUT, 1 / Density_Metric(TT4, MW4, PP1), 1 / Density_Metric(TT5, MW5, PP1))))  '2015 04 16
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If

                    strTemp = "MolWtVapTS"
                    If MW4 <> MW5 Then
                        If MW4 <> 0# And MW5 <> 0# Then
                            ' This uses the same rule as the inlet: differing nonzero MW4 and MW5
                            ' are blended at the point temperature, here TOUT.
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_Vapor(TOUT, MW4, MW5)))
                        End If
                    Else
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(MW4))
                    End If
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                End If

            ElseIf QTP <> 0# Then        '(3)PURCHASE SUB

                ' Any nonzero QTP lands here. The inlet is index 1 and the outlet index 2, and up
                ' to five more points follow, for TC1 to TC5.
                vCount = vCount + 1
                strTemp = "TempTS"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TIN, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                strTemp = "VapFrcTS"
                ' In the two-phase case, each point takes its vapour fraction from the design
                ' data: YC1 at the inlet, YC5 at the outlet, and YC2 to YC4 at the intermediate
                ' points.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(YC1))
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                strTemp = "HtLdEnthTS"
                ' The inlet load in this branch comes from QT. QTP itself is never written; it
                ' only selects this branch.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Enthalpy(QT), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kg_2_J_kg)))
                ' The same heating test as the other branches flips the sign of the converted QT
                ' load.
                If TIN < TOUT Then          'Inlet = water
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, "-" & ATVApp.Arrays(strTemp).get_szValuesPureSI(vCount))
                End If
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)


                ' Liquid properties are written only while some liquid is present (vapour fraction
                ' below 1). Vapour properties are written only while some vapour is present
                ' (fraction above 0). A point strictly between 0 and 1 gets both sets.
                If YC1 < 1# Then
                    ' A liquid property at a two-phase point needs three things: a vapour fraction
                    ' below 1, TT1 <> TT2, and both of its own reference values nonzero.
                    If TT1 <> TT2 Then
                        If CC1 <> 0# And CC2 <> 0# Then
                            strTemp = "SpHtLiqTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TIN, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If UU1 <> 0# And UU2 <> 0# Then
                            strTemp = "ViscLiqTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Liquid(TIN, Math.Log(UU1), Math.Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If KK1 <> 0# And KK2 <> 0# Then
                            strTemp = "ThCoLiqTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TIN, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If RR1 <> 0# And RR2 <> 0# Then
                            strTemp = "DensLiqTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(1 / Formula_Liquid(TIN, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If
                    End If
                End If


                ' For example, YC1 = 1 skips the liquid block above and runs this one, YC1 = 0
                ' runs only the liquid block, and YC1 = 0.4 runs both at index 1.
                If YC1 > 0# Then
                    If TT4 <> TT5 Then
                        If CC4 <> 0# And CC5 <> 0# Then
                            strTemp = "SpHtVapTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TIN, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If UU4 <> 0# And UU5 <> 0# Then
                            ' This uses the same logarithmic viscosity blend as the vapour-only
                            ' branch, at TIN.
                            strTemp = "ViscVapTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Vapor(TIN, Math.Log(UU4), Math.Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If KK4 <> 0# And KK5 <> 0# Then
                            strTemp = "ThCoVapTS"
                            ' Conductivity is blended linearly between KK4 and KK5 at TIN, then
                            ' passed through the W/mK identity conversion.
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TIN, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If PP1 <> 0# And TT4 <> 0# And TT5 <> 0# And MW4 <> 0# And MW5 <> 0# Then
                            strTemp = "DensVapTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(1 / Formula_Vapor(TIN, 1 / Density_Metric(TT4, MW4, PP1), 1 / Density_Metric(TT5, MW5, PP1))))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        strTemp = "MolWtVapTS"
                        ' Molecular weight has no TT4 <> TT5 requirement of its own beyond the
                        ' enclosing block, but it does need MW4 and MW5 nonzero before either
                        ' formula is called.
                        If MW4 <> 0# And MW5 <> 0# Then
                            ' When TC1 lies strictly between TT4 and TT5, molecular weight follows
                            ' Formula_DewPoint with the temperature capped at TC1. For example,
                            ' with TC1 = 120 °C and TIN = 140 °C it is evaluated at 120 °C.
                            ' Otherwise it is blended like the other vapour properties.
                            If TT4 > TC1 And TT5 < TC1 Then
                                ' The dew-point path needs TT5 < TC1 < TT4 in that order. If TT4
                                ' is the lower reference temperature, the plain Formula_Vapor
                                ' blend is used even when TC1 lies between them.
                                If TIN < TC1 Then
                                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TIN, MW4, MW5)))
                                Else
                                    ' When TIN equals TC1 this branch is taken, which passes the
                                    ' same temperature either way.
                                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TC1, MW4, MW5)))      '2019 05 02
                                End If
                            Else
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_Vapor(TIN, MW4, MW5)))
                            End If
                        End If
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If
                End If


                ' The two-phase outlet also takes index 2, with temperature TOUT and vapour
                ' fraction YC5.
                vCount = vCount + 1
                strTemp = "TempTS"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TOUT, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                strTemp = "VapFrcTS"
                ' YC5 decides which property sets the outlet receives below, in the same way YC1
                ' did for the inlet.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(YC5))
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                strTemp = "HtLdEnthTS"
                ' As in the single-phase branches, the outlet load is the literal 0 with no
                ' conversion or sign step.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, 0)
                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                ' For example, YC5 = 0 gives the outlet liquid properties only, and YC5 = 0.3
                ' gives it both liquid and vapour properties.
                If YC5 < 1# Then
                    If TT1 <> TT2 Then
                        If CC1 <> 0# And CC2 <> 0# Then
                            strTemp = "SpHtLiqTS"
                            ' The liquid specific heat is evaluated at TOUT, with the same CC1/CC2
                            ' guard and conversion as at the inlet.
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TOUT, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If UU1 <> 0# And UU2 <> 0# Then
                            strTemp = "ViscLiqTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Liquid(TOUT, Math.Log(UU1), Math.Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If KK1 <> 0# And KK2 <> 0# Then
                            strTemp = "ThCoLiqTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TOUT, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If RR1 <> 0# And RR2 <> 0# Then
                            strTemp = "DensLiqTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(1 / Formula_Liquid(TOUT, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If
                    End If
                End If

                ' With YC5 = 1 the liquid block above is skipped and only this vapour block runs
                ' for the outlet.
                If YC5 > 0# Then
                    If TT4 <> TT5 Then
                        If CC4 <> 0# And CC5 <> 0# Then
                            strTemp = "SpHtVapTS"
                            ' This is the vapour specific heat at TOUT, converted from kcal/kgC to
                            ' J/kgK as at the inlet.
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TOUT, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If UU4 <> 0# And UU5 <> 0# Then
                            strTemp = "ViscVapTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Vapor(TOUT, Math.Log(UU4), Math.Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If KK4 <> 0# And KK5 <> 0# Then
                            strTemp = "ThCoVapTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TOUT, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If PP1 <> 0# And TT4 <> 0# And TT5 <> 0# And MW4 <> 0# And MW5 <> 0# Then
                            strTemp = "DensVapTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(1 / Formula_Vapor(TOUT, 1 / Density_Metric(TT4, MW4, PP1), 1 / Density_Metric(TT5, MW5, PP1))))  '2015 04 16
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        strTemp = "MolWtVapTS"
                        If MW4 <> 0# And MW5 <> 0# Then
                            If TT4 > TC1 And TT5 < TC1 Then
                                ' The cap uses TOUT here. With TC1 = 120 and TOUT = 90,
                                ' Formula_DewPoint is evaluated at 90; with TOUT = 130 it is
                                ' evaluated at 120.
                                If TOUT < TC1 Then
                                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TOUT, MW4, MW5)))
                                Else
                                    ' This is reached when TOUT is at or above TC1, so the
                                    ' dew-point formula never sees a temperature above TC1.
                                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TC1, MW4, MW5))) '2019 05 02
                                End If
                            Else
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_Vapor(TOUT, MW4, MW5)))
                            End If
                        End If
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If
                End If


                ' The TC1 point, written with vapour fraction 1 and vapour properties only, is
                ' added only when TC1 differs from TIN. This keeps a second point from landing at
                ' the inlet temperature.
                If TC1 <> TIN Then          'PURCHASE SUB condensing to sensible
                    ' Whether this point exists shifts every later index. With TC1 different from
                    ' TIN it takes index 3, and a TC2 point would then take 4; otherwise TC2 takes
                    ' 3.
                    vCount = vCount + 1
                    strTemp = "TempTS"
                    ' TC1 is converted to kelvin like TIN and TOUT. The point stays wherever it
                    ' lands in the index order until Insertion_Sorting reorders the points.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TC1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    strTemp = "VapFrcTS"
                    ' The TC1 point is marked fully vapour, whatever the value of YC1.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(1))
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    strTemp = "HtLdEnthTS"
                    ' The TC1 point's load comes from QC1 and is negated under the same TIN < TOUT
                    ' test as the inlet load, so every load on the curve shares one sign
                    ' convention.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Enthalpy(QC1), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kg_2_J_kg)))
                    If TIN < TOUT Then          'Inlet = water
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, "-" & ATVApp.Arrays(strTemp).get_szValuesPureSI(vCount))
                    End If
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    ' There is no vapour-fraction test here. The vapour set is written whenever
                    ' TT4 <> TT5, and this point never receives liquid properties.
                    If TT4 <> TT5 Then
                        If CC4 <> 0# And CC5 <> 0# Then
                            strTemp = "SpHtVapTS"
                            ' The vapour specific heat is evaluated at TC1, with the same CC4/CC5
                            ' guard as the inlet and outlet.
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TC1, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If UU4 <> 0# And UU5 <> 0# Then
                            strTemp = "ViscVapTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Vapor(TC1, Math.Log(UU4), Math.Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If KK4 <> 0# And KK5 <> 0# Then
                            strTemp = "ThCoVapTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TC1, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If MW4 <> 0# And MW5 <> 0# Then
                            strTemp = "DensVapTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(1 / Formula_Vapor(TC1, 1 / Density_Metric(TT4, MW4, PP1), 1 / Density_Metric(TT5, MW5, PP1))))  '2015 04 16
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        strTemp = "MolWtVapTS"
                        If MW4 <> 0# And MW5 <> 0# Then
                            ' At the TC1 point the temperature is TC1 itself, so the dew-point
                            ' formula needs no cap here.
                            If TT4 > TC1 And TT5 < TC1 Then
                                ' Formula_DewPoint is called directly with TC1, since this point's
                                ' own temperature is TC1.
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TC1, MW4, MW5)))      '2019 05 02
                            Else
                                ' Outside the TT5 < TC1 < TT4 window, the TC1 point blends MW4 and
                                ' MW5 like the other vapour properties.
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_Vapor(TC1, MW4, MW5)))
                            End If
                        End If
                        ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                    End If
                End If

                '' new VFD 2015 03 26
                If (QC2 <> 0#) Then           '(4) PURCHASE SUB
                    ' Intermediate points TC2 to TC4 are added only when their loads QC2 to QC4
                    ' are nonzero. Each uses its own vapour fraction, YC2 to YC4.
                    vCount = vCount + 1
                    ' TC2, like TC3 and TC4, is not compared with TIN or TOUT; only its load QC2
                    ' decides whether the point is written.
                    strTemp = "TempTS"
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TC2, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    strTemp = "VapFrcTS"
                    ' YC2 chooses this point's property sets exactly as YC1 and YC5 did at the
                    ' inlet and outlet.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(YC2))
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    strTemp = "HtLdEnthTS"
                    ' The same sign rule as the inlet applies, so a heating stream gets the
                    ' negated QC2 load in J/kg.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Enthalpy(QC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kg_2_J_kg)))    '2019 04 25
                    If TIN < TOUT Then          'Inlet = water
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, "-" & ATVApp.Arrays(strTemp).get_szValuesPureSI(vCount))
                    End If
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    ' For example, YC2 = 0.5 writes both the liquid set here and the vapour set
                    ' below at the same index.
                    If YC2 < 1# Then
                        If TT1 <> TT2 Then
                            If CC1 <> 0# And CC2 <> 0# Then
                                strTemp = "SpHtLiqTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TC2, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If UU1 <> 0# And UU2 <> 0# Then
                                strTemp = "ViscLiqTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Liquid(TC2, Math.Log(UU1), Math.Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If KK1 <> 0# And KK2 <> 0# Then
                                strTemp = "ThCoLiqTS"
                                ' The liquid conductivity is blended at TC2 under the same KK1/KK2
                                ' guard as the end points.
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TC2, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If RR1 <> 0# And RR2 <> 0# Then
                                strTemp = "DensLiqTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(1 / Formula_Liquid(TC2, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If
                        End If
                    End If

                    ' The vapour block at TC2 runs only when YC2 is above 0. With YC2 = 0 this
                    ' point carries liquid properties only.
                    If YC2 > 0# Then
                        If TT4 <> TT5 Then
                            If CC4 <> 0# And CC5 <> 0# Then
                                strTemp = "SpHtVapTS"
                                ' The vapour specific heat is evaluated at TC2 with the end
                                ' points' CC4/CC5 guard and conversion.
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TC2, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If UU4 <> 0# And UU5 <> 0# Then
                                strTemp = "ViscVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Vapor(TC2, Math.Log(UU4), Math.Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If KK4 <> 0# And KK5 <> 0# Then
                                strTemp = "ThCoVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TC2, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If MW4 <> 0# And MW5 <> 0# Then
                                strTemp = "DensVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(1 / Formula_Vapor(TC2, 1 / Density_Metric(TT4, MW4, PP1), 1 / Density_Metric(TT5, MW5, PP1))))  '2015 04 16
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            strTemp = "MolWtVapTS"
                            If MW4 <> 0# And MW5 <> 0# Then
                                If TT4 > TC1 And TT5 < TC1 Then
                                    ' The cap at TC1 applies to intermediate points as well:
                                    ' temperatures at or above TC1 are evaluated at TC1.
                                    If TC2 < TC1 Then
                                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TC2, MW4, MW5)))
                                    Else
                                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TC1, MW4, MW5))) '2019 05 02
                                    End If
                                Else
                                    ' When the dew-point window does not apply, molecular weight
                                    ' at TC2 is a plain Formula_Vapor blend.
                                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_Vapor(TC2, MW4, MW5)))
                                End If
                            End If
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If
                    End If

                End If

                ' The TC3 point is added on its own QC3 test, independent of QC2, so TC3 can be
                ' present while TC2 is absent.
                If (QC3 <> 0#) Then           '(4) PURCHASE SUB
                    ' For example, with the TC1 point present and QC2 = 0, this point takes index
                    ' 4.
                    vCount = vCount + 1
                    strTemp = "TempTS"
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TC3, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    strTemp = "VapFrcTS"
                    ' This point's vapour fraction comes from YC3, written as a string through
                    ' CStr.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(YC3))
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    strTemp = "HtLdEnthTS"
                    ' The load comes from QC3, converted from kcal/kg to J/kg and then
                    ' sign-flipped for a heating stream.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Enthalpy(QC3), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kg_2_J_kg)))
                    If TIN < TOUT Then          'Inlet = water
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, "-" & ATVApp.Arrays(strTemp).get_szValuesPureSI(vCount))
                    End If
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    If YC3 < 1# Then
                        If TT1 <> TT2 Then
                            If CC1 <> 0# And CC2 <> 0# Then
                                strTemp = "SpHtLiqTS"
                                ' The liquid specific heat at TC3 uses the same CC1/CC2 references
                                ' as every other point.
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TC3, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If UU1 <> 0# And UU2 <> 0# Then
                                strTemp = "ViscLiqTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Liquid(TC3, Math.Log(UU1), Math.Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If KK1 <> 0# And KK2 <> 0# Then
                                strTemp = "ThCoLiqTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TC3, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If RR1 <> 0# And RR2 <> 0# Then
                                strTemp = "DensLiqTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(1 / Formula_Liquid(TC3, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If
                        End If
                    End If

                    ' Vapour properties at TC3 follow the same YC > 0 and TT4 <> TT5 gates as the
                    ' other two-phase points.
                    If YC3 > 0# Then
                        If TT4 <> TT5 Then
                            If CC4 <> 0# And CC5 <> 0# Then
                                strTemp = "SpHtVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TC3, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If UU4 <> 0# And UU5 <> 0# Then
                                strTemp = "ViscVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Vapor(TC3, Math.Log(UU4), Math.Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If KK4 <> 0# And KK5 <> 0# Then
                                strTemp = "ThCoVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TC3, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If MW4 <> 0# And MW5 <> 0# Then
                                strTemp = "DensVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(1 / Formula_Vapor(TC3, 1 / Density_Metric(TT4, MW4, PP1), 1 / Density_Metric(TT5, MW5, PP1))))  '2015 04 16
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            strTemp = "MolWtVapTS"
                            If MW4 <> 0# And MW5 <> 0# Then
                                If TT4 > TC1 And TT5 < TC1 Then
                                    ' The cap at TC1 also applies to TC3: for example, TC3 = 125
                                    ' with TC1 = 120 evaluates Formula_DewPoint at 120.
                                    If TC3 < TC1 Then
                                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TC3, MW4, MW5)))
                                    Else
                                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TC1, MW4, MW5))) '2019 05 02
                                    End If
                                Else
                                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_Vapor(TC3, MW4, MW5)))
                                End If
                            End If
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If
                    End If

                End If

                ' The TC4 point is likewise independent of QC2 and QC3; only QC4 decides whether
                ' it is added.
                If QC4 <> 0# Then           '(4) PURCHASE SUB
                    ' With every optional point before it present, TC4 takes index 6.
                    vCount = vCount + 1
                    strTemp = "TempTS"
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TC4, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    strTemp = "VapFrcTS"
                    ' YC4 is the vapour fraction for this point and gates its liquid and vapour
                    ' blocks below.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(YC4))
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    strTemp = "HtLdEnthTS"
                    ' QC4 goes through the same conversion and heating-sign step as the other
                    ' intermediate loads.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Enthalpy(QC4), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kg_2_J_kg)))
                    If TIN < TOUT Then          'Inlet = water
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, "-" & ATVApp.Arrays(strTemp).get_szValuesPureSI(vCount))
                    End If
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    ' The liquid block at TC4 needs YC4 below 1, in addition to TT1 <> TT2.
                    If YC4 < 1# Then
                        If TT1 <> TT2 Then
                            If CC1 <> 0# And CC2 <> 0# Then
                                strTemp = "SpHtLiqTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TC4, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If UU1 <> 0# And UU2 <> 0# Then
                                strTemp = "ViscLiqTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Liquid(TC4, Math.Log(UU1), Math.Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If KK1 <> 0# And KK2 <> 0# Then
                                strTemp = "ThCoLiqTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TC4, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If RR1 <> 0# And RR2 <> 0# Then
                                strTemp = "DensLiqTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(1 / Formula_Liquid(TC4, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If
                        End If
                    End If

                    ' The vapour block at TC4 needs YC4 above 0, in addition to TT4 <> TT5.
                    If YC4 > 0# Then
                        If TT4 <> TT5 Then
                            If CC4 <> 0# And CC5 <> 0# Then
                                strTemp = "SpHtVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TC4, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If UU4 <> 0# And UU5 <> 0# Then
                                strTemp = "ViscVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Vapor(TC4, Math.Log(UU4), Math.Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If KK4 <> 0# And KK5 <> 0# Then
                                strTemp = "ThCoVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Vapor(TC4, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            If PP1 <> 0# And TT4 <> 0# And TT5 <> 0# And MW4 <> 0# And MW5 <> 0# Then
                                strTemp = "DensVapTS"
                                ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(1 / Formula_Vapor(TC4, 1 / Density_Metric(TT4, MW4, PP1), 1 / Density_Metric(TT5, MW5, PP1))))   '2015 04 16
                                ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                            End If

                            strTemp = "MolWtVapTS"
                            If MW4 <> 0# And MW5 <> 0# Then
                                If TT4 > TC1 And TT5 < TC1 Then
                                    ' The same rule applies at TC4: it is evaluated at TC4 when
                                    ' below TC1, and at TC1 otherwise.
                                    If TC4 < TC1 Then
                                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TC4, MW4, MW5)))
                                    Else
                                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_DewPoint(TC1, MW4, MW5))) '2019 05 02
                                    End If
                                Else
                                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(Formula_Vapor(TC4, MW4, MW5)))
                                End If
                            End If
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If
                    End If
                End If

                ' The TC5 point, written with vapour fraction 0 and liquid properties only, is
                ' added only when TC5 differs from TOUT. This keeps a second point from landing at
                ' the outlet temperature.
                If TC5 <> TOUT Then          'PURCHASE SUB condensing to sensible
                    ' In a full two-phase run, with TC1 ≠ TIN, QC2, QC3 and QC4 nonzero and TC5 ≠
                    ' TOUT, this point is index 7, the largest value vCount reaches.
                    vCount = vCount + 1
                    strTemp = "TempTS"
                    ' TC5 is converted to kelvin like the other point temperatures before it is
                    ' stored.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(TC5, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    strTemp = "VapFrcTS"
                    ' This point is marked fully liquid with the integer 0, regardless of YC5 at
                    ' the outlet.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, 0)
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    strTemp = "HtLdEnthTS"
                    ' The load comes from QC5 and follows the same kcal/kg to J/kg conversion and
                    ' heating-sign rule.
                    ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Enthalpy(QC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kg_2_J_kg)))
                    If TIN < TOUT Then          'Inlet = water
                        ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, "-" & ATVApp.Arrays(strTemp).get_szValuesPureSI(vCount))
                    End If
                    ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                    ' Only the liquid set is written here, gated by TT1 <> TT2 with no
                    ' vapour-fraction test.
                    If TT1 <> TT2 Then
                        If CC1 <> 0# And CC2 <> 0# Then
                            strTemp = "SpHtLiqTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TC5, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If UU1 <> 0# And UU2 <> 0# Then
                            strTemp = "ViscLiqTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Math.Exp(Formula_Liquid(TC5, Math.Log(UU1), Math.Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If KK1 <> 0# And KK2 <> 0# Then
                            strTemp = "ThCoLiqTS"
                            ' The liquid conductivity at TC5 comes from the same linear blend of
                            ' KK1 and KK2 as the other points.
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(Formula_Liquid(TC5, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If

                        If RR1 <> 0# And RR2 <> 0# Then
                            strTemp = "DensLiqTS"
                            ATVApp.Arrays(strTemp).set_szValuesPureSI(vCount, CStr(unit_conversion.UnitConvert(1 / Formula_Liquid(TC5, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)))
                            ATVApp.Arrays(strTemp).set_Source(vCount, ATVInterfacesVB.ATVDataSource.ATVUserInput)
                        End If
                    End If
                End If

            End If

            ' i_sp is converted from bar to Pa and written with no zero test: 0.5 bar is stored as
            ' 50000 Pa, and 0 is stored as 0 Pa.
            strTemp = "PrDrAlloOT"
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_sp, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_bar_2_Pa)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput


            ' A zero in an optional design field means the value was not given. Guarded entries
            ' are then left unset rather than written as 0.
            If i_fdiamx <> 0# Then
                strTemp = "FanOD"
                ' For example, a 3048 mm value is written as 3.048 m.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_fdiamx, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_del <> 0# Then
                strTemp = "TwistTapeThk"
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_del, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_dto <> 0# Then
                ' The tip diameter has no zero test on i_fh. With i_fh = 0 the stored value is
                ' just the tube OD in metres.
                strTemp = "arFinTipDia"
                ' Fin tip diameter is tube OD plus two fin heights. For example, 25.4 mm + 2 ×
                ' 15.9 mm = 57.2 mm, written as 0.0572 m. Only entry 1 of the array is set.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(1, CStr(unit_conversion.UnitConvert((i_dto + 2 * i_fh), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)))
                ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If

            If i_dto <> 0# And i_xt <> 0# Then
                strTemp = "TwistTapePit"
                ' Tape pitch is i_ytwist times the tube inside diameter, which is OD less two
                ' walls. For example, 5 × (25.4 − 2 × 2.1) = 5 × 21.2 = 106 mm, written as 0.106
                ' m. Both i_dto and i_xt must be nonzero.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_ytwist * (i_dto - 2 * i_xt), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' Unguarded entries such as this one are written even when the design value is 0.
            strTemp = "BundWidMax"
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_bunmx, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_2_m)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            '2018 03 31
            strTemp = "BayWidMax"
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_baymx, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_2_m)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If i_dto <> 0# Then
                strTemp = "TubeOD"
                ' mm to m: 25.4 mm becomes 0.0254 m.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_dto, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_xt <> 0# Then
                strTemp = "TubeWallThk"
                ' i_xt fills both the TubeWallThk scalar and entry 1 of arTubeWallThk under the
                ' same nonzero test; for example, 2.1 mm becomes 0.0021 m in both.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_xt, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_xt <> 0# Then           'need another unit conversion function
                strTemp = "arTubeWallThk"
                ' Unlike the curve-point writes, the converted value goes to set_szValuesPureSI
                ' here without CStr.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(1, unit_conversion.UnitConvert(i_xt, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m))
                ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If

            strTemp = "TubeLng"
            ' TubeLng is unguarded, and the m to m conversion keeps the number, so 9.144 stays
            ' 9.144 and 0 stays 0.
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_L, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_2_m)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If i_pt <> 0# Then
                strTemp = "TubePitFR"
                ' For example, a 63.5 mm pitch is stored as 0.0635 m.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_pt, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_tubek <> 0# Then
                strTemp = "TubeThCo"
                ' The tube conductivity passes through the W/mK identity conversion and is written
                ' only when nonzero.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_tubek, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_ft <> 0# Then
                strTemp = "FinThk"
                ' i_ft feeds both FinThk and entry 1 of arFinThk under identical nonzero tests;
                ' for example, 0.4 mm becomes 0.0004 m.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_ft, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_ft <> 0# Then
                strTemp = "arFinThk"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(1, unit_conversion.UnitConvert(i_ft, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m))
                ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If

            If i_nf <> 0# Then
                strTemp = "FinFrequency"
                ' Fin density goes from per mm to per m: 0.43 fins/mm becomes 430 fins/m.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_nf, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_fins_mm_2_fins_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_nf <> 0# Then
                strTemp = "arFinFrequency"
                ' Entry 1 of arFinFrequency receives the same fins/m value as the FinFrequency
                ' scalar above.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(1, unit_conversion.UnitConvert(i_nf, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_fins_mm_2_fins_m))
                ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If

            If i_fink <> 0# Then
                strTemp = "arTubeFinThCo"
                ' Only entry 1 of arTubeFinThCo is set, from i_fink through the W/mK identity
                ' conversion.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(1, unit_conversion.UnitConvert(i_fink, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK))
                ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If

            strTemp = "TempAirInlet"
            ' The air inlet temperature is written unguarded: 35 °C becomes 308.15 K, and i_tgin =
            ' 0 becomes 273.15 K rather than being left unset.
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_tgin, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            strTemp = "AltdAbvSea"
            ' Altitude is unguarded and goes through the m to m identity conversion, so a 0 value
            ' is still written.
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_elev, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_2_m)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If i_vfs <> 0# Then          '2017 08 17
                strTemp = "VelXside"
                ' The velocity passes through the m/s identity conversion and is written only when
                ' i_vfs is nonzero.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_vfs, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_s_2_m_s)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If dFlRaAirSide <> 0# Then
                strTemp = "FlRaAirSide"
                ' kg/h to kg/s: 36000 kg/h becomes 10 kg/s.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(dFlRaAirSide, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_h_2_kg_s)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If dInletGaugePres <> 0# Then
                strTemp = "InletGaugePres"
                ' The gauge pressure is converted from bar to Pa: 2 bar is stored as 200000 Pa.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(dInletGaugePres, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_bar_2_Pa)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_dpwrmx <> 0# Then
                strTemp = "FanPwMax"
                ' kW to W: a 30 kW limit is stored as 30000 W.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_dpwrmx, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kw_2_W)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'new VFD 2016 07 06
            If i_diain <> 0# Then
                ' i_diain fills entry 1 of the nozzle array and i_diaout fills entry 2, each only
                ' when nonzero.
                strTemp = "NozActualODTS"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(1, unit_conversion.UnitConvert(i_diain, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m))
                ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If

            If i_diaout <> 0# Then
                strTemp = "NozActualODTS"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(2, unit_conversion.UnitConvert(i_diaout, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m))
                ATVApp.Arrays(strTemp).set_Source(2, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If
            '' end of VFD 2016 07 06

            strTemp = "HTCSpecOT"
            ' i_zhob is written unguarded, converted from kcal/(m²·h·°C) to W/(m²·K). At 1.163
            ' W/(m²·K) per unit, 100 becomes 116.3.
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_zhob, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_m2hC_2_W_m2K)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            strTemp = "FoulResOT"
            ' The fouling resistance uses the reciprocal unit, so the same factor divides instead
            ' of multiplying: 0.0002 m²·h·°C/kcal becomes about 0.000172 m²·K/W.
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_rfo, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2hC_kcal_2_m2K_W)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If (dTubePitRD <> 0#) Then
                strTemp = "TubePitRD"
                ' The pitch is written only when dTubePitRD is nonzero; for example, 55 mm is
                ' stored as 0.055 m.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(dTubePitRD, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            strTemp = "HTCSpecVapTS"
            ' i_zhi is unguarded and uses the same kcal to W conversion as HTCSpecOT above.
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_zhi, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_m2hC_2_W_m2K)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput


            strTemp = "TubesideFoulThk"
            ' The fouling thickness is unguarded: 0.5 mm becomes 0.0005 m, and 0 is stored as 0 m.
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_flthk, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If (i_dto <> 0#) Then
                strTemp = "TubeOD"
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_dto, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_pt <> 0# Then
                strTemp = "TubePitFR"
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_pt, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If (i_ft <> 0#) Then
                strTemp = "FinThk"
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_ft, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)

                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If (i_nf <> 0#) Then
                strTemp = "FinFrequency"
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_nf, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_fins_mm_2_fins_m)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            ' Outlet data uses two entries: entry 1 takes dTempOT_1 and entry 2 takes dTempOT_2.
            strTemp = "TempOT"                                  'OUTLET DRAIN TEMPERATURE
            ' Entry 1 of TempOT has no zero test, so dTempOT_1 = 0 is stored as 273.15 K.
            ATVApp.Arrays(strTemp).set_szValuesPureSI(1, CStr(unit_conversion.UnitConvert(dTempOT_1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
            ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)

            ' The outlet curve count and vapour fraction are written only when that entry's
            ' specific heat is nonzero: entry 1 from dSpHtVapOT_1, entry 2 from dSpHtVapOT_2.
            If dSpHtVapOT_1 <> 0# Then                          'OUTLET DRAIN TEMPERATURE
                strTemp = "SpHtVapOT"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(1, CStr(unit_conversion.UnitConvert(dSpHtVapOT_1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                strTemp = "NumCurvOT"
                ' Only dSpHtVapOT_1 controls NumCurvOT. With dSpHtVapOT_1 = 0 and dSpHtVapOT_2
                ' nonzero, NumCurvOT stays unset.
                ATVApp.Scalars(strTemp).ValuePureSI = "1"
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

                strTemp = "VapFrcOT"
                ' Entry 1's vapour fraction is the string "1", written only alongside its specific
                ' heat.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(1, "1")
                ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If

            If dViscVapOT_1 <> 0# Then
                strTemp = "ViscVapOT"
                ' mPa s to Pa s divides by 1000, so 0.012 mPa s is stored as 0.000012 Pa s.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(1, CStr(unit_conversion.UnitConvert(dViscVapOT_1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If

            If dThCoVapOT_1 <> 0# Then
                strTemp = "ThCoVapOT"
                ' Entry 1's conductivity goes through the W/mK identity conversion and is skipped
                ' when zero.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(1, CStr(unit_conversion.UnitConvert(dThCoVapOT_1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If


            strTemp = "TempOT"                                  'OUTLET VAPOR TEMPERATURE
            ' Entry 2 of TempOT is also unguarded, so dTempOT_2 = 0 is stored as 273.15 K.
            ATVApp.Arrays(strTemp).set_szValuesPureSI(2, CStr(unit_conversion.UnitConvert(dTempOT_2, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)))
            ATVApp.Arrays(strTemp).set_Source(2, ATVInterfacesVB.ATVDataSource.ATVUserInput)

            If dSpHtVapOT_2 <> 0# Then                          'OUTLET VAPOR TEMPERATURE
                strTemp = "SpHtVapOT"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(2, CStr(unit_conversion.UnitConvert(dSpHtVapOT_2, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK)))
                ATVApp.Arrays(strTemp).set_Source(2, ATVInterfacesVB.ATVDataSource.ATVUserInput)

                strTemp = "VapFrcOT"
                ' Entry 2's vapour fraction is set to "1" only when dSpHtVapOT_2 is nonzero.
                ATVApp.Arrays(strTemp).set_szValuesPureSI(2, "1")
                ATVApp.Arrays(strTemp).set_Source(2, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If

            If dViscVapOT_2 <> 0# Then
                strTemp = "ViscVapOT"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(2, CStr(unit_conversion.UnitConvert(dViscVapOT_2, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)))
                ATVApp.Arrays(strTemp).set_Source(2, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If

            If dThCoVapOT_2 <> 0# Then
                strTemp = "ThCoVapOT"
                ATVApp.Arrays(strTemp).set_szValuesPureSI(2, CStr(unit_conversion.UnitConvert(dThCoVapOT_2, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK)))
                ATVApp.Arrays(strTemp).set_Source(2, ATVInterfacesVB.ATVDataSource.ATVUserInput)
            End If


            If WT <> 0# Then
                strTemp = "FlRaTS"
                ' kg/h to kg/s divides by 3600: 7200 kg/h is stored as 2 kg/s. A zero WT leaves
                ' FlRaTS unset.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(WT, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_h_2_kg_s)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            strTemp = "TempInTS"
            ' TIN is written again as an unguarded scalar in kelvin, separate from the curve point
            ' that also carries it.
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(TIN, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' Operating pressure is written only when PP1 is nonzero.
            If PP1 <> 0# Then
                strTemp = "PresOperInTS"
                ' For example, 5 bar is stored as 500000 Pa.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(PP1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_bar_2_Pa)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            strTemp = "TempOutTS"
            ' TOUT is written unguarded in kelvin, so 0 °C would be stored as 273.15 K.
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(TOUT, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput


            If PD <> 0# Then
                strTemp = "EstPrDrTS"
                ' The pressure drop is written only when PD is nonzero, converted from bar to Pa
                ' as above.
                ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(PD, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_bar_2_Pa)
                ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            strTemp = "FoulResTS"
            ' i_rfi is unguarded and uses the same reciprocal kcal conversion as FoulResOT.
            ATVApp.Scalars(strTemp).ValuePureSI = unit_conversion.UnitConvert(i_rfi, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2hC_kcal_2_m2K_W)
            ATVApp.Scalars(strTemp).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' Curve points are appended as inlet, outlet, then TC1 to TC5, so they are not in
            ' temperature order until this runs. It must come after every point is written and
            ' before the two clean-up calls, which take vCount as the number of points.
            Insertion_Sorting(ATVApp, vCount)
            ' Delete_Repeated_Data takes vCount then lCount, while ClearRedundantData below takes
            ' lCount then vCount. lCount enters as 0, since nothing above assigns it.
            Delete_Repeated_Data(ATVApp, vCount, lCount)
            ' Nothing in this method changes vCount after the last curve point is written, so both
            ' calls start from the count built above.
            ClearRedundantData(ATVApp, lCount, vCount)


            ' The curve count is set to 1 again after the point arrays are reworked. All points
            ' written above belong to that single tube-side curve.
            strTemp = "NumCurvTS"
            ' Value("") with an integer is used here, whereas the first NumCurvTS write used
            ' ValuePureSI with the string "1".
            ATVApp.Scalars(strTemp).Value("") = 1

            strTemp = "PresRefTS"
            ' The reference pressure is written without a guard, so a zero PP1 is written as 0 Pa.
            ' The vapour densities above were computed from the same PP1.
            ATVApp.Arrays(strTemp).set_szValuesPureSI(1, CStr(unit_conversion.UnitConvert(PP1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_bar_2_Pa)))
            ' Only entry 1 of PresRefTS is set; the bar to Pa conversion makes 5 bar 500000 Pa.
            ATVApp.Arrays(strTemp).set_Source(1, ATVInterfacesVB.ATVDataSource.ATVUserInput)

            ' strTemp is cleared so that a failure in SaveApp is not reported against the last
            ' entry written.
            strTemp = ""
            ' EdrFileName is only read here, and the save is the last step in the Try, so errorMsg
            ' is cleared only after it returns without throwing.
            acol.SaveApp(EdrFileName, 0)

            ' On success errorMsg is emptied, even if Special_Code had put text in it.
            errorMsg = ""
        Catch ex As Exception
            ' The Catch block takes every exception type, including the plain one thrown after a
            ' Special_Code failure, and never reads ex.
            retValue = -1
            ' strTemp is set before every write, so it names the entry in progress when a call
            ' throws. After a Special_Code failure it holds that routine's message instead.
            errorMsg = "Error occurs when assigning value to " & strTemp
        Finally
            ' Cleanup runs on both paths. retValue is already set, so it is returned unchanged.
            ATVApp = Nothing
            acol = Nothing
            unit_conversion = Nothing
        End Try
        ' On success the value returned is whatever Special_Code returned. Only -1 stops the run,
        ' so any other value, zero or not, passes through unchanged.
        Return retValue
    End Function

End Class
