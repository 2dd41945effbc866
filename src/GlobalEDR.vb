''' <summary>
''' Holds the shared definitions the converter draws on: the ENUM_UNIT_CONVERT_TYPE selector, three
''' run-time settings, pairs of name and file-pattern strings, and a Coef and Add constant pair per
''' conversion. CUnitConvertor.UnitConvert maps each enum member to its matching pair and returns
''' value × Coef + Add. Apart from the nested enum, every member is Shared or Const, so each value
''' exists once for the whole program and needs no instance.
''' </summary>
Public Class GlobalEDR
    ''' <summary>
    ''' Members are numbered 1 through 38 with no gaps, and none has the value 0. An unassigned
    ''' variable of this type is therefore 0, matches no Case in UnitConvert, and converts to 0. A
    ''' new member needs a number that does not collide with an existing one.
    ''' </summary>
    Public Enum ENUM_UNIT_CONVERT_TYPE
        enum_Unit_lb_hr_2_kg_s = 1
        enum_Unit_kg_h_2_kg_s = 2
        enum_Unit_F_2_K = 3
        enum_Unit_C_2_K = 4
        enum_Unit_lb_in2_2_Pa = 5
        enum_Unit_kpa_2_Pa = 6
        enum_Unit_hrft2F_Btu_2_m2K_W = 7
        enum_Unit_m2c_w_2_m2K_W = 8
        enum_Unit_Btu_lbF_2_J_kgK = 9
        enum_Unit_kJ_kgC_2_J_kgK = 10
        enum_Unit_mPas_2_Pas = 11
        enum_Unit_Btu_hrftF_2_W_mK = 12
        enum_Unit_W_mC_2_W_mK = 13
        enum_Unit_lb_ft3_2_kg_m3 = 14
        enum_Unit_kg_m3_2_kg_m3 = 15
        enum_Unit_in_2_m = 16
        enum_Unit_mm_2_m = 17
        enum_Unit_ft_2_m = 18
        enum_Unit_m_2_m = 19
        enum_Unit_fins_in_2_fins_m = 20
        enum_Unit_fins_mm_2_fins_m = 21
        enum_Unit_ft_s_2_m_s = 22
        enum_Unit_m_s_2_m_s = 23
        enum_Unit_hp_2_W = 24
        enum_Unit_kw_2_W = 25
        enum_Unit_Btu_hr_2_W = 26
        enum_Unit_Btu_lb_2_J_kg = 27
        enum_Unit_kJ_kg_2_J_kg = 28
        enum_Unit_ft2_2_m2 = 29
        enum_Unit_m2_2_m2 = 30
        enum_Unit_Btu_hrft2F_2_W_m2K = 31
        enum_Unit_W_m2C_2_W_m2K = 32
        enum_Unit_W_mK_2_W_mK = 33
        enum_Unit_bar_2_Pa = 34
        enum_Unit_kcal_m2hC_2_W_m2K = 35
        enum_Unit_m2hC_kcal_2_m2K_W = 36
        enum_Unit_kcal_kgC_2_J_kgK = 37
        enum_Unit_kcal_kg_2_J_kg = 38
    End Enum


    ''' <summary>
    ''' These are shared fields, not constants, so any code can read or change them at run time, and
    ''' the change is seen everywhere. The Booleans start as False and the String starts as Nothing
    ''' until assigned.
    ''' </summary>
    Public Shared OverWrite As Boolean
    Public Shared IgnoreWarnings As Boolean
    Public Shared ATVService_Version_Number As String


    ''' <summary>
    ''' These name strings pair by suffix with the g_FileExtension_ constants below. STX and ACX
    ''' reuse the Tasc and Acol names, so comparing these strings cannot tell those pairs apart.
    ''' </summary>
    Public Const g_ProgramName_Tasc As String = "Tasc"
    Public Const g_ProgramName_Acol As String = "Acol"
    Public Const g_ProgramName_Aple As String = "Aple"
    Public Const g_ProgramName_Fihr As String = "Fihr"
    Public Const g_ProgramName_Muse As String = "Muse"
    Public Const g_ProgramName_BJac As String = ""
    Public Const g_ProgramName_STX As String = "Tasc"
    Public Const g_ProgramName_ACX As String = "Acol"
    Public Const g_ProgramName_Htri As String = "*Htri"

    ''' <summary>
    ''' These are wildcard patterns of the form *.ext, for file matching. ACX and Acol share the
    ''' same pattern, while STX and Tasc have different ones.
    ''' </summary>
    Public Const g_FileExtension_Tasc As String = "*.tai"
    Public Const g_FileExtension_Acol As String = "*.aci"
    Public Const g_FileExtension_Aple As String = "*.api"
    Public Const g_FileExtension_Fihr As String = "*.fhi"
    Public Const g_FileExtension_Muse As String = "*.mui"
    Public Const g_FileExtension_BJac As String = "*.bjt"
    Public Const g_FileExtension_STX As String = "*.sti"
    Public Const g_FileExtension_ACX As String = "*.aci"
    Public Const g_FileExtension_Htri As String = "*.xml"

    ''' <summary>
    ''' Each conversion has a Coef and Add pair, applied as value × Coef + Add. For example, 1000
    ''' lb/hr × 0.000126 gives 0.126 kg/s.
    ''' </summary>
    Public Const g_Unit_lb_hr_2_kg_s_Coef As Double = 0.000126
    Public Const g_Unit_lb_hr_2_kg_s_Add As Double = 0
    ''' <summary>
    ''' 0.55555556 is 5/9 rounded to eight decimals. 255.37222 is 0 °F expressed in kelvin, so 32 °F
    ''' gives 17.77777792 + 255.37222, which is about 273.15 K.
    ''' </summary>
    Public Const g_Unit_F_2_K_Coef As Double = 0.55555556
    Public Const g_Unit_F_2_K_Add As Double = 255.37222
    Public Const g_Unit_lb_in2_2_Pa_Coef As Double = 6894.758
    Public Const g_Unit_lb_in2_2_Pa_Add As Double = 0
    ''' <summary>
    ''' This is close to 1 / 5.67827, the reciprocal of g_Unit_Btu_hrft2F_2_W_m2K_Coef, because the
    ''' unit is the inverse of that one. For example, 0.01 gives about 0.00176 m²·K/W.
    ''' </summary>
    Public Const g_Unit_hrft2f_Btu_2_m2K_W_Coef As Double = 0.176110287306323
    Public Const g_Unit_hrft2f_Btu_2_m2K_W_Add As Double = 0
    ''' <summary>
    ''' 4186.8 is the same value used below for the kcal per kg per °C and kcal per kg pairs.
    ''' </summary>
    Public Const g_Unit_Btu_lbF_2_J_kgK_Coef As Double = 4186.8
    Public Const g_Unit_Btu_lbF_2_J_kgK_Add As Double = 0
    Public Const g_Unit_mPas_2_Pas_Coef As Double = 0.001
    Public Const g_Unit_mPas_2_Pas_Add As Double = 0
    ''' <summary>
    ''' The factor is 1.73 exactly as written, so 10 Btu/(hr·ft·°F) gives 17.3 W/(m·K).
    ''' </summary>
    Public Const g_Unit_Btu_hrftF_2_W_mK_Coef As Double = 1.73
    Public Const g_Unit_Btu_hrftF_2_W_mK_Add As Double = 0
    Public Const g_Unit_lb_ft3_2_kg_m3_Coef As Double = 16.01846
    Public Const g_Unit_lb_ft3_2_kg_m3_Add As Double = 0
    Public Const g_Unit_in_2_m_Coef As Double = 0.0254
    Public Const g_Unit_in_2_m_Add As Double = 0
    Public Const g_Unit_ft_2_m_Coef As Double = 0.3048
    Public Const g_Unit_ft_2_m_Add As Double = 0
    ''' <summary>
    ''' 39.3700787401575 is 1 / 0.0254, the inverse of the inch-to-metre coefficient above.
    ''' </summary>
    Public Const g_Unit_fins_in_2_fins_m_Coef As Double = 39.3700787401575
    Public Const g_Unit_fins_in_2_fins_m_Add As Double = 0
    Public Const g_Unit_ft_s_2_m_s_Coef As Double = 0.3048
    Public Const g_Unit_ft_s_2_m_s_Add As Double = 0
    Public Const g_Unit_hp_2_W_Coef As Double = 745.69987
    Public Const g_Unit_hp_2_W_Add As Double = 0
    ''' <summary>
    ''' This multiplies heat duty, so 10000 Btu/hr × 0.29307107 gives about 2930.7 W.
    ''' </summary>
    Public Const g_Unit_Btu_hr_2_W_Coef As Double = 0.29307107
    Public Const g_Unit_Btu_hr_2_W_Add As Double = 0
    Public Const g_Unit_Btu_lb_2_J_kg_Coef As Double = 2326
    Public Const g_Unit_Btu_lb_2_J_kg_Add As Double = 0
    ''' <summary>
    ''' 0.09290304 is 0.3048 squared, which keeps areas consistent with the foot-to-metre factor.
    ''' </summary>
    Public Const g_Unit_ft2_2_m2_Coef As Double = 0.09290304
    Public Const g_Unit_ft2_2_m2_Add As Double = 0
    Public Const g_Unit_Btu_hrft2F_2_W_m2K_Coef As Double = 5.67827
    Public Const g_Unit_Btu_hrft2F_2_W_m2K_Add As Double = 0

    ''' <summary>
    ''' This is 1/3600 written out, because an hour has 3600 seconds, so 3600 kg/h gives 1 kg/s.
    ''' </summary>
    Public Const g_Unit_kg_h_2_kg_s_Coef As Double = 0.0002777777777777778
    Public Const g_Unit_kg_h_2_kg_s_Add As Double = 0
    ''' <summary>
    ''' This pair and the Fahrenheit pair are the only ones with a nonzero Add.
    ''' </summary>
    Public Const g_Unit_C_2_K_Coef As Double = 1
    Public Const g_Unit_C_2_K_Add As Double = 273.15
    Public Const g_Unit_kpa_2_Pa_Coef As Double = 1000
    Public Const g_Unit_kpa_2_Pa_Add As Double = 0
    ''' <summary>
    ''' This pair and the later pairs with coefficient 1 and offset 0 leave the value unchanged.
    ''' They cover W_mC, kg_m3, m, m_s, m2, W_m2C and W_mK. A Celsius degree is the same size as a
    ''' kelvin, so compound units based on Celsius need no shift.
    ''' </summary>
    Public Const g_Unit_m2c_w_2_2mK_W_Coef As Double = 1
    Public Const g_Unit_m2c_w_2_2mK_W_Add As Double = 0
    Public Const g_Unit_kJ_kgC_2_J_kgK_Coef As Double = 1000
    Public Const g_Unit_kJ_kgC_2_J_kgK_Add As Double = 0
    Public Const g_Unit_W_mC_2_W_mK_Coef As Double = 1
    Public Const g_Unit_W_mC_2_W_mK_Add As Double = 0
    Public Const g_Unit_kg_m3_2_kg_m3_Coef As Double = 1
    Public Const g_Unit_kg_m3_2_kg_m3_Add As Double = 0
    Public Const g_Unit_mm_2_m_Coef As Double = 0.001
    Public Const g_Unit_mm_2_m_Add As Double = 0
    Public Const g_Unit_m_2_m_Coef As Double = 1
    Public Const g_Unit_m_2_m_Add As Double = 0
    ''' <summary>
    ''' 1000 is 1 / 0.001, the inverse of the mm-to-m coefficient below it.
    ''' </summary>
    Public Const g_Unit_fins_mm_2_fins_m_Coef As Double = 1000
    Public Const g_Unit_fins_mm_2_fins_m_Add As Double = 0
    Public Const g_Unit_m_s_2_m_s_Coef As Double = 1
    Public Const g_Unit_m_s_2_m_s_Add As Double = 0
    Public Const g_Unit_kw_2_W_Coef As Double = 1000
    Public Const g_Unit_kw_2_W_Add As Double = 0
    Public Const g_Unit_kJ_kg_2_J_kg_Coef As Double = 1000
    Public Const g_Unit_kJ_kg_2_J_kg_Add As Double = 0
    Public Const g_Unit_m2_2_m2_Coef As Double = 1
    Public Const g_Unit_m2_2_m2_Add As Double = 0
    Public Const g_Unit_W_m2C_2_W_m2K_Coef As Double = 1
    Public Const g_Unit_W_m2C_2_W_m2K_Add As Double = 0
    Public Const g_Unit_W_mK_2_W_mK_Coef As Double = 1
    Public Const g_Unit_W_mK_2_W_mK_Add As Double = 0
    ''' <summary>
    ''' One bar is 100000 Pa, so 2.5 bar gives 250000 Pa.
    ''' </summary>
    Public Const g_Unit_bar_2_Pa_Coef As Double = 100000
    Public Const g_Unit_bar_2_Pa_Add As Double = 0
    ''' <summary>
    ''' The factor is 1.163 W per kcal/h, so 100 kcal/(m²·h·°C) gives 116.3 W/(m²·K).
    ''' </summary>
    Public Const g_Unit_kcal_m2hC_2_W_m2K_Coef As Double = 1.163
    Public Const g_Unit_kcal_m2hC_2_W_m2K_Add As Double = 0
    ''' <summary>
    ''' 0.859845 is about 1 / 1.163, matching the inverse unit of the pair above.
    ''' </summary>
    Public Const g_Unit_m2hC_kcal_2_m2K_W_Coef As Double = 0.859845
    Public Const g_Unit_m2hC_kcal_2_m2K_W_Add As Double = 0
    ''' <summary>
    ''' This has the same 4186.8 as the Btu per lb per °F pair. The same value also serves kcal/kg
    ''' to J/kg below.
    ''' </summary>
    Public Const g_Unit_kcal_kgC_2_J_kgK_Coef As Double = 4186.8
    Public Const g_Unit_kcal_kgC_2_J_kgK_Add As Double = 0
    Public Const g_Unit_kcal_kg_2_J_kg_Coef As Double = 4186.8
    Public Const g_Unit_kcal_kg_2_J_kg_Add As Double = 0
End Class
