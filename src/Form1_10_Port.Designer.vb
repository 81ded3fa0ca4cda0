Imports System.Runtime.InteropServices

Partial Class Form1_10_Port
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

    Public proxy_activ As Boolean = False
    Public proxyip As String = ""
    Public proxyport As String = ""
    Public proxy_benutzer As String = ""
    Public proxy_paswort As String = ""
    Dim status(11) As String
    Dim USB_SN(0) As String
    Public verify_marker(11) As Long
    Dim port_1(7) As Integer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem29 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem23 = New System.Windows.Forms.MenuItem()
        Me.MenuItem24 = New System.Windows.Forms.MenuItem()
        Me.MenuItem27 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.MenuItem20 = New System.Windows.Forms.MenuItem()
        Me.MenuItem21 = New System.Windows.Forms.MenuItem()
        Me.MenuItem22 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuItem26 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem30 = New System.Windows.Forms.MenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.kopiertimer = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Timers.Timer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.textbox14 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.textbox15 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.loadbal_grün = New System.Windows.Forms.ProgressBar()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.laufwerk1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.progress_1 = New System.Windows.Forms.ProgressBar()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.Progress_2 = New System.Windows.Forms.ProgressBar()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.ProgressBar3 = New System.Windows.Forms.ProgressBar()
        Me.Progress_3 = New System.Windows.Forms.ProgressBar()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.ProgressBar4 = New System.Windows.Forms.ProgressBar()
        Me.Progress_4 = New System.Windows.Forms.ProgressBar()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.TextBox35 = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.TextBox34 = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.TextBox33 = New System.Windows.Forms.TextBox()
        Me.Button31 = New System.Windows.Forms.Button()
        Me.ProgressBar8 = New System.Windows.Forms.ProgressBar()
        Me.Progress_5 = New System.Windows.Forms.ProgressBar()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.TextBox32 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TextBox31 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox30 = New System.Windows.Forms.TextBox()
        Me.Button29 = New System.Windows.Forms.Button()
        Me.ProgressBar7 = New System.Windows.Forms.ProgressBar()
        Me.Progress_6 = New System.Windows.Forms.ProgressBar()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.PictureBox13 = New System.Windows.Forms.PictureBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.TextBox29 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.TextBox28 = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TextBox27 = New System.Windows.Forms.TextBox()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.ProgressBar6 = New System.Windows.Forms.ProgressBar()
        Me.Progress_7 = New System.Windows.Forms.ProgressBar()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.PictureBox14 = New System.Windows.Forms.PictureBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.TextBox25 = New System.Windows.Forms.TextBox()
        Me.TextBox24 = New System.Windows.Forms.TextBox()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.ProgressBar13 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar10 = New System.Windows.Forms.ProgressBar()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.TextBox20 = New System.Windows.Forms.TextBox()
        Me.TextBox19 = New System.Windows.Forms.TextBox()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.ProgressBar12 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar9 = New System.Windows.Forms.ProgressBar()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.TextBox17 = New System.Windows.Forms.TextBox()
        Me.TextBox16 = New System.Windows.Forms.TextBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.ProgressBar11 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar5 = New System.Windows.Forms.ProgressBar()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TextBox23 = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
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
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem29, Me.MenuItem12})
        Me.MenuItem1.Text = "Datei"
        '
        'MenuItem29
        '
        Me.MenuItem29.Index = 0
        Me.MenuItem29.Text = "Image lesen"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 1
        Me.MenuItem12.Text = "Beenden"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.MenuItem9, Me.MenuItem7, Me.MenuItem20})
        Me.MenuItem2.Text = "Einstellungen"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.Text = "Konfiguration"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 1
        Me.MenuItem9.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem23, Me.MenuItem24, Me.MenuItem27})
        Me.MenuItem9.Text = "Anzeige"
        '
        'MenuItem23
        '
        Me.MenuItem23.Checked = True
        Me.MenuItem23.Index = 0
        Me.MenuItem23.RadioCheck = True
        Me.MenuItem23.Text = "Kopierzeit anzeigen"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 1
        Me.MenuItem24.RadioCheck = True
        Me.MenuItem24.Text = "Geschwindigkeit anzeigen (MB/s)"
        '
        'MenuItem27
        '
        Me.MenuItem27.Index = 2
        Me.MenuItem27.Text = "Laufwerksbuchstaben anzeigen"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem10, Me.MenuItem11})
        Me.MenuItem7.Text = "Sprache"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 0
        Me.MenuItem10.RadioCheck = True
        Me.MenuItem10.Text = "Deutsch"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 1
        Me.MenuItem11.RadioCheck = True
        Me.MenuItem11.Text = "English"
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 3
        Me.MenuItem20.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem21, Me.MenuItem22})
        Me.MenuItem20.Text = "Kopierschutz"
        Me.MenuItem20.Visible = False
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 0
        Me.MenuItem21.Text = "Key-Dat V1"
        Me.MenuItem21.Visible = False
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 1
        Me.MenuItem22.Text = "Licence Protector"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem13, Me.MenuItem26})
        Me.MenuItem4.Text = "Masterdaten"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "Master einlesen"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 1
        Me.MenuItem13.Text = "Master auswaehlen"
        '
        'MenuItem26
        '
        Me.MenuItem26.Index = 2
        Me.MenuItem26.Text = "Master loeschen"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem14, Me.MenuItem15, Me.MenuItem17, Me.MenuItem6, Me.MenuItem30})
        Me.MenuItem8.Text = "Info"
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
        Me.MenuItem6.Text = "USB Info"
        '
        'MenuItem30
        '
        Me.MenuItem30.Index = 4
        Me.MenuItem30.Text = "RAW Monitor"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 1000
        '
        'Timer3
        '
        Me.Timer3.Enabled = True
        Me.Timer3.Interval = 500
        '
        'kopiertimer
        '
        Me.kopiertimer.Interval = 500
        '
        'Timer4
        '
        Me.Timer4.Interval = 100.0R
        Me.Timer4.SynchronizingObject = Me
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label47)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.textbox14)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.TextBox12)
        Me.GroupBox1.Controls.Add(Me.TextBox13)
        Me.GroupBox1.Controls.Add(Me.Label46)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 154)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.Text = "Masterdaten"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(10, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(90, 16)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Master:"
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(104, 22)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(200, 18)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = ""
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(310, 24)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(122, 16)
        Me.Label47.TabIndex = 3
        Me.Label47.Text = ""
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(10, 50)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(90, 16)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "Volumename:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(104, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(328, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = ""
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(10, 76)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(90, 16)
        Me.Label17.TabIndex = 6
        Me.Label17.Text = "Datenmenge:"
        '
        'textbox14
        '
        Me.textbox14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.textbox14.Location = New System.Drawing.Point(104, 74)
        Me.textbox14.Name = "textbox14"
        Me.textbox14.Size = New System.Drawing.Size(80, 20)
        Me.textbox14.TabIndex = 7
        Me.textbox14.Text = "0.00"
        Me.textbox14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(188, 76)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(40, 16)
        Me.Label18.TabIndex = 8
        Me.Label18.Text = "Byte"
        '
        'TextBox12
        '
        Me.TextBox12.BackColor = System.Drawing.Color.White
        Me.TextBox12.ReadOnly = True
        Me.TextBox12.Location = New System.Drawing.Point(104, 100)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(80, 20)
        Me.TextBox12.TabIndex = 9
        Me.TextBox12.Text = "0"
        Me.TextBox12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox13
        '
        Me.TextBox13.BackColor = System.Drawing.Color.White
        Me.TextBox13.ReadOnly = True
        Me.TextBox13.Location = New System.Drawing.Point(188, 100)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(80, 20)
        Me.TextBox13.TabIndex = 10
        Me.TextBox13.Text = "0"
        Me.TextBox13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label46
        '
        Me.Label46.ForeColor = System.Drawing.Color.Red
        Me.Label46.Location = New System.Drawing.Point(10, 128)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(420, 16)
        Me.Label46.TabIndex = 11
        Me.Label46.Text = ""
        Me.Label46.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.CheckBox2)
        Me.GroupBox2.Controls.Add(Me.CheckBox3)
        Me.GroupBox2.Location = New System.Drawing.Point(456, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(250, 154)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.Text = "Optionen"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(12, 24)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(228, 20)
        Me.CheckBox1.TabIndex = 13
        Me.CheckBox1.Text = "Pruefen"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(12, 52)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(228, 20)
        Me.CheckBox2.TabIndex = 14
        Me.CheckBox2.Text = "Parallel kopieren"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.Enabled = False
        Me.CheckBox3.Location = New System.Drawing.Point(12, 80)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(228, 20)
        Me.CheckBox3.TabIndex = 15
        Me.CheckBox3.Text = "Formatieren"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.textbox15)
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Location = New System.Drawing.Point(714, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(378, 64)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.Text = "Zaehler"
        '
        'textbox15
        '
        Me.textbox15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.textbox15.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.textbox15.Location = New System.Drawing.Point(12, 22)
        Me.textbox15.Name = "textbox15"
        Me.textbox15.Size = New System.Drawing.Size(100, 30)
        Me.textbox15.TabIndex = 17
        Me.textbox15.Text = "0"
        Me.textbox15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(120, 24)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(110, 26)
        Me.Button3.TabIndex = 18
        Me.Button3.Text = "Reset"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(714, 82)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(160, 20)
        Me.Label26.TabIndex = 19
        Me.Label26.Text = "standby"
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(880, 84)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(212, 16)
        Me.Label48.TabIndex = 20
        Me.Label48.Text = "no Hub connected"
        '
        'Label56
        '
        Me.Label56.Location = New System.Drawing.Point(714, 112)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(100, 16)
        Me.Label56.TabIndex = 21
        Me.Label56.Text = "USB 2.0 Data"
        '
        'loadbal_grün
        '
        Me.loadbal_grün.ForeColor = System.Drawing.Color.Green
        Me.loadbal_grün.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.loadbal_grün.Location = New System.Drawing.Point(816, 110)
        Me.loadbal_grün.Name = "loadbal_grün"
        Me.loadbal_grün.Size = New System.Drawing.Size(220, 18)
        Me.loadbal_grün.TabIndex = 22
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(1042, 112)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(50, 16)
        Me.Label57.TabIndex = 23
        Me.Label57.Text = "0%"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(714, 140)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(90, 16)
        Me.Label22.TabIndex = 24
        Me.Label22.Text = "Bereit"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(808, 140)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(90, 16)
        Me.Label23.TabIndex = 25
        Me.Label23.Text = "In Arbeit"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(902, 140)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(90, 16)
        Me.Label24.TabIndex = 26
        Me.Label24.Text = "Fertig"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(996, 140)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(96, 16)
        Me.Label25.TabIndex = 27
        Me.Label25.Text = "Fehlerhaft"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 174)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 18)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Port 1"
        '
        'Button17
        '
        Me.Button17.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button17.Location = New System.Drawing.Point(68, 171)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(22, 22)
        Me.Button17.TabIndex = 29
        Me.Button17.UseVisualStyleBackColor = False
        '
        'laufwerk1
        '
        Me.laufwerk1.Location = New System.Drawing.Point(94, 172)
        Me.laufwerk1.Name = "laufwerk1"
        Me.laufwerk1.Size = New System.Drawing.Size(110, 20)
        Me.laufwerk1.TabIndex = 30
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(212, 175)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Status"
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Location = New System.Drawing.Point(270, 172)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(240, 20)
        Me.TextBox2.TabIndex = 32
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(518, 175)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 16)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Kopien"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Location = New System.Drawing.Point(580, 172)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(50, 20)
        Me.TextBox1.TabIndex = 34
        Me.TextBox1.Text = "0"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Button2.Location = New System.Drawing.Point(640, 170)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 44)
        Me.Button2.TabIndex = 35
        Me.Button2.Text = "Status"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.Location = New System.Drawing.Point(750, 171)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(236, 20)
        Me.ProgressBar1.TabIndex = 36
        '
        'progress_1
        '
        Me.progress_1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.progress_1.Location = New System.Drawing.Point(750, 195)
        Me.progress_1.Name = "progress_1"
        Me.progress_1.Size = New System.Drawing.Size(236, 18)
        Me.progress_1.TabIndex = 37
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(992, 174)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(70, 16)
        Me.Label27.TabIndex = 38
        Me.Label27.Text = ""
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(1064, 176)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox5.TabIndex = 39
        Me.PictureBox5.TabStop = False
        Me.PictureBox5.Visible = False
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(8, 226)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(58, 18)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "Port 2"
        '
        'Button18
        '
        Me.Button18.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button18.Location = New System.Drawing.Point(68, 223)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(22, 22)
        Me.Button18.TabIndex = 41
        Me.Button18.UseVisualStyleBackColor = False
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(94, 224)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(110, 20)
        Me.TextBox5.TabIndex = 42
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(212, 227)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 43
        Me.Label6.Text = "Status"
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.Color.White
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Location = New System.Drawing.Point(270, 224)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(240, 20)
        Me.TextBox4.TabIndex = 44
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(518, 227)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 16)
        Me.Label5.TabIndex = 45
        Me.Label5.Text = "Kopien"
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.Color.White
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Location = New System.Drawing.Point(580, 224)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(50, 20)
        Me.TextBox3.TabIndex = 46
        Me.TextBox3.Text = "0"
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Button5.Location = New System.Drawing.Point(640, 222)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(100, 44)
        Me.Button5.TabIndex = 47
        Me.Button5.Text = "Status"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar2.Location = New System.Drawing.Point(750, 223)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(236, 20)
        Me.ProgressBar2.TabIndex = 48
        '
        'Progress_2
        '
        Me.Progress_2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.Progress_2.Location = New System.Drawing.Point(750, 247)
        Me.Progress_2.Name = "Progress_2"
        Me.Progress_2.Size = New System.Drawing.Size(236, 18)
        Me.Progress_2.TabIndex = 49
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(992, 226)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(70, 16)
        Me.Label28.TabIndex = 50
        Me.Label28.Text = ""
        '
        'PictureBox9
        '
        Me.PictureBox9.Location = New System.Drawing.Point(1064, 228)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox9.TabIndex = 51
        Me.PictureBox9.TabStop = False
        Me.PictureBox9.Visible = False
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(8, 278)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(58, 18)
        Me.Label11.TabIndex = 52
        Me.Label11.Text = "Port 3"
        '
        'Button19
        '
        Me.Button19.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button19.Location = New System.Drawing.Point(68, 275)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(22, 22)
        Me.Button19.TabIndex = 53
        Me.Button19.UseVisualStyleBackColor = False
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(94, 276)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(110, 20)
        Me.TextBox8.TabIndex = 54
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(212, 279)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 55
        Me.Label10.Text = "Status"
        '
        'TextBox7
        '
        Me.TextBox7.BackColor = System.Drawing.Color.White
        Me.TextBox7.ReadOnly = True
        Me.TextBox7.Location = New System.Drawing.Point(270, 276)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(240, 20)
        Me.TextBox7.TabIndex = 56
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(518, 279)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 16)
        Me.Label9.TabIndex = 57
        Me.Label9.Text = "Kopien"
        '
        'TextBox6
        '
        Me.TextBox6.BackColor = System.Drawing.Color.White
        Me.TextBox6.ReadOnly = True
        Me.TextBox6.Location = New System.Drawing.Point(580, 276)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(50, 20)
        Me.TextBox6.TabIndex = 58
        Me.TextBox6.Text = "0"
        Me.TextBox6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Button7.Location = New System.Drawing.Point(640, 274)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(100, 44)
        Me.Button7.TabIndex = 59
        Me.Button7.Text = "Status"
        Me.Button7.UseVisualStyleBackColor = False
        '
        'ProgressBar3
        '
        Me.ProgressBar3.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar3.Location = New System.Drawing.Point(750, 275)
        Me.ProgressBar3.Name = "ProgressBar3"
        Me.ProgressBar3.Size = New System.Drawing.Size(236, 20)
        Me.ProgressBar3.TabIndex = 60
        '
        'Progress_3
        '
        Me.Progress_3.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.Progress_3.Location = New System.Drawing.Point(750, 299)
        Me.Progress_3.Name = "Progress_3"
        Me.Progress_3.Size = New System.Drawing.Size(236, 18)
        Me.Progress_3.TabIndex = 61
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(992, 278)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(70, 16)
        Me.Label29.TabIndex = 62
        Me.Label29.Text = ""
        '
        'PictureBox10
        '
        Me.PictureBox10.Location = New System.Drawing.Point(1064, 280)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox10.TabIndex = 63
        Me.PictureBox10.TabStop = False
        Me.PictureBox10.Visible = False
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(8, 330)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(58, 18)
        Me.Label15.TabIndex = 64
        Me.Label15.Text = "Port 4"
        '
        'Button20
        '
        Me.Button20.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button20.Location = New System.Drawing.Point(68, 327)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(22, 22)
        Me.Button20.TabIndex = 65
        Me.Button20.UseVisualStyleBackColor = False
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(94, 328)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(110, 20)
        Me.TextBox11.TabIndex = 66
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(212, 331)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 16)
        Me.Label14.TabIndex = 67
        Me.Label14.Text = "Status"
        '
        'TextBox10
        '
        Me.TextBox10.BackColor = System.Drawing.Color.White
        Me.TextBox10.ReadOnly = True
        Me.TextBox10.Location = New System.Drawing.Point(270, 328)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(240, 20)
        Me.TextBox10.TabIndex = 68
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(518, 331)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(60, 16)
        Me.Label13.TabIndex = 69
        Me.Label13.Text = "Kopien"
        '
        'TextBox9
        '
        Me.TextBox9.BackColor = System.Drawing.Color.White
        Me.TextBox9.ReadOnly = True
        Me.TextBox9.Location = New System.Drawing.Point(580, 328)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(50, 20)
        Me.TextBox9.TabIndex = 70
        Me.TextBox9.Text = "0"
        Me.TextBox9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Button9.Location = New System.Drawing.Point(640, 326)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(100, 44)
        Me.Button9.TabIndex = 71
        Me.Button9.Text = "Status"
        Me.Button9.UseVisualStyleBackColor = False
        '
        'ProgressBar4
        '
        Me.ProgressBar4.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar4.Location = New System.Drawing.Point(750, 327)
        Me.ProgressBar4.Name = "ProgressBar4"
        Me.ProgressBar4.Size = New System.Drawing.Size(236, 20)
        Me.ProgressBar4.TabIndex = 72
        '
        'Progress_4
        '
        Me.Progress_4.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.Progress_4.Location = New System.Drawing.Point(750, 351)
        Me.Progress_4.Name = "Progress_4"
        Me.Progress_4.Size = New System.Drawing.Size(236, 18)
        Me.Progress_4.TabIndex = 73
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(992, 330)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(70, 16)
        Me.Label42.TabIndex = 74
        Me.Label42.Text = ""
        '
        'PictureBox11
        '
        Me.PictureBox11.Location = New System.Drawing.Point(1064, 332)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox11.TabIndex = 75
        Me.PictureBox11.TabStop = False
        Me.PictureBox11.Visible = False
        '
        'Label40
        '
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(8, 382)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(58, 18)
        Me.Label40.TabIndex = 76
        Me.Label40.Text = "Port 5"
        '
        'Button24
        '
        Me.Button24.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button24.Location = New System.Drawing.Point(68, 379)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(22, 22)
        Me.Button24.TabIndex = 77
        Me.Button24.UseVisualStyleBackColor = False
        '
        'TextBox35
        '
        Me.TextBox35.Location = New System.Drawing.Point(94, 380)
        Me.TextBox35.Name = "TextBox35"
        Me.TextBox35.Size = New System.Drawing.Size(110, 20)
        Me.TextBox35.TabIndex = 78
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(212, 383)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(56, 16)
        Me.Label39.TabIndex = 79
        Me.Label39.Text = "Status"
        '
        'TextBox34
        '
        Me.TextBox34.BackColor = System.Drawing.Color.White
        Me.TextBox34.ReadOnly = True
        Me.TextBox34.Location = New System.Drawing.Point(270, 380)
        Me.TextBox34.Name = "TextBox34"
        Me.TextBox34.Size = New System.Drawing.Size(240, 20)
        Me.TextBox34.TabIndex = 80
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(518, 383)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(60, 16)
        Me.Label38.TabIndex = 81
        Me.Label38.Text = "Kopien"
        '
        'TextBox33
        '
        Me.TextBox33.BackColor = System.Drawing.Color.White
        Me.TextBox33.ReadOnly = True
        Me.TextBox33.Location = New System.Drawing.Point(580, 380)
        Me.TextBox33.Name = "TextBox33"
        Me.TextBox33.Size = New System.Drawing.Size(50, 20)
        Me.TextBox33.TabIndex = 82
        Me.TextBox33.Text = "0"
        Me.TextBox33.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button31
        '
        Me.Button31.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Button31.Location = New System.Drawing.Point(640, 378)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(100, 44)
        Me.Button31.TabIndex = 83
        Me.Button31.Text = "Status"
        Me.Button31.UseVisualStyleBackColor = False
        '
        'ProgressBar8
        '
        Me.ProgressBar8.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar8.Location = New System.Drawing.Point(750, 379)
        Me.ProgressBar8.Name = "ProgressBar8"
        Me.ProgressBar8.Size = New System.Drawing.Size(236, 20)
        Me.ProgressBar8.TabIndex = 84
        '
        'Progress_5
        '
        Me.Progress_5.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.Progress_5.Location = New System.Drawing.Point(750, 403)
        Me.Progress_5.Name = "Progress_5"
        Me.Progress_5.Size = New System.Drawing.Size(236, 18)
        Me.Progress_5.TabIndex = 85
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(992, 382)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(70, 16)
        Me.Label43.TabIndex = 86
        Me.Label43.Text = ""
        '
        'PictureBox12
        '
        Me.PictureBox12.Location = New System.Drawing.Point(1064, 384)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox12.TabIndex = 87
        Me.PictureBox12.TabStop = False
        Me.PictureBox12.Visible = False
        '
        'Label36
        '
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(8, 434)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(58, 18)
        Me.Label36.TabIndex = 88
        Me.Label36.Text = "Port 6"
        '
        'Button23
        '
        Me.Button23.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button23.Location = New System.Drawing.Point(68, 431)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(22, 22)
        Me.Button23.TabIndex = 89
        Me.Button23.UseVisualStyleBackColor = False
        '
        'TextBox32
        '
        Me.TextBox32.Location = New System.Drawing.Point(94, 432)
        Me.TextBox32.Name = "TextBox32"
        Me.TextBox32.Size = New System.Drawing.Size(110, 20)
        Me.TextBox32.TabIndex = 90
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(212, 435)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(56, 16)
        Me.Label35.TabIndex = 91
        Me.Label35.Text = "Status"
        '
        'TextBox31
        '
        Me.TextBox31.BackColor = System.Drawing.Color.White
        Me.TextBox31.ReadOnly = True
        Me.TextBox31.Location = New System.Drawing.Point(270, 432)
        Me.TextBox31.Name = "TextBox31"
        Me.TextBox31.Size = New System.Drawing.Size(240, 20)
        Me.TextBox31.TabIndex = 92
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(518, 435)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(60, 16)
        Me.Label34.TabIndex = 93
        Me.Label34.Text = "Kopien"
        '
        'TextBox30
        '
        Me.TextBox30.BackColor = System.Drawing.Color.White
        Me.TextBox30.ReadOnly = True
        Me.TextBox30.Location = New System.Drawing.Point(580, 432)
        Me.TextBox30.Name = "TextBox30"
        Me.TextBox30.Size = New System.Drawing.Size(50, 20)
        Me.TextBox30.TabIndex = 94
        Me.TextBox30.Text = "0"
        Me.TextBox30.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button29
        '
        Me.Button29.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Button29.Location = New System.Drawing.Point(640, 430)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(100, 44)
        Me.Button29.TabIndex = 95
        Me.Button29.Text = "Status"
        Me.Button29.UseVisualStyleBackColor = False
        '
        'ProgressBar7
        '
        Me.ProgressBar7.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar7.Location = New System.Drawing.Point(750, 431)
        Me.ProgressBar7.Name = "ProgressBar7"
        Me.ProgressBar7.Size = New System.Drawing.Size(236, 20)
        Me.ProgressBar7.TabIndex = 96
        '
        'Progress_6
        '
        Me.Progress_6.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.Progress_6.Location = New System.Drawing.Point(750, 455)
        Me.Progress_6.Name = "Progress_6"
        Me.Progress_6.Size = New System.Drawing.Size(236, 18)
        Me.Progress_6.TabIndex = 97
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(992, 434)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(70, 16)
        Me.Label44.TabIndex = 98
        Me.Label44.Text = ""
        '
        'PictureBox13
        '
        Me.PictureBox13.Location = New System.Drawing.Point(1064, 436)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox13.TabIndex = 99
        Me.PictureBox13.TabStop = False
        Me.PictureBox13.Visible = False
        '
        'Label32
        '
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(8, 486)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(58, 18)
        Me.Label32.TabIndex = 100
        Me.Label32.Text = "Port 7"
        '
        'Button22
        '
        Me.Button22.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button22.Location = New System.Drawing.Point(68, 483)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(22, 22)
        Me.Button22.TabIndex = 101
        Me.Button22.UseVisualStyleBackColor = False
        '
        'TextBox29
        '
        Me.TextBox29.Location = New System.Drawing.Point(94, 484)
        Me.TextBox29.Name = "TextBox29"
        Me.TextBox29.Size = New System.Drawing.Size(110, 20)
        Me.TextBox29.TabIndex = 102
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(212, 487)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(56, 16)
        Me.Label31.TabIndex = 103
        Me.Label31.Text = "Status"
        '
        'TextBox28
        '
        Me.TextBox28.BackColor = System.Drawing.Color.White
        Me.TextBox28.ReadOnly = True
        Me.TextBox28.Location = New System.Drawing.Point(270, 484)
        Me.TextBox28.Name = "TextBox28"
        Me.TextBox28.Size = New System.Drawing.Size(240, 20)
        Me.TextBox28.TabIndex = 104
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(518, 487)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(60, 16)
        Me.Label30.TabIndex = 105
        Me.Label30.Text = "Kopien"
        '
        'TextBox27
        '
        Me.TextBox27.BackColor = System.Drawing.Color.White
        Me.TextBox27.ReadOnly = True
        Me.TextBox27.Location = New System.Drawing.Point(580, 484)
        Me.TextBox27.Name = "TextBox27"
        Me.TextBox27.Size = New System.Drawing.Size(50, 20)
        Me.TextBox27.TabIndex = 106
        Me.TextBox27.Text = "0"
        Me.TextBox27.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button27
        '
        Me.Button27.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Button27.Location = New System.Drawing.Point(640, 482)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(100, 44)
        Me.Button27.TabIndex = 107
        Me.Button27.Text = "Status"
        Me.Button27.UseVisualStyleBackColor = False
        '
        'ProgressBar6
        '
        Me.ProgressBar6.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar6.Location = New System.Drawing.Point(750, 483)
        Me.ProgressBar6.Name = "ProgressBar6"
        Me.ProgressBar6.Size = New System.Drawing.Size(236, 20)
        Me.ProgressBar6.TabIndex = 108
        '
        'Progress_7
        '
        Me.Progress_7.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.Progress_7.Location = New System.Drawing.Point(750, 507)
        Me.Progress_7.Name = "Progress_7"
        Me.Progress_7.Size = New System.Drawing.Size(236, 18)
        Me.Progress_7.TabIndex = 109
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(992, 486)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(70, 16)
        Me.Label45.TabIndex = 110
        Me.Label45.Text = ""
        '
        'PictureBox14
        '
        Me.PictureBox14.Location = New System.Drawing.Point(1064, 488)
        Me.PictureBox14.Name = "PictureBox14"
        Me.PictureBox14.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox14.TabIndex = 111
        Me.PictureBox14.TabStop = False
        Me.PictureBox14.Visible = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button8.Location = New System.Drawing.Point(68, 535)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(22, 22)
        Me.Button8.TabIndex = 112
        Me.Button8.UseVisualStyleBackColor = False
        '
        'TextBox25
        '
        Me.TextBox25.Location = New System.Drawing.Point(94, 536)
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(110, 20)
        Me.TextBox25.TabIndex = 113
        '
        'TextBox24
        '
        Me.TextBox24.BackColor = System.Drawing.Color.White
        Me.TextBox24.ReadOnly = True
        Me.TextBox24.Location = New System.Drawing.Point(270, 536)
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(240, 20)
        Me.TextBox24.TabIndex = 114
        '
        'TextBox22
        '
        Me.TextBox22.BackColor = System.Drawing.Color.White
        Me.TextBox22.ReadOnly = True
        Me.TextBox22.Location = New System.Drawing.Point(580, 536)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(50, 20)
        Me.TextBox22.TabIndex = 115
        Me.TextBox22.Text = "0"
        Me.TextBox22.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button21
        '
        Me.Button21.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Button21.Location = New System.Drawing.Point(640, 534)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(100, 44)
        Me.Button21.TabIndex = 116
        Me.Button21.Text = "Port 8"
        Me.Button21.UseVisualStyleBackColor = False
        '
        'ProgressBar13
        '
        Me.ProgressBar13.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar13.Location = New System.Drawing.Point(750, 535)
        Me.ProgressBar13.Name = "ProgressBar13"
        Me.ProgressBar13.Size = New System.Drawing.Size(236, 20)
        Me.ProgressBar13.TabIndex = 117
        '
        'ProgressBar10
        '
        Me.ProgressBar10.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar10.Location = New System.Drawing.Point(750, 559)
        Me.ProgressBar10.Name = "ProgressBar10"
        Me.ProgressBar10.Size = New System.Drawing.Size(236, 18)
        Me.ProgressBar10.TabIndex = 118
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(992, 538)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(70, 16)
        Me.Label33.TabIndex = 119
        Me.Label33.Text = ""
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(1064, 540)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox3.TabIndex = 120
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.Visible = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button6.Location = New System.Drawing.Point(68, 587)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(22, 22)
        Me.Button6.TabIndex = 121
        Me.Button6.UseVisualStyleBackColor = False
        '
        'TextBox21
        '
        Me.TextBox21.Location = New System.Drawing.Point(94, 588)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(110, 20)
        Me.TextBox21.TabIndex = 122
        '
        'TextBox20
        '
        Me.TextBox20.BackColor = System.Drawing.Color.White
        Me.TextBox20.ReadOnly = True
        Me.TextBox20.Location = New System.Drawing.Point(270, 588)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(240, 20)
        Me.TextBox20.TabIndex = 123
        '
        'TextBox19
        '
        Me.TextBox19.BackColor = System.Drawing.Color.White
        Me.TextBox19.ReadOnly = True
        Me.TextBox19.Location = New System.Drawing.Point(580, 588)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(50, 20)
        Me.TextBox19.TabIndex = 124
        Me.TextBox19.Text = "0"
        Me.TextBox19.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button11
        '
        Me.Button11.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Button11.Location = New System.Drawing.Point(640, 586)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(100, 44)
        Me.Button11.TabIndex = 125
        Me.Button11.Text = "Port 9"
        Me.Button11.UseVisualStyleBackColor = False
        '
        'ProgressBar12
        '
        Me.ProgressBar12.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar12.Location = New System.Drawing.Point(750, 587)
        Me.ProgressBar12.Name = "ProgressBar12"
        Me.ProgressBar12.Size = New System.Drawing.Size(236, 20)
        Me.ProgressBar12.TabIndex = 126
        '
        'ProgressBar9
        '
        Me.ProgressBar9.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar9.Location = New System.Drawing.Point(750, 611)
        Me.ProgressBar9.Name = "ProgressBar9"
        Me.ProgressBar9.Size = New System.Drawing.Size(236, 18)
        Me.ProgressBar9.TabIndex = 127
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(992, 590)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(70, 16)
        Me.Label16.TabIndex = 128
        Me.Label16.Text = ""
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(1064, 592)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox2.TabIndex = 129
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button1.Location = New System.Drawing.Point(68, 639)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(22, 22)
        Me.Button1.TabIndex = 130
        Me.Button1.UseVisualStyleBackColor = False
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(94, 640)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(110, 20)
        Me.TextBox18.TabIndex = 131
        '
        'TextBox17
        '
        Me.TextBox17.BackColor = System.Drawing.Color.White
        Me.TextBox17.ReadOnly = True
        Me.TextBox17.Location = New System.Drawing.Point(270, 640)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(240, 20)
        Me.TextBox17.TabIndex = 132
        '
        'TextBox16
        '
        Me.TextBox16.BackColor = System.Drawing.Color.White
        Me.TextBox16.ReadOnly = True
        Me.TextBox16.Location = New System.Drawing.Point(580, 640)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(50, 20)
        Me.TextBox16.TabIndex = 133
        Me.TextBox16.Text = "0"
        Me.TextBox16.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Button10.Location = New System.Drawing.Point(640, 638)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(100, 44)
        Me.Button10.TabIndex = 134
        Me.Button10.Text = "Port 10"
        Me.Button10.UseVisualStyleBackColor = False
        '
        'ProgressBar11
        '
        Me.ProgressBar11.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar11.Location = New System.Drawing.Point(750, 639)
        Me.ProgressBar11.Name = "ProgressBar11"
        Me.ProgressBar11.Size = New System.Drawing.Size(236, 20)
        Me.ProgressBar11.TabIndex = 135
        '
        'ProgressBar5
        '
        Me.ProgressBar5.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar5.Location = New System.Drawing.Point(750, 663)
        Me.ProgressBar5.Name = "ProgressBar5"
        Me.ProgressBar5.Size = New System.Drawing.Size(236, 18)
        Me.ProgressBar5.TabIndex = 136
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(992, 642)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(70, 16)
        Me.Label12.TabIndex = 137
        Me.Label12.Text = ""
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(1064, 644)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox1.TabIndex = 138
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'TextBox23
        '
        Me.TextBox23.BackColor = System.Drawing.Color.White
        Me.TextBox23.Multiline = True
        Me.TextBox23.ReadOnly = True
        Me.TextBox23.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox23.Location = New System.Drawing.Point(8, 694)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(744, 56)
        Me.TextBox23.TabIndex = 139
        Me.TextBox23.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(760, 694)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(124, 56)
        Me.Button4.TabIndex = 140
        Me.Button4.Text = "Verify"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Button15
        '
        Me.Button15.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Button15.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button15.ForeColor = System.Drawing.Color.White
        Me.Button15.Location = New System.Drawing.Point(892, 694)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(200, 56)
        Me.Button15.TabIndex = 141
        Me.Button15.Text = "Start  <F12>"
        Me.Button15.UseVisualStyleBackColor = False
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.Location = New System.Drawing.Point(212, 168)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(880, 512)
        Me.ListBox1.TabIndex = 142
        Me.ListBox1.Visible = False
        '
        'Form1_10_Port
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1100, 758)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.TextBox23)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ProgressBar5)
        Me.Controls.Add(Me.ProgressBar11)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.TextBox16)
        Me.Controls.Add(Me.TextBox17)
        Me.Controls.Add(Me.TextBox18)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.ProgressBar9)
        Me.Controls.Add(Me.ProgressBar12)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.TextBox19)
        Me.Controls.Add(Me.TextBox20)
        Me.Controls.Add(Me.TextBox21)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.ProgressBar10)
        Me.Controls.Add(Me.ProgressBar13)
        Me.Controls.Add(Me.Button21)
        Me.Controls.Add(Me.TextBox22)
        Me.Controls.Add(Me.TextBox24)
        Me.Controls.Add(Me.TextBox25)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.PictureBox14)
        Me.Controls.Add(Me.Label45)
        Me.Controls.Add(Me.Progress_7)
        Me.Controls.Add(Me.ProgressBar6)
        Me.Controls.Add(Me.Button27)
        Me.Controls.Add(Me.TextBox27)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.TextBox28)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.TextBox29)
        Me.Controls.Add(Me.Button22)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.PictureBox13)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.Progress_6)
        Me.Controls.Add(Me.ProgressBar7)
        Me.Controls.Add(Me.Button29)
        Me.Controls.Add(Me.TextBox30)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.TextBox31)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.TextBox32)
        Me.Controls.Add(Me.Button23)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.PictureBox12)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.Progress_5)
        Me.Controls.Add(Me.ProgressBar8)
        Me.Controls.Add(Me.Button31)
        Me.Controls.Add(Me.TextBox33)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.TextBox34)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.TextBox35)
        Me.Controls.Add(Me.Button24)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.PictureBox11)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.Progress_4)
        Me.Controls.Add(Me.ProgressBar4)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TextBox11)
        Me.Controls.Add(Me.Button20)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.PictureBox10)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Progress_3)
        Me.Controls.Add(Me.ProgressBar3)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.PictureBox9)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Progress_2)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.progress_1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.laufwerk1)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label57)
        Me.Controls.Add(Me.loadbal_grün)
        Me.Controls.Add(Me.Label56)
        Me.Controls.Add(Me.Label48)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1_10_Port"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "7xCopyBox 3.0 V2+"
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
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Timer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents kopiertimer As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Timers.Timer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
