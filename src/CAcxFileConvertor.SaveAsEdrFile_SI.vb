' Builds a new EDR file in SI units from the heat-exchanger inputs held in this class's fields. It
' creates an ATVService, loads an empty application object, fills that object's named scalars and
' arrays, and saves it under the given file name. The tube-side temperature-section table comes
' first, using one of three branches chosen by which of QV, QL and QTP are zero, with ts_num
' counting sections as they are appended. Geometry, air-side, outside-stream, flow and fouling
' items follow, each passed through CUnitConvertor. The table is then handed to Insertion_Sorting,
' Delete_Repeated_Data and ClearRedundantData before saving, and any exception turns the result
' into -1 with the pending item named in errorMsg.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Public Class CAcxFileConvertor

    ''' <summary>
    ''' If any step throws, the function returns -1 and errorMsg holds "Error occurs when assigning
    ''' value to " followed by the item being written at the time. Otherwise it returns the status
    ''' Special_Code gave, which is any value other than -1, and errorMsg is set to an empty string.
    ''' EdrFileName is only passed on to SaveApp. Every physical input is read from class-level
    ''' fields such as TIN, TOUT, QL, QV, QTP, the TT/CC/UU/KK/RR/MW reference pairs and the i_
    ''' geometry fields, so those must be filled before this is called.
    ''' </summary>
    Private Function SaveAsEdrFile_SI(ByRef EdrFileName As String, ByRef errorMsg As String) As Integer

        ' Holds the name of the EDR item about to be written. The Catch block builds its error
        ' text from this variable, so it has to be updated before each write for a failure to
        ' point at the right item.
        Dim my_strValueName As String
        ' Starts at 0 and then takes Special_Code's result. Catch forces it to -1, and its final
        ' value becomes the function's return value.
        Dim callStatus As Integer
        ' Never assigned in this method. It is only passed to Delete_Repeated_Data and
        ' ClearRedundantData once the section table has been built.
        Dim realTsnumb As Short
        ' Application object returned by LoadNewApp. Every Scalars and Arrays write below goes
        ' through it, and Finally drops the reference.
        Dim objApp As ATVDataServer.ATVApp
        ' Declared As Object, so with Option Strict Off each UnitConvert call is bound at run
        ' time. Its result is converted implicitly to whatever type the target property expects.
        Dim objUnitConvert As Object
        ' Service that creates the application object and performs the final SaveApp. Finally
        ' releases it together with objApp.
        Dim objEDR As ATVDataServer.ATVService

        callStatus = 0

        Try
            ' The service is created inside Try, so a failure to construct it is also reported as
            ' -1 through Catch. At that point my_strValueName has not been set, so the message
            ' carries no item name.
            objEDR = New ATVDataServer.ATVService
            objEDR.StartUpMode = 2
            ' Copies the service's VersionPub into the shared GlobalEDR.ATVService_Version_Number
            ' before any application data is loaded.
            GlobalEDR.ATVService_Version_Number = objEDR.VersionPub

            ' Creates the empty application for g_ProgramName_ACX. Every Scalars and Arrays lookup
            ' by name below resolves against this object.
            objApp = objEDR.LoadNewApp(g_ProgramName_ACX, 1, 1)
            ' A new converter is made for each call and released in Finally. Every unit change
            ' below goes through its UnitConvert method with one of the
            ' GlobalEDR.ENUM_UNIT_CONVERT_TYPE members.
            objUnitConvert = New CUnitConvertor

            'This function is to account for items that should always                       
            'be saved to the EDR file but for which QA has no inputs yet                    

            callStatus = Special_Code(objApp, objUnitConvert, my_strValueName, errorMsg)

            ' Special_Code signals failure with -1 and leaves its message in errorMsg. Copying
            ' that message into my_strValueName before throwing makes the Catch text read "Error
            ' occurs when assigning value to " followed by Special_Code's own message. Catch then
            ' overwrites errorMsg with that combined text.
            If callStatus = -1 Then
                my_strValueName = errorMsg
                Throw New Exception
            End If

            'Save  Number of Curves is TS sections 
            my_strValueName = "NumCurvTS"
            ' NumCurvTS is written as the string "1", which Option Strict Off converts to the
            ' property's type. The same item is set to 1 again, through Value(""), after the
            ' section table has been processed.
            objApp.Scalars(my_strValueName).ValuePureSI = "1"
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' ts_num starts at 0, the default for Short, and is incremented before each new
            ' section, so sections use 1-based indexes into the TS arrays. Its final value is the
            ' number of sections appended. If QTP is zero while QV and QL are both nonzero, none
            ' of the three branches runs and ts_num stays 0.
            Dim ts_num As Short

            ' Branch choice: QV and QTP both zero gives the liquid-only table, QL and QTP both
            ' zero the vapor-only table, and any nonzero QTP the two-phase table. The tests are
            ' tried in that order, so when QV, QL and QTP are all zero the liquid branch wins.
            If (QV = 0 And QTP = 0) Then

                'Occurs only when QTP = 0 and QV = 0, which is a case of pure Liquid

                ts_num = ts_num + 1 'Tin TS 

                ' Section 1 of the liquid table is the inlet point. TempTS holds TIN converted
                ' from Celsius to Kelvin, so for example 120 °C is stored as 393.15 K. No VapFrcTS
                ' value is written anywhere in this branch.
                my_strValueName = "TempTS"
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TIN, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K TempInTS
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "HtLdEnthTS"
                ' The inlet section carries the whole heat load, the value from Enthalpy(QL)
                ' converted from kJ/kg to J/kg (250 kJ/kg becomes 250000 J/kg). The outlet section
                ' below gets 0, so the load curve runs from this value down to zero at the outlet.
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Enthalpy(QL), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kg_2_J_kg)      'kJ/kg => J/kg 
                ' When TIN < TOUT the temperature rises through the unit, and the sign is reversed
                ' by prefixing "-" to the stored text. For example, 250000 becomes "-250000". Each
                ' section with a nonzero load in all three branches applies this same test.
                If TIN < TOUT Then
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = "-" & objApp.Arrays(my_strValueName).szValuesPureSI(ts_num)
                End If
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                'Add liquid properties in Tin TS section

                If (TT1 <> TT2) Then
                    ' Liquid properties are written for a section only when the two liquid
                    ' reference temperatures TT1 and TT2 differ. Each property also needs both of
                    ' its reference values to be nonzero; otherwise that single item stays unset
                    ' for this section while the others are still written.
                    If (CC1 <> 0) And (CC2 <> 0) Then    'The Liquid specific heat capacity
                        my_strValueName = "SpHtLiqTS"
                        ' Specific heat at TIN is obtained from Formula_Liquid using the reference
                        ' pair CC1 and CC2. It is then converted from kJ/(kg·C) to J/(kg·K), a
                        ' factor of 1000 because a Celsius degree and a kelvin are the same size,
                        ' so 2.1 becomes 2100.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TIN, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK) 'kJ/kg*C =>J/(kg*K)   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    If ((UU1 <> 0) And (UU2 <> 0)) Then  'The Liquid dynamic viscosity

                        my_strValueName = "ViscLiqTS"
                        ' Viscosity is combined on a logarithmic scale: the natural logs of UU1
                        ' and UU2 go into Formula_Liquid, and Exp turns the result back. If that
                        ' formula returned the midpoint of its two values, UU1 = 1 and UU2 = 4
                        ' mPa·s would give Exp(0.693) = 2 mPa·s, the geometric mean. The nonzero
                        ' guard keeps Log away from zero, where it would return negative infinity.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Liquid(TIN, Log(UU1), Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    If (KK1 <> 0) And (KK2 <> 0) Then     'The Liquid Thermal conductivity
                        my_strValueName = "ThCoLiqTS"
                        ' Thermal conductivity at TIN comes from the pair KK1 and KK2. W/(m·C) and
                        ' W/(m·K) are numerically equal, so the conversion leaves the number as it
                        ' is.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TIN, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)   '(W/(m*C)) => (W/(m*K))   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    If ((RR1 <> 0) And (RR2 <> 0)) Then     'The Liquid Density
                        my_strValueName = "DensLiqTS"
                        ' Density is combined through specific volume: 1/RR1 and 1/RR2 go into
                        ' Formula_Liquid and the result is inverted. If the formula returned the
                        ' midpoint, RR1 = 1000 and RR2 = 800 kg/m3 would give 1/((0.001 +
                        ' 0.00125)/2), about 888.9 kg/m3. The nonzero guard prevents division by
                        ' zero in the reciprocals.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(1 / Formula_Liquid(TIN, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)
                        '(kg/m^3) => (kg/m^3)  
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                End If

                'Add OT TS section
                ts_num = ts_num + 1
                ' Section 2 is the outlet point at TOUT. This is where the heat load is fixed at
                ' 0, the reference end of the curve, so no sign test is needed for it.
                my_strValueName = "TempTS"
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TOUT, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K   TempOutTS
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "HtLdEnthTS"
                ' A zero load is stored as the number 0 rather than a converted value; zero is the
                ' same in kJ/kg and J/kg.
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 0
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                'Add Liquid properties in OT TS

                If (TT1 <> TT2) Then
                    ' The outlet repeats the inlet's liquid property set under the same TT1/TT2
                    ' and pair guards, evaluated at TOUT instead of TIN.
                    If (CC1 <> 0) And (CC2 <> 0) Then     'The Liquid specific heat capacity
                        my_strValueName = "SpHtLiqTS"
                        ' Outlet specific heat from CC1 and CC2 at TOUT, scaled by 1000 to
                        ' J/(kg·K).
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TOUT, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK) 'kJ/kg*C => J/(kg*K)   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    If (UU1 <> 0) And (UU2 <> 0) Then    'The Liquid dynamic viscosity
                        my_strValueName = "ViscLiqTS"
                        ' Outlet viscosity, again combined through the logs of UU1 and UU2 and
                        ' converted from mPa·s to Pa·s by dividing by 1000.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Liquid(TOUT, Log(UU1), Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    If (KK1 <> 0) And (KK2 <> 0) Then   'The Liquid thermal conductivity
                        my_strValueName = "ThCoLiqTS"
                        ' Outlet thermal conductivity from KK1 and KK2 at TOUT.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TOUT, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)      '(W/(m*C)) => (W/(m*K))   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    If (RR1 <> 0) And (RR2 <> 0) Then      'The liquid density

                        my_strValueName = "DensLiqTS"
                        ' Outlet density through the reciprocals of RR1 and RR2 at TOUT. The kg/m3
                        ' conversion leaves the number as it is.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(1 / Formula_Liquid(TOUT, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)
                        '(kg/m^3) => (kg/m^3)  
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                End If

            ElseIf (QL = 0 And QTP = 0) Then

                'Occurs only when QTP = 0 and QL=0, which is a case of pure Vapor

                ts_num = ts_num + 1  'Tin TS 

                ' Vapor-only case. It uses the same two-section layout as the liquid case: inlet
                ' at TIN with load Enthalpy(QV), outlet at TOUT with load 0. VapFrcTS is written
                ' as 1 in both sections, and only the vapor reference pairs TT4/TT5, CC4/CC5,
                ' UU4/UU5, KK4/KK5 and MW4/MW5 are used.
                my_strValueName = "TempTS"
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TIN, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K   TempInTS
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "VapFrcTS"
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1     'Pure Vapor => 1 VapFrcTS
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "HtLdEnthTS"
                ' The vapor load comes from Enthalpy(QV) in kJ/kg, stored in J/kg, and is negated
                ' under the same TIN < TOUT rule as the liquid case.
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Enthalpy(QV), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kg_2_J_kg)      'kJ/kg => J/kg 
                If TIN < TOUT Then
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = "-" & objApp.Arrays(my_strValueName).szValuesPureSI(ts_num)
                End If
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                'Add Vapor properties in Tin TS section

                If (TT4 <> TT5) Then
                    ' Vapor properties need TT4 and TT5 to differ, the counterpart of the TT1/TT2
                    ' test for liquid. Each property also needs its own pair of reference values
                    ' to be nonzero.
                    If (CC4 <> 0) And (CC5 <> 0) Then         'The Vapor specific heat capacity
                        my_strValueName = "SpHtVapTS"
                        ' Vapor specific heat at TIN comes from Formula_Vapor with the pair CC4
                        ' and CC5, scaled by 1000 to J/(kg·K).
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TIN, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK) 'kJ/kg*C =>J/(kg*K)   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    If ((UU4 <> 0) And (UU5 <> 0)) Then  'The Vapor dynamic viscosity
                        my_strValueName = "ViscVapTS"
                        ' Vapor viscosity uses the same log-and-Exp combination as the liquid
                        ' case, here through Formula_Vapor with the logs of UU4 and UU5.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Vapor(TIN, Log(UU4), Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    If (KK4 <> 0) And (KK5 <> 0) Then       'The vapor thermal conductivity
                        my_strValueName = "ThCoVapTS"
                        ' Vapor thermal conductivity at TIN from KK4 and KK5, numerically
                        ' unchanged by the conversion.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TIN, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)   '(W/(m*C)) => (W/(m*K))   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    'The vapor density

                    If (PP1 <> 0 And TT4 <> 0 And TT5 <> 0 And MW4 <> 0 And MW5 <> 0) Then
                        my_strValueName = "DensVapTS"
                        ' Vapor density is taken from Density_SI at each reference temperature,
                        ' using that point's molar weight and the pressure PP1. The two values are
                        ' combined through their reciprocals and inverted. All five of PP1, TT4,
                        ' TT5, MW4 and MW5 must be nonzero before Density_SI is called. The result
                        ' is stored as computed, without a UnitConvert call.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1 / Formula_Vapor(TIN, 1 / Density_SI(TT4, MW4, PP1), 1 / Density_SI(TT5, MW5, PP1))
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    ' The molar-weight name is set before the test, so the Source write below it
                    ' has its target whichever path was taken.
                    my_strValueName = "MolWtVapTS"
                    ' Unequal molar weights are combined by Formula_Vapor at TIN, but only if both
                    ' are nonzero. Equal ones are stored directly, so MW4 = MW5 = 44 stores 44 and
                    ' MW4 = MW5 = 0 stores 0. The value stays in kg/kmol and does not pass through
                    ' UnitConvert.
                    If (MW4 <> MW5) Then
                        If (MW4 <> 0) And (MW5 <> 0) Then       'The vapor molar weight
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_Vapor(TIN, MW4, MW5)        'kg/kmol   
                        End If
                    Else
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = MW4 'kg/kmol
                    End If

                    ' The ATVUserInput source mark is applied here whichever of the paths above
                    ' ran.
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                End If

                'Add OT TS section
                ts_num = ts_num + 1
                ' Outlet section of the vapor case. It mirrors the inlet at TOUT, with vapor
                ' fraction 1 and a zero load.
                my_strValueName = "TempTS"
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TOUT, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K   TempOutTS
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "VapFrcTS"
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "HtLdEnthTS"
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 0
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                'Add Vapor properties in OT TS
                If (TT4 <> TT5) Then
                    If (CC4 <> 0) And (CC5 <> 0) Then        'The Vapor specific heat capacity
                        my_strValueName = "SpHtVapTS"
                        ' Outlet vapor specific heat from CC4 and CC5 at TOUT.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TOUT, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK) 'kJ/kg*C => J/(kg*K)   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    If (UU4 <> 0) And (UU5 <> 0) Then      'The Vapor dynamic viscosity
                        my_strValueName = "ViscVapTS"
                        ' Outlet vapor viscosity through the logs of UU4 and UU5 at TOUT, divided
                        ' by 1000 into Pa·s.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Vapor(TOUT, Log(UU4), Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    If (KK4 <> 0) And (KK5 <> 0) Then         'The vapor thermal conductivity
                        my_strValueName = "ThCoVapTS"
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TOUT, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)  '(W/(m*C)) => (W/(m*K))   
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                    'The vapor density
                    If (PP1 <> 0 And TT4 <> 0 And TT5 <> 0 And MW4 <> 0 And MW5 <> 0) Then
                        my_strValueName = "DensVapTS"
                        ' Outlet vapor density from the two Density_SI results at PP1, combined at
                        ' TOUT and stored without conversion.
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1 / Formula_Vapor(TOUT, 1 / Density_SI(TT4, MW4, PP1), 1 / Density_SI(TT5, MW5, PP1))
                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                    my_strValueName = "MolWtVapTS"
                    ' Same molar-weight rule as the inlet, with Formula_Vapor evaluated at TOUT
                    ' when MW4 and MW5 differ.
                    If (MW4 <> MW5) Then
                        If (MW4 <> 0) And (MW5 <> 0) Then       'The vapor molar weight
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_Vapor(TOUT, MW4, MW5)        'kg/kmol    
                        End If
                    Else
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = MW4 'kg/kmol
                    End If

                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                End If

            ElseIf (QTP <> 0) Then

                'Save TS info for stream 1,with input liquid fraction in inlet

                ts_num = ts_num + 1 'The first TS(Tin) section

                ' Two-phase case. Section 1 is the inlet at TIN with vapor fraction YC1 and load
                ' Enthalpy(QT); section 2 is the outlet at TOUT with fraction YC5 and load 0. Up
                ' to five more sections are then appended for TC1, the stream points TC2 to TC4
                ' and TC5, each only when its own test passes. The table therefore holds between 2
                ' and 7 sections, appended in this fixed order rather than by temperature.
                my_strValueName = "TempTS"
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TIN, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K   TempInTS
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "VapFrcTS"
                ' YC1 decides which property sets the inlet gets: a value below 1 adds liquid
                ' properties, a value above 0 adds vapor properties, and a value strictly between
                ' 0 and 1 adds both. For example, YC1 = 0.3 writes both sets.
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = YC1
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "HtLdEnthTS"
                ' The inlet load in this branch is Enthalpy(QT), converted from kJ/kg to J/kg and
                ' negated when TIN < TOUT.
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Enthalpy(QT), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kg_2_J_kg)      'kJ/kg => J/kg 
                If TIN < TOUT Then
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = "-" & objApp.Arrays(my_strValueName).szValuesPureSI(ts_num)
                End If
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                'Save liquid properties input for stream 1 

                If (YC1 < 1) Then   'There are liquid IN case YC1 is between 0 and 1 it means 0< YC1<1; YC1 = 1, there are no liquids IN
                    ' Inlet liquid properties follow the same TT1/TT2 and nonzero-pair rules as
                    ' the liquid-only branch, evaluated at TIN.
                    If (TT1 <> TT2) Then
                        If (CC1 <> 0) And (CC2 <> 0) Then        'The liquid specific heat capacity
                            my_strValueName = "SpHtLiqTS"
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TIN, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK)  'kJ/kg*C =>J/(kg*K)   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        If (UU1 <> 0) And (UU2 <> 0) Then         'The liquid dynamic viscosity
                            my_strValueName = "ViscLiqTS"
                            ' Inlet liquid viscosity at TIN through the logs of UU1 and UU2.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Liquid(TIN, Log(UU1), Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        If (KK1 <> 0) And (KK2 <> 0) Then            'The liquid thermal conductivity
                            my_strValueName = "ThCoLiqTS"
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TIN, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)    '(W/(m*C)) => (W/(m*K))   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        If (RR1 <> 0 And RR2 <> 0) Then              'The Liquid Density
                            my_strValueName = "DensLiqTS"
                            ' Inlet liquid density at TIN through the reciprocals of RR1 and RR2.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(1 / Formula_Liquid(TIN, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)
                            '(kg/m^3) => (kg/m^3)  
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                    End If
                End If

                'Add the vapor properties input for stream 1 

                If (YC1 > 0) Then 'There are Vapor IN case 0<YC1<=1; YC1 = 0, the inlet includes the Liquid ONLY
                    ' Inlet vapor properties need TT4 and TT5 to differ, evaluated at TIN.
                    If ((TT4 <> TT5)) Then
                        If (CC4 <> 0) And (CC5 <> 0) Then         'The Vapor specific heat capacity
                            my_strValueName = "SpHtVapTS"
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TIN, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK)     'kJ/kg*C =>J/(kg*K)   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        If (UU4 <> 0) And (UU5 <> 0) Then         'The vapor dynamic viscosity
                            my_strValueName = "ViscVapTS"
                            ' Inlet vapor viscosity at TIN through the logs of UU4 and UU5.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Vapor(TIN, Log(UU4), Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        If (KK4 <> 0) And (KK5 <> 0) Then       'The vapor thermal conductivity
                            my_strValueName = "ThCoVapTS"
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TIN, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)      '(W/(m*C)) => (W/(m*K))   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        'The vapor density
                        If (PP1 <> 0 And TT4 <> 0 And TT5 <> 0 And MW4 <> 0 And MW5 <> 0) Then
                            my_strValueName = "DensVapTS"
                            ' Inlet vapor density at TIN from Density_SI at PP1, stored without
                            ' conversion.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1 / Formula_Vapor(TIN, 1 / Density_SI(TT4, MW4, PP1), 1 / Density_SI(TT5, MW5, PP1))
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        my_strValueName = "MolWtVapTS"
                        ' The molar weight depends on whether TC1 lies strictly between the vapor
                        ' reference temperatures (TT4 > TC1 > TT5). If it does, Formula_DewPoint
                        ' is evaluated at TIN capped at TC1: with TC1 = 90, TIN = 70 is evaluated
                        ' at 70 and TIN = 110 at 90. Otherwise Formula_Vapor is used at TIN.
                        ' Nothing is written unless both MW4 and MW5 are nonzero.
                        If (MW4 <> 0) And (MW5 <> 0) Then       'The vapor molar weight
                            If (TT4 > TC1 And TT5 < TC1) Then             'Two-phase with phase change
                                If (TIN < TC1) Then
                                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TIN, MW4, MW5)
                                Else
                                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TC1, MW4, MW5)

                                End If

                            Else
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_Vapor(TIN, MW4, MW5)
                            End If  'kg/kmol   
                        End If


                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If

                End If


                'Add the OT TS section
                ts_num = ts_num + 1
                ' The outlet section always exists in this branch. It carries vapor fraction YC5
                ' and a zero load.
                my_strValueName = "TempTS"
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TOUT, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K   TempOutTS
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput


                my_strValueName = "VapFrcTS"
                ' YC5 selects the outlet property sets exactly as YC1 does for the inlet.
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = YC5
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput


                my_strValueName = "HtLdEnthTS"
                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 0
                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput


                'Save liquid properties in the outlet
                If (YC5 < 1) Then        'There are liquid in the outlet when YC5 < 1
                    ' Outlet liquid properties at TOUT, written when YC5 < 1 and TT1 differs from
                    ' TT2.
                    If (TT1 <> TT2) Then
                        If (CC1 <> 0) And (CC2 <> 0) Then   'The liquid specific heat capacity
                            my_strValueName = "SpHtLiqTS"
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TOUT, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK) 'kJ/kg*C => J/(kg*K)   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (UU1 <> 0) And (UU2 <> 0) Then    'The liquid dynamic viscosity
                            my_strValueName = "ViscLiqTS"
                            ' Outlet liquid viscosity at TOUT through the logs of UU1 and UU2.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Liquid(TOUT, Log(UU1), Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (KK1 <> 0) And (KK2 <> 0) Then    'The liquid thermal conductivity
                            my_strValueName = "ThCoLiqTS"
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TOUT, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)      '(W/(m*C)) => (W/(m*K))   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (RR1 <> 0 And RR2 <> 0) Then 'The liquid density
                            my_strValueName = "DensLiqTS"
                            ' Outlet liquid density at TOUT through the reciprocals of RR1 and
                            ' RR2.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(1 / Formula_Liquid(TOUT, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)
                            '(kg/m^3) => (kg/m^3)  
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                    End If
                End If


                'Save vapor properties in the outlet
                If (YC5 > 0) Then 'There is Vapor in the outlet when YC5 > 0
                    ' Outlet vapor properties at TOUT, written when YC5 > 0 and TT4 differs from
                    ' TT5.
                    If (TT4 <> TT5) Then
                        If (CC4 <> 0) And (CC5 <> 0) Then        'The vapor specific heat capacity
                            my_strValueName = "SpHtVapTS"
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TOUT, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK) 'kJ/kg*C =>J/(kg*K)   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        If (UU4 <> 0) And (UU5 <> 0) Then        'The Vapor dynamic viscosity
                            my_strValueName = "ViscVapTS"
                            ' Outlet vapor viscosity at TOUT through the logs of UU4 and UU5.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Vapor(TOUT, Log(UU4), Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)    'mPas => Pas   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        If (KK4 <> 0) And (KK5 <> 0) Then          'The vapor thermal conductivity
                            my_strValueName = "ThCoVapTS"
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TOUT, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)     '(W/(m*C)) => (W/(m*K))   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        'The vapor density
                        If (PP1 <> 0 And TT4 <> 0 And TT5 <> 0 And MW4 <> 0 And MW5 <> 0) Then
                            my_strValueName = "DensVapTS"
                            ' Outlet vapor density at TOUT from the Density_SI pair, stored
                            ' without conversion.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1 / Formula_Vapor(TOUT, 1 / Density_SI(TT4, MW4, PP1), 1 / Density_SI(TT5, MW5, PP1))
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        my_strValueName = "MolWtVapTS"
                        If (MW4 <> 0) And (MW5 <> 0) Then       'The vapor molar weight
                            ' Same dew-point rule as the inlet, with TOUT capped at TC1. For
                            ' example, with TC1 = 90 and TOUT = 60 it is evaluated at 60.
                            If (TT4 > TC1 And TT5 < TC1) Then             'Two-phase with phase change
                                If (TOUT < TC1) Then
                                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TOUT, MW4, MW5)
                                Else
                                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TC1, MW4, MW5)

                                End If
                            Else
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_Vapor(TOUT, MW4, MW5)
                            End If  'kg/kmol   
                        End If

                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                End If

                'Add the TS section at TC1 (all vapor)
                If (TC1 <> TIN) Then

                    ' The TC1 point gets its own section only when TC1 differs from TIN, so no
                    ' second section is created at the inlet temperature. It is written as fully
                    ' vapor (fraction 1) with load Enthalpy(QC1), negated like the others, and
                    ' carries only vapor properties.
                    ts_num = ts_num + 1

                    my_strValueName = "TempTS"
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TC1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    my_strValueName = "VapFrcTS"
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    my_strValueName = "HtLdEnthTS"
                    ' The TC1 load comes from Enthalpy(QC1) and follows the same kJ/kg to J/kg
                    ' conversion and TIN < TOUT sign rule.
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Enthalpy(QC1), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kg_2_J_kg)      'kJ/kg => J/kg 
                    If TIN < TOUT Then
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = "-" & objApp.Arrays(my_strValueName).szValuesPureSI(ts_num)
                    End If
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    If (TT4 <> TT5) Then
                        If (CC4 <> 0) And (CC5 <> 0) Then        'The vapor specific heat capacity
                            my_strValueName = "SpHtVapTS"
                            ' Vapor specific heat evaluated at TC1 from CC4 and CC5.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TC1, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK) 'kJ/kg*C =>J/(kg*K)   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        If (UU4 <> 0) And (UU5 <> 0) Then        'The Vapor dynamic viscosity
                            my_strValueName = "ViscVapTS"
                            ' Vapor viscosity at TC1 through the logs of UU4 and UU5.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Vapor(TC1, Log(UU4), Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)    'mPas => Pas   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        If (KK4 <> 0) And (KK5 <> 0) Then          'The vapor thermal conductivity
                            my_strValueName = "ThCoVapTS"
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TC1, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)     '(W/(m*C)) => (W/(m*K))   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If

                        'The vapor density
                        If (PP1 <> 0 And TT4 <> 0 And TT5 <> 0 And MW4 <> 0 And MW5 <> 0) Then
                            my_strValueName = "DensVapTS"
                            ' Vapor density at TC1 from the Density_SI pair at PP1, stored without
                            ' conversion.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1 / Formula_Vapor(TC1, 1 / Density_SI(TT4, MW4, PP1), 1 / Density_SI(TT5, MW5, PP1))
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        my_strValueName = "MolWtVapTS"
                        If (MW4 <> 0) And (MW5 <> 0) Then       'The vapor molar weight
                            ' At TC1 itself the dew-point path needs no cap, so Formula_DewPoint
                            ' is evaluated directly at TC1 whenever TT4 > TC1 > TT5.
                            If (TT4 > TC1 And TT5 < TC1) Then             'Two-phase with phase change
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TC1, MW4, MW5)
                            Else
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_Vapor(TC1, MW4, MW5)
                            End If  'kg/kmol   
                        End If

                        objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                    End If
                End If

                'STREAM 2, Save TS section at TC2

                If (QC2 <> 0) Then

                    ' A stream-2 section at TC2 is appended only when QC2 is nonzero. When QC2 is
                    ' zero, no point is added and later sections take the next free index instead.
                    ' Its vapor fraction YC2 selects the liquid and vapor property sets just as
                    ' YC1 does for the inlet.
                    ts_num = ts_num + 1

                    my_strValueName = "TempTS"
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TC2, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    my_strValueName = "VapFrcTS"
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = YC2
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    my_strValueName = "HtLdEnthTS"
                    ' Stream-2 load from Enthalpy(QC2), in J/kg and negated when TIN < TOUT.
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Enthalpy(QC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kg_2_J_kg)      'kJ/kg => J/kg 
                    If TIN < TOUT Then
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = "-" & objApp.Arrays(my_strValueName).szValuesPureSI(ts_num)
                    End If
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput


                    'Save liquid properties in stream 2

                    If (YC2 < 1) Then          'There are liquid in the outlet stream 2 YC2 is between 0 and 1, YC2 = 1, there are no liquid in outlet stream 2

                        If (TT1 <> TT2) Then
                            If (CC1 <> 0) And (CC2 <> 0) Then        'The liquid specific heat capacity
                                my_strValueName = "SpHtLiqTS"
                                ' Liquid specific heat at TC2 from CC1 and CC2.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TC2, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK)  'kJ/kg*C =>J/(kg*K)   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If

                            If (UU1 <> 0) And (UU2 <> 0) Then        'The liquid dynamic viscosity
                                my_strValueName = "ViscLiqTS"
                                ' Liquid viscosity at TC2 through the logs of UU1 and UU2.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Liquid(TC2, Log(UU1), Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)   'mPas => Pas   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If

                            If (KK1 <> 0) And (KK2 <> 0) Then        'The liquid thermal conductivity
                                my_strValueName = "ThCoLiqTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TC2, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK) '(W/(m*C)) => (W/(mK))   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If

                            If (RR1 <> 0 And RR2 <> 0) Then      'The liquid density
                                my_strValueName = "DensLiqTS"
                                ' Liquid density at TC2 through the reciprocals of RR1 and RR2.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(1 / Formula_Liquid(TC2, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)
                                '(kg/m^3) => (kg/m^3)  
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                        End If
                    End If

                    If (YC2 > 0) Then     'When there is vapor in the outlet stream 2;YC2>0 , For stream 2 OT case, YC2 is between 0 to 1( 0<YC2<=1); YC2 = 0, the outlet stream includes the Liquid ONLY;   
                        If (TT4 <> TT5) Then
                            If (CC4 <> 0) And (CC5 <> 0) Then        'The vapor specific heat capacity
                                my_strValueName = "SpHtVapTS"
                                ' Vapor specific heat at TC2 from CC4 and CC5, written when YC2 >
                                ' 0 and TT4 differs from TT5.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TC2, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK)     'kJ/kg*C => J/(kg*K)   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If

                            If (UU4 <> 0) And (UU5 <> 0) Then       'The Vapor dynamic viscosity
                                my_strValueName = "ViscVapTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Vapor(TC2, Log(UU4), Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)   'mPas => Pas   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If

                            If (KK4 <> 0) And (KK5 <> 0) Then       'The vapor thermal conductivity
                                my_strValueName = "ThCoVapTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TC2, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK) '(W/(m*C)) => (W/(m*K))   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If

                            'The vapor density
                            If (PP1 <> 0 And TT4 <> 0 And TT5 <> 0 And MW4 <> 0 And MW5 <> 0) Then
                                my_strValueName = "DensVapTS"
                                ' Vapor density at TC2 from the Density_SI pair, stored without
                                ' conversion.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1 / Formula_Vapor(TC2, 1 / Density_SI(TT4, MW4, PP1), 1 / Density_SI(TT5, MW5, PP1))
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            my_strValueName = "MolWtVapTS"
                            If (MW4 <> 0) And (MW5 <> 0) Then       'The vapor molar weight
                                If (TT4 > TC1 And TT5 < TC1) Then             'Two-phase with phase change
                                    ' Dew-point molar weight at TC2, capped at TC1 in the same way
                                    ' as the inlet and outlet.
                                    If (TC2 < TC1) Then
                                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TC2, MW4, MW5)
                                    Else
                                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TC1, MW4, MW5)
                                    End If
                                Else
                                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_Vapor(TC2, MW4, MW5)
                                End If  'kg/kmol   
                            End If

                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                    End If
                End If


                'STREAM 3, Save TS section at TC3

                If (QC3 <> 0) Then

                    ' A stream-3 section at TC3 is appended only when QC3 is nonzero. It carries
                    ' vapor fraction YC3 and load Enthalpy(QC3).
                    ts_num = ts_num + 1

                    my_strValueName = "TempTS"
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TC3, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    my_strValueName = "VapFrcTS"
                    ' YC3 below 1 adds liquid properties at TC3, and YC3 above 0 adds vapor
                    ' properties.
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = YC3
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput


                    my_strValueName = "HtLdEnthTS"
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Enthalpy(QC3), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kg_2_J_kg)      'kJ/kg => J/kg
                    If TIN < TOUT Then
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = "-" & objApp.Arrays(my_strValueName).szValuesPureSI(ts_num)
                    End If
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    'Save liquid properties in stream 3

                    If (YC3 < 1) Then          'There are liquid in the outlet stream 3 YC3 is between 0 and 1, YC3 = 1, there are no liquid in outlet stream 3
                        If (TT1 <> TT2) Then

                            If (CC1 <> 0) And (CC2 <> 0) Then        'The liquid specific heat capacity
                                my_strValueName = "SpHtLiqTS"
                                ' Liquid specific heat at TC3 from CC1 and CC2.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TC3, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK) 'kJ/kg*C =>J/(kg*K)   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (UU1 <> 0) And (UU2 <> 0) Then        'The liquid dynamic viscosity
                                my_strValueName = "ViscLiqTS"
                                ' Liquid viscosity at TC3 through the logs of UU1 and UU2.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Liquid(TC3, Log(UU1), Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (KK1 <> 0) And (KK2 <> 0) Then        'The liquid thermal conductivity
                                my_strValueName = "ThCoLiqTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TC3, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)    '(W/(m*C)) => (W/(m*K))   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (RR1 <> 0 And RR2 <> 0) Then
                                my_strValueName = "DensLiqTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(1 / Formula_Liquid(TC3, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)
                                '(kg/m^3) => (kg/m^3)  
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                        End If
                    End If


                    If (YC3 > 0) Then     'When there is vapor in the outlet stream 3;YC3>0 , For stream 3 OT case, YC3 is between 0 to 1( 0<YC3<=1); YC3 = 0, the outlet stream includes the Liquid ONLY;
                        If (TT4 <> TT5) Then
                            If (CC4 <> 0) And (CC5 <> 0) Then        'The vapor specific heat capacity
                                my_strValueName = "SpHtVapTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TC3, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK) 'kJ/kg*C => J/(kg*K)   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (UU4 <> 0) And (UU5 <> 0) Then    'The vapor dynamic viscosity
                                my_strValueName = "ViscVapTS"
                                ' Vapor viscosity at TC3 through the logs of UU4 and UU5.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Vapor(TC3, Log(UU4), Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (KK4 <> 0) And (KK5 <> 0) Then    'The vapor thermal conductivity
                                my_strValueName = "ThCoVapTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TC3, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)   '(W/(m*C)) => (W/(m*K))   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If

                            'The vapor density

                            If (PP1 <> 0 And TT4 <> 0 And TT5 <> 0 And MW4 <> 0 And MW5 <> 0) Then
                                my_strValueName = "DensVapTS"
                                ' Vapor density at TC3 from the Density_SI pair, stored without
                                ' conversion.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1 / Formula_Vapor(TC3, 1 / Density_SI(TT4, MW4, PP1), 1 / Density_SI(TT5, MW5, PP1))
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            my_strValueName = "MolWtVapTS"
                            If (MW4 <> 0) And (MW5 <> 0) Then       'The vapor molar weight
                                If (TT4 > TC1 And TT5 < TC1) Then             'Two-phase with phase change
                                    ' Dew-point molar weight at TC3 capped at TC1, used only when
                                    ' TT4 > TC1 > TT5.
                                    If (TC3 < TC1) Then
                                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TC3, MW4, MW5)
                                    Else
                                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TC1, MW4, MW5)
                                    End If

                                Else
                                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_Vapor(TC3, MW4, MW5)
                                End If
                                'kg/kmol  
                            End If

                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput


                        End If
                    End If
                End If

                'STREAM 4, Save TS section at TC4
                If (QC4 <> 0) Then      'YC4 = 1, there is no liquid in OT; Liquid in OT (0 <YC4 < 1 OR YC4 = 0) THere are liquid in OT
                    ' A stream-4 section at TC4 is appended only when QC4 is nonzero. It carries
                    ' vapor fraction YC4 and load Enthalpy(QC4), with the same liquid and vapor
                    ' selection rules.
                    ts_num = ts_num + 1


                    my_strValueName = "TempTS"
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TC4, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    my_strValueName = "VapFrcTS"
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = YC4
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput


                    my_strValueName = "HtLdEnthTS"
                    ' Stream-4 load from Enthalpy(QC4), converted and sign-tested like the other
                    ' sections.
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Enthalpy(QC4), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kg_2_J_kg)      'kJ/kg => J/kg 
                    If TIN < TOUT Then
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = "-" & objApp.Arrays(my_strValueName).szValuesPureSI(ts_num)
                    End If
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    'Save liquid properties in stream 4

                    If (YC4 < 1) Then           'There are liquid when YC4 < 1
                        If (TT1 <> TT2) Then
                            If (CC1 <> 0) And (CC2 <> 0) Then            'The liquid specific heat capacity
                                my_strValueName = "SpHtLiqTS"
                                ' Liquid specific heat at TC4 from CC1 and CC2.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TC4, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK)     'kJ/kg*C => J/(kg*K)   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (UU1 <> 0) And (UU2 <> 0) Then            'The liquid dynamic viscosity
                                my_strValueName = "ViscLiqTS"
                                ' Liquid viscosity at TC4 through the logs of UU1 and UU2.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Liquid(TC4, Log(UU1), Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)    'mPas => Pas   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (KK1 <> 0) And (KK2 <> 0) Then                'The liquid thermal conductivity
                                my_strValueName = "ThCoLiqTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TC4, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)     '(W/(m*C)) => (W/(m*K))   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (RR1 <> 0 And RR2 <> 0) Then                     'The liquid density
                                my_strValueName = "DensLiqTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(1 / Formula_Liquid(TC4, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)
                                '(kg/m^3) => (kg/m^3)  
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                        End If
                    End If

                    If (YC4 > 0) Then      'There is vapor when YC4 > 0
                        If (TT4 <> TT5) Then
                            If (CC4 <> 0) And (CC5 <> 0) Then         'The vapor specific heat capacity
                                my_strValueName = "SpHtVapTS"
                                ' Vapor specific heat at TC4 from CC4 and CC5.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TC4, CC4, CC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK)   'kJ/kg*C => J/(kg*K)   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (UU4 <> 0) And (UU5 <> 0) Then           'The vapor dynamic viscosity
                                my_strValueName = "ViscVapTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Vapor(TC4, Log(UU4), Log(UU5))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)   'mPas => Pas   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            If (KK4 <> 0) And (KK5 <> 0) Then                   'The vapor thermal conductivity
                                my_strValueName = "ThCoVapTS"
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Vapor(TC4, KK4, KK5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)   '(W/(m*C)) => (W/(m*K))   
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If

                            'The vapor density
                            If (PP1 <> 0 And TT4 <> 0 And TT5 <> 0 And MW4 <> 0 And MW5 <> 0) Then
                                my_strValueName = "DensVapTS"
                                ' Vapor density at TC4 from the Density_SI pair, stored without
                                ' conversion.
                                objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 1 / Formula_Vapor(TC4, 1 / Density_SI(TT4, MW4, PP1), 1 / Density_SI(TT5, MW5, PP1))
                                objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                            End If
                            my_strValueName = "MolWtVapTS"
                            If (MW4 <> 0) And (MW5 <> 0) Then       'The vapor molar weight
                                If (TT4 > TC1 And TT5 < TC1) Then             'Two-phase with phase change
                                    ' Dew-point molar weight at TC4 capped at TC1.
                                    If (TC4 < TC1) Then
                                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TC4, MW4, MW5)
                                    Else
                                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_DewPoint(TC1, MW4, MW5)
                                    End If
                                Else
                                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = Formula_Vapor(TC4, MW4, MW5)
                                End If  'kg/kmol
                            End If

                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                        End If
                    End If
                End If

                'Add TS section for stream 5
                If (TC5 <> TOUT) Then 'Only when stream 5 does happen which means TC5 not equals TOUT
                    ' The TC5 section is added only when TC5 differs from TOUT. It is written as
                    ' all liquid, with vapor fraction 0 and load Enthalpy(QC5), and carries only
                    ' liquid properties, with no vapor-fraction test.
                    ts_num = ts_num + 1
                    my_strValueName = "TempTS"
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(TC5, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                    my_strValueName = "VapFrcTS"
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = 0
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput


                    my_strValueName = "HtLdEnthTS"
                    ' Stream-5 load from Enthalpy(QC5), in J/kg and negated when TIN < TOUT.
                    objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Enthalpy(QC5), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kg_2_J_kg)      'kJ/kg => J/kg 
                    If TIN < TOUT Then
                        objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = "-" & objApp.Arrays(my_strValueName).szValuesPureSI(ts_num)
                    End If
                    objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput


                    'add liquid properties in stream 5

                    If (TT1 <> TT2) Then
                        If (CC1 <> 0) And (CC2 <> 0) Then       'The liquid specific heat capacity
                            my_strValueName = "SpHtLiqTS"
                            ' Liquid specific heat at TC5 from CC1 and CC2.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TC5, CC1, CC2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK)     'kJ/kg*C => J/(kg*K)   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If (UU1 <> 0) And (UU2 <> 0) Then       'The liquid dynamic viscosity
                            my_strValueName = "ViscLiqTS"
                            ' Liquid viscosity at TC5 through the logs of UU1 and UU2.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Exp(Formula_Liquid(TC5, Log(UU1), Log(UU2))), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                        End If
                        If (KK1 <> 0) And (KK2 <> 0) Then           'The liquid thermal conductivity
                            my_strValueName = "ThCoLiqTS"
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(Formula_Liquid(TC5, KK1, KK2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)   '(W/(m*C)) => (W/(m*K))   
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                        If ((RR1 <> 0) And (RR2 <> 0)) Then  'The liquid density
                            my_strValueName = "DensLiqTS"
                            ' Liquid density at TC5 through the reciprocals of RR1 and RR2.
                            objApp.Arrays(my_strValueName).szValuesPureSI(ts_num) = objUnitConvert.UnitConvert(1 / Formula_Liquid(TC5, 1 / RR1, 1 / RR2), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3)
                            '(kg/m^3) => (kg/m^3)  
                            objApp.Arrays(my_strValueName).Source(ts_num) = ATVInterfacesVB.ATVDataSource.ATVUserInput
                        End If
                    End If

                End If
            End If

            'Save allowable pressure drop
            my_strValueName = "PrDrAlloOT"
            ' Allowable outside pressure drop, written even when i_sp is zero. Converting kPa to
            ' Pa multiplies by 1000, so 5 kPa is stored as 5000 Pa.
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_sp, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)        'kPa => Pa
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput


            'Save the flow-related input

            If i_fdiamx <> 0 Then   'Only save if there's data 
                ' Fan diameter is written only when i_fdiamx is nonzero, converted from mm to m by
                ' dividing by 1000 (3000 mm becomes 3 m). FanOD is written again later under the
                ' same test, and that later write is the one that stands.
                my_strValueName = "FanOD"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_fdiamx, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)        'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            If i_del <> 0 Then
                ' Twist tape thickness, mm to m, only when nonzero. TwistTapeThk is written again
                ' later under the same test.
                my_strValueName = "TwistTapeThk"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_del, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)    'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            If i_dto <> 0 Then   'Save if there is data only
                my_strValueName = "arFinTipDia"
                ' The fin tip diameter is the tube outside diameter plus two fin heights. With
                ' i_dto = 25.4 and i_fh = 15.875 mm this gives 57.15 mm, stored as 0.05715 m. Only
                ' i_dto is tested, so a zero i_fh stores the bare tube diameter.
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(i_dto + 2 * i_fh, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)    'mm => m
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_dto <> 0 Then
                my_strValueName = "TwistTapePit"
                ' The tape pitch is i_ytwist times the inside diameter i_dto - 2 * i_xt. With
                ' i_dto = 25.4, i_xt = 2.11 and i_ytwist = 5 this gives 5 * 21.18 = 105.9 mm,
                ' stored as 0.1059 m. Only i_dto is tested, so a zero i_ytwist stores 0.
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_ytwist * (i_dto - 2 * i_xt), GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)        'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_bunmx <> 0 Then   'Only save if there's data 
                my_strValueName = "BundWidMax"
                ' i_bunmx is already in metres, so the m-to-m conversion leaves the number as it
                ' is. The same applies to the bay width below.
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_bunmx, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_2_m)        'm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_baymx <> 0 Then   'Only save if there's data 
                my_strValueName = "BayWidMax"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_baymx, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_2_m)        'm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            If i_dto <> 0 Then
                ' The tube outside diameter is written to both the scalar TubeOD and element 1 of
                ' arTubeOD, each under the same nonzero test on i_dto.
                my_strValueName = "TubeOD"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_dto, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)        'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_dto <> 0 Then
                my_strValueName = "arTubeOD"
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(i_dto, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)         'mm => m
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput

            End If


            my_strValueName = "TubeWallThk"
            ' Wall thickness is written to scalar and array form without a zero test, so 0 is
            ' stored when i_xt is 0.
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_xt, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)           'mm => m
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            my_strValueName = "arTubeWallThk"
            objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(i_xt, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)          'mm => m
            objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput


            If i_L <> 0 Then
                ' Tube length is already in metres and is written only when i_L is nonzero.
                my_strValueName = "TubeLng"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_L, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_2_m)        'm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            If i_pt <> 0 Then   'Only save if there's data 
                ' Tube pitch converted from mm to m when i_pt is nonzero. TubePitFR is written
                ' again later under the same test.
                my_strValueName = "TubePitFR"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_pt, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)       'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            If i_tubek <> 0 Then
                ' Tube-wall conductivity, numerically unchanged by the C-to-K conversion and
                ' skipped when zero.
                my_strValueName = "TubeThCo"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_tubek, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)      '(W/(m*C)) => (W/(m*K))
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_ft <> 0 Then
                ' Fin thickness from mm to m, written to both the scalar FinThk and element 1 of
                ' arFinThk. Both are set again later under the same test.
                my_strValueName = "FinThk"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_ft, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)      'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_ft <> 0 Then
                my_strValueName = "arFinThk"
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(i_ft, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)         'mm => m
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_nf <> 0 Then
                my_strValueName = "FinFrequency"
                ' Fin frequency converts fins per mm to fins per m, a factor of 1000, so 0.4
                ' fins/mm becomes 400 fins/m. It is stored in both scalar and array form.
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_nf, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_fins_mm_2_fins_m)
                '   (1 / mm) => (1 / m)
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_nf <> 0 Then
                my_strValueName = "arFinFrequency"
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(i_nf, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_fins_mm_2_fins_m)       '   (1 / mm) => (1 / m)
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            If i_fink <> 0 Then
                ' Fin conductivity goes only into element 1 of arTubeFinThCo, with no scalar
                ' counterpart.
                my_strValueName = "arTubeFinThCo"
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(i_fink, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)    '(W/(m*C)) => (W/(m*K))   
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            my_strValueName = "TempAirInlet"
            ' Air inlet temperature is always written; a zero i_tgin is stored as 0 °C converted
            ' to Kelvin.
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_tgin, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)     'C => K
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If i_vfs <> 0 Then
                ' Air-side velocity, m/s to m/s, only when i_vfs is nonzero.
                my_strValueName = "VelXside"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_vfs, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_s_2_m_s)     '(m/s) => (m/s)
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'save inlet gas mass flow rate

            If dFlRaAirSide Then
                ' The condition above uses the number dFlRaAirSide directly, and VB treats any
                ' nonzero number as True, so it works as a nonzero test. Converting kg/h to kg/s
                ' divides by 3600, so 7200 kg/h becomes 2 kg/s.
                my_strValueName = "FlRaAirSide"

                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(dFlRaAirSide, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_h_2_kg_s)                    'kg/h => kg/s
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            End If

            ' The same implicit nonzero test applies to the inlet gauge pressure, which is
            ' converted from kPa to Pa.
            If dInletGaugePres Then

                my_strValueName = "InletGaugePres"

                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(dInletGaugePres, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)                    'kPa => Pa
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            End If


            If i_fdiamx <> 0 Then   'Only save if there's data 
                my_strValueName = "FanOD"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_fdiamx, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)        'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            If (i_dpwrmx <> 0) Then  'Only save if there's data       
                my_strValueName = "FanPwMax"
                ' Maximum fan power converted from kW to W, so 15 kW becomes 15000 W. It is
                ' skipped when i_dpwrmx is zero.
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_dpwrmx, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kw_2_W)      'kw => W
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_diain <> 0 Then   'Only save if there's data 
                ' The two nozzle diameters share one array: index 1 comes from i_diain and index 2
                ' from i_diaout. Each slot is written only when its own value is nonzero, so one
                ' can be set without the other.
                my_strValueName = "NozActualODTS"
                'NozActualODTS  the first one is tube side and the second one is inside drum
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(i_diain, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)        'mm => m
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If i_diaout <> 0 Then   'Only save if there's data 
                my_strValueName = "NozActualODTS"
                'NozActualODTS  the first one is tube side and the second one is inside drum
                objApp.Arrays(my_strValueName).szValuesPureSI(2) = objUnitConvert.UnitConvert(i_diaout, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)        'mm => m
                objApp.Arrays(my_strValueName).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If dTubePitRD <> 0 Then
                my_strValueName = "TubePitRD"
                ' Tube pitch in the other direction, mm to m, only when dTubePitRD is nonzero.
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(dTubePitRD, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)        'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'Save foul thick

            my_strValueName = "TubesideFoulThk"
            ' Tube-side fouling thickness is written without a zero test.
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_flthk, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)         'mm => m
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput


            'Save twist tape thickness

            If i_del <> 0 Then
                my_strValueName = "TwistTapeThk"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_del, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)   'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            'Save tubein tube pitch 
            If (i_pt <> 0) Then
                my_strValueName = "TubePitFR"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_pt, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)       'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            End If

            'Save fin thickness
            If (i_ft <> 0) Then
                my_strValueName = "FinThk"
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_ft, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)      'mm => m
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If (i_ft <> 0) Then
                my_strValueName = "arFinThk"
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(i_ft, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m)         'mm => m
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If


            my_strValueName = "TempOT"
            ' Point 1 of the outside-stream curve always gets its temperature. Its vapor specific
            ' heat, viscosity and conductivity are each stored only if nonzero.
            objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(dTempOT_1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)     'C => K
            objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput


            ' A nonzero specific heat for point 1 is also what sets NumCurvOT to "1" and marks
            ' point 1 with vapor fraction "1". When dSpHtVapOT_1 is zero, neither of those items
            ' is written.
            If dSpHtVapOT_1 <> 0 Then

                my_strValueName = "SpHtVapOT"
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(dSpHtVapOT_1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK)    'kJ/kg*C => J/kg*K   
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "NumCurvOT"
                objApp.Scalars(my_strValueName).ValuePureSI = "1"
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "VapFrcOT"
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = "1"
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput

            End If

            If dViscVapOT_1 <> 0 Then

                my_strValueName = "ViscVapOT"
                ' Outside viscosity for point 1 converted from mPa·s to Pa·s, so 0.018 becomes
                ' 0.000018.
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(dViscVapOT_1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)      'mPas => Pas   
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If dThCoVapOT_1 <> 0 Then

                my_strValueName = "ThCoVapOT"
                objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(dThCoVapOT_1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)    '(W/(m*C)) => (W/(m*K))   
                objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            my_strValueName = "TempOT"
            ' Point 2 of the outside curve always gets its temperature in Kelvin, whether or not
            ' any of its properties are written.
            objApp.Arrays(my_strValueName).szValuesPureSI(2) = objUnitConvert.UnitConvert(dTempOT_2, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)      'C => K   
            objApp.Arrays(my_strValueName).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' For point 2, a nonzero specific heat sets only the vapor fraction; NumCurvOT is left
            ' as point 1's block set it.
            If dSpHtVapOT_2 <> 0 Then

                my_strValueName = "SpHtVapOT"
                objApp.Arrays(my_strValueName).szValuesPureSI(2) = objUnitConvert.UnitConvert(dSpHtVapOT_2, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK)      'kJ/kg*C => J/kg*K   
                objApp.Arrays(my_strValueName).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput

                my_strValueName = "VapFrcOT"
                objApp.Arrays(my_strValueName).szValuesPureSI(2) = "1"
                objApp.Arrays(my_strValueName).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If dViscVapOT_2 <> 0 Then

                my_strValueName = "ViscVapOT"
                objApp.Arrays(my_strValueName).szValuesPureSI(2) = objUnitConvert.UnitConvert(dViscVapOT_2, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas)  'mPas => Pas   
                objApp.Arrays(my_strValueName).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If dThCoVapOT_2 <> 0 Then

                my_strValueName = "ThCoVapOT"
                objApp.Arrays(my_strValueName).szValuesPureSI(2) = objUnitConvert.UnitConvert(dThCoVapOT_2, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK)      '(W/(m*C)) => (W/(m*K))   
                objApp.Arrays(my_strValueName).Source(2) = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            If WT <> 0 Then 'Only save data if there's data

                my_strValueName = "FlRaTS"
                ' Tube-side flow rate converted from kg/h to kg/s, so 36000 kg/h becomes 10 kg/s.
                ' It is written only when WT is nonzero.
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(WT, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_h_2_kg_s)                'kg/h => kg/s
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            my_strValueName = "TempInTS"
            ' Inlet and outlet temperatures are also stored as single scalars, separate from the
            ' TS table, with no zero test.
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(TIN, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)     'C => K
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If PP1 <> 0 Then

                my_strValueName = "PresOperInTS"
                ' Inlet operating pressure is written only when PP1 is nonzero, so 500 kPa becomes
                ' 500000 Pa. PresRefTS below uses PP1 without this test.
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(PP1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)                    'kPa => Pa
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            End If

            my_strValueName = "TempOutTS"
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(TOUT, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K)     'C => K 
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            If PD <> 0 Then
                my_strValueName = "EstPrDrTS"
                ' Estimated tube-side pressure drop, kPa to Pa, skipped when PD is zero.
                objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(PD, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)                    'kPa => Pa
                objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput
            End If

            my_strValueName = "FoulResTS"
            ' Fouling resistance in m²·C/W and m²·K/W is numerically the same. It is always
            ' written, as is the outside resistance below.
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_rfi, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2c_w_2_m2K_W)      '(m2 * C/W) => (m2 * K/W)
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            my_strValueName = "AltdAbvSea"
            ' Altitude is in metres on both sides of the conversion and is always written.
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_elev, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_2_m)      'm => m
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput


            my_strValueName = "HTCSpecOT"
            ' Specified outside coefficient, numerically unchanged by the C-to-K conversion and
            ' written even when zero.
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_zhob, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K)     '(W/(m2*C)) => (W/(m2 * K))
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            my_strValueName = "FoulResOT"
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_rfo, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2c_w_2_m2K_W)      '(m2 * C/W) => (m2 * K/W)
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput


            my_strValueName = "HTCSpecVapTS"
            ' The single input i_zhi supplies all three tube-side specified coefficients: vapor,
            ' two-phase and liquid.
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_zhi, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K)       '(W/(m2*C)) => (W/(m2*K))
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            my_strValueName = "HTCSpec2pTS"
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_zhi, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K)       '(W/(m2*C)) => (W/(m2*K))
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            my_strValueName = "HTCSpecLiqTS"
            objApp.Scalars(my_strValueName).ValuePureSI = objUnitConvert.UnitConvert(i_zhi, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K)       '(W/(m2*C)) => (W/(m2*K))
            objApp.Scalars(my_strValueName).Source = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' The section table is handed on only after every other item is in place.
            ' Insertion_Sorting receives the appended count ts_num; Delete_Repeated_Data receives
            ' ts_num with realTsnumb; ClearRedundantData receives them in the opposite order.
            ' Sections were appended inlet, outlet, then intermediate points, so any reordering is
            ' left to these calls.
            Insertion_Sorting(objApp, ts_num)
            Delete_Repeated_Data(objApp, ts_num, realTsnumb)
            ClearRedundantData(objApp, realTsnumb, ts_num)

            my_strValueName = "NumCurvTS"
            ' NumCurvTS is set to 1 again after the table calls, this time through Value("")
            ' rather than ValuePureSI.
            objApp.Scalars(my_strValueName).Value("") = 1

            'For two-phase or vapor cases, 1st curve is inlet state
            my_strValueName = "PresRefTS"
            ' Element 1 of PresRefTS takes PP1 converted from kPa to Pa, with no zero test.
            objApp.Arrays(my_strValueName).szValuesPureSI(1) = objUnitConvert.UnitConvert(PP1, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa)                    'kPa => Pa
            objApp.Arrays(my_strValueName).Source(1) = ATVInterfacesVB.ATVDataSource.ATVUserInput

            ' The name is cleared, so a failure inside SaveApp gives error text that ends with no
            ' item name.
            my_strValueName = ""

            'Proceed to save
            objEDR.SaveApp(EdrFileName, 0)
            ' errorMsg is cleared only after SaveApp returns without throwing. An empty message
            ' therefore means every step, including the save call, completed.
            errorMsg = ""
        Catch ex As Exception

            ' Any exception from the service, the converter, a named lookup or SaveApp ends up
            ' here. The exception object itself is not kept; only the pending item name survives
            ' in errorMsg.
            callStatus = -1
            errorMsg = "Error occurs when assigning value to " & my_strValueName

        Finally
            ' The three references are released whether or not an exception occurred.
            objApp = Nothing
            objEDR = Nothing
            objUnitConvert = Nothing
        End Try

        ' The return value goes out through the function name: -1 after any exception, otherwise
        ' the status Special_Code returned.
        SaveAsEdrFile_SI = callStatus

    End Function

End Class
