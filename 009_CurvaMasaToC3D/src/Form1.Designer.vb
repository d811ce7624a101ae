<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtProyecto = New System.Windows.Forms.TextBox()
        Me.btnTrans = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog3 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog4 = New System.Windows.Forms.OpenFileDialog()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.txtTramo = New System.Windows.Forms.TextBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.VF_BIN = New System.Windows.Forms.TabPage()
        Me.DataGridView10 = New System.Windows.Forms.DataGridView()
        Me.ProgressBar3 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.VF_TXT = New System.Windows.Forms.TabPage()
        Me.DataGridView3 = New System.Windows.Forms.DataGridView()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtTramo2 = New System.Windows.Forms.TextBox()
        Me.txtProyecto2 = New System.Windows.Forms.TextBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.C3D_TXT = New System.Windows.Forms.TabPage()
        Me.DataGridView4 = New System.Windows.Forms.DataGridView()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.OpenFileDialog5 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog2 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog6 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog3 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TabControl1.SuspendLayout()
        Me.VF_BIN.SuspendLayout()
        CType(Me.DataGridView10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VF_TXT.SuspendLayout()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C3D_TXT.SuspendLayout()
        CType(Me.DataGridView4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtProyecto
        '
        Me.txtProyecto.Location = New System.Drawing.Point(24, 221)
        Me.txtProyecto.Name = "txtProyecto"
        Me.txtProyecto.Size = New System.Drawing.Size(85, 20)
        Me.txtProyecto.TabIndex = 0
        '
        'btnTrans
        '
        Me.btnTrans.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTrans.Location = New System.Drawing.Point(519, 263)
        Me.btnTrans.Name = "btnTrans"
        Me.btnTrans.Size = New System.Drawing.Size(109, 46)
        Me.btnTrans.TabIndex = 1
        Me.btnTrans.Text = "Transferencia VFs"
        Me.btnTrans.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(25, 202)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(154, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Carretera         Tramo"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 247)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Contenido:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(27, 25)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "VF1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(27, 54)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "VF2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(27, 83)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "PU1"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(108, 25)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(406, 20)
        Me.TextBox1.TabIndex = 9
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(108, 54)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(406, 20)
        Me.TextBox2.TabIndex = 10
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(108, 83)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(406, 20)
        Me.TextBox3.TabIndex = 11
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Filter = "vf1 files (*.vf1)|*.vf1|All files (*.*)|*.*"
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = "OpenFileDialog2"
        Me.OpenFileDialog2.Filter = "vf1 files (*.vf2)|*.vf2|All files (*.*)|*.*"
        '
        'OpenFileDialog3
        '
        Me.OpenFileDialog3.FileName = "OpenFileDialog3"
        Me.OpenFileDialog3.Filter = "vf1 files (*.pu1)|*.pu1|All files (*.*)|*.*"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(27, 161)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(105, 23)
        Me.Button5.TabIndex = 12
        Me.Button5.Text = "Directorio C3D"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(138, 164)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(376, 20)
        Me.TextBox5.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(547, 546)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 16)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "© Ejemplo 2019"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(33, 549)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Versión ß 3.3"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(28, 122)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 16
        Me.Button4.Text = "VE1"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(109, 122)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(405, 20)
        Me.TextBox4.TabIndex = 17
        '
        'OpenFileDialog4
        '
        Me.OpenFileDialog4.FileName = "OpenFileDialog4"
        Me.OpenFileDialog4.Filter = "vf1 files (*.ve1)|*.ve1|All files (*.*)|*.*"
        '
        'Button6
        '
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.Location = New System.Drawing.Point(519, 405)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(109, 47)
        Me.Button6.TabIndex = 18
        Me.Button6.Text = "Transferencia VE1"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 389)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Contenido:"
        '
        'ListView2
        '
        Me.ListView2.Location = New System.Drawing.Point(27, 405)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(486, 97)
        Me.ListView2.TabIndex = 21
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'txtTramo
        '
        Me.txtTramo.Location = New System.Drawing.Point(124, 221)
        Me.txtTramo.Name = "txtTramo"
        Me.txtTramo.Size = New System.Drawing.Size(73, 20)
        Me.txtTramo.TabIndex = 22
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(520, 25)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(109, 46)
        Me.Button7.TabIndex = 23
        Me.Button7.Text = "Reset"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.VF_BIN)
        Me.TabControl1.Controls.Add(Me.VF_TXT)
        Me.TabControl1.Controls.Add(Me.C3D_TXT)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(650, 543)
        Me.TabControl1.TabIndex = 24
        '
        'VF_BIN
        '
        Me.VF_BIN.Controls.Add(Me.DataGridView10)
        Me.VF_BIN.Controls.Add(Me.ProgressBar3)
        Me.VF_BIN.Controls.Add(Me.ProgressBar2)
        Me.VF_BIN.Controls.Add(Me.TextBox1)
        Me.VF_BIN.Controls.Add(Me.txtTramo)
        Me.VF_BIN.Controls.Add(Me.ListView2)
        Me.VF_BIN.Controls.Add(Me.Button7)
        Me.VF_BIN.Controls.Add(Me.Label5)
        Me.VF_BIN.Controls.Add(Me.Label1)
        Me.VF_BIN.Controls.Add(Me.Button6)
        Me.VF_BIN.Controls.Add(Me.Button1)
        Me.VF_BIN.Controls.Add(Me.Button2)
        Me.VF_BIN.Controls.Add(Me.Button3)
        Me.VF_BIN.Controls.Add(Me.Label2)
        Me.VF_BIN.Controls.Add(Me.TextBox2)
        Me.VF_BIN.Controls.Add(Me.TextBox4)
        Me.VF_BIN.Controls.Add(Me.btnTrans)
        Me.VF_BIN.Controls.Add(Me.TextBox3)
        Me.VF_BIN.Controls.Add(Me.txtProyecto)
        Me.VF_BIN.Controls.Add(Me.Button4)
        Me.VF_BIN.Controls.Add(Me.Button5)
        Me.VF_BIN.Controls.Add(Me.TextBox5)
        Me.VF_BIN.Location = New System.Drawing.Point(4, 22)
        Me.VF_BIN.Name = "VF_BIN"
        Me.VF_BIN.Padding = New System.Windows.Forms.Padding(3)
        Me.VF_BIN.Size = New System.Drawing.Size(642, 517)
        Me.VF_BIN.TabIndex = 0
        Me.VF_BIN.Text = "VF_BIN -> C3D"
        Me.VF_BIN.UseVisualStyleBackColor = True
        '
        'DataGridView10
        '
        Me.DataGridView10.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView10.Location = New System.Drawing.Point(24, 263)
        Me.DataGridView10.Name = "DataGridView10"
        Me.DataGridView10.Size = New System.Drawing.Size(489, 95)
        Me.DataGridView10.TabIndex = 26
        '
        'ProgressBar3
        '
        Me.ProgressBar3.Location = New System.Drawing.Point(226, 376)
        Me.ProgressBar3.Name = "ProgressBar3"
        Me.ProgressBar3.Size = New System.Drawing.Size(287, 23)
        Me.ProgressBar3.TabIndex = 25
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(226, 218)
        Me.ProgressBar2.MarqueeAnimationSpeed = 1000
        Me.ProgressBar2.Maximum = 1000
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(287, 23)
        Me.ProgressBar2.Step = 1
        Me.ProgressBar2.TabIndex = 24
        '
        'VF_TXT
        '
        Me.VF_TXT.Controls.Add(Me.DataGridView3)
        Me.VF_TXT.Controls.Add(Me.ProgressBar1)
        Me.VF_TXT.Controls.Add(Me.Label7)
        Me.VF_TXT.Controls.Add(Me.txtTramo2)
        Me.VF_TXT.Controls.Add(Me.txtProyecto2)
        Me.VF_TXT.Controls.Add(Me.TextBox7)
        Me.VF_TXT.Controls.Add(Me.Button11)
        Me.VF_TXT.Controls.Add(Me.Button10)
        Me.VF_TXT.Controls.Add(Me.TextBox6)
        Me.VF_TXT.Controls.Add(Me.Button9)
        Me.VF_TXT.Controls.Add(Me.Label6)
        Me.VF_TXT.Controls.Add(Me.Button8)
        Me.VF_TXT.Location = New System.Drawing.Point(4, 22)
        Me.VF_TXT.Name = "VF_TXT"
        Me.VF_TXT.Padding = New System.Windows.Forms.Padding(3)
        Me.VF_TXT.Size = New System.Drawing.Size(642, 517)
        Me.VF_TXT.TabIndex = 1
        Me.VF_TXT.Text = "VF_TXT -> C3D"
        Me.VF_TXT.UseVisualStyleBackColor = True
        '
        'DataGridView3
        '
        Me.DataGridView3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView3.Location = New System.Drawing.Point(28, 191)
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.Size = New System.Drawing.Size(463, 306)
        Me.DataGridView3.TabIndex = 15
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(263, 131)
        Me.ProgressBar1.MarqueeAnimationSpeed = 1000
        Me.ProgressBar1.Maximum = 1000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(228, 23)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(25, 106)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(158, 16)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Carretera          Tramo"
        '
        'txtTramo2
        '
        Me.txtTramo2.Location = New System.Drawing.Point(135, 131)
        Me.txtTramo2.Name = "txtTramo2"
        Me.txtTramo2.Size = New System.Drawing.Size(100, 20)
        Me.txtTramo2.TabIndex = 12
        '
        'txtProyecto2
        '
        Me.txtProyecto2.Location = New System.Drawing.Point(28, 131)
        Me.txtProyecto2.Name = "txtProyecto2"
        Me.txtProyecto2.Size = New System.Drawing.Size(82, 20)
        Me.txtProyecto2.TabIndex = 11
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(135, 67)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(356, 20)
        Me.TextBox7.TabIndex = 10
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(25, 67)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(85, 23)
        Me.Button11.TabIndex = 9
        Me.Button11.Text = "Directorio C3D"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button10.Location = New System.Drawing.Point(523, 29)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(90, 41)
        Me.Button10.TabIndex = 8
        Me.Button10.Text = "Reset"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(116, 32)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(375, 20)
        Me.TextBox6.TabIndex = 7
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(25, 29)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(75, 23)
        Me.Button9.TabIndex = 6
        Me.Button9.Text = "VF"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(25, 165)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Contenido: "
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.Location = New System.Drawing.Point(523, 191)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(100, 60)
        Me.Button8.TabIndex = 3
        Me.Button8.Text = "Transferir VF"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'C3D_TXT
        '
        Me.C3D_TXT.Controls.Add(Me.DataGridView4)
        Me.C3D_TXT.Controls.Add(Me.DataGridView2)
        Me.C3D_TXT.Controls.Add(Me.DataGridView1)
        Me.C3D_TXT.Controls.Add(Me.Label10)
        Me.C3D_TXT.Controls.Add(Me.Label9)
        Me.C3D_TXT.Controls.Add(Me.TextBox11)
        Me.C3D_TXT.Controls.Add(Me.TextBox10)
        Me.C3D_TXT.Controls.Add(Me.TextBox9)
        Me.C3D_TXT.Controls.Add(Me.TextBox8)
        Me.C3D_TXT.Controls.Add(Me.Button15)
        Me.C3D_TXT.Controls.Add(Me.Button14)
        Me.C3D_TXT.Controls.Add(Me.Button13)
        Me.C3D_TXT.Controls.Add(Me.Button12)
        Me.C3D_TXT.Location = New System.Drawing.Point(4, 22)
        Me.C3D_TXT.Name = "C3D_TXT"
        Me.C3D_TXT.Padding = New System.Windows.Forms.Padding(3)
        Me.C3D_TXT.Size = New System.Drawing.Size(642, 517)
        Me.C3D_TXT.TabIndex = 2
        Me.C3D_TXT.Text = "C3D -> VF_TXT"
        Me.C3D_TXT.UseVisualStyleBackColor = True
        '
        'DataGridView4
        '
        Me.DataGridView4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView4.Location = New System.Drawing.Point(203, 324)
        Me.DataGridView4.Name = "DataGridView4"
        Me.DataGridView4.Size = New System.Drawing.Size(240, 150)
        Me.DataGridView4.TabIndex = 12
        '
        'DataGridView2
        '
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Location = New System.Drawing.Point(25, 278)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.Size = New System.Drawing.Size(598, 233)
        Me.DataGridView2.TabIndex = 11
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(25, 154)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(468, 118)
        Me.DataGridView1.TabIndex = 10
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(23, 138)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(110, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Contenido Replanteo:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(23, 86)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(154, 16)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Carretera         Tramo"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(127, 105)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(100, 20)
        Me.TextBox11.TabIndex = 7
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(26, 105)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(75, 20)
        Me.TextBox10.TabIndex = 6
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(157, 54)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(336, 20)
        Me.TextBox9.TabIndex = 5
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(142, 19)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(351, 20)
        Me.TextBox8.TabIndex = 4
        '
        'Button15
        '
        Me.Button15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button15.Location = New System.Drawing.Point(525, 154)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(98, 52)
        Me.Button15.TabIndex = 3
        Me.Button15.Text = "Transferencia C3D"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button14
        '
        Me.Button14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button14.Location = New System.Drawing.Point(525, 19)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(98, 41)
        Me.Button14.TabIndex = 2
        Me.Button14.Text = "Reset"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(26, 51)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(107, 23)
        Me.Button13.TabIndex = 1
        Me.Button13.Text = "Directorio C3D"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(26, 16)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(91, 23)
        Me.Button12.TabIndex = 0
        Me.Button12.Text = "Reporte C3D"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'OpenFileDialog5
        '
        Me.OpenFileDialog5.FileName = "OpenFileDialog5"
        Me.OpenFileDialog5.Filter = "vf files (*.vf)|*.vf|All files (*.*)|*.*"
        '
        'OpenFileDialog6
        '
        Me.OpenFileDialog6.FileName = "OpenFileDialog6"
        Me.OpenFileDialog6.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(649, 571)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Name = "Form1"
        Me.Text = "CM to Civil 3D"
        Me.TabControl1.ResumeLayout(False)
        Me.VF_BIN.ResumeLayout(False)
        Me.VF_BIN.PerformLayout()
        CType(Me.DataGridView10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VF_TXT.ResumeLayout(False)
        Me.VF_TXT.PerformLayout()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C3D_TXT.ResumeLayout(False)
        Me.C3D_TXT.PerformLayout()
        CType(Me.DataGridView4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtProyecto As System.Windows.Forms.TextBox
    Friend WithEvents btnTrans As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileDialog3 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog4 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents txtTramo As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents VF_BIN As System.Windows.Forms.TabPage
    Friend WithEvents VF_TXT As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog5 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog2 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtTramo2 As System.Windows.Forms.TextBox
    Friend WithEvents txtProyecto2 As System.Windows.Forms.TextBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar3 As System.Windows.Forms.ProgressBar
    Friend WithEvents C3D_TXT As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog6 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog3 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView10 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView

End Class
