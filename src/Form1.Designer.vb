<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtRetranqueo = New System.Windows.Forms.TextBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.txtRenh = New System.Windows.Forms.TextBox
        Me.txtPilares = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtMultiplicador = New System.Windows.Forms.TextBox
        Me.ssMensajes = New System.Windows.Forms.StatusStrip
        Me.tssLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tssclima = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsstipo = New System.Windows.Forms.ToolStripStatusLabel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rdMatDB = New System.Windows.Forms.RadioButton
        Me.rdMatEst = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.grpIluminacion = New System.Windows.Forms.GroupBox
        Me.txtVEEIref = New System.Windows.Forms.TextBox
        Me.txtVEEIobj = New System.Windows.Forms.TextBox
        Me.txtPotIlum = New System.Windows.Forms.TextBox
        Me.lblVEEIobj = New System.Windows.Forms.Label
        Me.lblVEEIlim = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblPotencia = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdHigro5 = New System.Windows.Forms.RadioButton
        Me.rdHigro4 = New System.Windows.Forms.RadioButton
        Me.rdHigro3 = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.lstzonas = New System.Windows.Forms.ListBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.lstoperacional = New System.Windows.Forms.ListBox
        Me.btnSalir = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.chkNombres = New System.Windows.Forms.CheckBox
        Me.ssMensajes.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grpIluminacion.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(246, 77)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(118, 31)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Calculos"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(18, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Retranqueo [m]"
        '
        'txtRetranqueo
        '
        Me.txtRetranqueo.Location = New System.Drawing.Point(104, 43)
        Me.txtRetranqueo.Name = "txtRetranqueo"
        Me.txtRetranqueo.Size = New System.Drawing.Size(27, 20)
        Me.txtRetranqueo.TabIndex = 0
        '
        'CheckBox1
        '
        Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.ForeColor = System.Drawing.Color.Navy
        Me.CheckBox1.Location = New System.Drawing.Point(383, 406)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(107, 17)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "Crear ventanas"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.AutoSize = True
        Me.Button2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(559, 324)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(70, 70)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Crear"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txtRenh
        '
        Me.txtRenh.Location = New System.Drawing.Point(104, 69)
        Me.txtRenh.Name = "txtRenh"
        Me.txtRenh.Size = New System.Drawing.Size(27, 20)
        Me.txtRenh.TabIndex = 1
        '
        'txtPilares
        '
        Me.txtPilares.Location = New System.Drawing.Point(104, 94)
        Me.txtPilares.Name = "txtPilares"
        Me.txtPilares.Size = New System.Drawing.Size(27, 20)
        Me.txtPilares.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(18, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Renh [ud.]"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(17, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "# pilares [ud.]"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(18, 102)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Multiplicador"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtMultiplicador
        '
        Me.txtMultiplicador.Location = New System.Drawing.Point(104, 99)
        Me.txtMultiplicador.Name = "txtMultiplicador"
        Me.txtMultiplicador.Size = New System.Drawing.Size(27, 20)
        Me.txtMultiplicador.TabIndex = 3
        '
        'ssMensajes
        '
        Me.ssMensajes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssLabel1, Me.tssclima, Me.ToolStripStatusLabel1, Me.tsstipo})
        Me.ssMensajes.Location = New System.Drawing.Point(0, 540)
        Me.ssMensajes.Name = "ssMensajes"
        Me.ssMensajes.Size = New System.Drawing.Size(736, 22)
        Me.ssMensajes.TabIndex = 19
        Me.ssMensajes.Text = "StatusStrip1"
        '
        'tssLabel1
        '
        Me.tssLabel1.Name = "tssLabel1"
        Me.tssLabel1.Size = New System.Drawing.Size(88, 17)
        Me.tssLabel1.Text = "Selecciona zona"
        '
        'tssclima
        '
        Me.tssclima.Name = "tssclima"
        Me.tssclima.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(92, 17)
        Me.ToolStripStatusLabel1.Text = "Tipo de edificio:"
        '
        'tsstipo
        '
        Me.tsstipo.Name = "tsstipo"
        Me.tsstipo.Size = New System.Drawing.Size(0, 17)
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.rdMatDB)
        Me.GroupBox2.Controls.Add(Me.rdMatEst)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(372, 307)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(156, 87)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Material"
        '
        'rdMatDB
        '
        Me.rdMatDB.AutoSize = True
        Me.rdMatDB.Checked = True
        Me.rdMatDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdMatDB.Location = New System.Drawing.Point(17, 50)
        Me.rdMatDB.Name = "rdMatDB"
        Me.rdMatDB.Size = New System.Drawing.Size(91, 17)
        Me.rdMatDB.TabIndex = 1
        Me.rdMatDB.TabStop = True
        Me.rdMatDB.Text = "Base de datos"
        Me.rdMatDB.UseVisualStyleBackColor = True
        '
        'rdMatEst
        '
        Me.rdMatEst.AutoSize = True
        Me.rdMatEst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdMatEst.Location = New System.Drawing.Point(17, 27)
        Me.rdMatEst.Name = "rdMatEst"
        Me.rdMatEst.Size = New System.Drawing.Size(117, 17)
        Me.rdMatEst.TabIndex = 0
        Me.rdMatEst.Text = "Elección estándar"
        Me.rdMatEst.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.grpIluminacion)
        Me.GroupBox3.Controls.Add(Me.GroupBox1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.txtRetranqueo)
        Me.GroupBox3.Controls.Add(Me.txtMultiplicador)
        Me.GroupBox3.Controls.Add(Me.txtRenh)
        Me.GroupBox3.Controls.Add(Me.txtPilares)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.ForeColor = System.Drawing.Color.Green
        Me.GroupBox3.Location = New System.Drawing.Point(372, 15)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(350, 277)
        Me.GroupBox3.TabIndex = 20
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Propiedades globales"
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Location = New System.Drawing.Point(323, 9)
        Me.Button5.Margin = New System.Windows.Forms.Padding(0)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(27, 27)
        Me.Button5.TabIndex = 27
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(296, 9)
        Me.Button4.Margin = New System.Windows.Forms.Padding(0)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(27, 27)
        Me.Button4.TabIndex = 26
        Me.Button4.UseVisualStyleBackColor = True
        '
        'grpIluminacion
        '
        Me.grpIluminacion.Controls.Add(Me.txtVEEIref)
        Me.grpIluminacion.Controls.Add(Me.txtVEEIobj)
        Me.grpIluminacion.Controls.Add(Me.txtPotIlum)
        Me.grpIluminacion.Controls.Add(Me.lblVEEIobj)
        Me.grpIluminacion.Controls.Add(Me.lblVEEIlim)
        Me.grpIluminacion.Controls.Add(Me.Label7)
        Me.grpIluminacion.Controls.Add(Me.Label6)
        Me.grpIluminacion.Controls.Add(Me.Label5)
        Me.grpIluminacion.Controls.Add(Me.lblPotencia)
        Me.grpIluminacion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpIluminacion.Location = New System.Drawing.Point(11, 139)
        Me.grpIluminacion.Name = "grpIluminacion"
        Me.grpIluminacion.Size = New System.Drawing.Size(325, 127)
        Me.grpIluminacion.TabIndex = 15
        Me.grpIluminacion.TabStop = False
        Me.grpIluminacion.Text = "Propiedades de iluminación"
        '
        'txtVEEIref
        '
        Me.txtVEEIref.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtVEEIref.Location = New System.Drawing.Point(193, 96)
        Me.txtVEEIref.Name = "txtVEEIref"
        Me.txtVEEIref.Size = New System.Drawing.Size(40, 20)
        Me.txtVEEIref.TabIndex = 2
        '
        'txtVEEIobj
        '
        Me.txtVEEIobj.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtVEEIobj.Location = New System.Drawing.Point(193, 62)
        Me.txtVEEIobj.Name = "txtVEEIobj"
        Me.txtVEEIobj.Size = New System.Drawing.Size(40, 20)
        Me.txtVEEIobj.TabIndex = 1
        '
        'txtPotIlum
        '
        Me.txtPotIlum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtPotIlum.Location = New System.Drawing.Point(193, 28)
        Me.txtPotIlum.Name = "txtPotIlum"
        Me.txtPotIlum.Size = New System.Drawing.Size(40, 20)
        Me.txtPotIlum.TabIndex = 0
        '
        'lblVEEIobj
        '
        Me.lblVEEIobj.AutoSize = True
        Me.lblVEEIobj.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVEEIobj.Location = New System.Drawing.Point(10, 57)
        Me.lblVEEIobj.Name = "lblVEEIobj"
        Me.lblVEEIobj.Size = New System.Drawing.Size(175, 26)
        Me.lblVEEIobj.TabIndex = 0
        Me.lblVEEIobj.Text = "Valor de eficiencia energética" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "de la instalación (VEEI obj)"
        '
        'lblVEEIlim
        '
        Me.lblVEEIlim.AutoSize = True
        Me.lblVEEIlim.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVEEIlim.Location = New System.Drawing.Point(10, 99)
        Me.lblVEEIlim.Name = "lblVEEIlim"
        Me.lblVEEIlim.Size = New System.Drawing.Size(145, 13)
        Me.lblVEEIlim.TabIndex = 0
        Me.lblVEEIlim.Text = "Valor límite superior (VEEI ref)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(238, 99)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "(VEEIm2/100)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(238, 65)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "(VEEIm2/100)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(238, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "[kWm2]"
        '
        'lblPotencia
        '
        Me.lblPotencia.AutoSize = True
        Me.lblPotencia.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPotencia.Location = New System.Drawing.Point(10, 31)
        Me.lblPotencia.Name = "lblPotencia"
        Me.lblPotencia.Size = New System.Drawing.Size(164, 13)
        Me.lblPotencia.TabIndex = 0
        Me.lblPotencia.Text = "Potencia instalada (w obj) [kW/m²]"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdHigro5)
        Me.GroupBox1.Controls.Add(Me.rdHigro4)
        Me.GroupBox1.Controls.Add(Me.rdHigro3)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(150, 23)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(134, 96)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Higrometría"
        '
        'rdHigro5
        '
        Me.rdHigro5.AutoSize = True
        Me.rdHigro5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdHigro5.Location = New System.Drawing.Point(14, 70)
        Me.rdHigro5.Name = "rdHigro5"
        Me.rdHigro5.Size = New System.Drawing.Size(60, 17)
        Me.rdHigro5.TabIndex = 2
        Me.rdHigro5.TabStop = True
        Me.rdHigro5.Text = "Higro 5"
        Me.rdHigro5.UseVisualStyleBackColor = True
        '
        'rdHigro4
        '
        Me.rdHigro4.AutoSize = True
        Me.rdHigro4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdHigro4.Location = New System.Drawing.Point(14, 47)
        Me.rdHigro4.Name = "rdHigro4"
        Me.rdHigro4.Size = New System.Drawing.Size(60, 17)
        Me.rdHigro4.TabIndex = 1
        Me.rdHigro4.TabStop = True
        Me.rdHigro4.Text = "Higro 4"
        Me.rdHigro4.UseVisualStyleBackColor = True
        '
        'rdHigro3
        '
        Me.rdHigro3.AutoSize = True
        Me.rdHigro3.Checked = True
        Me.rdHigro3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdHigro3.Location = New System.Drawing.Point(14, 24)
        Me.rdHigro3.Name = "rdHigro3"
        Me.rdHigro3.Size = New System.Drawing.Size(60, 17)
        Me.rdHigro3.TabIndex = 0
        Me.rdHigro3.TabStop = True
        Me.rdHigro3.Text = "Higro 3"
        Me.rdHigro3.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.lstzonas)
        Me.GroupBox4.Location = New System.Drawing.Point(11, 15)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(166, 511)
        Me.GroupBox4.TabIndex = 21
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Lista de zonas"
        '
        'lstzonas
        '
        Me.lstzonas.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstzonas.FormattingEnabled = True
        Me.lstzonas.HorizontalScrollbar = True
        Me.lstzonas.Location = New System.Drawing.Point(6, 24)
        Me.lstzonas.Name = "lstzonas"
        Me.lstzonas.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstzonas.Size = New System.Drawing.Size(153, 472)
        Me.lstzonas.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.lstoperacional)
        Me.GroupBox5.Location = New System.Drawing.Point(183, 15)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(171, 511)
        Me.GroupBox5.TabIndex = 22
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Caracterización"
        '
        'lstoperacional
        '
        Me.lstoperacional.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstoperacional.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstoperacional.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstoperacional.FormattingEnabled = True
        Me.lstoperacional.Items.AddRange(New Object() {"Residencial", "Residencial colectivo", "Administrativo", "Sanitario", "Docente", "Comercial", "Espect. culturales", "Auditorios y otras estructuras", "Centros de Ocio", "Hosteleria y restauración", "Religioso", "Aparcamientos y garajes", "Industria", "Deportivo exterior", "1-ES1-a", "1-ES1-b", "1-ES2-a", "1-ES2-b", "1-ES3-a", "1-ES3-b", "1-ES4_a", "1-ES4_b", "1-ES4_c", "2-EX1-a", "2-EX1-b", "2-EX1-c", "2-EX1-d", "3-EX2-a", "3-EX2-b", "3-EX2-c", "3-EX3-a", "3-EX3-b", "3-EX3-c", "4-EX4-a"})
        Me.lstoperacional.Location = New System.Drawing.Point(6, 24)
        Me.lstoperacional.Name = "lstoperacional"
        Me.lstoperacional.Size = New System.Drawing.Size(158, 472)
        Me.lstoperacional.TabIndex = 0
        '
        'btnSalir
        '
        Me.btnSalir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSalir.AutoSize = True
        Me.btnSalir.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSalir.FlatAppearance.BorderSize = 0
        Me.btnSalir.Image = CType(resources.GetObject("btnSalir.Image"), System.Drawing.Image)
        Me.btnSalir.Location = New System.Drawing.Point(654, 366)
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(54, 54)
        Me.btnSalir.TabIndex = 3
        Me.btnSalir.Text = "Salir"
        Me.btnSalir.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.AutoSize = True
        Me.Button3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(654, 306)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(54, 54)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Manual"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(372, 474)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.TabIndex = 23
        Me.PictureBox1.TabStop = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Green
        Me.LinkLabel1.Location = New System.Drawing.Point(426, 481)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(46, 13)
        Me.LinkLabel1.TabIndex = 25
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "texto hip"
        '
        'chkNombres
        '
        Me.chkNombres.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkNombres.AutoSize = True
        Me.chkNombres.ForeColor = System.Drawing.Color.Navy
        Me.chkNombres.Location = New System.Drawing.Point(383, 437)
        Me.chkNombres.Name = "chkNombres"
        Me.chkNombres.Size = New System.Drawing.Size(284, 17)
        Me.chkNombres.TabIndex = 27
        Me.chkNombres.Text = "Mantener los nombres originales de cerramientos"
        Me.chkNombres.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(736, 562)
        Me.Controls.Add(Me.chkNombres)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ssMensajes)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.btnSalir)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(752, 598)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DBaLIDER"
        Me.ssMensajes.ResumeLayout(False)
        Me.ssMensajes.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.grpIluminacion.ResumeLayout(False)
        Me.grpIluminacion.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRetranqueo As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents txtRenh As System.Windows.Forms.TextBox
    Friend WithEvents txtPilares As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtMultiplicador As System.Windows.Forms.TextBox
    Friend WithEvents ssMensajes As System.Windows.Forms.StatusStrip
    Friend WithEvents tssLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssclima As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsstipo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdMatDB As System.Windows.Forms.RadioButton
    Friend WithEvents rdMatEst As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdHigro5 As System.Windows.Forms.RadioButton
    Friend WithEvents rdHigro4 As System.Windows.Forms.RadioButton
    Friend WithEvents rdHigro3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lstzonas As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents lstoperacional As System.Windows.Forms.ListBox
    Friend WithEvents grpIluminacion As System.Windows.Forms.GroupBox
    Friend WithEvents lblVEEIobj As System.Windows.Forms.Label
    Friend WithEvents lblVEEIlim As System.Windows.Forms.Label
    Friend WithEvents lblPotencia As System.Windows.Forms.Label
    Friend WithEvents txtVEEIref As System.Windows.Forms.TextBox
    Friend WithEvents txtVEEIobj As System.Windows.Forms.TextBox
    Friend WithEvents txtPotIlum As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnSalir As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents chkNombres As System.Windows.Forms.CheckBox

End Class
