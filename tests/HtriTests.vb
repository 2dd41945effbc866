Imports SaveAsEDRDLL
Imports Xunit

''' <summary>
''' The .xml inputs take CaseFiles' fallback branch, so these cases run through CHtriFileConvertor.
''' </summary>
Public Class HtriTests
    Private Const Precision As Integer = 6

    <Fact>
    Public Sub SiSheetIsWrittenAsRead()
        Dim c As New CaseFiles("htri_si")
        c.Run("htri_si.xml")
        Assert.Equal(0, c.Status)
        Assert.Equal("", c.ErrorMsg)
        ' Streams 1 to 4: cold in, cold out, hot in, hot out.
        Assert.Equal("Cooling water", c.Values("FluidNamCS"))
        ' SI sheet values are expected to pass through unscaled, and temperatures only gain
        ' 273.15.
        Assert.Equal(20, c.Number("FlRaCS"), Precision)
        Assert.Equal(303.15, c.Number("TempInCS"), Precision)
        Assert.Equal(318.15, c.Number("TempOutCS"), Precision)
        Assert.Equal(423.15, c.Number("TempInHS"), Precision)
        Assert.Equal(0.25, c.Number("VapFrcOutHS"), Precision)
        ' Hot side on the shell: shell drop and fouling go to the hot items.
        Assert.Equal(50000, c.Number("PrDrAlloHS"), Precision)
        Assert.Equal(0.00035, c.Number("FoulResCS"), Precision)
        ' Table rows: set 1 row 2 is cell 2, set 2 row 3 is cell 27.
        Assert.Equal(180000, c.Number("HtLdEnthCS(2)"), Precision)
        Assert.Equal(353.15, c.Number("TempHS(27)"), Precision)
        ' Nozzles 1 to 6: shell in, out, drain, tube in, out, drain.
        Assert.Equal(0.202, c.Number("NozActualIDSS(1)"), Precision)
        Assert.Equal(0.154, c.Number("NozActualIDTS(1)"), Precision)
        Assert.Equal(0.04, c.Number("NozActualIDTS(3)"), Precision)
        Assert.Equal(0.25, c.Number("ImpPltDiam"), Precision)
        ' The pitch is expected as tube OD times 1.25, which is 0.0238125 m.
        Assert.Equal(0.01905 * 1.25, c.Number("TubePitch"), Precision)
        Assert.Contains("From : " & c.Input("htri_si.xml"), c.Log)
    End Sub

    <Fact>
    Public Sub UsSheetIsConvertedToSi()
        Dim c As New CaseFiles("htri_us")
        c.Run("htri_us.xml")
        Assert.Equal(0, c.Status)
        ' 158730 × 0.000126 ≈ 20.0 kg/s, the same flow as the SI case.
        Assert.Equal(158730 * 0.000126, c.Number("FlRaCS"), Precision)
        ' 86 F through factor then offset gives 303.1499982 K, and the expectation repeats the
        ' same arithmetic.
        Assert.Equal(86 * 0.55555556 + 255.37222, c.Number("TempInCS"), Precision)
        ' 58 × 6894.758 ≈ 399896 Pa; this check uses four places because the product is large.
        Assert.Equal(58 * 6894.758, c.Number("PresOperInCS"), 4)
        ' Hot side in the tubes: tube drop and fouling go to the hot items.
        Assert.Equal(10.2 * 6894.758, c.Number("PrDrAlloHS"), 4)
        ' 0.002 × 0.176110287306323 ≈ 0.000352, close to the SI sheet's fouling value.
        Assert.Equal(0.002 * 0.176110287306323, c.Number("FoulResHS"), Precision)
        Assert.Equal(16 * 0.3048, c.Number("TubeLng"), Precision)
        Assert.Equal(23.25 * 0.0254, c.Number("ShlID"), Precision)
        Assert.Equal(0.75 * 1.25 * 0.0254, c.Number("TubePitch"), Precision)
        Assert.Equal(7.95 * 0.0254, c.Number("NozActualIDSS(1)"), Precision)
        ' 107.5 × 2326 = 250045 J/kg.
        Assert.Equal(107.5 * 2326, c.Number("HtLdEnthCS(1)"), 4)
        Assert.Equal(0.0008, c.Number("ViscLiqCS(1)"), Precision)
        Assert.Equal(0.07, c.Number("SuTeLiqCS(1)"), Precision)
        Assert.Equal(324, c.Number("TubeNum"), Precision)
    End Sub

    <Fact>
    Public Sub MalformedOrMissingSheetFailsWithAnErrorLog()
        ' No samples are copied, so the folder starts empty and the test writes a root element
        ' that is never closed.
        Dim c As New CaseFiles()
        IO.File.WriteAllText(c.Input("broken.xml"), "<shellTubeExchangerDataSheet unitSet=""SI"">")
        c.Run("broken.xml")
        Assert.Equal(-1, c.Status)
        ' StartsWith is used because the message may continue after the path.
        Assert.StartsWith("error happened when reading the data ( xml document ) from " & c.Input("broken.xml"), c.ErrorMsg)
        Assert.StartsWith("Error:", c.Log)
        ' A failed read must not leave a partial .edr file behind.
        Assert.False(IO.File.Exists(c.Input("broken.edr")))

        IO.File.Delete(c.Input("broken.xml"))
        c.Run("broken.xml")
        Assert.Equal(-1, c.Status)
        ' The message names .htri even though the input is .xml.
        Assert.Equal("  .htri  file dose not exist  ", c.ErrorMsg)
    End Sub
End Class
