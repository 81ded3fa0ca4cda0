Partial Class analyzer
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.img_fortschritt = New System.Windows.Forms.Timer(Me.components)
        Me.port_control = New System.Windows.Forms.Timer(Me.components)
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.VScrollBar2 = New System.Windows.Forms.VScrollBar()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PictureBox13 = New System.Windows.Forms.PictureBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.PictureBox14 = New System.Windows.Forms.PictureBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.PictureBox15 = New System.Windows.Forms.PictureBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.TextBox16 = New System.Windows.Forms.TextBox()
        Me.TextBox17 = New System.Windows.Forms.TextBox()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.TextBox19 = New System.Windows.Forms.TextBox()
        Me.TextBox20 = New System.Windows.Forms.TextBox()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.TextBox23 = New System.Windows.Forms.TextBox()
        Me.TextBox24 = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TextBox25 = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.TextBox26 = New System.Windows.Forms.TextBox()
        Me.TextBox27 = New System.Windows.Forms.TextBox()
        Me.TextBox29 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.TextBox31 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox32 = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Drivetrennung = New System.Windows.Forms.Timer(Me.components)
        Me.Button5 = New System.Windows.Forms.Button()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.TextBox33 = New System.Windows.Forms.TextBox()
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StressTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.ImageViewerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.UnlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 512)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(484, 20)
        Me.ProgressBar1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(680, 36)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(180, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Label1"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(680, 156)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(160, 160)
        Me.ListBox1.TabIndex = 3
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(118, 156)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(100, 20)
        Me.TextBox7.TabIndex = 4
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 252)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 20)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Label10"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Label2"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 204)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 20)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Label8"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 180)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 20)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Label7"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(118, 84)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(100, 20)
        Me.TextBox3.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 228)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 20)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Label9"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(232, 36)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(100, 20)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "Label16"
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(232, 324)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(100, 20)
        Me.Label28.TabIndex = 12
        Me.Label28.Text = "Label28"
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(232, 348)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(100, 20)
        Me.Label29.TabIndex = 13
        Me.Label29.Text = "Label29"
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(152, 400)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox3.TabIndex = 14
        Me.PictureBox3.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(222, 400)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox4.TabIndex = 15
        Me.PictureBox4.TabStop = False
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(12, 372)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 20)
        Me.Label15.TabIndex = 16
        Me.Label15.Text = "Label15"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(232, 132)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(100, 20)
        Me.Label20.TabIndex = 17
        Me.Label20.Text = "Label20"
        '
        'PictureBox6
        '
        Me.PictureBox6.Location = New System.Drawing.Point(292, 400)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox6.TabIndex = 18
        Me.PictureBox6.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Location = New System.Drawing.Point(362, 400)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox7.TabIndex = 19
        Me.PictureBox7.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Location = New System.Drawing.Point(432, 400)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox8.TabIndex = 20
        Me.PictureBox8.TabStop = False
        '
        'PictureBox9
        '
        Me.PictureBox9.Location = New System.Drawing.Point(12, 454)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox9.TabIndex = 21
        Me.PictureBox9.TabStop = False
        '
        'VScrollBar2
        '
        Me.VScrollBar2.Location = New System.Drawing.Point(843, 156)
        Me.VScrollBar2.Name = "VScrollBar2"
        Me.VScrollBar2.Size = New System.Drawing.Size(17, 160)
        Me.VScrollBar2.TabIndex = 22
        '
        'PictureBox10
        '
        Me.PictureBox10.Location = New System.Drawing.Point(82, 454)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox10.TabIndex = 23
        Me.PictureBox10.TabStop = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 20)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Label6"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.ExtrasToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(872, 24)
        Me.MenuStrip1.TabIndex = 25
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'PictureBox11
        '
        Me.PictureBox11.Location = New System.Drawing.Point(152, 454)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox11.TabIndex = 26
        Me.PictureBox11.TabStop = False
        '
        'PictureBox12
        '
        Me.PictureBox12.Location = New System.Drawing.Point(222, 454)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox12.TabIndex = 27
        Me.PictureBox12.TabStop = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 132)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 20)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Label5"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(12, 276)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 20)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Label11"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(12, 300)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 20)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "Label12"
        '
        'PictureBox13
        '
        Me.PictureBox13.Location = New System.Drawing.Point(292, 454)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox13.TabIndex = 31
        Me.PictureBox13.TabStop = False
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(12, 324)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 20)
        Me.Label13.TabIndex = 32
        Me.Label13.Text = "Label13"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(12, 348)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 20)
        Me.Label14.TabIndex = 33
        Me.Label14.Text = "Label14"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(232, 60)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(100, 20)
        Me.Label17.TabIndex = 34
        Me.Label17.Text = "Label17"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(118, 60)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox2.TabIndex = 35
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(232, 84)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(100, 20)
        Me.Label18.TabIndex = 36
        Me.Label18.Text = "Label18"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(232, 156)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(100, 20)
        Me.Label21.TabIndex = 37
        Me.Label21.Text = "Label21"
        '
        'PictureBox14
        '
        Me.PictureBox14.Location = New System.Drawing.Point(362, 454)
        Me.PictureBox14.Name = "PictureBox14"
        Me.PictureBox14.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox14.TabIndex = 38
        Me.PictureBox14.TabStop = False
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(232, 108)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(100, 20)
        Me.Label19.TabIndex = 39
        Me.Label19.Text = "Label19"
        '
        'PictureBox15
        '
        Me.PictureBox15.Location = New System.Drawing.Point(432, 454)
        Me.PictureBox15.Name = "PictureBox15"
        Me.PictureBox15.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox15.TabIndex = 40
        Me.PictureBox15.TabStop = False
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(232, 372)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(100, 20)
        Me.Label30.TabIndex = 41
        Me.Label30.Text = "Label30"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(118, 180)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(100, 20)
        Me.TextBox8.TabIndex = 42
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(452, 36)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(100, 20)
        Me.Label31.TabIndex = 43
        Me.Label31.Text = "Label31"
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(452, 60)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(100, 20)
        Me.Label32.TabIndex = 44
        Me.Label32.Text = "Label32"
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(452, 84)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(100, 20)
        Me.Label33.TabIndex = 45
        Me.Label33.Text = "Label33"
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(452, 132)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(100, 20)
        Me.Label35.TabIndex = 46
        Me.Label35.Text = "Label35"
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(452, 156)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(100, 20)
        Me.Label36.TabIndex = 47
        Me.Label36.Text = "Label36"
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(452, 180)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(100, 20)
        Me.Label37.TabIndex = 48
        Me.Label37.Text = "Label37"
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(452, 204)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(100, 20)
        Me.Label38.TabIndex = 49
        Me.Label38.Text = "Label38"
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(452, 228)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(100, 20)
        Me.Label39.TabIndex = 50
        Me.Label39.Text = "Label39"
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(452, 252)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(100, 20)
        Me.Label40.TabIndex = 51
        Me.Label40.Text = "Label40"
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(452, 276)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(100, 20)
        Me.Label41.TabIndex = 52
        Me.Label41.Text = "Label41"
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(452, 300)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(100, 20)
        Me.Label42.TabIndex = 53
        Me.Label42.Text = "Label42"
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(452, 324)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(100, 20)
        Me.Label43.TabIndex = 54
        Me.Label43.Text = "Label43"
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(452, 348)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(100, 20)
        Me.Label44.TabIndex = 55
        Me.Label44.Text = "Label44"
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(452, 372)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(100, 20)
        Me.Label45.TabIndex = 56
        Me.Label45.Text = "Label45"
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(558, 36)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(100, 20)
        Me.Label46.TabIndex = 57
        Me.Label46.Text = "Label46"
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(558, 60)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(100, 20)
        Me.Label47.TabIndex = 58
        Me.Label47.Text = "Label47"
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(118, 204)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(100, 20)
        Me.TextBox9.TabIndex = 59
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(118, 228)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(100, 20)
        Me.TextBox10.TabIndex = 60
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(118, 252)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(100, 20)
        Me.TextBox11.TabIndex = 61
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(118, 300)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(100, 20)
        Me.TextBox13.TabIndex = 62
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(118, 324)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(100, 20)
        Me.TextBox14.TabIndex = 63
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(118, 348)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(100, 20)
        Me.TextBox15.TabIndex = 64
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(118, 372)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(100, 20)
        Me.TextBox16.TabIndex = 65
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(338, 36)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(100, 20)
        Me.TextBox17.TabIndex = 66
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(338, 60)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(100, 20)
        Me.TextBox18.TabIndex = 67
        '
        'TextBox19
        '
        Me.TextBox19.Location = New System.Drawing.Point(338, 84)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(100, 20)
        Me.TextBox19.TabIndex = 68
        '
        'TextBox20
        '
        Me.TextBox20.Location = New System.Drawing.Point(338, 108)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(100, 20)
        Me.TextBox20.TabIndex = 69
        '
        'TextBox21
        '
        Me.TextBox21.Location = New System.Drawing.Point(338, 132)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(100, 20)
        Me.TextBox21.TabIndex = 70
        '
        'TextBox22
        '
        Me.TextBox22.Location = New System.Drawing.Point(338, 156)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(100, 20)
        Me.TextBox22.TabIndex = 71
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(338, 180)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(100, 20)
        Me.TextBox23.TabIndex = 72
        '
        'TextBox24
        '
        Me.TextBox24.Location = New System.Drawing.Point(338, 204)
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(100, 20)
        Me.TextBox24.TabIndex = 73
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(558, 84)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(100, 20)
        Me.Label48.TabIndex = 74
        Me.Label48.Text = "Label48"
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(558, 108)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(100, 20)
        Me.Label49.TabIndex = 75
        Me.Label49.Text = "Label49"
        '
        'TextBox25
        '
        Me.TextBox25.Location = New System.Drawing.Point(338, 228)
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(100, 20)
        Me.TextBox25.TabIndex = 76
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(558, 180)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(100, 20)
        Me.Label52.TabIndex = 77
        Me.Label52.Text = "Label52"
        '
        'TextBox26
        '
        Me.TextBox26.Location = New System.Drawing.Point(338, 252)
        Me.TextBox26.Name = "TextBox26"
        Me.TextBox26.Size = New System.Drawing.Size(100, 20)
        Me.TextBox26.TabIndex = 78
        '
        'TextBox27
        '
        Me.TextBox27.Location = New System.Drawing.Point(338, 276)
        Me.TextBox27.Name = "TextBox27"
        Me.TextBox27.Size = New System.Drawing.Size(100, 20)
        Me.TextBox27.TabIndex = 79
        '
        'TextBox29
        '
        Me.TextBox29.Location = New System.Drawing.Point(338, 300)
        Me.TextBox29.Name = "TextBox29"
        Me.TextBox29.Size = New System.Drawing.Size(100, 20)
        Me.TextBox29.TabIndex = 80
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(452, 108)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(100, 20)
        Me.Label34.TabIndex = 81
        Me.Label34.Text = "Label34"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(118, 276)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(100, 20)
        Me.TextBox12.TabIndex = 82
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(558, 204)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(100, 20)
        Me.Label53.TabIndex = 83
        Me.Label53.Text = "Label53"
        '
        'TextBox31
        '
        Me.TextBox31.Location = New System.Drawing.Point(338, 324)
        Me.TextBox31.Name = "TextBox31"
        Me.TextBox31.Size = New System.Drawing.Size(100, 20)
        Me.TextBox31.TabIndex = 84
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 20)
        Me.Label3.TabIndex = 85
        Me.Label3.Text = "Label3"
        '
        'TextBox32
        '
        Me.TextBox32.Location = New System.Drawing.Point(338, 348)
        Me.TextBox32.Name = "TextBox32"
        Me.TextBox32.Size = New System.Drawing.Size(100, 20)
        Me.TextBox32.TabIndex = 86
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(558, 228)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(100, 20)
        Me.Label54.TabIndex = 87
        Me.Label54.Text = "Label54"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(680, 123)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(180, 23)
        Me.Button5.TabIndex = 88
        Me.Button5.Text = "Button5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(680, 326)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(180, 17)
        Me.CheckBox3.TabIndex = 89
        Me.CheckBox3.Text = "CheckBox3"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'TextBox33
        '
        Me.TextBox33.Location = New System.Drawing.Point(338, 372)
        Me.TextBox33.Name = "TextBox33"
        Me.TextBox33.Size = New System.Drawing.Size(100, 20)
        Me.TextBox33.TabIndex = 90
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StressTestToolStripMenuItem, Me.ImageViewerToolStripMenuItem, Me.UnlockToolStripMenuItem})
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.ExtrasToolStripMenuItem.Text = "Extras"
        '
        'StressTestToolStripMenuItem
        '
        Me.StressTestToolStripMenuItem.Name = "StressTestToolStripMenuItem"
        Me.StressTestToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.StressTestToolStripMenuItem.Text = "Stress Test"
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(558, 252)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(100, 20)
        Me.Label55.TabIndex = 91
        Me.Label55.Text = "Label55"
        '
        'Label56
        '
        Me.Label56.Location = New System.Drawing.Point(558, 276)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(100, 20)
        Me.Label56.TabIndex = 92
        Me.Label56.Text = "Label56"
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(558, 300)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(100, 20)
        Me.Label57.TabIndex = 93
        Me.Label57.Text = "Label57"
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(558, 324)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(100, 20)
        Me.Label58.TabIndex = 94
        Me.Label58.Text = "Label58"
        '
        'Label59
        '
        Me.Label59.Location = New System.Drawing.Point(558, 348)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(100, 20)
        Me.Label59.TabIndex = 95
        Me.Label59.Text = "Label59"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(118, 108)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(100, 20)
        Me.TextBox4.TabIndex = 96
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(558, 372)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(100, 20)
        Me.Label60.TabIndex = 97
        Me.Label60.Text = "Label60"
        '
        'ImageViewerToolStripMenuItem
        '
        Me.ImageViewerToolStripMenuItem.Name = "ImageViewerToolStripMenuItem"
        Me.ImageViewerToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ImageViewerToolStripMenuItem.Text = "Image Viewer"
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(82, 400)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox2.TabIndex = 98
        Me.PictureBox2.TabStop = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 20)
        Me.Label4.TabIndex = 99
        Me.Label4.Text = "Label4"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(12, 400)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 48)
        Me.PictureBox1.TabIndex = 100
        Me.PictureBox1.TabStop = False
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(12, 538)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(484, 20)
        Me.ProgressBar2.TabIndex = 101
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(118, 36)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.TabIndex = 102
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(232, 180)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(100, 20)
        Me.Label22.TabIndex = 103
        Me.Label22.Text = "Label22"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(232, 204)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(100, 20)
        Me.Label23.TabIndex = 104
        Me.Label23.Text = "Label23"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(232, 228)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(100, 20)
        Me.Label24.TabIndex = 105
        Me.Label24.Text = "Label24"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(118, 132)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(100, 20)
        Me.TextBox5.TabIndex = 106
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(232, 252)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(100, 20)
        Me.Label25.TabIndex = 107
        Me.Label25.Text = "Label25"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(680, 65)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(180, 23)
        Me.Button2.TabIndex = 108
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(232, 276)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(100, 20)
        Me.Label26.TabIndex = 109
        Me.Label26.Text = "Label26"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(232, 300)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(100, 20)
        Me.Label27.TabIndex = 110
        Me.Label27.Text = "Label27"
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(558, 132)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(100, 20)
        Me.Label50.TabIndex = 111
        Me.Label50.Text = "Label50"
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(558, 156)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(100, 20)
        Me.Label51.TabIndex = 112
        Me.Label51.Text = "Label51"
        '
        'UnlockToolStripMenuItem
        '
        Me.UnlockToolStripMenuItem.Name = "UnlockToolStripMenuItem"
        Me.UnlockToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.UnlockToolStripMenuItem.Text = "Unlock"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(680, 94)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(180, 23)
        Me.Button3.TabIndex = 113
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'analyzer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(872, 570)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label60)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label59)
        Me.Controls.Add(Me.Label58)
        Me.Controls.Add(Me.Label57)
        Me.Controls.Add(Me.Label56)
        Me.Controls.Add(Me.Label55)
        Me.Controls.Add(Me.TextBox33)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Label54)
        Me.Controls.Add(Me.TextBox32)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBox31)
        Me.Controls.Add(Me.Label53)
        Me.Controls.Add(Me.TextBox12)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.TextBox29)
        Me.Controls.Add(Me.TextBox27)
        Me.Controls.Add(Me.TextBox26)
        Me.Controls.Add(Me.Label52)
        Me.Controls.Add(Me.TextBox25)
        Me.Controls.Add(Me.Label49)
        Me.Controls.Add(Me.Label48)
        Me.Controls.Add(Me.TextBox24)
        Me.Controls.Add(Me.TextBox23)
        Me.Controls.Add(Me.TextBox22)
        Me.Controls.Add(Me.TextBox21)
        Me.Controls.Add(Me.TextBox20)
        Me.Controls.Add(Me.TextBox19)
        Me.Controls.Add(Me.TextBox18)
        Me.Controls.Add(Me.TextBox17)
        Me.Controls.Add(Me.TextBox16)
        Me.Controls.Add(Me.TextBox15)
        Me.Controls.Add(Me.TextBox14)
        Me.Controls.Add(Me.TextBox13)
        Me.Controls.Add(Me.TextBox11)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.Label47)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.Label45)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.PictureBox15)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.PictureBox14)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.PictureBox13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PictureBox12)
        Me.Controls.Add(Me.PictureBox11)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.PictureBox10)
        Me.Controls.Add(Me.VScrollBar2)
        Me.Controls.Add(Me.PictureBox9)
        Me.Controls.Add(Me.PictureBox8)
        Me.Controls.Add(Me.PictureBox7)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "analyzer"
        Me.Text = "analyzer"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
