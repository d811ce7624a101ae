<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbUniRadio = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lbEstatus = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.tbDelta = New System.Windows.Forms.TextBox()
        Me.tbGS = New System.Windows.Forms.TextBox()
        Me.tbMS = New System.Windows.Forms.TextBox()
        Me.tbSS = New System.Windows.Forms.TextBox()
        Me.tbRadio = New System.Windows.Forms.TextBox()
        Me.tbGrado = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.tbPICadePrin = New System.Windows.Forms.TextBox()
        Me.tbPICadeSecun = New System.Windows.Forms.TextBox()
        Me.tbPIX = New System.Windows.Forms.TextBox()
        Me.tbPIY = New System.Windows.Forms.TextBox()
        Me.tbPSTX = New System.Windows.Forms.TextBox()
        Me.tbPSTY = New System.Windows.Forms.TextBox()
        Me.tbValor = New System.Windows.Forms.TextBox()
        Me.tbDirTra = New System.Windows.Forms.TextBox()
        Me.buActualiza = New System.Windows.Forms.Button()
        Me.buCSV = New System.Windows.Forms.Button()
        Me.buDXF = New System.Windows.Forms.Button()
        Me.buSalir = New System.Windows.Forms.Button()
        Me.tbPCCade = New System.Windows.Forms.TextBox()
        Me.tbPTCade = New System.Windows.Forms.TextBox()
        Me.tbLonCurva = New System.Windows.Forms.TextBox()
        Me.tbSubTan = New System.Windows.Forms.TextBox()
        Me.tbExter = New System.Windows.Forms.TextBox()
        Me.tbOrde = New System.Windows.Forms.TextBox()
        Me.tbCuerLarga = New System.Windows.Forms.TextBox()
        Me.coDerIzq = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbSexa = New System.Windows.Forms.RadioButton()
        Me.rbDeci = New System.Windows.Forms.RadioButton()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbGrado = New System.Windows.Forms.RadioButton()
        Me.rbRadio = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rbUniPies = New System.Windows.Forms.RadioButton()
        Me.rbUniMetros = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rbGradoCuerda = New System.Windows.Forms.RadioButton()
        Me.rbGradoArco = New System.Windows.Forms.RadioButton()
        Me.chUsar = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbCadeCuerdas = New System.Windows.Forms.RadioButton()
        Me.rbCadeArco = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbIncreValor = New System.Windows.Forms.RadioButton()
        Me.rbIncreReco = New System.Windows.Forms.RadioButton()
        Me.rbIncreCade = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Deflexión"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(162, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(13, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "="
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(224, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "g"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(263, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(15, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "m"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(307, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(12, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "s"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 38)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Grados :"
        '
        'lbUniRadio
        '
        Me.lbUniRadio.AutoSize = True
        Me.lbUniRadio.Location = New System.Drawing.Point(206, 93)
        Me.lbUniRadio.Name = "lbUniRadio"
        Me.lbUniRadio.Size = New System.Drawing.Size(15, 13)
        Me.lbUniRadio.TabIndex = 7
        Me.lbUniRadio.Text = "m"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(221, 121)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "grados.decimales"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 177)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(75, 13)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Cadenamiento"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(187, 185)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(14, 13)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "X"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(267, 185)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(14, 13)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "Y"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(81, 230)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(70, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "PST entrada:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(9, 229)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 13)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "Usar PST"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(232, 346)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(30, 13)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "valor"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 367)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(295, 13)
        Me.Label15.TabIndex = 15
        Me.Label15.Text = "= = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = = "
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(22, 386)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(87, 13)
        Me.Label16.TabIndex = 16
        Me.Label16.Text = "R e s u l t a d o s"
        '
        'lbEstatus
        '
        Me.lbEstatus.AutoSize = True
        Me.lbEstatus.Location = New System.Drawing.Point(115, 387)
        Me.lbEstatus.Name = "lbEstatus"
        Me.lbEstatus.Size = New System.Drawing.Size(134, 13)
        Me.lbEstatus.TabIndex = 17
        Me.lbEstatus.Text = "NO Están Actualizados > >"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(10, 410)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(21, 13)
        Me.Label18.TabIndex = 18
        Me.Label18.Text = "PC"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(13, 443)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(21, 13)
        Me.Label19.TabIndex = 19
        Me.Label19.Text = "PT"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(161, 436)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(91, 13)
        Me.Label20.TabIndex = 20
        Me.Label20.Text = "Long. de la Curva"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(184, 465)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(68, 13)
        Me.Label21.TabIndex = 21
        Me.Label21.Text = "Subtangente"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(209, 492)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(43, 13)
        Me.Label22.TabIndex = 22
        Me.Label22.Text = "Externa"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(166, 518)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(86, 13)
        Me.Label23.TabIndex = 23
        Me.Label23.Text = "Ordenada Media"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(181, 545)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(71, 13)
        Me.Label24.TabIndex = 24
        Me.Label24.Text = "Cuerda Larga"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(4, 473)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(69, 13)
        Me.Label25.TabIndex = 25
        Me.Label25.Text = "Tabla Excel :"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(6, 525)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(90, 13)
        Me.Label26.TabIndex = 26
        Me.Label26.Text = "Dibujo AutoCAD :"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(7, 577)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(175, 13)
        Me.Label27.TabIndex = 27
        Me.Label27.Text = "Dir. de Trabajo para Tabla y Dibujo:"
        '
        'tbDelta
        '
        Me.tbDelta.Location = New System.Drawing.Point(60, 8)
        Me.tbDelta.Name = "tbDelta"
        Me.tbDelta.Size = New System.Drawing.Size(86, 20)
        Me.tbDelta.TabIndex = 28
        Me.tbDelta.Text = "25"
        Me.tbDelta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbGS
        '
        Me.tbGS.Enabled = False
        Me.tbGS.Location = New System.Drawing.Point(184, 9)
        Me.tbGS.Name = "tbGS"
        Me.tbGS.Size = New System.Drawing.Size(38, 20)
        Me.tbGS.TabIndex = 29
        Me.tbGS.Text = "25"
        Me.tbGS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbMS
        '
        Me.tbMS.Enabled = False
        Me.tbMS.Location = New System.Drawing.Point(235, 9)
        Me.tbMS.Name = "tbMS"
        Me.tbMS.Size = New System.Drawing.Size(29, 20)
        Me.tbMS.TabIndex = 30
        Me.tbMS.Text = "0"
        Me.tbMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbSS
        '
        Me.tbSS.Enabled = False
        Me.tbSS.Location = New System.Drawing.Point(275, 9)
        Me.tbSS.Name = "tbSS"
        Me.tbSS.Size = New System.Drawing.Size(34, 20)
        Me.tbSS.TabIndex = 31
        Me.tbSS.Text = "0"
        Me.tbSS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbRadio
        '
        Me.tbRadio.Enabled = False
        Me.tbRadio.Location = New System.Drawing.Point(134, 88)
        Me.tbRadio.Name = "tbRadio"
        Me.tbRadio.Size = New System.Drawing.Size(67, 20)
        Me.tbRadio.TabIndex = 32
        Me.tbRadio.Text = "327.404"
        Me.tbRadio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbGrado
        '
        Me.tbGrado.Location = New System.Drawing.Point(134, 117)
        Me.tbGrado.Name = "tbGrado"
        Me.tbGrado.Size = New System.Drawing.Size(81, 20)
        Me.tbGrado.TabIndex = 33
        Me.tbGrado.Text = "3.5"
        Me.tbGrado.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(7, 201)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(29, 13)
        Me.Label28.TabIndex = 34
        Me.Label28.Text = "PI :  "
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(68, 201)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(13, 13)
        Me.Label29.TabIndex = 35
        Me.Label29.Text = "+"
        '
        'tbPICadePrin
        '
        Me.tbPICadePrin.Location = New System.Drawing.Point(22, 200)
        Me.tbPICadePrin.Name = "tbPICadePrin"
        Me.tbPICadePrin.Size = New System.Drawing.Size(46, 20)
        Me.tbPICadePrin.TabIndex = 36
        Me.tbPICadePrin.Text = "10"
        Me.tbPICadePrin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbPICadeSecun
        '
        Me.tbPICadeSecun.Location = New System.Drawing.Point(80, 200)
        Me.tbPICadeSecun.Name = "tbPICadeSecun"
        Me.tbPICadeSecun.Size = New System.Drawing.Size(66, 20)
        Me.tbPICadeSecun.TabIndex = 37
        Me.tbPICadeSecun.Text = "0"
        Me.tbPICadeSecun.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbPIX
        '
        Me.tbPIX.Location = New System.Drawing.Point(150, 200)
        Me.tbPIX.Name = "tbPIX"
        Me.tbPIX.Size = New System.Drawing.Size(77, 20)
        Me.tbPIX.TabIndex = 38
        Me.tbPIX.Text = "1000"
        Me.tbPIX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbPIY
        '
        Me.tbPIY.Location = New System.Drawing.Point(235, 201)
        Me.tbPIY.Name = "tbPIY"
        Me.tbPIY.Size = New System.Drawing.Size(80, 20)
        Me.tbPIY.TabIndex = 39
        Me.tbPIY.Text = "2000"
        Me.tbPIY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbPSTX
        '
        Me.tbPSTX.Enabled = False
        Me.tbPSTX.Location = New System.Drawing.Point(150, 226)
        Me.tbPSTX.Name = "tbPSTX"
        Me.tbPSTX.Size = New System.Drawing.Size(77, 20)
        Me.tbPSTX.TabIndex = 40
        Me.tbPSTX.Text = "0"
        Me.tbPSTX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbPSTY
        '
        Me.tbPSTY.Enabled = False
        Me.tbPSTY.Location = New System.Drawing.Point(235, 226)
        Me.tbPSTY.Name = "tbPSTY"
        Me.tbPSTY.Size = New System.Drawing.Size(80, 20)
        Me.tbPSTY.TabIndex = 41
        Me.tbPSTY.Text = "0"
        Me.tbPSTY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbValor
        '
        Me.tbValor.Enabled = False
        Me.tbValor.Location = New System.Drawing.Point(268, 343)
        Me.tbValor.Name = "tbValor"
        Me.tbValor.Size = New System.Drawing.Size(47, 20)
        Me.tbValor.TabIndex = 42
        Me.tbValor.Text = "15"
        Me.tbValor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbDirTra
        '
        Me.tbDirTra.Location = New System.Drawing.Point(22, 600)
        Me.tbDirTra.Name = "tbDirTra"
        Me.tbDirTra.Size = New System.Drawing.Size(204, 20)
        Me.tbDirTra.TabIndex = 43
        Me.tbDirTra.Text = "C:\Proyectos"
        '
        'buActualiza
        '
        Me.buActualiza.Location = New System.Drawing.Point(246, 384)
        Me.buActualiza.Name = "buActualiza"
        Me.buActualiza.Size = New System.Drawing.Size(70, 23)
        Me.buActualiza.TabIndex = 44
        Me.buActualiza.Text = "Actualizar"
        Me.buActualiza.UseVisualStyleBackColor = True
        '
        'buCSV
        '
        Me.buCSV.Location = New System.Drawing.Point(44, 489)
        Me.buCSV.Name = "buCSV"
        Me.buCSV.Size = New System.Drawing.Size(93, 23)
        Me.buCSV.TabIndex = 45
        Me.buCSV.Text = "Genera CSV"
        Me.buCSV.UseVisualStyleBackColor = True
        '
        'buDXF
        '
        Me.buDXF.Location = New System.Drawing.Point(44, 542)
        Me.buDXF.Name = "buDXF"
        Me.buDXF.Size = New System.Drawing.Size(93, 23)
        Me.buDXF.TabIndex = 46
        Me.buDXF.Text = "Genera DXF"
        Me.buDXF.UseVisualStyleBackColor = True
        '
        'buSalir
        '
        Me.buSalir.Location = New System.Drawing.Point(240, 586)
        Me.buSalir.Name = "buSalir"
        Me.buSalir.Size = New System.Drawing.Size(75, 34)
        Me.buSalir.TabIndex = 47
        Me.buSalir.Text = "Salir"
        Me.buSalir.UseVisualStyleBackColor = True
        '
        'tbPCCade
        '
        Me.tbPCCade.Enabled = False
        Me.tbPCCade.Location = New System.Drawing.Point(48, 410)
        Me.tbPCCade.Name = "tbPCCade"
        Me.tbPCCade.Size = New System.Drawing.Size(89, 20)
        Me.tbPCCade.TabIndex = 48
        '
        'tbPTCade
        '
        Me.tbPTCade.Enabled = False
        Me.tbPTCade.Location = New System.Drawing.Point(48, 436)
        Me.tbPTCade.Name = "tbPTCade"
        Me.tbPTCade.Size = New System.Drawing.Size(89, 20)
        Me.tbPTCade.TabIndex = 49
        '
        'tbLonCurva
        '
        Me.tbLonCurva.Enabled = False
        Me.tbLonCurva.Location = New System.Drawing.Point(258, 433)
        Me.tbLonCurva.Name = "tbLonCurva"
        Me.tbLonCurva.Size = New System.Drawing.Size(57, 20)
        Me.tbLonCurva.TabIndex = 50
        Me.tbLonCurva.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbSubTan
        '
        Me.tbSubTan.Enabled = False
        Me.tbSubTan.Location = New System.Drawing.Point(258, 462)
        Me.tbSubTan.Name = "tbSubTan"
        Me.tbSubTan.Size = New System.Drawing.Size(57, 20)
        Me.tbSubTan.TabIndex = 51
        Me.tbSubTan.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbExter
        '
        Me.tbExter.Enabled = False
        Me.tbExter.Location = New System.Drawing.Point(258, 489)
        Me.tbExter.Name = "tbExter"
        Me.tbExter.Size = New System.Drawing.Size(58, 20)
        Me.tbExter.TabIndex = 52
        Me.tbExter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbOrde
        '
        Me.tbOrde.Enabled = False
        Me.tbOrde.Location = New System.Drawing.Point(258, 518)
        Me.tbOrde.Name = "tbOrde"
        Me.tbOrde.Size = New System.Drawing.Size(57, 20)
        Me.tbOrde.TabIndex = 53
        Me.tbOrde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbCuerLarga
        '
        Me.tbCuerLarga.Enabled = False
        Me.tbCuerLarga.Location = New System.Drawing.Point(258, 545)
        Me.tbCuerLarga.Name = "tbCuerLarga"
        Me.tbCuerLarga.Size = New System.Drawing.Size(58, 20)
        Me.tbCuerLarga.TabIndex = 54
        Me.tbCuerLarga.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'coDerIzq
        '
        Me.coDerIzq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.coDerIzq.FormattingEnabled = True
        Me.coDerIzq.Items.AddRange(New Object() {"Der.", "Izq."})
        Me.coDerIzq.Location = New System.Drawing.Point(253, 35)
        Me.coDerIzq.Name = "coDerIzq"
        Me.coDerIzq.Size = New System.Drawing.Size(57, 21)
        Me.coDerIzq.TabIndex = 55
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.rbSexa)
        Me.GroupBox1.Controls.Add(Me.rbDeci)
        Me.GroupBox1.Location = New System.Drawing.Point(48, 31)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(189, 27)
        Me.GroupBox1.TabIndex = 56
        Me.GroupBox1.TabStop = False
        '
        'rbSexa
        '
        Me.rbSexa.AutoSize = True
        Me.rbSexa.Location = New System.Drawing.Point(176, 8)
        Me.rbSexa.Name = "rbSexa"
        Me.rbSexa.Size = New System.Drawing.Size(14, 13)
        Me.rbSexa.TabIndex = 1
        Me.rbSexa.UseVisualStyleBackColor = True
        '
        'rbDeci
        '
        Me.rbDeci.AutoSize = True
        Me.rbDeci.Checked = True
        Me.rbDeci.Location = New System.Drawing.Point(66, 8)
        Me.rbDeci.Name = "rbDeci"
        Me.rbDeci.Size = New System.Drawing.Size(14, 13)
        Me.rbDeci.TabIndex = 0
        Me.rbDeci.TabStop = True
        Me.rbDeci.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(2, 64)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(137, 13)
        Me.Label30.TabIndex = 57
        Me.Label30.Text = "Curvatura del arco circular :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbGrado)
        Me.GroupBox2.Controls.Add(Me.rbRadio)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 80)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(116, 57)
        Me.GroupBox2.TabIndex = 58
        Me.GroupBox2.TabStop = False
        '
        'rbGrado
        '
        Me.rbGrado.AutoSize = True
        Me.rbGrado.Checked = True
        Me.rbGrado.Location = New System.Drawing.Point(6, 37)
        Me.rbGrado.Name = "rbGrado"
        Me.rbGrado.Size = New System.Drawing.Size(110, 17)
        Me.rbGrado.TabIndex = 1
        Me.rbGrado.TabStop = True
        Me.rbGrado.Text = "Grado de la curva"
        Me.rbGrado.UseVisualStyleBackColor = True
        '
        'rbRadio
        '
        Me.rbRadio.AutoSize = True
        Me.rbRadio.Location = New System.Drawing.Point(7, 9)
        Me.rbRadio.Name = "rbRadio"
        Me.rbRadio.Size = New System.Drawing.Size(53, 17)
        Me.rbRadio.TabIndex = 0
        Me.rbRadio.Text = "Radio"
        Me.rbRadio.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbUniPies)
        Me.GroupBox3.Controls.Add(Me.rbUniMetros)
        Me.GroupBox3.Location = New System.Drawing.Point(232, 65)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(92, 41)
        Me.GroupBox3.TabIndex = 59
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Unidades :"
        '
        'rbUniPies
        '
        Me.rbUniPies.AutoSize = True
        Me.rbUniPies.Location = New System.Drawing.Point(53, 19)
        Me.rbUniPies.Name = "rbUniPies"
        Me.rbUniPies.Size = New System.Drawing.Size(31, 17)
        Me.rbUniPies.TabIndex = 1
        Me.rbUniPies.Text = "ft"
        Me.rbUniPies.UseVisualStyleBackColor = True
        '
        'rbUniMetros
        '
        Me.rbUniMetros.AutoSize = True
        Me.rbUniMetros.Checked = True
        Me.rbUniMetros.Location = New System.Drawing.Point(14, 19)
        Me.rbUniMetros.Name = "rbUniMetros"
        Me.rbUniMetros.Size = New System.Drawing.Size(33, 17)
        Me.rbUniMetros.TabIndex = 0
        Me.rbUniMetros.TabStop = True
        Me.rbUniMetros.Text = "m"
        Me.rbUniMetros.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbGradoCuerda)
        Me.GroupBox4.Controls.Add(Me.rbGradoArco)
        Me.GroupBox4.Location = New System.Drawing.Point(37, 140)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(261, 34)
        Me.GroupBox4.TabIndex = 60
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "definido por :"
        '
        'rbGradoCuerda
        '
        Me.rbGradoCuerda.AutoSize = True
        Me.rbGradoCuerda.Location = New System.Drawing.Point(144, 14)
        Me.rbGradoCuerda.Name = "rbGradoCuerda"
        Me.rbGradoCuerda.Size = New System.Drawing.Size(100, 17)
        Me.rbGradoCuerda.TabIndex = 1
        Me.rbGradoCuerda.Text = "Cuerda de 20 m"
        Me.rbGradoCuerda.UseVisualStyleBackColor = True
        '
        'rbGradoArco
        '
        Me.rbGradoArco.AutoSize = True
        Me.rbGradoArco.Checked = True
        Me.rbGradoArco.Location = New System.Drawing.Point(39, 14)
        Me.rbGradoArco.Name = "rbGradoArco"
        Me.rbGradoArco.Size = New System.Drawing.Size(88, 17)
        Me.rbGradoArco.TabIndex = 0
        Me.rbGradoArco.TabStop = True
        Me.rbGradoArco.Text = "Arco de 20 m"
        Me.rbGradoArco.UseVisualStyleBackColor = True
        '
        'chUsar
        '
        Me.chUsar.AutoSize = True
        Me.chUsar.Location = New System.Drawing.Point(63, 229)
        Me.chUsar.Name = "chUsar"
        Me.chUsar.Size = New System.Drawing.Size(15, 14)
        Me.chUsar.TabIndex = 61
        Me.chUsar.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbCadeCuerdas)
        Me.GroupBox5.Controls.Add(Me.rbCadeArco)
        Me.GroupBox5.Location = New System.Drawing.Point(5, 252)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(286, 43)
        Me.GroupBox5.TabIndex = 62
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Cadenamientos son por :  "
        '
        'rbCadeCuerdas
        '
        Me.rbCadeCuerdas.AutoSize = True
        Me.rbCadeCuerdas.Location = New System.Drawing.Point(161, 16)
        Me.rbCadeCuerdas.Name = "rbCadeCuerdas"
        Me.rbCadeCuerdas.Size = New System.Drawing.Size(125, 17)
        Me.rbCadeCuerdas.TabIndex = 1
        Me.rbCadeCuerdas.Text = "Cuerdas Acumuladas"
        Me.rbCadeCuerdas.UseVisualStyleBackColor = True
        '
        'rbCadeArco
        '
        Me.rbCadeArco.AutoSize = True
        Me.rbCadeArco.Checked = True
        Me.rbCadeArco.Location = New System.Drawing.Point(39, 16)
        Me.rbCadeArco.Name = "rbCadeArco"
        Me.rbCadeArco.Size = New System.Drawing.Size(114, 17)
        Me.rbCadeArco.TabIndex = 0
        Me.rbCadeArco.TabStop = True
        Me.rbCadeArco.Text = "Desarrollo del Arco"
        Me.rbCadeArco.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbIncreValor)
        Me.GroupBox6.Controls.Add(Me.rbIncreReco)
        Me.GroupBox6.Controls.Add(Me.rbIncreCade)
        Me.GroupBox6.Location = New System.Drawing.Point(9, 301)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(320, 42)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Incremento a cadenamientos en Tabla para Trazo : "
        '
        'rbIncreValor
        '
        Me.rbIncreValor.AutoSize = True
        Me.rbIncreValor.Location = New System.Drawing.Point(237, 19)
        Me.rbIncreValor.Name = "rbIncreValor"
        Me.rbIncreValor.Size = New System.Drawing.Size(72, 17)
        Me.rbIncreValor.TabIndex = 2
        Me.rbIncreValor.Text = "Otro Valor"
        Me.rbIncreValor.UseVisualStyleBackColor = True
        '
        'rbIncreReco
        '
        Me.rbIncreReco.AutoSize = True
        Me.rbIncreReco.Checked = True
        Me.rbIncreReco.Location = New System.Drawing.Point(89, 19)
        Me.rbIncreReco.Name = "rbIncreReco"
        Me.rbIncreReco.Size = New System.Drawing.Size(129, 17)
        Me.rbIncreReco.TabIndex = 1
        Me.rbIncreReco.TabStop = True
        Me.rbIncreReco.Text = "Sugerido según grado"
        Me.rbIncreReco.UseVisualStyleBackColor = True
        '
        'rbIncreCade
        '
        Me.rbIncreCade.AutoSize = True
        Me.rbIncreCade.Location = New System.Drawing.Point(22, 19)
        Me.rbIncreCade.Name = "rbIncreCade"
        Me.rbIncreCade.Size = New System.Drawing.Size(48, 17)
        Me.rbIncreCade.TabIndex = 0
        Me.rbIncreCade.Text = "20 m"
        Me.rbIncreCade.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "decimales"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(100, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(75, 13)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "sexagesimales"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(147, 12)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(13, 13)
        Me.Label31.TabIndex = 63
        Me.Label31.Text = "g"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(322, 625)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.chUsar)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.coDerIzq)
        Me.Controls.Add(Me.tbCuerLarga)
        Me.Controls.Add(Me.tbOrde)
        Me.Controls.Add(Me.tbExter)
        Me.Controls.Add(Me.tbSubTan)
        Me.Controls.Add(Me.tbLonCurva)
        Me.Controls.Add(Me.tbPTCade)
        Me.Controls.Add(Me.tbPCCade)
        Me.Controls.Add(Me.buSalir)
        Me.Controls.Add(Me.buDXF)
        Me.Controls.Add(Me.buCSV)
        Me.Controls.Add(Me.buActualiza)
        Me.Controls.Add(Me.tbDirTra)
        Me.Controls.Add(Me.tbValor)
        Me.Controls.Add(Me.tbPSTY)
        Me.Controls.Add(Me.tbPSTX)
        Me.Controls.Add(Me.tbPIY)
        Me.Controls.Add(Me.tbPIX)
        Me.Controls.Add(Me.tbPICadeSecun)
        Me.Controls.Add(Me.tbPICadePrin)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.tbGrado)
        Me.Controls.Add(Me.tbRadio)
        Me.Controls.Add(Me.tbSS)
        Me.Controls.Add(Me.tbMS)
        Me.Controls.Add(Me.tbGS)
        Me.Controls.Add(Me.tbDelta)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.lbEstatus)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lbUniRadio)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form1"
        Me.Text = "Calculadora Curvas Horiz, 1.1 SelmeNex"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents lbUniRadio As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents lbEstatus As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents tbDelta As TextBox
    Friend WithEvents tbGS As TextBox
    Friend WithEvents tbMS As TextBox
    Friend WithEvents tbSS As TextBox
    Friend WithEvents tbRadio As TextBox
    Friend WithEvents tbGrado As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents tbPICadePrin As TextBox
    Friend WithEvents tbPICadeSecun As TextBox
    Friend WithEvents tbPIX As TextBox
    Friend WithEvents tbPIY As TextBox
    Friend WithEvents tbPSTX As TextBox
    Friend WithEvents tbPSTY As TextBox
    Friend WithEvents tbValor As TextBox
    Friend WithEvents tbDirTra As TextBox
    Friend WithEvents buActualiza As Button
    Friend WithEvents buCSV As Button
    Friend WithEvents buDXF As Button
    Friend WithEvents buSalir As Button
    Friend WithEvents tbPCCade As TextBox
    Friend WithEvents tbPTCade As TextBox
    Friend WithEvents tbLonCurva As TextBox
    Friend WithEvents tbSubTan As TextBox
    Friend WithEvents tbExter As TextBox
    Friend WithEvents tbOrde As TextBox
    Friend WithEvents tbCuerLarga As TextBox
    Friend WithEvents coDerIzq As ComboBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rbSexa As RadioButton
    Friend WithEvents rbDeci As RadioButton
    Friend WithEvents Label30 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents rbGrado As RadioButton
    Friend WithEvents rbRadio As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents rbUniPies As RadioButton
    Friend WithEvents rbUniMetros As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents rbGradoCuerda As RadioButton
    Friend WithEvents rbGradoArco As RadioButton
    Friend WithEvents chUsar As CheckBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents rbCadeCuerdas As RadioButton
    Friend WithEvents rbCadeArco As RadioButton
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents rbIncreValor As RadioButton
    Friend WithEvents rbIncreReco As RadioButton
    Friend WithEvents rbIncreCade As RadioButton
    Friend WithEvents Label17 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label31 As Label
End Class
