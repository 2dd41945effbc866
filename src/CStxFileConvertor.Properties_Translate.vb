Option Strict Off
Option Explicit On

Partial Public Class CStxFileConvertor

    ''' <summary>
    ''' One stream's curve inputs: the hot stream's fields or the cold stream's _cld fields, and the
    ''' unit set they are read in.
    ''' </summary>
    Private Structure CurveStream
        Dim Hot, SI As Boolean
        Dim TIN, TOUT, WT, QT, QL, QV, QTP As Double
        Dim TC(), QC(), YC() As Double
        Dim TT1, TT2, CC1, CC2, UU1, UU2, KK1, KK2, RR1, RR2 As Double
        Dim TT4, TT5, CC4, CC5, UU4, UU5, KK4, KK5, MW4, MW5, PP1, ZZ4 As Double
    End Structure

    ''' <summary>
    ''' Writes the hot curve into the HS arrays and the cold curve into the CS arrays from
    ''' customary units. nHot and nCold come back as the number of points written on each side.
    ''' Returns 0, or -1 with errorMsg naming the item that failed.
    ''' </summary>
    Private Function Properties_Translate_English(ByRef ObjApp As Object, ByRef objUnitConverter As Object, ByRef strHtfsVariableName As String, ByRef errorMsg As String, ByRef nHot As Short, ByRef nCold As Short) As Integer
        Return Properties_Translate(ObjApp, objUnitConverter, strHtfsVariableName, errorMsg, nHot, nCold, False)
    End Function

    ''' <summary>
    ''' The same as Properties_Translate_English, from SI units (C, kJ/kg, kPa).
    ''' </summary>
    Private Function Properties_Translate_SI(ByRef ObjApp As Object, ByRef objUnitConverter As Object, ByRef strHtfsVariableName As String, ByRef errorMsg As String, ByRef nHot As Short, ByRef nCold As Short) As Integer
        Return Properties_Translate(ObjApp, objUnitConverter, strHtfsVariableName, errorMsg, nHot, nCold, True)
    End Function

    Private Function Properties_Translate(ByRef ObjApp As Object, ByRef objUnitConverter As Object, ByRef strHtfsVariableName As String, ByRef errorMsg As String, ByRef nHot As Short, ByRef nCold As Short, ByVal isSI As Boolean) As Integer
        Dim s As CurveStream
        Try
            s.SI = isSI
            s.Hot = True
            s.TIN = TIN : s.TOUT = TOUT : s.WT = WT : s.QT = QT : s.QL = QL : s.QV = QV : s.QTP = QTP
            s.TC = {0, TC1, TC2, TC3, TC4, TC5}
            s.QC = {0, QC1, QC2, QC3, QC4, QC5}
            s.YC = {0, YC1, YC2, YC3, YC4, YC5}
            s.TT1 = TT1 : s.TT2 = TT2 : s.CC1 = CC1 : s.CC2 = CC2 : s.UU1 = UU1 : s.UU2 = UU2
            s.KK1 = KK1 : s.KK2 = KK2 : s.RR1 = RR1 : s.RR2 = RR2
            s.TT4 = TT4 : s.TT5 = TT5 : s.CC4 = CC4 : s.CC5 = CC5 : s.UU4 = UU4 : s.UU5 = UU5
            s.KK4 = KK4 : s.KK5 = KK5 : s.MW4 = MW4 : s.MW5 = MW5 : s.PP1 = PP1 : s.ZZ4 = ZZ4
            nHot = Translate_Curve(ObjApp, objUnitConverter, strHtfsVariableName, s)

            s.Hot = False
            s.TIN = TIN_cld : s.TOUT = TOUT_cld : s.WT = WT_cld : s.QT = QT_cld : s.QL = QL_cld : s.QV = QV_cld : s.QTP = QTP_cld
            s.TC = {0, TC1_cld, TC2_cld, TC3_cld, TC4_cld, TC5_cld}
            s.QC = {0, QC1_cld, QC2_cld, QC3_cld, QC4_cld, QC5_cld}
            s.YC = {0, YC1_cld, YC2_cld, YC3_cld, YC4_cld, YC5_cld}
            s.TT1 = TT1_cld : s.TT2 = TT2_cld : s.CC1 = CC1_cld : s.CC2 = CC2_cld : s.UU1 = UU1_cld : s.UU2 = UU2_cld
            s.KK1 = KK1_cld : s.KK2 = KK2_cld : s.RR1 = RR1_cld : s.RR2 = RR2_cld
            s.TT4 = TT4_cld : s.TT5 = TT5_cld : s.CC4 = CC4_cld : s.CC5 = CC5_cld : s.UU4 = UU4_cld : s.UU5 = UU5_cld
            s.KK4 = KK4_cld : s.KK5 = KK5_cld : s.MW4 = MW4_cld : s.MW5 = MW5_cld : s.PP1 = PP1_cld : s.ZZ4 = ZZ4_cld
            nCold = Translate_Curve(ObjApp, objUnitConverter, strHtfsVariableName, s)

            errorMsg = ""
            Return 0
        Catch ex As Exception
            errorMsg = strHtfsVariableName
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Writes one stream's points, as the ACX writers build their curve: liquid only (QV = 0 and
    ''' QTP = 0), vapour only (QL = 0 and QTP = 0) or two-phase (QTP &lt;&gt; 0). The hot stream
    ''' enters at point 1; the cold stream enters at its cold end, point 5, and its QCk are measured
    ''' from there. Returns the number of points written.
    ''' </summary>
    Private Function Translate_Curve(ObjApp As Object, conv As Object, ByRef name As String, ByRef s As CurveStream) As Short
        Dim n As Short = 0
        Dim k As Short
        Dim kIn As Short = If(s.Hot, 1, 5)
        Dim kOut As Short = 6 - kIn

        If s.QV = 0 And s.QTP = 0 Then
            Curve_Point(ObjApp, conv, name, s, n, s.TIN, Double.NaN, s.QL, True, False, False)
            Curve_Point(ObjApp, conv, name, s, n, s.TOUT, Double.NaN, 0, True, False, False)
        ElseIf s.QL = 0 And s.QTP = 0 Then
            Curve_Point(ObjApp, conv, name, s, n, s.TIN, 1, s.QV, False, True, False)
            Curve_Point(ObjApp, conv, name, s, n, s.TOUT, 1, 0, False, True, False)
        ElseIf s.QTP <> 0 Then
            Curve_Point(ObjApp, conv, name, s, n, s.TIN, s.YC(kIn), s.QT, s.YC(kIn) < 1, s.YC(kIn) > 0, True)
            Curve_Point(ObjApp, conv, name, s, n, s.TOUT, s.YC(kOut), 0, s.YC(kOut) < 1, s.YC(kOut) > 0, True)
            ' TC1 is the dew point, all vapour, at the hot end: the inlet of the hot stream and the
            ' outlet of the cold one.
            If s.TC(1) <> If(s.Hot, s.TIN, s.TOUT) Then
                Curve_Point(ObjApp, conv, name, s, n, s.TC(1), 1, Curve_Duty(s, 1), False, True, True)
            End If
            For k = 2 To 4
                If s.QC(k) <> 0 Then
                    Curve_Point(ObjApp, conv, name, s, n, s.TC(k), s.YC(k), Curve_Duty(s, k), s.YC(k) < 1, s.YC(k) > 0, True)
                End If
            Next k
            ' TC5 is the bubble point, all liquid, at the cold end.
            If s.TC(5) <> If(s.Hot, s.TOUT, s.TIN) Then
                Curve_Point(ObjApp, conv, name, s, n, s.TC(5), 0, Curve_Duty(s, 5), True, False, True)
            End If
        End If

        Return n
    End Function

    ''' <summary>
    ''' The duty from point k to the outlet: QCk on the hot side, QT - QCk on the cold side.
    ''' </summary>
    Private Function Curve_Duty(ByRef s As CurveStream, ByVal k As Short) As Double
        Return If(s.Hot, s.QC(k), s.QT - s.QC(k))
    End Function

    ''' <summary>
    ''' Adds point n + 1 at temperature T. A NaN vapour fraction writes none. The load is duty / WT,
    ''' negative when the stream heats up. With dewPointMolWt the molecular weight follows the dew
    ''' point rule of the two-phase branch, else that of the vapour-only branch.
    ''' </summary>
    Private Sub Curve_Point(ObjApp As Object, conv As Object, ByRef name As String, ByRef s As CurveStream, ByRef n As Short, _
                            ByVal T As Double, ByVal vapFrc As Double, ByVal duty As Double, _
                            ByVal liquid As Boolean, ByVal vapour As Boolean, ByVal dewPointMolWt As Boolean)
        Dim sfx As String = If(s.Hot, "HS", "CS")
        Dim load As Double

        n = n + 1
        Curve_Write(ObjApp, name, "Temp" & sfx, n, conv.UnitConvert(T, If(s.SI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K, ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)))
        If Not Double.IsNaN(vapFrc) Then Curve_Write(ObjApp, name, "VapFrc" & sfx, n, vapFrc)
        load = conv.UnitConvert(Enthalpy(duty, s.WT), If(s.SI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kg_2_J_kg, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lb_2_J_kg))
        If s.TIN < s.TOUT And load <> 0 Then load = -load
        Curve_Write(ObjApp, name, "HtLdEnth" & sfx, n, load)

        Dim spHt As ENUM_UNIT_CONVERT_TYPE = If(s.SI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kJ_kgC_2_J_kgK, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_lbF_2_J_kgK)
        Dim thCo As ENUM_UNIT_CONVERT_TYPE = If(s.SI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_W_mC_2_W_mK, ENUM_UNIT_CONVERT_TYPE.enum_Unit_Btu_hrftF_2_W_mK)
        Dim visc As ENUM_UNIT_CONVERT_TYPE = ENUM_UNIT_CONVERT_TYPE.enum_Unit_mPas_2_Pas

        If liquid And s.TT1 <> s.TT2 Then
            If s.CC1 <> 0 And s.CC2 <> 0 Then
                Curve_Write(ObjApp, name, "SpHtLiq" & sfx, n, conv.UnitConvert(Curve_Liquid(s, T, s.CC1, s.CC2), spHt))
            End If
            If s.UU1 <> 0 And s.UU2 <> 0 Then
                Curve_Write(ObjApp, name, "ViscLiq" & sfx, n, conv.UnitConvert(Math.Exp(Curve_Liquid(s, T, Math.Log(s.UU1), Math.Log(s.UU2))), visc))
            End If
            If s.KK1 <> 0 And s.KK2 <> 0 Then
                Curve_Write(ObjApp, name, "ThCoLiq" & sfx, n, conv.UnitConvert(Curve_Liquid(s, T, s.KK1, s.KK2), thCo))
            End If
            If s.RR1 <> 0 And s.RR2 <> 0 Then
                Curve_Write(ObjApp, name, "DensLiq" & sfx, n, conv.UnitConvert(1.0# / Curve_Liquid(s, T, 1.0# / s.RR1, 1.0# / s.RR2), _
                    If(s.SI, ENUM_UNIT_CONVERT_TYPE.enum_Unit_kg_m3_2_kg_m3, ENUM_UNIT_CONVERT_TYPE.enum_Unit_lb_ft3_2_kg_m3)))
            End If
        End If

        If vapour And s.TT4 <> s.TT5 Then
            If s.CC4 <> 0 And s.CC5 <> 0 Then
                Curve_Write(ObjApp, name, "SpHtVap" & sfx, n, conv.UnitConvert(Curve_Vapor(s, T, s.CC4, s.CC5), spHt))
            End If
            If s.UU4 <> 0 And s.UU5 <> 0 Then
                Curve_Write(ObjApp, name, "ViscVap" & sfx, n, conv.UnitConvert(Math.Exp(Curve_Vapor(s, T, Math.Log(s.UU4), Math.Log(s.UU5))), visc))
            End If
            If s.KK4 <> 0 And s.KK5 <> 0 Then
                Curve_Write(ObjApp, name, "ThCoVap" & sfx, n, conv.UnitConvert(Curve_Vapor(s, T, s.KK4, s.KK5), thCo))
            End If
            If s.PP1 <> 0 And s.TT4 <> 0 And s.TT5 <> 0 And s.MW4 <> 0 And s.MW5 <> 0 Then
                Curve_Write(ObjApp, name, "DensVap" & sfx, n, 1.0# / Curve_Vapor(s, T, 1.0# / Curve_Density(s, s.TT4, s.MW4), 1.0# / Curve_Density(s, s.TT5, s.MW5)))
            End If
            If dewPointMolWt Then
                If s.MW4 <> 0 And s.MW5 <> 0 Then
                    If s.TT4 > s.TC(1) And s.TT5 < s.TC(1) Then
                        Curve_Write(ObjApp, name, "MolWtVap" & sfx, n, Curve_DewPoint(s, Math.Min(T, s.TC(1)), s.MW4, s.MW5))
                    Else
                        Curve_Write(ObjApp, name, "MolWtVap" & sfx, n, Curve_Vapor(s, T, s.MW4, s.MW5))
                    End If
                End If
            ElseIf s.MW4 <> s.MW5 Then
                If s.MW4 <> 0 And s.MW5 <> 0 Then Curve_Write(ObjApp, name, "MolWtVap" & sfx, n, Curve_Vapor(s, T, s.MW4, s.MW5))
            Else
                Curve_Write(ObjApp, name, "MolWtVap" & sfx, n, s.MW4)
            End If
        End If
    End Sub

    Private Sub Curve_Write(ObjApp As Object, ByRef name As String, ByVal id As String, ByVal n As Short, ByVal value As Object)
        name = id
        ObjApp.Arrays(name).szValuesPureSI(n) = value
        ObjApp.Arrays(name).Source(n) = ATVInterfacesVB.ATVDataSource.ATVUserInput
    End Sub

    Private Function Curve_Liquid(ByRef s As CurveStream, ByVal T As Double, ByVal v1 As Double, ByVal v2 As Double) As Double
        Return If(s.Hot, Formula_HotSide_Liquid(T, v1, v2), Formula_ColdSide_Liquid(T, v1, v2))
    End Function

    Private Function Curve_Vapor(ByRef s As CurveStream, ByVal T As Double, ByVal v1 As Double, ByVal v2 As Double) As Double
        Return If(s.Hot, Formula_HotSide_Vapor(T, v1, v2), Formula_ColdSide_Vapor(T, v1, v2))
    End Function

    Private Function Curve_DewPoint(ByRef s As CurveStream, ByVal T As Double, ByVal v1 As Double, ByVal v2 As Double) As Double
        Return If(s.Hot, Formula_HotSide_DewPoint(T, v1, v2), Formula_ColdSide_DewPoint(T, v1, v2))
    End Function

    Private Function Curve_Density(ByRef s As CurveStream, ByVal T As Double, ByVal MW As Double) As Double
        Return If(s.SI, Density_SI(T, MW, s.PP1, s.ZZ4), Density_English(T, MW, s.PP1, s.ZZ4))
    End Function

End Class
