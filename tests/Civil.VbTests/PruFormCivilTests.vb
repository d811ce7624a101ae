''' <summary>
''' Checks the horizontal curve calculator on a 25° curve of radius 327.404. The curve elements are
''' checked against the usual formulas, and the stakeout table is checked in CSV and DXF form.
''' NewDriver sets only the deflection and radius, so every other input keeps the form's own
''' default. Each test builds a new form and disposes it at the end.
''' </summary>
Public Class PruFormCivilTests

    Private Shared Function NewDriver() As FormDriver
        Dim driver As New FormDriver(New PruFormCivil.Form1())
        ' The deflection is in degrees and the radius in metres.
        driver.SetText("tbDelta", "25")
        driver.SetText("tbRadio", "327.404")
        Return driver
    End Function

    <Fact>
    Public Sub Actualizar_GivesTheCurveElements()
        Using driver = NewDriver()
            driver.Click("buActualiza")
            ' The arc length is R·Δ in radians: 327.404·0.43633 = 142.857. The subtangent is
            ' R·tan(12.5°) = 72.584. Assert.Equal with precision 2 rounds both values to two
            ' decimals.
            Assert.Equal(142.86, Val(driver.GetText("tbLonCurva")), 2)
            Assert.Equal(72.58, Val(driver.GetText("tbSubTan")), 2)
            ' PC 9927.416 plus the subtangent 72.584 gives a PI at 10000, and PT = PC + 142.857 =
            ' 10070.273. Stations are printed as kilometres, then " + ", then metres.
            Assert.Equal(" 9 + 927.416", driver.GetText("tbPCCade"))
            Assert.Equal(" 10 + 70.273", driver.GetText("tbPTCade"))
            ' The external distance is R(sec 12.5° − 1) = 7.949, the middle ordinate R(1 − cos
            ' 12.5°) = 7.761, and the long chord 2R·sin 12.5° = 141.727.
            Assert.Equal(7.95, Val(driver.GetText("tbExter")), 2)
            Assert.Equal(7.76, Val(driver.GetText("tbOrde")), 2)
            Assert.Equal(141.73, Val(driver.GetText("tbCuerLarga")), 2)
        End Using
    End Sub

    <Fact>
    Public Sub Actualizar_WithChordStationingPutsPTByTheChordRatio()
        Using driver = NewDriver()
            driver.Find(Of RadioButton)("rbCadeCuerdas").Checked = True
            driver.Click("buActualiza")
            ' 25/3.5 stations of 20 m, each scaled by 2·sin(1.75°)/3.5° = 0.99984: 142.835 past PC at 9927.416.
            Assert.Equal(" 10 + 70.251", driver.GetText("tbPTCade"))
            Assert.Equal(142.86, Val(driver.GetText("tbLonCurva")), 2)
        End Using
    End Sub

    <Fact>
    Public Sub CSV_WritesOneRowPerStakeOutStation()
        Dim folder = FormDriver.NewFolder()
        Using driver = NewDriver()
            driver.SetText("tbDirTra", folder)
            driver.Click("buCSV")
            Dim rows = File.ReadAllLines(Path.Combine(folder, "Tabla.CSV"))
            ' PC 9927.416, stations 9940 to 10060 every 20 m, PT 10070.273
            Assert.Equal(2 + 9, rows.Length)
            ' Rows 0 and 1 are headers, so row 2 is the PC and row 10 the PT.
            Assert.StartsWith("9927.416", rows(2))
            Assert.Contains(""" 9 + 940.000""", rows(3))
            Assert.StartsWith("10070.273", rows(10))
            Assert.Contains("Archivo Tabla.CSV generado", driver.Messages(0))
        End Using
    End Sub

    <Fact>
    Public Sub CSV_WithAnIncrementOfOneHoldsOverAHundredStations()
        Dim folder = FormDriver.NewFolder()
        Using driver = NewDriver()
            driver.SetText("tbDirTra", folder)
            driver.Find(Of RadioButton)("rbIncreValor").Checked = True
            driver.SetText("tbValor", "1")
            driver.Click("buCSV")
            ' PC 9927.416, stations 9928 to 10070 every metre, PT 10070.273
            Dim rows = File.ReadAllLines(Path.Combine(folder, "Tabla.CSV"))
            ' That is 143 whole-metre stations, plus the PC and PT, plus the two header rows.
            Assert.Equal(2 + 145, rows.Length)
            Assert.StartsWith("10070.273", rows(146))
        End Using
    End Sub

    <Fact>
    Public Sub RadiusMode_ChangingTheDegreeDefinitionMarksTheResultsStale()
        Using driver = NewDriver()
            driver.Find(Of RadioButton)("rbRadio").Checked = True
            driver.Click("buActualiza")
            driver.Find(Of RadioButton)("rbGradoCuerda").Checked = True
            ' Only changing the degree definition after the calculation is expected to reset the
            ' status label.
            Assert.StartsWith("NO", driver.GetText("lbEstatus"))
        End Using
    End Sub

    <Fact>
    Public Sub DXF_WritesTheStationsLinesArcAndTexts()
        Dim folder = FormDriver.NewFolder()
        Using driver = NewDriver()
            driver.SetText("tbDirTra", folder)
            driver.Click("buDXF")
            Dim lines = File.ReadAllLines(Path.Combine(folder, "Dibujo.dxf")).Select(Function(l) l.Trim()).ToList()
            ' A DXF file is pairs of lines: a group code and its value.
            Dim pairs = Enumerable.Range(0, lines.Count \ 2).Select(Function(i) (Code:=lines(2 * i), Value:=lines(2 * i + 1))).ToList()
            ' Skipping to the ENTITIES pair leaves out the header sections. Its own group code is
            ' 2, so the filter on code 0 below does not count it.
            Dim entities = pairs.Skip(pairs.FindIndex(Function(p) p.Value = "ENTITIES")).ToList()
            ' The nine points match the nine CSV stations: PC, seven stations every 20 m, and PT.
            Assert.Equal(Enumerable.Repeat("POINT", 9).Concat({"LINE", "LINE", "ARC", "TEXT", "TEXT", "ENDSEC", "EOF"}),
                         entities.Where(Function(p) p.Code = "0").Select(Function(p) p.Value))
            Dim arc = entities.FindIndex(Function(p) p.Value = "ARC")
            ' Group code 40 after ARC holds the arc's radius.
            Assert.Equal(327.404, Val(entities.Skip(arc).First(Function(p) p.Code = "40").Value), 3)
            Assert.Equal({"PC", "PT"}, entities.Where(Function(p) p.Code = "1").Select(Function(p) p.Value))
            ' The file starts with the pair 0 / SECTION.
            Assert.Equal("SECTION", lines(1))
        End Using
    End Sub
End Class
