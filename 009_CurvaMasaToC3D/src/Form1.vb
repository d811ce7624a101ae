' Converts binary and text station, distance and elevation data into text files in a chosen
' folder, through four independent button actions on one form. In the binary path ReadVF1 calls
' ReadVF2 for each VF1 record with a 1-based VF2 record number, and ReadVF2 calls ReadPU1 with a
' PU1 record number taken from the matched record; the station and base elevation reach ReadPU1
' through form fields, not parameters. ReadVE1 and Button8_Click convert VE1 records and a
' whitespace text file, and Button15_Click packs a report's offset points five per line into a
' fixed-width file. Files must be picked before converting, since the readers use the paths the
' dialog handlers store.
Imports System.Net.NetworkInformation
Imports System.Data.SqlClient
Imports System.IO
Imports System.Drawing.Printing
Imports System.Windows.Forms.ListView

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Public Class Form1

    ''' <summary>
    ''' The readers open these paths, not the text boxes. Only the FileOk handlers set vf1File,
    ''' vf2File, pu1File, ve1File, vfTextFile and c3dReportFile, so a path typed by hand passes the
    ''' empty-box check but is never read.
    ''' </summary>
    Public vf1File As String = "C:\"
    Public vf2File As String = "C:\"
    Public pu1File As String = "C:\"
    Public ve1File As String = "C:\"
    ''' <summary>
    ''' The output paths are rebuilt from the folder and name boxes on every convert click, so their
    ''' initial values are never written to.
    ''' </summary>
    Public vfOutputFile As String = "C:\"
    Public ve1OutputFile As String = "C:\"
    Public vfTextFile As String = "C:\"
    Public vfTextOutputFile As String = "C:\"
    Public c3dReportFile As String = "C:\"
    Public vfReportOutputFile As String = "C:\"

    ''' <summary>
    ''' vf1Station and vf2BaseElevation carry the current VF1 station and VF2 base elevation down
    ''' to ReadPU1, which writes them into every row it emits.
    ''' </summary>
    Public vf1Station As Double
    Public vf2BaseElevation As Single

    Public pag3 As Integer = 1

    ''' <summary>
    ''' Each table pairs with a crear flag so its columns are added only once; Clear on a later run
    ''' removes rows but keeps columns, and adding a column name twice would make
    ''' DataColumnCollection.Add throw a DuplicateNameException. The rows fields hold the row being
    ''' built, and in Button15_Click rows2 and rows4 carry a row across loop iterations.
    ''' </summary>
    Dim table As New DataTable("table")
    Dim crear1 As Boolean = True
    Dim rows As DataRow

    Dim table2 As New DataTable("table")
    Dim crear2 As Boolean = True
    Dim rows2 As DataRow

    Dim table3 As New DataTable("table")
    Dim crear3 As Boolean = True
    Dim rows3 As DataRow

    Dim table4 As New DataTable("table")
    Dim crear4 As Boolean = True
    Dim rows4 As DataRow

    Dim table10 As New DataTable("table")
    Dim crear10 As Boolean = True
    Dim rows10 As DataRow

    ''' <summary>
    ''' Returns the physical address of the first interface in the list GetAllNetworkInterfaces
    ''' gives, as PhysicalAddress.ToString text of hex digits with no separators.
    ''' </summary>
    Public Function getMacAddress()
        ' Get a reference to NetworkInterface
        Dim ni() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()
        Dim macAddress As String = ni(0).GetPhysicalAddress().ToString()
        Return macAddress
    End Function

    ''' <summary>
    ''' Progress bars are shown only while a conversion runs; DataGridView4 stays hidden because it
    ''' only serves to build the text of the .vf output.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ProgressBar1.Hide()
        ProgressBar2.Hide()
        ProgressBar3.Hide()

        DataGridView4.Visible = False

        btnTrans.Enabled = True
        Button6.Enabled = True
        Button8.Enabled = True
        Button15.Enabled = True

    End Sub

    Private Sub btnTrans_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTrans.Click

        ' TextBox4 is not required here; TextBox5 is the output folder.
        If TextBox1.Text = "" Or TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox5.Text = "" Then
            MessageBox.Show("No ha seleccionado archivo VF1, VF2, PU1 o Directorio C3D")
        ElseIf txtProyecto.Text = "" Or txtTramo.Text = "" Then
            MessageBox.Show("No ha seleccionado Carretera o Tramo")
        Else

            ' Example: folder D:\out, txtProyecto 12 and txtTramo A give D:\out\CM12A_VF.txt.
            vfOutputFile = TextBox5.Text & "\" & "CM" & txtProyecto.Text & txtTramo.Text & "_VF" & ".txt"
            Label2.Text = "Contenido: " & vfOutputFile

            ReadVF1()

        End If

    End Sub

    ''' <summary>
    ''' Reads VF1 as 11-byte records (8-byte Double station, Int16 VF2 record number, 1-byte
    ''' Boolean) and runs the VF2 lookup for each one. pos only counts bytes to stop the loop while
    ''' the reader advances itself, so a file whose length is not a multiple of 11 ends with an
    ''' EndOfStreamException on the partial record.
    ''' </summary>
    Public Sub ReadVF1()

        ' Clear drops old rows so the output holds only this run, while crear10 keeps the single
        ' column from being added twice.
        table10.Clear()

        ' Setting and then clearing DataSource leaves the grid unbound while table10 fills;
        ' ReadPU1 binds it again.
        DataGridView10.DataSource = table
        DataGridView10.DataSource = Nothing

        If crear10 Then
            table10.Columns.Add("Estacion-Distancia-Elevacion", Type.GetType("System.String"))
            crear10 = False
        End If

        ' The bar advances one step per ReadPU1 call, that is, per matched VF2 record.
        ProgressBar2.Value = 1
        ProgressBar2.Show()

        ' With the old output removed, a run in which no VF1 record reaches ReadPU1 leaves no file
        ' from an earlier run.
        If File.Exists(vfOutputFile) Then
            File.Delete(vfOutputFile)
        End If

        Using reader As New System.IO.BinaryReader(System.IO.File.Open(vf1File, IO.FileMode.Open))
            Dim pos As Integer = 0
            Dim contador As Integer = 1
            Dim length As Integer = CType(reader.BaseStream.Length, Integer)
            While (pos < length)
                ' Overwritten before the nested calls, so ReadPU1 always sees the station of the
                ' record currently being followed.
                vf1Station = reader.ReadDouble()
                Dim Apuntador1 = reader.ReadInt16()
                Dim final = reader.ReadBoolean()
                ' VF2 is reopened and scanned in full for every VF1 record, so time grows with the
                ' product of the two record counts.
                ReadVF2(Apuntador1)
                pos += 11
                contador += 1
            End While
        End Using

        ProgressBar2.Hide()

    End Sub


    ''' <summary>
    ''' Scans VF2 as 44-byte records (ten Singles, then two Int16s) and, on the record whose 1-based
    ''' position equals apuntador1, hands the fifth Single to ReadPU1 as a PU1 record number. The
    ''' scan does not stop at the match, and a number beyond the record count simply produces
    ''' nothing.
    ''' </summary>
    Public Sub ReadVF2(ByVal apuntador1 As Integer)

        Using reader As New System.IO.BinaryReader(System.IO.File.Open(vf2File, IO.FileMode.Open))

            Dim pos As Integer = 0
            Dim contador As Integer = 1
            Dim length As Integer = CType(reader.BaseStream.Length, Integer)

            While (pos < length)
                ' Set from every record read, so at the moment of the match it holds that record's
                ' first Single, which ReadPU1 adds to each offset.
                vf2BaseElevation = reader.ReadSingle()
                Dim value22 = reader.ReadSingle()
                Dim value23 = reader.ReadSingle()
                Dim value24 = reader.ReadSingle()
                ' CInt rounds to the nearest whole number with halves going to the even one, so
                ' 3.5 becomes 4 and 2.5 becomes 2.
                Dim Apuntador2 = CInt(reader.ReadSingle())
                Dim value25 = reader.ReadSingle()
                Dim value26 = reader.ReadSingle()
                Dim value27 = reader.ReadSingle()
                Dim value28 = reader.ReadSingle()
                Dim value29 = reader.ReadSingle()
                Dim ValueT1 = reader.ReadInt16()
                Dim ValueT2 = reader.ReadInt16()

                ' contador counts from 1, so apuntador1 = 1 selects the first record; 0 or a
                ' negative number never matches.
                If contador = apuntador1 Then
                    ReadPU1(Apuntador2)
                End If

                pos += 44
                contador += 1
            End While

        End Using

    End Sub

    ''' <summary>
    ''' Follows a chain of 12-byte PU1 records (distance, offset and next record number, all
    ''' Singles) starting at apuntador2, adding one table10 row per visited record, then rewrites
    ''' the output file from every row collected so far. The file is read once from start to end, so
    ''' a link is followed only when it points to a later record; a next number of 0, or one at or
    ''' before the current record, ends the chain.
    ''' </summary>
    Public Sub ReadPU1(ByVal apuntador2 As Integer)

        ProgressBar2.PerformStep()

        Using reader As New System.IO.BinaryReader(System.IO.File.Open(pu1File, IO.FileMode.Open))

            Dim pos As Integer = 0
            Dim contador As Integer = 1

            Dim elevation As Single = 0
            Dim Linea1 As Boolean = True
            Dim length As Integer = CType(reader.BaseStream.Length, Integer)
            While (pos < length)
                Dim distance = reader.ReadSingle()
                Dim offset = reader.ReadSingle()
                Dim nextRecord = reader.ReadSingle()

                If contador = apuntador2 Then

                    ' Example: vf2BaseElevation 100.0 and offset -0.2 give 99.8, so distance 5
                    ' emits station,5,99.8.
                    elevation = vf2BaseElevation + offset

                    ' The first visited record of a chain also emits a row at distance 0 with the
                    ' bare base elevation, so each chain's rows open with that point.
                    If Linea1 = True Then
                        rows10 = Me.table10.NewRow()
                        ' ToString follows the current culture, so the decimal separator in these
                        ' comma-joined rows depends on the machine's regional settings.
                        rows10("Estacion-Distancia-Elevacion") = vf1Station.ToString + "," + "0" + "," + CStr(vf2BaseElevation)
                        Me.table10.Rows.Add(rows10)
                        Linea1 = False
                    End If

                    rows10 = Me.table10.NewRow()
                    rows10("Estacion-Distancia-Elevacion") = vf1Station.ToString + "," + distance.ToString + "," + elevation.ToString
                    Me.table10.Rows.Add(rows10)

                    ' nextRecord is the 1-based number of the next PU1 record in the chain.
                    apuntador2 = CInt(nextRecord)

                End If

                pos += 12
                contador += 1
            End While

            Linea1 = True

        End Using

        ' Rebinding and copying the whole selection on every call rewrites the file with all rows
        ' so far; the last call leaves the complete result.
        Dim dv As New DataView(table10)
        DataGridView10.DataSource = dv

        DataGridView10.ClipboardCopyMode = _
                    DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        DataGridView10.AutoResizeColumns()
        DataGridView10.SelectAll()

        ' With headers excluded, the clipboard text of this single-column grid has one row per
        ' line; TrimEnd removes the trailing line break.
        System.IO.File.WriteAllText(vfOutputFile, _
                                    DataGridView10.GetClipboardContent.GetText.TrimEnd())

        DataGridView10.ClearSelection()

    End Sub


    ''' <summary>
    ''' Reads VE1 as 16-byte records (Double station, Single PIV elevation, Single curve length),
    ''' appending a space-separated line per record to ve1OutputFile and adding the same values to
    ''' ListView2. The first and last records get a single space instead of their length.
    ''' </summary>
    Public Sub ReadVE1()

        ' ListView.Clear also removes the columns, so they are added again on every run.
        ListView2.Clear()
        ListView2.Columns.Add("Estacion", 100, HorizontalAlignment.Left)
        ListView2.Columns.Add("Elevacion PIV", 150, HorizontalAlignment.Left)
        ListView2.Columns.Add("Longitud Curva Vertical", 250, HorizontalAlignment.Left)

        ProgressBar3.Value = 1
        ProgressBar3.Show()

        Dim arr(2) As String
        Dim itm As ListViewItem

        ' The writer below appends, so without this delete this run's lines would follow the
        ' previous run's.
        If File.Exists(ve1OutputFile) Then
            File.Delete(ve1OutputFile)
        End If

        Dim reader1 As New System.IO.BinaryReader(System.IO.File.Open(ve1File, IO.FileMode.Open))

        Using reader1

            Dim pos As Integer = 0
            Dim length As Integer = CType(reader1.BaseStream.Length, Integer)
            Dim contador As Integer = 1
            ' Byte length over 16; it marks the last record only when the length is a multiple of
            ' 16, e.g. 160 bytes give 10, so record 10 gets the blank length.
            Dim recordCount As Integer = CType(length / 16, Double)
            Dim curveLengthText As String = " "

            While (pos < length)

                Dim ve1Station = reader1.ReadDouble()
                Dim pivElevation = reader1.ReadSingle()
                Dim curveLength = reader1.ReadSingle()

                ' Open the file to write to it.

                Dim writer1 As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(ve1OutputFile, True)

                writer1.Write((ve1Station) & " ")
                writer1.Write((pivElevation) & " ")

                ' Example with 3 records: records 1 and 3 write a single space where the length
                ' goes, and record 2 writes its length.
                If contador = 1 Or contador = recordCount Then
                    curveLengthText = " "
                    writer1.WriteLine(curveLengthText)
                Else
                    curveLengthText = curveLength.ToString
                    writer1.WriteLine(curveLength)
                End If

                writer1.Close()

                arr(0) = ve1Station.ToString
                arr(1) = pivElevation.ToString
                arr(2) = curveLengthText

                itm = New ListViewItem(arr)

                ListView2.Items.Add(itm)

                pos += 16
                contador += 1

            End While

            ' Stepped once after the loop, not once per record.
            ProgressBar3.PerformStep()

        End Using

        ProgressBar3.Hide()

    End Sub


    ''' <summary>
    ''' The pick buttons only show the dialogs; the matching FileOk handlers store the chosen path.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        OpenFileDialog1.Title = "Seleccione un archivo VF1"
        OpenFileDialog1.InitialDirectory = "C:\PROCESO"
        OpenFileDialog1.ShowDialog()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        OpenFileDialog2.Title = "Seleccione un archivo VF2"
        OpenFileDialog2.InitialDirectory = "C:\PROCESO"
        OpenFileDialog2.ShowDialog()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        OpenFileDialog3.Title = "Seleccione un archivo UF1"
        OpenFileDialog3.InitialDirectory = "C:\PROCESO"
        OpenFileDialog3.ShowDialog()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        OpenFileDialog4.Title = "Seleccione un archivo VE1"
        OpenFileDialog4.InitialDirectory = "C:\PROCESO"
        OpenFileDialog4.ShowDialog()

    End Sub

    ''' <summary>
    ''' The stream is opened and closed at once and only the name is kept; if OpenFile throws,
    ''' neither TextBox1 nor vf1File changes.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk

        Dim myStream As Stream

        myStream = OpenFileDialog1.OpenFile()
        TextBox1.Text = OpenFileDialog1.FileName.ToString
        If (myStream IsNot Nothing) Then
            myStream.Close()
        End If
        vf1File = TextBox1.Text

    End Sub


    Private Sub OpenFileDialog2_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog2.FileOk

        Dim myStream As Stream

        myStream = OpenFileDialog2.OpenFile()
        TextBox2.Text = OpenFileDialog2.FileName.ToString
        If (myStream IsNot Nothing) Then
            myStream.Close()
        End If
        vf2File = TextBox2.Text

    End Sub

    Private Sub OpenFileDialog3_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog3.FileOk

        Dim myStream As Stream

        myStream = OpenFileDialog3.OpenFile()
        TextBox3.Text = OpenFileDialog3.FileName.ToString
        If (myStream IsNot Nothing) Then
            myStream.Close()
        End If
        pu1File = TextBox3.Text

    End Sub

    Private Sub OpenFileDialog4_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog4.FileOk

        Dim myStream As Stream

        myStream = OpenFileDialog4.OpenFile()
        TextBox4.Text = OpenFileDialog4.FileName.ToString
        If (myStream IsNot Nothing) Then
            myStream.Close()
        End If
        ve1File = TextBox4.Text

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        FolderBrowserDialog1.ShowDialog()
        TextBox5.Text = FolderBrowserDialog1.SelectedPath

    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click

        ' Cleared before validation, so a rejected click also empties the list.
        ListView2.Clear()

        If TextBox4.Text = "" Or TextBox5.Text = "" Then
            MessageBox.Show("No ha seleccionado archivo VE1 o falta Directorio C3D")
        ElseIf txtProyecto.Text = "" Or txtTramo.Text = "" Then
            MessageBox.Show("No ha seleccionado Carretera o Tramo")
        Else
            ' Example: folder D:\out, txtProyecto 12 and txtTramo A give D:\out\CM12A_VE1.txt.
            ve1OutputFile = TextBox5.Text & "\" & "CM" & txtProyecto.Text & txtTramo.Text & "_VE1" & ".txt"
            Label5.Text = "Contenido: " & ve1OutputFile
            ReadVE1()
        End If

    End Sub

    ''' <summary>
    ''' Only the boxes and labels are cleared. vf1File, vf2File, pu1File and ve1File keep the old paths until new
    ''' files are picked.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click

        TextBox1.Text = "" : TextBox2.Text = "" : TextBox3.Text = "" : TextBox4.Text = "" : TextBox5.Text = ""
        txtProyecto.Text = ""
        txtTramo.Text = ""
        ListView2.Clear()
        Label2.Text = "Contenido: "
        Label5.Text = "Contenido: "

    End Sub

    ''' <summary>
    ''' Converts a whitespace-separated text file into station,distance,elevation lines in
    ''' vfTextOutputFile. After empty tokens are dropped, token 0 is ignored, token 1 is the station
    ''' kept as text and token 2 the centre elevation; then each odd token from 3 to 11 holds an
    ''' elevation difference and the following even token its distance. Tokens past 12 are ignored.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click

        ' Cleared before validation, so even a rejected click empties the grid.
        table3.Clear()

        DataGridView3.DataSource = table3
        DataGridView3.DataSource = Nothing

        If TextBox6.Text = "" Or TextBox7.Text = "" Then
            MessageBox.Show("No ha seleccionado archivo VE o falta Directorio C3D")
        ElseIf txtProyecto2.Text = "" Or txtTramo2.Text = "" Then
            MessageBox.Show("No ha seleccionado Carretera o Tramo")
        Else

            vfTextOutputFile = TextBox7.Text & "\" & "CM" & txtProyecto2.Text & txtTramo2.Text & "_VF" & ".txt"
            Label6.Text = "Contenido: " & vfTextOutputFile

            Using sReader As New StreamReader(vfTextFile)

            Label1.Text = vfTextFile.ToString()

            If File.Exists(vfTextOutputFile) Then
                File.Delete(vfTextOutputFile)
            End If

            Dim line As String
            ' Slot n of Vs, Na and Nv holds the value taken from token n; slot 1 is never used.
            Dim Vs As String() = New String(12) {}
            Dim Na As Single() = New Single(12) {}
            Dim Nv As Single() = New Single(12) {}

            If crear3 Then
                table3.Columns.Add("Estacion-Distancia-Cota", Type.GetType("System.String"))
                crear3 = False
            End If

            Dim arr(2) As String

            While Not sReader.EndOfStream

                line = sReader.ReadLine()

                ' Splitting on single spaces and tabs leaves empty strings for repeated
                ' separators; these are skipped and do not advance i, so fields may be padded with
                ' any number of blanks.
                Dim words As String() = line.Split(New Char() {" "c, vbTab})
                Dim i As Integer = 0

                For Each word As String In words
                    If Not String.IsNullOrEmpty(word) Then

                        Select Case i
                            Case 1
                                Vs(0) = word ' ESTACION ORIGINAL
                            Case 2
                                ' CSng parses with the current culture; a token it cannot read
                                ' raises an InvalidCastException and ends the run.
                                Nv(0) = CSng(word)     ' ELEVACION ORIGINAL
                                Nv(2) = Nv(0)
                                Vs(2) = Vs(0)

                                rows3 = Me.table3.NewRow()
                                ' {0:00.000} pads to at least two integer digits and three
                                ' decimals, e.g. 5.5 becomes 05.500.
                                Dim Elev3 = String.Format("{0:00.000}", Nv(2))
                                rows3("Estacion-Distancia-Cota") = Vs(2) + "," + "0.00" + "," + Elev3
                                Me.table3.Rows.Add(rows3)

                            Case 3
                                ' An odd token only stores a difference, which the next even token
                                ' turns into a row; a line ending on an odd token leaves it
                                ' unused.
                                Nv(3) = CSng(word)
                            Case 4
                                Vs(4) = Vs(0)
                                ' Example: centre 100.000, difference -0.5 and distance 3.5 give
                                ' the row station,03.50,99.500.
                                Nv(4) = Nv(0) + Nv(3)
                                Na(4) = CSng(word)
                                rows3 = Me.table3.NewRow()
                                Dim Elev3 = String.Format("{0:00.00}", Na(4))
                                Dim Elevb3 = String.Format("{0:00.000}", Nv(4))
                                rows3("Estacion-Distancia-Cota") = Vs(4) + "," + Elev3 + "," + Elevb3
                                Me.table3.Rows.Add(rows3)

                            Case 5
                                Nv(5) = CSng(word)
                            Case 6
                                Vs(6) = Vs(0)
                                Nv(6) = Nv(0) + Nv(5)
                                Na(6) = CSng(word)
                                rows3 = Me.table3.NewRow()
                                Dim Elev3 = String.Format("{0:00.00}", Na(6))
                                Dim Elevb3 = String.Format("{0:00.000}", Nv(6))
                                rows3("Estacion-Distancia-Cota") = Vs(6) + "," + Elev3 + "," + Elevb3
                                Me.table3.Rows.Add(rows3)

                            Case 7
                                Nv(7) = CSng(word)
                            Case 8
                                Vs(8) = Vs(0)
                                Nv(8) = Nv(0) + Nv(7)
                                Na(8) = CSng(word)
                                rows3 = Me.table3.NewRow()
                                Dim Elev3 = String.Format("{0:00.00}", Na(8))
                                Dim Elevb3 = String.Format("{0:00.000}", Nv(8))
                                rows3("Estacion-Distancia-Cota") = Vs(8) + "," + Elev3 + "," + Elevb3
                                Me.table3.Rows.Add(rows3)

                            Case 9
                                Nv(9) = CSng(word)
                            Case 10
                                Vs(10) = Vs(0)
                                Nv(10) = Nv(0) + Nv(9)
                                Na(10) = CSng(word)
                                rows3 = Me.table3.NewRow()
                                Dim Elev3 = String.Format("{0:00.00}", Na(10))
                                Dim Elevb3 = String.Format("{0:00.000}", Nv(10))
                                rows3("Estacion-Distancia-Cota") = Vs(10) + "," + Elev3 + "," + Elevb3
                                Me.table3.Rows.Add(rows3)

                            Case 11
                                Nv(11) = CSng(word)
                            Case 12
                                Vs(12) = Vs(0)
                                Nv(12) = Nv(0) + Nv(11)
                                Na(12) = CSng(word)
                                rows3 = Me.table3.NewRow()
                                Dim Elev3 = String.Format("{0:00.00}", Na(12))
                                Dim Elevb3 = String.Format("{0:00.000}", Nv(12))
                                rows3("Estacion-Distancia-Cota") = Vs(12) + "," + Elev3 + "," + Elevb3
                                Me.table3.Rows.Add(rows3)

                        End Select
                        i = i + 1

                    End If
                    ProgressBar1.PerformStep()
                Next
            End While
            End Using

            ' The grid is bound only after the whole file has been read, and then its selection is
            ' copied out as text.
            ProgressBar1.Hide()

            Dim dv1 As New DataView(table3)
            DataGridView3.DataSource = dv1

            ' Width only affects display; the copied text holds the full values regardless.
            Dim column1 As DataGridViewColumn = DataGridView3.Columns(0)
            column1.Width = 350

            DataGridView3.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            DataGridView3.SelectAll()

            System.IO.File.WriteAllText(vfTextOutputFile, DataGridView3.GetClipboardContent.GetText.TrimEnd())

            DataGridView3.ClearSelection()

        End If

    End Sub


    Private Sub Button9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click

        OpenFileDialog5.Title = "Seleccione un archivo VF1"
        OpenFileDialog5.InitialDirectory = "C:\PROCESO"
        OpenFileDialog5.ShowDialog()

    End Sub

    Private Sub OpenFileDialog5_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog5.FileOk

        Dim myStream As Stream

        myStream = OpenFileDialog5.OpenFile()
        TextBox6.Text = OpenFileDialog5.FileName.ToString
        If (myStream IsNot Nothing) Then
            myStream.Close()
        End If
        vfTextFile = TextBox6.Text

    End Sub

    ''' <summary>
    ''' Clears this section's boxes and grid only; vfTextFile keeps the last chosen path.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button10.Click

        TextBox6.Text = "" : TextBox7.Text = ""
        txtProyecto2.Text = "" : txtTramo2.Text = ""
        Label6.Text = "Contenido: "

        table3.Clear()
        DataGridView3.DataSource = table3
        DataGridView3.DataSource = Nothing


    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button11.Click

        FolderBrowserDialog2.ShowDialog()
        TextBox7.Text = FolderBrowserDialog2.SelectedPath

    End Sub

    ''' <summary>
    ''' Pressing Help reopens the folder dialog and stores the new choice in TextBox7.
    ''' </summary>
    Private Sub FolderBrowserDialog2_HelpRequest(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderBrowserDialog2.HelpRequest

        FolderBrowserDialog2.ShowDialog()
        TextBox7.Text = FolderBrowserDialog2.SelectedPath

    End Sub

    Private Sub Button12_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button12.Click

        OpenFileDialog6.Title = "Seleccione un archivo VF1"
        OpenFileDialog6.InitialDirectory = "C:\PROCESO"
        OpenFileDialog6.ShowDialog()

    End Sub

    Private Sub Button13_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button13.Click

        FolderBrowserDialog3.ShowDialog()
        TextBox9.Text = FolderBrowserDialog3.SelectedPath

    End Sub

    ''' <summary>
    ''' Clears only the report section; c3dReportFile keeps the last chosen path.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button14.Click

        TextBox8.Text = "" : TextBox9.Text = ""
        TextBox10.Text = "" : TextBox11.Text = ""
        Label10.Text = "Contenido Replanteo: "

        table.Clear()
        table2.Clear()
        DataGridView1.DataSource = table
        DataGridView1.DataSource = Nothing
        DataGridView2.DataSource = table2
        DataGridView2.DataSource = Nothing

    End Sub

    Private Sub OpenFileDialog6_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog6.FileOk

        Dim myStream As Stream

        myStream = OpenFileDialog6.OpenFile()
        TextBox8.Text = OpenFileDialog6.FileName.ToString
        If (myStream IsNot Nothing) Then
            myStream.Close()
        End If
        c3dReportFile = TextBox8.Text

    End Sub

    ''' <summary>
    ''' Turns a text report into fixed-width lines in vfReportOutputFile in three passes: parse rows
    ''' into table, give each row the elevation of the latest centre point, then walk the sorted
    ''' grid and pack each station's non-centre points, five per line, into table2 for display and
    ''' table4 for output.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button15.Click

        ' All three tables and grids are emptied before validation, so a rejected click still
        ' clears them.
        table.Clear()
        table2.Clear()
        table4.Clear()

        DataGridView1.DataSource = table
        DataGridView1.DataSource = Nothing
        DataGridView2.DataSource = table2
        DataGridView2.DataSource = Nothing
        DataGridView4.DataSource = table4
        DataGridView4.DataSource = Nothing

        DataGridView4.Visible = False

        If TextBox8.Text = "" Or TextBox9.Text = "" Then
            MessageBox.Show("No ha seleccionado archivo 3DC (TXT) o falta Directorio C3D")
        ElseIf TextBox10.Text = "" Or TextBox11.Text = "" Then
            MessageBox.Show("No ha seleccionado Carretera o Tramo")
        Else
            ' Example: TextBox9 D:\out, TextBox10 12 and TextBox11 A give D:\out\CM12A.vf.
            vfReportOutputFile = TextBox9.Text & "\" & "CM" & TextBox10.Text & TextBox11.Text & ".vf"

            Using reader As New StreamReader(c3dReportFile)

            ' words is declared once for the whole file, so a line with fewer than four tokens
            ' reuses the values an earlier line left in the missing slots.
            Dim words As String() = New String(3) {}
            Dim words2 As String() = New String(2) {}
            Dim lineNumber As Integer = 0
            Dim token As String = ""
            Dim line As String
            Dim ListC3D As Boolean = True

            Label10.Text = "Contenido Replanteo: " & vfReportOutputFile

            If crear1 Then

                table.Columns.Add("indice", Type.GetType("System.Single"))
                table.Columns.Add("estacion", Type.GetType("System.String"))
                table.Columns.Add("distancia", Type.GetType("System.Single"))
                table.Columns.Add("elevacion", Type.GetType("System.String"))
                table.Columns.Add("zero", Type.GetType("System.Boolean"))
                table.Columns.Add("ejezero", Type.GetType("System.String"))
                crear1 = False

            End If

            While Not reader.EndOfStream
                line = reader.ReadLine()
                lineNumber = lineNumber + 1
                ListC3D = True
                ' Unlike Button8_Click, empty tokens still advance i, so fields must be separated
                ' by exactly one space or tab for station, distance and elevation to land in
                ' tokens 1, 2 and 3.
                Dim words5 As String() = line.Split(New Char() {" "c, vbTab})
                ' A line whose first token is empty, meaning it is blank or starts with a space or
                ' tab, or one that starts with Fuera, is skipped whole.
                If words5(0).Length = 0 Or words5(0).StartsWith("Fuera") Then
                    ListC3D = False
                End If
                Dim i As Integer = 0
                Dim findelinea As Boolean = False
                For Each word As String In words5
                    If ListC3D Then
                        ' The first 14 lines are treated as a header and never parsed.
                        If lineNumber > 14 Then
                        Select Case i
                                Case 0
                                    findelinea = True
                                Case 1
                                    token = word.ToString()
                                    ' Removing + turns a station such as 1+200.00 into 1200.00,
                                    ' which the Single indice column can sort numerically.
                                    words(1) = token.Replace("+", "")
                                Case 2
                                    token = word.ToString()
                                    ' Example: 5.00m becomes 5.00.
                                    words(2) = token.Replace("m", "")
                                Case 3
                                    token = word.ToString()
                                    Dim unquoted As String = token.Replace("""", "")
                                    ' Quotes and m are removed, e.g. 99.50m becomes 99.50.
                                    words(3) = unquoted.Replace("m", "")
                            End Select
                        End If
                    End If
                    i = i + 1
                Next word
                If findelinea Then
                    ' After the file's last line is read, EndOfStream is already true, so that
                    ' line is never stored.
                    If Not reader.EndOfStream Then
                        rows = Me.table.NewRow()
                        ' indice is a Single column, so the text is converted to a number for
                        ' sorting, while estacion keeps the text.
                        rows("indice") = words(1)
                        rows("estacion") = words(1).ToString
                        rows("distancia") = words(2)
                        rows("elevacion") = words(3)
                        ' zero marks centre points; CSng throws if the distance text is not
                        ' numeric.
                        If CSng(words(2)) = 0 Then
                            rows("zero") = True
                        Else
                            rows("zero") = False
                        End If
                        rows("ejezero") = ""
                        Me.table.Rows.Add(rows)
                    End If
                End If

            End While
            End Using

            Dim dv1 As New DataView(table)
            dv1.Sort = "indice ASC, zero DESC"
            DataGridView1.DataSource = dv1

            Dim rowIndex As Integer = 0
            Dim lastCentreElevation As String = ""

            ' Walks table.Rows in file order, not a sorted view: each row gets the elevation of
            ' the latest distance-0 row seen so far, so a centre point must come before its
            ' station's offsets in the file. Example: rows (1200, 0, 100.00) and (1200, 5, 99.50)
            ' both get ejezero 100.00.
            For Each line2 As DataRow In table.Rows
                If CSng(table.Rows(rowIndex).Item("distancia")) = 0 Then
                    lastCentreElevation = table.Rows(rowIndex).Item("elevacion")
                End If
                table.Rows(rowIndex).Item("ejezero") = lastCentreElevation
                rowIndex = rowIndex + 1
            Next line2

            Dim dv2 As New DataView(table)
            ' DataGridView1 now lists rows by station, then distance, and the packing loop below
            ' reads the grid in this order.
            dv2.Sort = "indice ASC, distancia ASC"
            DataGridView1.DataSource = dv2

            If crear2 Then

                table2.Columns.Add("Trabajo", Type.GetType("System.String"))
                table2.Columns.Add("Estacion", Type.GetType("System.String"))
                table2.Columns.Add("EEje", Type.GetType("System.Single"))
                table2.Columns.Add("Des1", Type.GetType("System.String"))
                table2.Columns.Add("Dist1", Type.GetType("System.String"))
                table2.Columns.Add("Des2", Type.GetType("System.String"))
                table2.Columns.Add("Dist2", Type.GetType("System.String"))
                table2.Columns.Add("Des3", Type.GetType("System.String"))
                table2.Columns.Add("Dist3", Type.GetType("System.String"))
                table2.Columns.Add("Des4", Type.GetType("System.String"))
                table2.Columns.Add("Dist4", Type.GetType("System.String"))
                table2.Columns.Add("Des5", Type.GetType("System.String"))
                table2.Columns.Add("Dist5", Type.GetType("System.String"))
                crear2 = False

            End If

            If crear4 Then
                table4.Columns.Add("Registro4", Type.GetType("System.String"))
                crear4 = False
            End If

            ' station starts at 0, so the first non-centre row with a nonzero station opens the
            ' first group.
            Dim station As Double = CDbl(String.Format("{0:00.000}", 0))
            Dim pit2 As Double = CDbl(String.Format("{0:00.000}", 0))
            ' Job numbers start at 81 for each station and rise by one for each extra line when a
            ' station has more than five points.
            Dim recordNumber As Integer = 81
            Dim edad As Integer = 0

            Dim centreElevation As Single = 0
            Dim pointIndex As Integer = 0
            Dim firstStation As Boolean = True
            ' Reads rows in view order; cell 1 is estacion, 2 distancia, 3 elevacion and 5
            ' ejezero.
            For Each row As DataGridViewRow In DataGridView1.Rows

                ' Centre points (distance 0) are not written; they only supply ejezero.
                If row.Cells(2).Value = 0 Then
                Else
                    ' A station change flushes the previous station's pending rows, except on the
                    ' first station, when there are none yet.
                    If station <> row.Cells(1).Value Then
                        If firstStation Then firstStation = False Else table2.Rows.Add(rows2) : table4.Rows.Add(rows4) : recordNumber = 81
                        rows2 = Me.table2.NewRow()
                        rows4 = Me.table4.NewRow()
                        pointIndex = 0
                        edad = 1
                        station = row.Cells(1).Value
                        centreElevation = row.Cells(5).Value
                    End If
                    ' A sixth point flushes the full line and starts a continuation line with the
                    ' next job number, e.g. 1281 then 1282; case 0 below overwrites the pre-filled
                    ' Trabajo, Estacion and EEje.
                    If pointIndex > 4 Then : table2.Rows.Add(rows2) : table4.Rows.Add(rows4)
                        rows2 = Me.table2.NewRow() : rows4 = Me.table4.NewRow() : recordNumber = recordNumber + 1
                        rows2("Trabajo") = TextBox10.Text & recordNumber.ToString : rows2("Estacion") = station
                        rows2("EEje") = centreElevation
                        rows2("Des1") = "0.00" : rows2("Dist1") = "0.00"
                        rows2("Des2") = "0.00" : rows2("Dist2") = "0.00"
                        rows2("Des3") = "0.00" : rows2("Dist3") = "0.00"
                        rows2("Des4") = "0.00" : rows2("Dist4") = "0.00"
                        rows2("Des5") = "0.00" : rows2("Dist5") = "0.00"
                        rows4("Registro4") = ""
                        pointIndex = 0
                    End If
                    Select Case pointIndex
                        Case 0
                            rows2("Trabajo") = TextBox10.Text & recordNumber.ToString
                            rows2("Estacion") = String.Format("{0:00.000}", station)
                            rows2("EEje") = String.Format("{0:00.000}", centreElevation)
                            ' Example: with TextBox10 12 and recordNumber 81, Registro4 starts as
                            ' 1281 1200.000  100.000.
                            rows4("Registro4") = TextBox10.Text & recordNumber.ToString & " " & String.Format("{0:00.000}", station) & "  " & String.Format("{0:00.000}", centreElevation)
                            rows2("Des1") = "0.00" : rows2("Dist1") = "0.00"
                            rows2("Des2") = "0.00" : rows2("Dist2") = "0.00"
                            rows2("Des3") = "0.00" : rows2("Dist3") = "0.00"
                            rows2("Des4") = "0.00" : rows2("Dist4") = "0.00"
                            rows2("Des5") = "0.00" : rows2("Dist5") = "0.00"
                            Dim longY1 As String = String.Format("{0:00.00}", row.Cells(2).Value)
                            rows2("Dist1") = longY1
                            ' Des is the point's elevation minus the centre elevation and Dist its
                            ' distance, both formatted with two integer digits and two decimals.
                            Dim longZ1 As String = String.Format("{0:00.00}", CDbl(row.Cells(3).Value) - CDbl(centreElevation))
                            rows2("Des1") = longZ1
                            ' Putting one space fewer before a negative value keeps fields the
                            ' same width: '  -00.50' and '   00.50' are both 8 characters, and for
                            ' the distance '   -03.50' and '    03.50' are both 9.
                            If CDbl(longZ1) < 0 Then
                                rows4("Registro4") = rows4("Registro4") & "  " & longZ1
                            Else
                                rows4("Registro4") = rows4("Registro4") & "   " & longZ1
                            End If
                            If CDbl(longY1) < 0 Then
                                rows4("Registro4") = rows4("Registro4") & "   " & longY1
                            Else
                                rows4("Registro4") = rows4("Registro4") & "    " & longY1
                            End If
                        Case 1
                            Dim longY2 As String = String.Format("{0:00.00}", row.Cells(2).Value)
                            rows2("Dist2") = longY2
                            Dim longZ2 As String = String.Format("{0:00.00}", CDbl(row.Cells(3).Value) - CDbl(centreElevation))
                            rows2("Des2") = longZ2
                            If CDbl(longZ2) < 0 Then
                                rows4("Registro4") = rows4("Registro4") & "  " & longZ2
                            Else
                                rows4("Registro4") = rows4("Registro4") & "   " & longZ2
                            End If
                            If CDbl(longY2) < 0 Then
                                rows4("Registro4") = rows4("Registro4") & "   " & longY2
                            Else
                                rows4("Registro4") = rows4("Registro4") & "    " & longY2
                            End If
                        Case 2
                            Dim longY3 As String = String.Format("{0:00.00}", row.Cells(2).Value)
                            rows2("Dist3") = longY3
                            Dim longZ3 As String = String.Format("{0:00.00}", CDbl(row.Cells(3).Value) - CDbl(centreElevation))
                            rows2("Des3") = longZ3
                            If CDbl(longZ3) < 0 Then
                                rows4("Registro4") = rows4("Registro4") & "  " & longZ3
                            Else
                                rows4("Registro4") = rows4("Registro4") & "   " & longZ3
                            End If
                            If CDbl(longY3) < 0 Then
                                rows4("Registro4") = rows4("Registro4") & "   " & longY3
                            Else
                                rows4("Registro4") = rows4("Registro4") & "    " & longY3
                            End If
                        Case 3
                            Dim longY4 As String = String.Format("{0:00.00}", row.Cells(2).Value)
                            rows2("Dist4") = longY4
                            Dim longZ4 As String = String.Format("{0:00.00}", CDbl(row.Cells(3).Value) - CDbl(centreElevation))
                            rows2("Des4") = longZ4
                            If CDbl(longZ4) < 0 Then
                                rows4("Registro4") = rows4("Registro4") & "  " & longZ4
                            Else
                                rows4("Registro4") = rows4("Registro4") & "   " & longZ4
                            End If
                            If CDbl(longY4) < 0 Then
                                rows4("Registro4") = rows4("Registro4") & "   " & longY4
                            Else
                                rows4("Registro4") = rows4("Registro4") & "    " & longY4
                            End If
                        Case 4
                            Dim longY5 As String = String.Format("{0:00.00}", row.Cells(2).Value)
                            rows2("Dist5") = longY5
                            Dim longZ5 As String = String.Format("{0:00.00}", CDbl(row.Cells(3).Value) - CDbl(centreElevation))
                            rows2("Des5") = longZ5
                            If CDbl(longZ5) < 0 Then
                                rows4("Registro4") = rows4("Registro4") & "  " & longZ5
                            Else
                                rows4("Registro4") = rows4("Registro4") & "   " & longZ5
                            End If
                            ' The fifth distance is padded one space less than the others, 8
                            ' characters instead of 9.
                            If CDbl(longY5) < 0 Then
                                rows4("Registro4") = rows4("Registro4") & "  " & longY5
                            Else
                                rows4("Registro4") = rows4("Registro4") & "   " & longY5
                            End If
                    End Select
                    ' pointIndex counts the points already in the current output line, from 0 to
                    ' 4.
                    pointIndex = pointIndex + 1
                End If
            Next
            ' The last station has no next one to flush it.
            If Not firstStation Then table2.Rows.Add(rows2) : table4.Rows.Add(rows4)

            ' table2 is only shown on screen; the file is written from table4's single Registro4
            ' column.
            Dim dv3 As DataView = New DataView(table2)
            DataGridView2.DataSource = dv3

            Dim dv4 As DataView = New DataView(table4)
            DataGridView4.DataSource = dv4

            DataGridView4.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            DataGridView4.SelectAll()

            ' WriteAllText replaces any existing file, so no delete is needed beforehand.
            System.IO.File.WriteAllText(vfReportOutputFile, _
                                        DataGridView4.GetClipboardContent.GetText.TrimEnd())

            DataGridView4.ClearSelection()

        End If

    End Sub

End Class
