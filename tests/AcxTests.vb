Imports SaveAsEDRDLL
Imports Xunit

''' <summary>
''' Each test builds its own CaseFiles, so it has its own temporary folder, and sample edits made
''' with SetLine never reach another test.
''' </summary>
Public Class AcxTests
    ''' <summary>
    ''' This is the number of decimal places Assert.Equal rounds both doubles to, which absorbs
    ''' round-off from the factor conversions.
    ''' </summary>
    Private Const Precision As Integer = 6

    <Fact>
    Public Sub SiTwoPhaseCaseHoldsTheCurveConvertedAndTheLog()
        ' Copies every file in the data folder whose name matches acx_si.*, so the input and its
        ' .hot curve file sit side by side.
        Dim c As New CaseFiles("acx_si")
        c.Run("acx_si.aci")
        Assert.Equal(0, c.Status)
        Assert.Equal("", c.ErrorMsg)
        ' Count counts the saved keys that start with "TempTS(", so this checks that the curve has
        ' seven points.
        Assert.Equal(7, c.Count("TempTS"))
        ' Sorted by temperature: the inlet, 150 C, carries QT / WT = 230 kJ/kg.
        Assert.Equal(423.15, c.Number("TempTS(7)"), Precision)
        Assert.Equal(230000, c.Number("HtLdEnthTS(7)"), Precision)
        ' The coldest point comes first after the sort and carries zero load, so it is the
        ' reference that the other loads are measured from.
        Assert.Equal(0, c.Number("HtLdEnthTS(1)"), Precision)
        Assert.Equal(10, c.Number("FlRaTS"), Precision)
        Assert.Equal(433, c.Number("FinFrequency"), Precision)
        ' The log names the full input path after "From : ", so the check builds that path from
        ' the temporary folder through Input.
        Assert.Contains("From : " & c.Input("acx_si.aci"), c.Log)
        Assert.DoesNotContain("Error:", c.Log)
        ' The zero-value list reaches OTHER DATA past the text fin type and pass arrangement.
        Assert.Contains("[ Options ] --> Twist ratio", c.Log)
        Assert.DoesNotContain("[ AirSide ] --> Fin type", c.Log)
    End Sub

    <Fact>
    Public Sub NaturalDraftRatingMarksProgramModeAndKeepsAirFluidName()
        Dim c As New CaseFiles("acx_si")
        ' Mode N reads the rating layout: 39 fields in place of the design layout's 40.
        c.SetLine("acx_si.aci", 7, "N")
        ' The rows after the mode row are replaced as well, because the mode decides how those
        ' rows are read.
        c.SetLine("acx_si.aci", 10, "120,4,2,""Counter"",1")
        c.SetLine("acx_si.aci", 11, "1,""CS"",1,0.15,1,0.15")
        c.SetLine("acx_si.aci", 101, "Air")
        c.Run("acx_si.aci")
        Assert.Equal(0, c.Status)
        ' Mode N is saved as program mode 4, and source code 1 matches ATVUserInput in the
        ' data-source enum.
        Assert.Equal("4", c.Values("AcolProgMode"))
        Assert.Equal("1", c.Sources("AcolProgMode"))
        Assert.Equal("1", c.Sources("SimOption"))
        Assert.Equal("Air", c.Values("FluidNameOT"))
    End Sub

    <Fact>
    Public Sub EnglishLiquidHeatedUpGetsNegativeInletLoad()
        Dim c As New CaseFiles("acx_english")
        c.Run("acx_english.aci")
        Assert.Equal(0, c.Status)
        Assert.Equal(2, c.Count("TempTS"))
        Assert.Equal(0, c.Count("VapFrcTS"))
        ' The inlet is whichever of the two cells is colder, because a liquid that is heated
        ' enters at its cold end; this keeps the test independent of the sort direction.
        Dim inlet As Integer = If(c.Number("TempTS(1)") < c.Number("TempTS(2)"), 1, 2)
        ' The expected value goes through the same converter, so 100 F becomes 100 × 0.55555556 +
        ' 255.37222 ≈ 310.928 K.
        Assert.Equal(New CUnitConvertor().UnitConvert(100, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K), c.Number("TempTS(" & inlet & ")"), Precision)
        ' A 40 BTU/lb load times 2326 is -93040 J/kg; it is negative because the inlet lies below
        ' the outlet's zero reference.
        Assert.Equal(-40 * 2326, c.Number("HtLdEnthTS(" & inlet & ")"), Precision)
        Assert.Equal(25.4 * 0.0254, c.Number("TubeOD"), Precision)
    End Sub

    <Fact>
    Public Sub MetricTwoPhaseUsesKcalLoadsAndItsOwnItems()
        Dim c As New CaseFiles("acx_metric")
        c.Run("acx_metric.aci")
        Assert.Equal(0, c.Status)
        ' Inlet load QT / WT = 230 kcal/kg; the QC2 point 150 kcal/kg.
        Assert.Equal(230 * 4186.8, c.Number("HtLdEnthTS(7)"), Precision)
        Assert.Equal(150 * 4186.8, c.Number("HtLdEnthTS(5)"), Precision)
        Assert.Equal(1.006 * 4186.8, c.Number("SpHtVapOT(1)"), Precision)
        Assert.Equal(1.008 * 4186.8, c.Number("SpHtVapOT(2)"), Precision)
        Assert.Equal(0.0021, c.Number("TubeWallThk"), Precision)
        ' The wall thickness is also expected in the first cell of the array item, with the same
        ' value as the scalar.
        Assert.Equal(0.0021, c.Number("arTubeWallThk(1)"), Precision)
        Assert.Equal(9, c.Number("TubeLng"), Precision)
        Assert.Equal(0.0004, c.Number("FinThk"), Precision)
        Assert.Equal(0.15, c.Number("NozActualODTS(1)"), Precision)
        Assert.Equal(433, c.Number("FinFrequency"), Precision)
    End Sub

    <Fact>
    Public Sub RepeatedCurvePointIsDropped()
        Dim c As New CaseFiles("acx_si")
        ' Point 4 (90 C, fraction 0) falls on the bubble point TC5 (90 C, fraction 0).
        c.SetLine("acx_si.hot", 4, "1080000.0,90.0,0.0,720000.0,90.0,0.0")
        c.Run("acx_si.aci")
        Assert.Equal(0, c.Status)
        ' Removing the repeated 90 C point leaves six cells instead of seven.
        Assert.Equal(6, c.Count("TempTS"))
        ' After the drop the three coldest cells are 60, 90 and 100 C, each plus 273.15, with only
        ' one 90 C cell left.
        Assert.Equal(333.15, c.Number("TempTS(1)"), Precision)
        Assert.Equal(363.15, c.Number("TempTS(2)"), Precision)
        Assert.Equal(373.15, c.Number("TempTS(3)"), Precision)
    End Sub

    <Fact>
    Public Sub BadUnitsOrMissingHotFileFailWithAnErrorLog()
        Dim c As New CaseFiles("acx_si")
        ' The first field of the .hot file's first row is the unit code, and 7 falls outside the
        ' accepted 1 to 3.
        c.SetLine("acx_si.hot", 1, "7,36000.0,150.0,60.0,360000.0,7200000.0")
        c.Run("acx_si.aci")
        Assert.Equal(-1, c.Status)
        ' The message is compared exactly, including its spacing.
        Assert.Equal(".hot file , the unit should be 1 ,2 or 3 ", c.ErrorMsg)
        Assert.StartsWith("Error:", c.Log)
        ' No saved case lines were read back, so Values stays empty.
        Assert.Empty(c.Values)

        ' The same CaseFiles is reused; Run never clears Values or Sources, so a second run only
        ' overwrites keys.
        IO.File.Delete(c.Input("acx_si.hot"))
        c.Run("acx_si.aci")
        Assert.Equal(-1, c.Status)
        Assert.Equal("  .hot  file dose not exist  ", c.ErrorMsg)
    End Sub

    <Fact>
    Public Sub UnitConvertAppliesFactorThenOffset()
        Dim u As New CUnitConvertor()
        ' 212 × 0.55555556 + 255.37222 = 373.14999872, which rounds to 373.15 at four places but
        ' not at six, so this check uses 4.
        Assert.Equal(373.15, u.UnitConvert(212, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_F_2_K), 4)
        Assert.Equal(298.15, u.UnitConvert(25, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_C_2_K), Precision)
        ' 0.433 fins per millimetre becomes 433 per metre.
        Assert.Equal(433, u.UnitConvert(0.433, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_fins_mm_2_fins_m), Precision)
        ' 11 fins per inch becomes 11 / 0.0254 ≈ 433.07 per metre.
        Assert.Equal(11 / 0.0254, u.UnitConvert(11, GlobalEDR.ENUM_UNIT_CONVERT_TYPE.enum_Unit_fins_in_2_fins_m), Precision)
        ' A type code of 0 matches no conversion, and the converter is expected to return 0.
        Assert.Equal(0, u.UnitConvert(5, CType(0, GlobalEDR.ENUM_UNIT_CONVERT_TYPE)), Precision)
    End Sub
End Class
