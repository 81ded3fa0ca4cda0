<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem26 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem27 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.MenuItem24 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.MenuItem29 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem25 = New System.Windows.Forms.MenuItem
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.TextBox13 = New System.Windows.Forms.TextBox
        Me.textbox14 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.textbox15 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.laufwerk1 = New System.Windows.Forms.TextBox
        Me.Button17 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.progress_1 = New System.Windows.Forms.ProgressBar
        Me.Label27 = New System.Windows.Forms.Label
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.Button18 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar
        Me.Progress_2 = New System.Windows.Forms.ProgressBar
        Me.Label28 = New System.Windows.Forms.Label
        Me.PictureBox9 = New System.Windows.Forms.PictureBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.Button19 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.ProgressBar3 = New System.Windows.Forms.ProgressBar
        Me.Progress_3 = New System.Windows.Forms.ProgressBar
        Me.Label29 = New System.Windows.Forms.Label
        Me.PictureBox10 = New System.Windows.Forms.PictureBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.Button20 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Label14 = New System.Windows.Forms.Label
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.ProgressBar4 = New System.Windows.Forms.ProgressBar
        Me.Progress_4 = New System.Windows.Forms.ProgressBar
        Me.Label42 = New System.Windows.Forms.Label
        Me.PictureBox11 = New System.Windows.Forms.PictureBox
        Me.Label40 = New System.Windows.Forms.Label
        Me.TextBox35 = New System.Windows.Forms.TextBox
        Me.Button24 = New System.Windows.Forms.Button
        Me.Button31 = New System.Windows.Forms.Button
        Me.Label39 = New System.Windows.Forms.Label
        Me.TextBox34 = New System.Windows.Forms.TextBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.TextBox33 = New System.Windows.Forms.TextBox
        Me.ProgressBar8 = New System.Windows.Forms.ProgressBar
        Me.Progress_5 = New System.Windows.Forms.ProgressBar
        Me.Label43 = New System.Windows.Forms.Label
        Me.PictureBox12 = New System.Windows.Forms.PictureBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.TextBox32 = New System.Windows.Forms.TextBox
        Me.Button23 = New System.Windows.Forms.Button
        Me.Button29 = New System.Windows.Forms.Button
        Me.Label35 = New System.Windows.Forms.Label
        Me.TextBox31 = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.TextBox30 = New System.Windows.Forms.TextBox
        Me.ProgressBar7 = New System.Windows.Forms.ProgressBar
        Me.Progress_6 = New System.Windows.Forms.ProgressBar
        Me.Label44 = New System.Windows.Forms.Label
        Me.PictureBox13 = New System.Windows.Forms.PictureBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.TextBox29 = New System.Windows.Forms.TextBox
        Me.Button22 = New System.Windows.Forms.Button
        Me.Button27 = New System.Windows.Forms.Button
        Me.Label31 = New System.Windows.Forms.Label
        Me.TextBox28 = New System.Windows.Forms.TextBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.TextBox27 = New System.Windows.Forms.TextBox
        Me.ProgressBar6 = New System.Windows.Forms.ProgressBar
        Me.Progress_7 = New System.Windows.Forms.ProgressBar
        Me.Label45 = New System.Windows.Forms.Label
        Me.PictureBox14 = New System.Windows.Forms.PictureBox
        Me.Button15 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.TextBox23 = New System.Windows.Forms.TextBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Timers.Timer
        Me.kopiertimer = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Timer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem4, Me.MenuItem8})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem12})
        Me.MenuItem1.Text = "Datei"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 0
        Me.MenuItem12.Text = "Beenden"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem13, Me.MenuItem26})
        Me.MenuItem4.Text = "Master"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "Master erfassen"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 1
        Me.MenuItem13.Text = "Master auswählen"
        '
        'MenuItem26
        '
        Me.MenuItem26.Index = 2
        Me.MenuItem26.Text = "Master löschen"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.MenuItem27, Me.MenuItem9, Me.MenuItem7, Me.MenuItem22, Me.MenuItem16, Me.MenuItem20})
        Me.MenuItem2.Text = "Einstellungen"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.Text = "Konfiguration"
        '
        'MenuItem27
        '
        Me.MenuItem27.Index = 1
        Me.MenuItem27.Text = "Laufwerke anzeigen"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 2
        Me.MenuItem9.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem23, Me.MenuItem24})
        Me.MenuItem9.Text = "Anzeige"
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 0
        Me.MenuItem23.Checked = True
        Me.MenuItem23.RadioCheck = True
        Me.MenuItem23.Text = "Zeit"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 1
        Me.MenuItem24.RadioCheck = True
        Me.MenuItem24.Text = "MB/s"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 3
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem10, Me.MenuItem11})
        Me.MenuItem7.Text = "Sprache"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 0
        Me.MenuItem10.Text = "Deutsch"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 1
        Me.MenuItem11.Text = "English"
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 4
        Me.MenuItem22.Text = "Licence Protector"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 5
        Me.MenuItem16.Text = "-"
        Me.MenuItem16.Visible = False
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 6
        Me.MenuItem20.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem21, Me.MenuItem29})
        Me.MenuItem20.Text = "Schutz"
        Me.MenuItem20.Visible = False
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 0
        Me.MenuItem21.Text = "# Key-Dat V1"
        Me.MenuItem21.Visible = False
        '
        'MenuItem29
        '
        Me.MenuItem29.Index = 1
        Me.MenuItem29.Text = "# Key-Dat V2"
        Me.MenuItem29.Visible = False
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem14, Me.MenuItem15, Me.MenuItem17, Me.MenuItem6, Me.MenuItem25})
        Me.MenuItem8.Text = "?"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 0
        Me.MenuItem14.Text = "Info"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 1
        Me.MenuItem15.Text = "Handbuch"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 2
        Me.MenuItem17.Text = "-"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "USB-Liste"
        '
        'MenuItem25
        '
        Me.MenuItem25.Index = 4
        Me.MenuItem25.Text = "USB-Info"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label47)
        Me.GroupBox1.Controls.Add(Me.Label46)
        Me.GroupBox1.Controls.Add(Me.TextBox12)
        Me.GroupBox1.Controls.Add(Me.TextBox13)
        Me.GroupBox1.Controls.Add(Me.textbox14)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(412, 130)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.Text = "Master"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 20)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(100, 16)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Master:"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(110, 20)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(294, 16)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = ""
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 40)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(100, 16)
        Me.Label21.TabIndex = 3
        Me.Label21.Text = "Volume:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(110, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(294, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = ""
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(8, 60)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(200, 16)
        Me.Label47.TabIndex = 5
        Me.Label47.Text = ""
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(210, 60)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(194, 16)
        Me.Label46.TabIndex = 6
        Me.Label46.Text = ""
        Me.Label46.Visible = False
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(8, 84)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(64, 20)
        Me.TextBox12.TabIndex = 7
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(80, 84)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(64, 20)
        Me.TextBox13.TabIndex = 8
        '
        'textbox14
        '
        Me.textbox14.Location = New System.Drawing.Point(246, 86)
        Me.textbox14.Name = "textbox14"
        Me.textbox14.Size = New System.Drawing.Size(80, 16)
        Me.textbox14.TabIndex = 9
        Me.textbox14.Text = ""
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(330, 86)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(44, 16)
        Me.Label18.TabIndex = 10
        Me.Label18.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.CheckBox2)
        Me.GroupBox2.Controls.Add(Me.CheckBox3)
        Me.GroupBox2.Location = New System.Drawing.Point(428, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(206, 130)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.Text = "Einstellungen"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(8, 20)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(188, 22)
        Me.CheckBox1.TabIndex = 12
        Me.CheckBox1.Text = "Verify"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(8, 44)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(188, 22)
        Me.CheckBox2.TabIndex = 13
        Me.CheckBox2.Text = "Parallel"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.Enabled = False
        Me.CheckBox3.Location = New System.Drawing.Point(8, 68)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(188, 22)
        Me.CheckBox3.TabIndex = 14
        Me.CheckBox3.Text = "Format"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.Label48)
        Me.GroupBox3.Controls.Add(Me.textbox15)
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Location = New System.Drawing.Point(642, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(210, 130)
        Me.GroupBox3.TabIndex = 15
        Me.GroupBox3.Text = "Status"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(8, 20)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(194, 16)
        Me.Label26.TabIndex = 16
        Me.Label26.Text = "standby"
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(8, 40)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(194, 16)
        Me.Label48.TabIndex = 17
        Me.Label48.Text = ""
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(152, 86)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(90, 16)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "Datenmenge:"
        '
        'textbox15
        '
        Me.textbox15.Location = New System.Drawing.Point(8, 62)
        Me.textbox15.Name = "textbox15"
        Me.textbox15.Size = New System.Drawing.Size(100, 16)
        Me.textbox15.TabIndex = 19
        Me.textbox15.Text = "0"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(8, 90)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(194, 28)
        Me.Button3.TabIndex = 20
        Me.Button3.Text = "Reset"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 156)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 16)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Port 1"
        '
        'laufwerk1
        '
        Me.laufwerk1.Location = New System.Drawing.Point(70, 154)
        Me.laufwerk1.Name = "laufwerk1"
        Me.laufwerk1.Size = New System.Drawing.Size(70, 20)
        Me.laufwerk1.TabIndex = 22
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(146, 153)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(22, 22)
        Me.Button17.TabIndex = 23
        Me.Button17.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(174, 145)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(86, 40)
        Me.Button2.TabIndex = 24
        Me.Button2.Text = "Status"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(268, 143)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(170, 15)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Status"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(268, 160)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(170, 20)
        Me.TextBox2.TabIndex = 26
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(446, 143)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 15)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "OK"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(446, 160)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(60, 20)
        Me.TextBox1.TabIndex = 28
        Me.TextBox1.Text = "0"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(514, 145)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(220, 17)
        Me.ProgressBar1.TabIndex = 29
        '
        'progress_1
        '
        Me.progress_1.Location = New System.Drawing.Point(514, 166)
        Me.progress_1.Name = "progress_1"
        Me.progress_1.Size = New System.Drawing.Size(220, 17)
        Me.progress_1.TabIndex = 30
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(740, 156)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(78, 16)
        Me.Label27.TabIndex = 31
        Me.Label27.Text = ""
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(822, 150)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(30, 30)
        Me.PictureBox5.TabIndex = 32
        Me.PictureBox5.TabStop = False
        Me.PictureBox5.Visible = False
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 208)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 16)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "Port 2"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(70, 206)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(70, 20)
        Me.TextBox5.TabIndex = 34
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(146, 205)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(22, 22)
        Me.Button18.TabIndex = 35
        Me.Button18.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(174, 197)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(86, 40)
        Me.Button5.TabIndex = 36
        Me.Button5.Text = "Status"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(268, 195)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(170, 15)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "Status"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(268, 212)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(170, 20)
        Me.TextBox4.TabIndex = 38
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(446, 195)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 15)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "OK"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(446, 212)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(60, 20)
        Me.TextBox3.TabIndex = 40
        Me.TextBox3.Text = "0"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(514, 197)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(220, 17)
        Me.ProgressBar2.TabIndex = 41
        '
        'Progress_2
        '
        Me.Progress_2.Location = New System.Drawing.Point(514, 218)
        Me.Progress_2.Name = "Progress_2"
        Me.Progress_2.Size = New System.Drawing.Size(220, 17)
        Me.Progress_2.TabIndex = 42
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(740, 208)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(78, 16)
        Me.Label28.TabIndex = 43
        Me.Label28.Text = ""
        '
        'PictureBox9
        '
        Me.PictureBox9.Location = New System.Drawing.Point(822, 202)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(30, 30)
        Me.PictureBox9.TabIndex = 44
        Me.PictureBox9.TabStop = False
        Me.PictureBox9.Visible = False
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 260)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(60, 16)
        Me.Label11.TabIndex = 45
        Me.Label11.Text = "Port 3"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(70, 258)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(70, 20)
        Me.TextBox8.TabIndex = 46
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(146, 257)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(22, 22)
        Me.Button19.TabIndex = 47
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(174, 249)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(86, 40)
        Me.Button7.TabIndex = 48
        Me.Button7.Text = "Status"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(268, 247)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(170, 15)
        Me.Label10.TabIndex = 49
        Me.Label10.Text = "Status"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(268, 264)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(170, 20)
        Me.TextBox7.TabIndex = 50
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(446, 247)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 15)
        Me.Label9.TabIndex = 51
        Me.Label9.Text = "OK"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(446, 264)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(60, 20)
        Me.TextBox6.TabIndex = 52
        Me.TextBox6.Text = "0"
        '
        'ProgressBar3
        '
        Me.ProgressBar3.Location = New System.Drawing.Point(514, 249)
        Me.ProgressBar3.Name = "ProgressBar3"
        Me.ProgressBar3.Size = New System.Drawing.Size(220, 17)
        Me.ProgressBar3.TabIndex = 53
        '
        'Progress_3
        '
        Me.Progress_3.Location = New System.Drawing.Point(514, 270)
        Me.Progress_3.Name = "Progress_3"
        Me.Progress_3.Size = New System.Drawing.Size(220, 17)
        Me.Progress_3.TabIndex = 54
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(740, 260)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(78, 16)
        Me.Label29.TabIndex = 55
        Me.Label29.Text = ""
        '
        'PictureBox10
        '
        Me.PictureBox10.Location = New System.Drawing.Point(822, 254)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(30, 30)
        Me.PictureBox10.TabIndex = 56
        Me.PictureBox10.TabStop = False
        Me.PictureBox10.Visible = False
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 312)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(60, 16)
        Me.Label15.TabIndex = 57
        Me.Label15.Text = "Port 4"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(70, 310)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(70, 20)
        Me.TextBox11.TabIndex = 58
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(146, 309)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(22, 22)
        Me.Button20.TabIndex = 59
        Me.Button20.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(174, 301)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(86, 40)
        Me.Button9.TabIndex = 60
        Me.Button9.Text = "Status"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(268, 299)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(170, 15)
        Me.Label14.TabIndex = 61
        Me.Label14.Text = "Status"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(268, 316)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(170, 20)
        Me.TextBox10.TabIndex = 62
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(446, 299)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(60, 15)
        Me.Label13.TabIndex = 63
        Me.Label13.Text = "OK"
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(446, 316)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(60, 20)
        Me.TextBox9.TabIndex = 64
        Me.TextBox9.Text = "0"
        '
        'ProgressBar4
        '
        Me.ProgressBar4.Location = New System.Drawing.Point(514, 301)
        Me.ProgressBar4.Name = "ProgressBar4"
        Me.ProgressBar4.Size = New System.Drawing.Size(220, 17)
        Me.ProgressBar4.TabIndex = 65
        '
        'Progress_4
        '
        Me.Progress_4.Location = New System.Drawing.Point(514, 322)
        Me.Progress_4.Name = "Progress_4"
        Me.Progress_4.Size = New System.Drawing.Size(220, 17)
        Me.Progress_4.TabIndex = 66
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(740, 312)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(78, 16)
        Me.Label42.TabIndex = 67
        Me.Label42.Text = ""
        '
        'PictureBox11
        '
        Me.PictureBox11.Location = New System.Drawing.Point(822, 306)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(30, 30)
        Me.PictureBox11.TabIndex = 68
        Me.PictureBox11.TabStop = False
        Me.PictureBox11.Visible = False
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(8, 364)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(60, 16)
        Me.Label40.TabIndex = 69
        Me.Label40.Text = "Port 5"
        '
        'TextBox35
        '
        Me.TextBox35.Location = New System.Drawing.Point(70, 362)
        Me.TextBox35.Name = "TextBox35"
        Me.TextBox35.Size = New System.Drawing.Size(70, 20)
        Me.TextBox35.TabIndex = 70
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(146, 361)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(22, 22)
        Me.Button24.TabIndex = 71
        Me.Button24.UseVisualStyleBackColor = True
        '
        'Button31
        '
        Me.Button31.Location = New System.Drawing.Point(174, 353)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(86, 40)
        Me.Button31.TabIndex = 72
        Me.Button31.Text = "Status"
        Me.Button31.UseVisualStyleBackColor = True
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(268, 351)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(170, 15)
        Me.Label39.TabIndex = 73
        Me.Label39.Text = "Status"
        '
        'TextBox34
        '
        Me.TextBox34.Location = New System.Drawing.Point(268, 368)
        Me.TextBox34.Name = "TextBox34"
        Me.TextBox34.Size = New System.Drawing.Size(170, 20)
        Me.TextBox34.TabIndex = 74
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(446, 351)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(60, 15)
        Me.Label38.TabIndex = 75
        Me.Label38.Text = "OK"
        '
        'TextBox33
        '
        Me.TextBox33.Location = New System.Drawing.Point(446, 368)
        Me.TextBox33.Name = "TextBox33"
        Me.TextBox33.Size = New System.Drawing.Size(60, 20)
        Me.TextBox33.TabIndex = 76
        Me.TextBox33.Text = "0"
        '
        'ProgressBar8
        '
        Me.ProgressBar8.Location = New System.Drawing.Point(514, 353)
        Me.ProgressBar8.Name = "ProgressBar8"
        Me.ProgressBar8.Size = New System.Drawing.Size(220, 17)
        Me.ProgressBar8.TabIndex = 77
        '
        'Progress_5
        '
        Me.Progress_5.Location = New System.Drawing.Point(514, 374)
        Me.Progress_5.Name = "Progress_5"
        Me.Progress_5.Size = New System.Drawing.Size(220, 17)
        Me.Progress_5.TabIndex = 78
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(740, 364)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(78, 16)
        Me.Label43.TabIndex = 79
        Me.Label43.Text = ""
        '
        'PictureBox12
        '
        Me.PictureBox12.Location = New System.Drawing.Point(822, 358)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(30, 30)
        Me.PictureBox12.TabIndex = 80
        Me.PictureBox12.TabStop = False
        Me.PictureBox12.Visible = False
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(8, 416)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(60, 16)
        Me.Label36.TabIndex = 81
        Me.Label36.Text = "Port 6"
        '
        'TextBox32
        '
        Me.TextBox32.Location = New System.Drawing.Point(70, 414)
        Me.TextBox32.Name = "TextBox32"
        Me.TextBox32.Size = New System.Drawing.Size(70, 20)
        Me.TextBox32.TabIndex = 82
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(146, 413)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(22, 22)
        Me.Button23.TabIndex = 83
        Me.Button23.UseVisualStyleBackColor = True
        '
        'Button29
        '
        Me.Button29.Location = New System.Drawing.Point(174, 405)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(86, 40)
        Me.Button29.TabIndex = 84
        Me.Button29.Text = "Status"
        Me.Button29.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(268, 403)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(170, 15)
        Me.Label35.TabIndex = 85
        Me.Label35.Text = "Status"
        '
        'TextBox31
        '
        Me.TextBox31.Location = New System.Drawing.Point(268, 420)
        Me.TextBox31.Name = "TextBox31"
        Me.TextBox31.Size = New System.Drawing.Size(170, 20)
        Me.TextBox31.TabIndex = 86
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(446, 403)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(60, 15)
        Me.Label34.TabIndex = 87
        Me.Label34.Text = "OK"
        '
        'TextBox30
        '
        Me.TextBox30.Location = New System.Drawing.Point(446, 420)
        Me.TextBox30.Name = "TextBox30"
        Me.TextBox30.Size = New System.Drawing.Size(60, 20)
        Me.TextBox30.TabIndex = 88
        Me.TextBox30.Text = "0"
        '
        'ProgressBar7
        '
        Me.ProgressBar7.Location = New System.Drawing.Point(514, 405)
        Me.ProgressBar7.Name = "ProgressBar7"
        Me.ProgressBar7.Size = New System.Drawing.Size(220, 17)
        Me.ProgressBar7.TabIndex = 89
        '
        'Progress_6
        '
        Me.Progress_6.Location = New System.Drawing.Point(514, 426)
        Me.Progress_6.Name = "Progress_6"
        Me.Progress_6.Size = New System.Drawing.Size(220, 17)
        Me.Progress_6.TabIndex = 90
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(740, 416)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(78, 16)
        Me.Label44.TabIndex = 91
        Me.Label44.Text = ""
        '
        'PictureBox13
        '
        Me.PictureBox13.Location = New System.Drawing.Point(822, 410)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(30, 30)
        Me.PictureBox13.TabIndex = 92
        Me.PictureBox13.TabStop = False
        Me.PictureBox13.Visible = False
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(8, 468)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(60, 16)
        Me.Label32.TabIndex = 93
        Me.Label32.Text = "Port 7"
        '
        'TextBox29
        '
        Me.TextBox29.Location = New System.Drawing.Point(70, 466)
        Me.TextBox29.Name = "TextBox29"
        Me.TextBox29.Size = New System.Drawing.Size(70, 20)
        Me.TextBox29.TabIndex = 94
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(146, 465)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(22, 22)
        Me.Button22.TabIndex = 95
        Me.Button22.UseVisualStyleBackColor = True
        '
        'Button27
        '
        Me.Button27.Location = New System.Drawing.Point(174, 457)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(86, 40)
        Me.Button27.TabIndex = 96
        Me.Button27.Text = "Status"
        Me.Button27.UseVisualStyleBackColor = True
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(268, 455)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(170, 15)
        Me.Label31.TabIndex = 97
        Me.Label31.Text = "Status"
        '
        'TextBox28
        '
        Me.TextBox28.Location = New System.Drawing.Point(268, 472)
        Me.TextBox28.Name = "TextBox28"
        Me.TextBox28.Size = New System.Drawing.Size(170, 20)
        Me.TextBox28.TabIndex = 98
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(446, 455)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(60, 15)
        Me.Label30.TabIndex = 99
        Me.Label30.Text = "OK"
        '
        'TextBox27
        '
        Me.TextBox27.Location = New System.Drawing.Point(446, 472)
        Me.TextBox27.Name = "TextBox27"
        Me.TextBox27.Size = New System.Drawing.Size(60, 20)
        Me.TextBox27.TabIndex = 100
        Me.TextBox27.Text = "0"
        '
        'ProgressBar6
        '
        Me.ProgressBar6.Location = New System.Drawing.Point(514, 457)
        Me.ProgressBar6.Name = "ProgressBar6"
        Me.ProgressBar6.Size = New System.Drawing.Size(220, 17)
        Me.ProgressBar6.TabIndex = 101
        '
        'Progress_7
        '
        Me.Progress_7.Location = New System.Drawing.Point(514, 478)
        Me.Progress_7.Name = "Progress_7"
        Me.Progress_7.Size = New System.Drawing.Size(220, 17)
        Me.Progress_7.TabIndex = 102
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(740, 468)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(78, 16)
        Me.Label45.TabIndex = 103
        Me.Label45.Text = ""
        '
        'PictureBox14
        '
        Me.PictureBox14.Location = New System.Drawing.Point(822, 462)
        Me.PictureBox14.Name = "PictureBox14"
        Me.PictureBox14.Size = New System.Drawing.Size(30, 30)
        Me.PictureBox14.TabIndex = 104
        Me.PictureBox14.TabStop = False
        Me.PictureBox14.Visible = False
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(8, 508)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(180, 50)
        Me.Button15.TabIndex = 105
        Me.Button15.Text = "Start  <F12>"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(8, 564)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(180, 28)
        Me.Button4.TabIndex = 106
        Me.Button4.Text = "Verify"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(196, 508)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(136, 16)
        Me.Label22.TabIndex = 107
        Me.Label22.Text = ""
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(196, 528)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(136, 16)
        Me.Label23.TabIndex = 108
        Me.Label23.Text = ""
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(196, 548)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(136, 16)
        Me.Label24.TabIndex = 109
        Me.Label24.Text = ""
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(196, 568)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(136, 16)
        Me.Label25.TabIndex = 110
        Me.Label25.Text = ""
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(340, 508)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(250, 134)
        Me.ListBox1.TabIndex = 111
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(598, 508)
        Me.TextBox23.Multiline = True
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox23.Size = New System.Drawing.Size(254, 134)
        Me.TextBox23.TabIndex = 112
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000
        '
        'Timer3
        '
        Me.Timer3.Enabled = True
        Me.Timer3.Interval = 500
        '
        'Timer4
        '
        Me.Timer4.Interval = 1000.0R
        Me.Timer4.SynchronizingObject = Me
        '
        'kopiertimer
        '
        Me.kopiertimer.Interval = 1000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(860, 650)
        Me.Controls.Add(Me.TextBox23)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.PictureBox14)
        Me.Controls.Add(Me.Label45)
        Me.Controls.Add(Me.Progress_7)
        Me.Controls.Add(Me.ProgressBar6)
        Me.Controls.Add(Me.TextBox27)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.TextBox28)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Button27)
        Me.Controls.Add(Me.Button22)
        Me.Controls.Add(Me.TextBox29)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.PictureBox13)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.Progress_6)
        Me.Controls.Add(Me.ProgressBar7)
        Me.Controls.Add(Me.TextBox30)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.TextBox31)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Button29)
        Me.Controls.Add(Me.Button23)
        Me.Controls.Add(Me.TextBox32)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.PictureBox12)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.Progress_5)
        Me.Controls.Add(Me.ProgressBar8)
        Me.Controls.Add(Me.TextBox33)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.TextBox34)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Button31)
        Me.Controls.Add(Me.Button24)
        Me.Controls.Add(Me.TextBox35)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.PictureBox11)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.Progress_4)
        Me.Controls.Add(Me.ProgressBar4)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button20)
        Me.Controls.Add(Me.TextBox11)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.PictureBox10)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Progress_3)
        Me.Controls.Add(Me.ProgressBar3)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.PictureBox9)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Progress_2)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.progress_1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.laufwerk1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Timer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
