Imports SaveAsEDRDLL
Imports Xunit

''' <summary>
''' Each .sti case reads a .hot and a .cld curve file with the same base name.
''' </summary>
Public Class StxTests
    Private Const Precision As Integer = 6
    ''' <summary>
    ''' Expected temperatures go through the converter's own factor and offset, so they match its
    ''' round-off exactly.
    ''' </summary>
    Private ReadOnly u As New CUnitConvertor()

    Private Function FtoK(f As Double) As Double
        Return u.UnitConvert(f, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K)
    End Function

    <Fact>
    Public Sub EnglishTrioWritesBothCurvesAndTheScalars()
        Dim c As New CaseFiles("stx_english")
        c.Run("stx_english.sti")
        Assert.Equal(0, c.Status)
        Assert.Equal("", c.ErrorMsg)
        ' Hot stream two-phase: inlet, outlet, TC1, TC2, TC3 and TC5, sorted hottest first.
        Assert.Equal(6, c.Count("TempHS"))
        ' The hottest cell is the inlet at 300 F, and its load is 100 × 2326 = 232600 J/kg.
        Assert.Equal(FtoK(300), c.Number("TempHS(1)"), Precision)
        Assert.Equal(100 * 2326, c.Number("HtLdEnthHS(1)"), Precision)
        Assert.Equal(1, c.Number("VapFrcHS(2)"), Precision)
        Assert.Equal(0.45 * 4186.8, c.Number("SpHtVapHS(2)"), Precision)
        ' The last cell is the outlet, with no vapour and the zero-load reference.
        Assert.Equal(0, c.Number("VapFrcHS(6)"), Precision)
        Assert.Equal(0, c.Number("HtLdEnthHS(6)"), Precision)
        ' 45 × 16.01846 ≈ 720.83 kg/m³.
        Assert.Equal(45 * 16.01846, c.Number("DensLiqHS(6)"), Precision)
        ' Cold stream liquid only, heated: no vapour fraction, negative inlet load.
        Assert.Equal(2, c.Count("TempCS"))
        Assert.Equal(0, c.Count("VapFrcCS"))
        Assert.Equal(FtoK(80), c.Number("TempCS(1)"), Precision)
        ' The cold inlet at 80 F lies below its outlet, so its load is -20 × 2326 = -46520 J/kg.
        Assert.Equal(-20 * 2326, c.Number("HtLdEnthCS(1)"), Precision)
        Assert.Equal(0.00085, c.Number("ViscLiqCS(1)"), Precision)
        ' Scalars of the English writer.
        Assert.Equal(FtoK(350), c.Number("TempDsgnHS"), Precision)
        Assert.Equal(FtoK(150), c.Number("TempDsgnCS"), Precision)
        Assert.Equal(150 * 5.67827, c.Number("HTCSpecLiqHS"), Precision)
        ' EndsWith is used because heading 3 begins with other text before the reference.
        Assert.EndsWith("Our reference:REF-77", c.Values("Heading(3)"))
        Assert.Contains("From : " & c.Input("stx_english.sti"), c.Log)
    End Sub

    <Fact>
    Public Sub SiTrioColdStreamEntersAtItsColdEnd()
        Dim c As New CaseFiles("stx_si")
        c.Run("stx_si.sti")
        Assert.Equal(0, c.Status)
        Assert.Equal(2, c.Count("TempHS"))
        ' The SI hot inlet load is expected unscaled.
        Assert.Equal(200000, c.Number("HtLdEnthHS(1)"), Precision)
        ' Cold stream two-phase: inlet 100 C with YC5, TC5 bubble point, TC3, TC2, TC1 dew point,
        ' outlet 160 C with YC1; loads (QCk - QT) / WT, 0 at the outlet.
        Assert.Equal(6, c.Count("TempCS"))
        Assert.Equal(373.15, c.Number("TempCS(1)"), Precision)
        Assert.Equal(0, c.Number("VapFrcCS(1)"), Precision)
        ' The inlet load is the most negative, -350000; the loads rise towards 0 at the 160 C
        ' outlet.
        Assert.Equal(-350000, c.Number("HtLdEnthCS(1)"), Precision)
        Assert.Equal(383.15, c.Number("TempCS(2)"), Precision)
        Assert.Equal(-320000, c.Number("HtLdEnthCS(2)"), Precision)
        Assert.Equal(-20000, c.Number("HtLdEnthCS(5)"), Precision)
        Assert.Equal(1, c.Number("VapFrcCS(6)"), Precision)
        Assert.Equal(0, c.Number("HtLdEnthCS(6)"), Precision)
        Assert.Equal(18, c.Number("MolWtVapCS(6)"), Precision)
        ' 230 C plus 273.15 gives 503.15 K, with no factor applied.
        Assert.Equal(503.15, c.Number("TempDsgnHS"), Precision)
        Assert.Equal(800, c.Number("HTCSpecLiqHS"), Precision)
        ' The #Version 3.5.0 block, with its letter for the tubeside correlation, is read.
        Assert.Contains("STX #Version 3.6", c.Log)
    End Sub

    <Fact>
    Public Sub FinnedTubeAndNoTubesInWindowMarkTheirOwnCodes()
        Dim c As New CaseFiles("stx_si")
        ' The two rewritten rows choose a finned tube and no tubes in the baffle window, and each
        ' choice is saved with source 1.
        c.SetLine("stx_si.sti", 12, "30,""W"",500,50,70,3.2,""T"",""H""")
        c.SetLine("stx_si.sti", 13, """N"",""N"",""H"",25,400,154,154,202")
        c.Run("stx_si.sti")
        Assert.Equal(0, c.Status)
        Assert.Equal("2", c.Values("TubeType"))
        Assert.Equal("1", c.Sources("TubeType"))
        ' The fin density is saved as text with its unit, not converted.
        Assert.Equal("19 #/in", c.Values("TubeFinDen"))
        Assert.Equal("1", c.Values("BafType"))
        Assert.Equal("1", c.Sources("BafType"))
        Assert.Equal("2", c.Values("TubesInBafWindow"))
    End Sub

    <Fact>
    Public Sub RepeatedPointsAreRemovedOnBothSides()
        Dim hot As New CaseFiles("stx_english")
        ' The replaced row repeats a point on the hot curve, so six cells drop to five and the 150
        ' F outlet moves into cell 5.
        hot.SetLine("stx_english.hot", 3, "3000000.0,240.0,0.6,3000000.0,240.0,0.6")
        hot.Run("stx_english.sti")
        Assert.Equal(0, hot.Status)
        Assert.Equal(5, hot.Count("TempHS"))
        Assert.Equal(5, hot.Count("HtLdEnthHS"))
        Assert.Equal(FtoK(150), hot.Number("TempHS(5)"), Precision)

        Dim cold As New CaseFiles("stx_si")
        ' On the cold side the repeated point also drops six cells to five, leaving the 160 C
        ' outlet, 433.15 K, in cell 5.
        cold.SetLine("stx_si.cld", 3, "8000000.0,140.0,0.6,8000000.0,140.0,0.6")
        cold.Run("stx_si.sti")
        Assert.Equal(0, cold.Status)
        Assert.Equal(5, cold.Count("TempCS"))
        Assert.Equal(5, cold.Count("VapFrcCS"))
        Assert.Equal(433.15, cold.Number("TempCS(5)"), Precision)
    End Sub

    <Fact>
    Public Sub VapourOnlyStreamIsAllVapour()
        Dim c As New CaseFiles("stx_english")
        ' The two rewritten rows make the cold stream vapour only, so both end cells carry
        ' fraction 1 and no liquid specific heat is saved.
        c.SetLine("stx_english.cld", 1, "2,250000.0,80.0,120.0,5000000.0,0.0")
        c.SetLine("stx_english.cld", 2, "0.0,300.0,4000.0,0.0,0.0,0.0")
        c.Run("stx_english.sti")
        Assert.Equal(0, c.Status)
        Assert.Equal(2, c.Count("TempCS"))
        Assert.Equal(1, c.Number("VapFrcCS(1)"), Precision)
        Assert.Equal(1, c.Number("VapFrcCS(2)"), Precision)
        Assert.Equal(-20 * 2326, c.Number("HtLdEnthCS(1)"), Precision)
        Assert.Equal(0, c.Count("SpHtLiqCS"))
    End Sub

    <Fact>
    Public Sub MetricHotFileOrMissingColdFileFails()
        Dim c As New CaseFiles("stx_si")
        ' Unit code 3 is accepted by the ACX converter but refused here, where only 1 or 2 is
        ' valid.
        c.SetLine("stx_si.hot", 1, "3,72000.0,200.0,120.0,0.0,0.0")
        c.Run("stx_si.sti")
        Assert.Equal(-1, c.Status)
        Assert.Equal("the unit of the data in .hot file is invalid,it should be 1 or 2", c.ErrorMsg)
        Assert.StartsWith("Error:", c.Log)
        Assert.Empty(c.Values)

        ' The second run reuses the folder with the .cld file removed.
        IO.File.Delete(c.Input("stx_si.cld"))
        c.Run("stx_si.sti")
        Assert.Equal(-1, c.Status)
        Assert.Equal("  .cld  file dose not exist  ", c.ErrorMsg)
    End Sub
End Class
