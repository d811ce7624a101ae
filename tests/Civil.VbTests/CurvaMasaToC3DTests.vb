''' <summary>
''' Checks the Form1 converter end to end. Each test writes input files into its own temporary
''' folder, answers the form's file dialogs with them and fills in the output folder and project and
''' section codes. It then clicks a conversion button and compares every line of the output file.
''' The output file is named "CM" plus the project code plus the section code, as in CMA01_VF.txt.
''' FormDriver collects the texts of message boxes, so the error paths can be checked by their
''' messages.
''' </summary>
Public Class CurvaMasaToC3DTests

    Private ReadOnly Folder As String = FormDriver.NewFolder()

    ''' <summary>
    ''' The Using block closes the writer before the path is returned, so every byte is on disk
    ''' before the form opens the file.
    ''' </summary>
    Private Function WriteBinary(name As String, write As Action(Of BinaryWriter)) As String
        Dim file = Path.Combine(Folder, name)
        Using writer As New BinaryWriter(IO.File.Create(file))
            write(writer)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Writes one 44-byte VF2 record: ten Singles, with the base elevation first and the PU1 record
    ''' number fifth, then two Int16 zeros.
    ''' </summary>
    Private Shared Sub VF2Record(writer As BinaryWriter, baseElevation As Single, pu1 As Single)
        writer.Write(baseElevation)
        For i = 1 To 3 : writer.Write(0.0F) : Next
        writer.Write(pu1)
        For i = 1 To 5 : writer.Write(0.0F) : Next
        writer.Write(CShort(0)) : writer.Write(CShort(0))
    End Sub

    <Fact>
    Public Sub VF_BIN_TurnsLinkedBinariesIntoText()
        ' Two stations; the first points to VF2 record 2, whose PU1 chain is 1 -> 3; the second to VF2 record 1, chain 2.
        Dim vf1 = WriteBinary("X.VF1", Sub(w)
                                           ' Each VF1 record is a Double station, an Int16 VF2
                                           ' record number and a one-byte Boolean, 11 bytes in
                                           ' all.
                                           w.Write(1000.0) : w.Write(CShort(2)) : w.Write(False)
                                           w.Write(1020.0) : w.Write(CShort(1)) : w.Write(True)
                                       End Sub)
        Dim vf2 = WriteBinary("X.VF2", Sub(w)
                                           ' Record numbers count from 1 in file order, so this is
                                           ' record 1 (base 101.0, PU1 chain starting at 2) and
                                           ' the next is record 2.
                                           VF2Record(w, 101.0F, 2)
                                           VF2Record(w, 100.5F, 1)
                                       End Sub)
        Dim pu1 = WriteBinary("X.PU1", Sub(w)
                                           ' Each PU1 record is three Singles: an offset, an
                                           ' elevation change from the base and the next record
                                           ' number, where 0 ends the chain.
                                           w.Write(-5.0F) : w.Write(-0.5F) : w.Write(3.0F)
                                           w.Write(-3.0F) : w.Write(0.25F) : w.Write(0.0F)
                                           w.Write(5.0F) : w.Write(-1.0F) : w.Write(0.0F)
                                       End Sub)
        Dim ve1 = WriteBinary("X.VE1", Sub(w)
                                           ' Each VE1 record is a Double station, a Single equal
                                           ' to a tenth of the station, and the Single 40.
                                           For Each station In {1000.0, 1100.0, 1200.0}
                                               w.Write(station) : w.Write(CSng(station / 10)) : w.Write(40.0F)
                                           Next
                                       End Sub)
        Using driver As New FormDriver(New CurvaMasaToC3D.Form1())
            driver.PickFile("OpenFileDialog1", vf1)
            driver.PickFile("OpenFileDialog2", vf2)
            driver.PickFile("OpenFileDialog3", pu1)
            driver.PickFile("OpenFileDialog4", ve1)
            driver.SetText("TextBox5", Folder)
            driver.SetText("txtProyecto", "A")
            driver.SetText("txtTramo", "01")
            driver.Click("btnTrans")
            ' The first row for a station is its centreline at the VF2 base. The PU1 chain then
            ' adds one row per record. Station 1000 uses base 100.5: record 1 gives offset -5 at
            ' 100.5-0.5=100, and record 3 gives offset 5 at 100.5-1=99.5.
            Assert.Equal({"1000,0,100.5", "1000,-5,100", "1000,5,99.5", "1020,0,101", "1020,-3,101.25"},
                         File.ReadAllLines(Path.Combine(Folder, "CMA01_VF.txt")))
            driver.Click("Button6")
            ' Button6 reuses the VE1 file and folder already chosen. The expected lines carry the
            ' 40 only for the middle station and end the first and last lines with two spaces.
            Assert.Equal({"1000 100  ", "1100 110 40", "1200 120  "}, File.ReadAllLines(Path.Combine(Folder, "CMA01_VE1.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub VF_TXT_TurnsSurveyLinesIntoRows()
        Dim vf = Path.Combine(Folder, "X.VF")
        ' After the code, station and centre elevation, the values come in pairs: an elevation
        ' change, then an offset.
        File.WriteAllLines(vf, {"A81 1000.000  100.500   -0.25   -5.00    0.50    5.00", "A81 1020.000  101.000  -1.00  -3.50"})
        Using driver As New FormDriver(New CurvaMasaToC3D.Form1())
            driver.PickFile("OpenFileDialog5", vf)
            driver.SetText("TextBox7", Folder)
            driver.SetText("txtProyecto2", "B")
            driver.SetText("txtTramo2", "02")
            driver.Click("Button8")
            ' The first line yields -5.00 at 100.5-0.25=100.250 and 5.00 at 100.5+0.5=101.000.
            ' Offsets are written with a sign and two integer digits.
            Assert.Equal({"1000.000,0.00,100.500", "1000.000,-05.00,100.250", "1000.000,05.00,101.000",
                          "1020.000,0.00,101.000", "1020.000,-03.50,100.000"},
                         File.ReadAllLines(Path.Combine(Folder, "CMB02_VF.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub C3D_TXT_TurnsAReportIntoTheFixedWidthFile()
        Dim report = Path.Combine(Folder, "report.txt")
        ' The fourteen header lines and the trailing "Fuera de rango" and "fin" lines add nothing
        ' to the expected output. Stations such as 1+000.00 become 1000.000.
        File.WriteAllLines(report, Enumerable.Repeat("header", 14).Concat({
            "P 1+000.00 0.00m 100.00m", "P 1+000.00 -5.00m 99.50m", "P 1+000.00 5.00m 100.50m",
            "P 1+020.00 0.00m 101.00m", "P 1+020.00 -3.00m 100.00m", "Fuera de rango", "fin"}))
        Using driver As New FormDriver(New CurvaMasaToC3D.Form1())
            driver.PickFile("OpenFileDialog6", report)
            driver.SetText("TextBox9", Folder)
            driver.SetText("TextBox10", "A")
            driver.SetText("TextBox11", "01")
            driver.Click("Button15")
            ' The output uses the text VF layout read by the previous test. Each side point
            ' becomes a pair of its elevation minus the centre elevation and its offset, as
            ' 99.50-100.00 gives -00.50 at -05.00.
            Assert.Equal({"A81 1000.000  100.000  -00.50   -05.00   00.50    05.00",
                          "A81 1020.000  101.000  -01.00   -03.00"},
                         File.ReadAllLines(Path.Combine(Folder, "CMA01.vf")))
        End Using
    End Sub

    <Fact>
    Public Sub MissingFileOrRoad_ShowsItsMessageAndWritesNothing()
        Dim vf = Path.Combine(Folder, "X.VF")
        File.WriteAllText(vf, "A81 1000.000 100.500")
        Using driver As New FormDriver(New CurvaMasaToC3D.Form1())
            driver.SetText("TextBox5", Folder)
            driver.SetText("txtProyecto", "A")
            driver.SetText("txtTramo", "01")
            ' No VF1, VF2 or PU1 file has been picked, so btnTrans should only show its message.
            driver.Click("btnTrans")
            driver.PickFile("OpenFileDialog5", vf)
            driver.SetText("TextBox7", Folder)
            ' The VF file and folder are set but the project and section boxes are empty.
            driver.Click("Button8")
            Assert.Equal({"No ha seleccionado archivo VF1, VF2, PU1 o Directorio C3D", "No ha seleccionado Carretera o Tramo"}, driver.Messages)
            ' The folder still holds only the input file, so neither click wrote output.
            Assert.Equal({"X.VF"}, Directory.GetFiles(Folder).Select(AddressOf Path.GetFileName))
        End Using
    End Sub
End Class
