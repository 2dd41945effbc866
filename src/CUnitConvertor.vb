''' <summary>
''' Converts one number into an SI-style target unit with a single linear rule, result = value ×
''' coefficient + offset. UnitConvert uses a Select Case to pick the coefficient and offset pair for
''' the requested ENUM_UNIT_CONVERT_TYPE from the constants on GlobalEDR, then applies one multiply
''' and one add. The class holds no fields, so calls are independent and can be made in any order.
''' </summary>
Public Class CUnitConvertor
    ''' <summary>
    ''' Neither ByRef argument is assigned inside the method, so the caller's variables keep their
    ''' values and the converted number comes back only as the return value. The conversion runs one
    ''' way; nothing here maps a result back to its source unit.
    ''' </summary>
    Public Function UnitConvert(ByRef valueToBeConverted As Double, ByRef convertType As GlobalEDR.ENUM_UNIT_CONVERT_TYPE) As Double

        ' Both values start at 0. A convertType that matches no Case keeps them at 0, so the
        ' function returns 0 and raises no error. This includes the enum's default value 0, which
        ' no member carries.
        Dim mCoef As Double = 0
        Dim mAdd As Double = 0
        Dim retValue As Double

        ' Each Case only copies a constant pair. Adding a conversion needs three things: a new
        ' enum member, a Coef and Add pair on GlobalEDR, and a Case here. Without the Case, the
        ' new member falls through to the 0 result.
        Select Case convertType
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_hr_2_kg_s
                mCoef = GlobalEDR.g_Unit_lb_hr_2_kg_s_Coef
                mAdd = GlobalEDR.g_Unit_lb_hr_2_kg_s_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_h_2_kg_s
                mCoef = GlobalEDR.g_Unit_kg_h_2_kg_s_Coef
                mAdd = GlobalEDR.g_Unit_kg_h_2_kg_s_Add
            ' Fahrenheit to kelvin scales and shifts in one step. For example, 212 × 0.55555556 +
            ' 255.37222 = 373.14999872, which is about 373.15 K.
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K
                mCoef = GlobalEDR.g_Unit_F_2_K_Coef
                mAdd = GlobalEDR.g_Unit_F_2_K_Add
            ' The coefficient is 1 and the offset is 273.15, so 25 becomes 298.15. Only absolute
            ' temperatures need an offset. A temperature difference in a compound unit does not.
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K
                mCoef = GlobalEDR.g_Unit_C_2_K_Coef
                mAdd = GlobalEDR.g_Unit_C_2_K_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_in2_2_Pa
                mCoef = GlobalEDR.g_Unit_lb_in2_2_Pa_Coef
                mAdd = GlobalEDR.g_Unit_lb_in2_2_Pa_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kpa_2_Pa
                mCoef = GlobalEDR.g_Unit_kpa_2_Pa_Coef
                mAdd = GlobalEDR.g_Unit_kpa_2_Pa_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_hrft2F_Btu_2_m2K_W
                mCoef = GlobalEDR.g_Unit_hrft2f_Btu_2_m2K_W_Coef
                mAdd = GlobalEDR.g_Unit_hrft2f_Btu_2_m2K_W_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2c_w_2_m2K_W
                mCoef = GlobalEDR.g_Unit_m2c_w_2_2mK_W_Coef
                mAdd = GlobalEDR.g_Unit_m2c_w_2_2mK_W_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK
                mCoef = GlobalEDR.g_Unit_Btu_lbF_2_J_kgK_Coef
                mAdd = GlobalEDR.g_Unit_Btu_lbF_2_J_kgK_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK
                mCoef = GlobalEDR.g_Unit_kJ_kgC_2_J_kgK_Coef
                mAdd = GlobalEDR.g_Unit_kJ_kgC_2_J_kgK_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas
                mCoef = GlobalEDR.g_Unit_mPas_2_Pas_Coef
                mAdd = GlobalEDR.g_Unit_mPas_2_Pas_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK
                mCoef = GlobalEDR.g_Unit_Btu_hrftF_2_W_mK_Coef
                mAdd = GlobalEDR.g_Unit_Btu_hrftF_2_W_mK_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK
                mCoef = GlobalEDR.g_Unit_W_mC_2_W_mK_Coef
                mAdd = GlobalEDR.g_Unit_W_mC_2_W_mK_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3
                mCoef = GlobalEDR.g_Unit_lb_ft3_2_kg_m3_Coef
                mAdd = GlobalEDR.g_Unit_lb_ft3_2_kg_m3_Add
            ' This is an identity pair, so a value already in the target unit goes through the
            ' same call and comes back unchanged.
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3
                mCoef = GlobalEDR.g_Unit_kg_m3_2_kg_m3_Coef
                mAdd = GlobalEDR.g_Unit_kg_m3_2_kg_m3_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_in_2_m
                mCoef = GlobalEDR.g_Unit_in_2_m_Coef
                mAdd = GlobalEDR.g_Unit_in_2_m_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_mm_2_m
                mCoef = GlobalEDR.g_Unit_mm_2_m_Coef
                mAdd = GlobalEDR.g_Unit_mm_2_m_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft_2_m
                mCoef = GlobalEDR.g_Unit_ft_2_m_Coef
                mAdd = GlobalEDR.g_Unit_ft_2_m_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_2_m
                mCoef = GlobalEDR.g_Unit_m_2_m_Coef
                mAdd = GlobalEDR.g_Unit_m_2_m_Add
            ' Fin density is a count per length, so its factor is the inverse of a length factor.
            ' For example, 10 fins per inch gives about 393.7 fins per metre.
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_fins_in_2_fins_m
                mCoef = GlobalEDR.g_Unit_fins_in_2_fins_m_Coef
                mAdd = GlobalEDR.g_Unit_fins_in_2_fins_m_Add
            ' Likewise, 1000 is the reciprocal of the 0.001 used for mm to m, so 0.5 fins per mm
            ' gives 500 fins per metre.
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_fins_mm_2_fins_m
                mCoef = GlobalEDR.g_Unit_fins_mm_2_fins_m_Coef
                mAdd = GlobalEDR.g_Unit_fins_mm_2_fins_m_Add
            ' Speed reuses the foot-to-metre factor 0.3048, because the time part is seconds on
            ' both sides.
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft_s_2_m_s
                mCoef = GlobalEDR.g_Unit_ft_s_2_m_s_Coef
                mAdd = GlobalEDR.g_Unit_ft_s_2_m_s_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m_s_2_m_s
                mCoef = GlobalEDR.g_Unit_m_s_2_m_s_Coef
                mAdd = GlobalEDR.g_Unit_m_s_2_m_s_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_hp_2_W
                mCoef = GlobalEDR.g_Unit_hp_2_W_Coef
                mAdd = GlobalEDR.g_Unit_hp_2_W_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kw_2_W
                mCoef = GlobalEDR.g_Unit_kw_2_W_Coef
                mAdd = GlobalEDR.g_Unit_kw_2_W_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hr_2_W
                mCoef = GlobalEDR.g_Unit_Btu_hr_2_W_Coef
                mAdd = GlobalEDR.g_Unit_Btu_hr_2_W_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg
                mCoef = GlobalEDR.g_Unit_Btu_lb_2_J_kg_Coef
                mAdd = GlobalEDR.g_Unit_Btu_lb_2_J_kg_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kg_2_J_kg
                mCoef = GlobalEDR.g_Unit_kJ_kg_2_J_kg_Coef
                mAdd = GlobalEDR.g_Unit_kJ_kg_2_J_kg_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_ft2_2_m2
                mCoef = GlobalEDR.g_Unit_ft2_2_m2_Coef
                mAdd = GlobalEDR.g_Unit_ft2_2_m2_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2_2_m2
                mCoef = GlobalEDR.g_Unit_m2_2_m2_Coef
                mAdd = GlobalEDR.g_Unit_m2_2_m2_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrft2F_2_W_m2K
                mCoef = GlobalEDR.g_Unit_Btu_hrft2F_2_W_m2K_Coef
                mAdd = GlobalEDR.g_Unit_Btu_hrft2F_2_W_m2K_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_m2C_2_W_m2K
                mCoef = GlobalEDR.g_Unit_W_m2C_2_W_m2K_Coef
                mAdd = GlobalEDR.g_Unit_W_m2C_2_W_m2K_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mK_2_W_mK
                mCoef = GlobalEDR.g_Unit_W_mK_2_W_mK_Coef
                mAdd = GlobalEDR.g_Unit_W_mK_2_W_mK_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_bar_2_Pa
                mCoef = GlobalEDR.g_Unit_bar_2_Pa_Coef
                mAdd = GlobalEDR.g_Unit_bar_2_Pa_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_m2hC_2_W_m2K
                mCoef = GlobalEDR.g_Unit_kcal_m2hC_2_W_m2K_Coef
                mAdd = GlobalEDR.g_Unit_kcal_m2hC_2_W_m2K_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_m2hC_kcal_2_m2K_W
                mCoef = GlobalEDR.g_Unit_m2hC_kcal_2_m2K_W_Coef
                mAdd = GlobalEDR.g_Unit_m2hC_kcal_2_m2K_W_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kgC_2_J_kgK
                mCoef = GlobalEDR.g_Unit_kcal_kgC_2_J_kgK_Coef
                mAdd = GlobalEDR.g_Unit_kcal_kgC_2_J_kgK_Add
            Case GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_kcal_kg_2_J_kg
                mCoef = GlobalEDR.g_Unit_kcal_kg_2_J_kg_Coef
                mAdd = GlobalEDR.g_Unit_kcal_kg_2_J_kg_Add
        End Select

        ' One formula serves every case. Double arithmetic raises no exception here, and a NaN
        ' input gives NaN. For example, 2 kW × 1000 + 0 gives 2000 W.
        retValue = valueToBeConverted * mCoef + mAdd
        Return retValue
    End Function

End Class
