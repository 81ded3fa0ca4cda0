' Prepares the main form at startup: it loads the language texts, then reads oem.ini, copybox.ini,
' copybox1.ini, registri.dat and counter.dat in that order, and counter.dat can override checkbox
' states that copybox.ini set. Paths from those files choose the master folder, which
' masterdaten_ermitteln walks recursively, filling shared counters. Form1_Load then turns those
' counters into the file, folder and size displays and the progress bar ranges. The counters must
' be zeroed before the walk because it only adds to them. Any runtime error in the load routine
' shows a message and ends the program.
Imports System.IO
Imports System.Management
Imports System.Management.ManagementObjectSearcher
Imports System.Threading
Imports System.Reflection
Imports System.Environment

Partial Public Class Form1 : Inherits System.Windows.Forms.Form

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every failure below, including a matched key with no "=" value, lands at fehler, which
        ' shows the message and terminates the whole application.
        On Error GoTo fehler
        ' Turns off the cross-thread check, so controls can be touched from other threads without
        ' an exception being thrown.
        Control.CheckForIllegalCrossThreadCalls = False

        cpc_convert = True

        Dim args() As String
        args = System.Environment.GetCommandLineArgs()


        Dim versions_nummer As String
        Dim teile_() As String

        versions_nummer = Reflection.Assembly.GetExecutingAssembly.FullName
        Dim o_ As Object

        ' An assembly FullName has the form "Name, Version=a.b.c.d, Culture=..., ...", so field 1
        ' is " Version=a.b.c.d" with its leading space; o_ keeps that text for the window title.
        o_ = versions_nummer.Split(",")(1)

        teile_ = Split(o_, "=")

        ' Split on "=" gives two parts when a value is present, and versions_nr gets the part
        ' after it; otherwise "-" is used.
        If UBound(teile_) > 0 Then
            versions_nr = teile_(1)
        Else
            versions_nr = "-"
        End If

        kopie_start = "off"

        kopie_start_nr = 0

        Dim i As Long

        For i = 1 To 7
            portstatus(i) = 0
        Next

        PROG_ID = "1"
        contentpfad = System.Windows.Forms.Application.StartupPath
        masterpfad = ""
        mastering_auswahl = "dateistruktur"

        mmp_ = "0"
        driveini = "0"
        Label26.Text = "standby"
        Produktionsstatus = "standby"

        hub_abfrage = 1

        Label46.Text = ""

        ' Timer counts seconds since midnight, so the stored time starts about 50000 seconds in
        ' the past.
        Tasten_Zeit = Timer - 50000

        Label47.Text = ""

        ' Loads the language table before anything below reads sprachdatei entries.
        sprachversion()

        Dim x As String
        Dim y As Integer
        Dim n As Long

        n = 1

        oemversion = "false"

        n = 2

        Dim k As String, u As String

        k = "c:"

        USB_SN_LOG = "1"

        copy_anzahl_vorgabe = 1

        laufwerk1.Text = ""
        TextBox5.Text = ""
        TextBox8.Text = ""
        TextBox11.Text = ""
        TextBox35.Text = ""
        TextBox32.Text = ""
        TextBox29.Text = ""

        ' Input reads comma- or line-delimited fields, so each field is tested on its own; oem_
        ' counts the "oem" and "oemkey" fields and can reach 2 when both are present.
        If File.Exists(Application.StartupPath & "\oem.ini") Then
            oem_ = 0
            ProjektPfad = ""
            FileOpen(1, Application.StartupPath & "\oem.ini", OpenMode.Input)

            Do Until EOF(1)
                Input(1, x)
                If x = "oem" Then oem_ += 1
                If x = "oemkey" Then oem_ += 1

                teile_ = Split(x, "=")

                ' A PROJEKTPFAD entry sets the project path and also sets cpc_volume; a CPC
                ' SYNCHRON entry switches off the default cpc_convert = True.
                If UCase(Trim(teile_(0))) = "PROJEKTPFAD" Then
                    ProjektPfad = Trim(teile_(1))
                    cpc_volume = True
                End If

                If UCase(Trim(teile_(0))) = "CPC SYNCHRON" Then
                    cpc_convert = False
                End If

            Loop
            FileClose(1)

            ' One or more OEM markers reveals the extra button and menu items; the count itself is
            ' used later for the title suffix and for whether startstick runs.
            If oem_ > 0 Then
                oemversion = "true"
                Button4.Visible = True
                MenuItem20.Visible = True
                MenuItem21.Checked = False
                MenuItem29.Checked = False
                MenuItem16.Visible = True
                MenuItem21.Visible = True
                MenuItem29.Visible = True
            End If
        End If
        VolumeName = ""
        Label1.Text = ""
        Dim loadenabled_condition As String
        Label1.Text = ""

        loadenabled_condition = "on"


        ' With no copybox.ini, the Else branch writes one with default values.
        If File.Exists(Application.StartupPath & "\copybox.ini") Then

            FileOpen(1, Application.StartupPath & "\copybox.ini", OpenMode.Input)

            Do Until EOF(1)
                Input(1, x)

                ' A "$$$" field stops parsing, closes the file and jumps into the Else branch.
                ' That rewrites copybox.ini with defaults and skips the volume-name lookup below.
                If x = "$$$" Then
                    FileClose(1)
                    GoTo iniende
                End If

                teile_ = Split(x, "=")

                If UCase(Trim(teile_(0))) = "MASTERPFAD" Then
                    masterpfad = Trim(teile_(1))
                End If

                If UCase(Trim(teile_(0))) = "PROG_ID" Then
                    PROG_ID = Trim(teile_(1))
                End If

                If UCase(Trim(teile_(0))) = "CONTENTPFAD" Then
                    contentpfad = Trim(teile_(1))
                End If

                ' CONTENT is kept as text and only the exact value "false" is acted on, at the
                ' check after the loop.
                If UCase(Trim(teile_(0))) = "CONTENT" Then
                    contenttrue = Trim(teile_(1))
                End If

                If UCase(Trim(teile_(0))) = "FORMAT" Then
                    DriveFormat_system = Trim(teile_(1))
                End If

                If UCase(Trim(teile_(0))) = "DEBUG" Then
                    protokoll_2 = Trim(teile_(1))
                End If

                If UCase(Trim(teile_(0))) = "ONLINE" Then
                    loadenabled_condition = Trim(teile_(1))
                End If

                If UCase(Trim(teile_(0))) = "FV" Then
                    If Trim(teile_(1)) = "1" Then
                        CheckBox1.Checked = True
                    Else
                        CheckBox1.Checked = False
                    End If
                End If

                If UCase(Trim(teile_(0))) = "FF" Then
                    If Trim(teile_(1)) = "1" Then
                        CheckBox3.Checked = True
                    Else
                        CheckBox3.Checked = False
                    End If
                End If
            Loop
            FileClose(1)

            ' Falls back to the content path when oem.ini gave no project path.
            If ProjektPfad = "" Then ProjektPfad = contentpfad

            ' CONTENT=false discards any CONTENTPFAD entry and uses the program folder instead.
            If contenttrue = "false" Then
                contentpfad = System.Windows.Forms.Application.StartupPath
            End If

            If masterpfad = "" Then
                masterpfad = "Temp\"
            End If

            y = FreeFile()

            ' masterpfad is expected to end with a separator, so Left(..., Len - 1) strips it to
            ' the bare folder name, e.g. "Temp\" gives "Temp.dat" in the info folder under
            ' ProjektPfad; the first line of that file is the volume name.
            If File.Exists(ProjektPfad & "\" & "7xCopyBox_info" & "\" & Strings.Left(masterpfad, Len(masterpfad) - 1) & ".dat") Then
                FileOpen(y, ProjektPfad & "\" & "7xCopyBox_info" & "\" & Strings.Left(masterpfad, Len(masterpfad) - 1) & ".dat", OpenMode.Input)
                x = LineInput(y)
                FileClose(y)
                VolumeName = x
            Else
                ' Without that .dat file, the volume name is taken from the fourth line of
                ' ucb.info inside the master folder; the three lines before it are read and
                ' discarded.
                If File.Exists(contentpfad & "/" & "Masterdaten" & "/" & Strings.Left(masterpfad, Len(masterpfad) - 1) & "\" & "ucb.info") Then
                    FileOpen(y, contentpfad & "/" & "Masterdaten" & "/" & Strings.Left(masterpfad, Len(masterpfad) - 1) & "\" & "ucb.info", OpenMode.Input)
                    x = LineInput(y)
                    x = LineInput(y)
                    x = LineInput(y)
                    x = LineInput(y)
                    FileClose(y)
                    VolumeName = x
                End If
            End If

            Label1.Text = VolumeName

        Else
iniende:
            ' The defaults written here match the values the reader above understands: MASTERPFAD,
            ' CONTENTPFAD, PROG_ID, FORMAT, FV and FF.
            FileOpen(1, System.Windows.Forms.Application.StartupPath & "\copybox.ini", OpenMode.Output)
            PrintLine(1, "MASTERPFAD= Temp\")
            PrintLine(1, "CONTENTPFAD=" & System.Windows.Forms.Application.StartupPath)
            PrintLine(1, "PROG_ID=1")
            PrintLine(1, "FORMAT=FAT32")
            PrintLine(1, "FV=0")
            PrintLine(1, "FF=0")
            FileClose(1)

            CheckBox1.Checked = False
            CheckBox3.Checked = False
        End If


        n = 3
        ' USB_SN_LOG keeps its default "1" unless copybox1.ini sets it; that value decides whether
        ' usb_startkonfiguration runs further down.
        If File.Exists(Application.StartupPath & "\copybox1.ini") Then
            FileOpen(1, Application.StartupPath & "\copybox1.ini", OpenMode.Input)
            Do Until EOF(1)
                Input(1, x)
                teile_ = Split(x, "=")

                If UCase(Trim(teile_(0))) = "USB_SN_LOG" Then
                    USB_SN_LOG = Trim(teile_(1))
                End If
            Loop
            FileClose(1)
        End If

        ' The relative name resolves against the current working directory, not the program
        ' folder. The loop stores at most six entries in reg_kennung(1) to reg_kennung(6), because
        ' it stops once i passes 5.
        If File.Exists("registri.dat") Then
            i = 0
            FileOpen(8, "registri.dat", OpenMode.Input)
            Do Until EOF(8) Or i > 5
                i += 1
                Input(8, u)
                reg_kennung(i) = u
            Loop
            FileClose(8)
        End If

        n = 4

        n = 5

        If masterpfad = "" Then
            masterpfad = "Temp\"
        End If

        ' Creates the folder tree the later scan and file lookups expect; the master folder must
        ' exist before masterdaten_ermitteln, since GetFiles on a missing directory throws.
        If Not Directory.Exists(contentpfad & "\Masterdaten") Then
            Directory.CreateDirectory(contentpfad & "\Masterdaten")
        End If

        If Not Directory.Exists(contentpfad & "\7xCopyBox_info") Then
            Directory.CreateDirectory(contentpfad & "\7xCopyBox_info")
        End If

        If Not Directory.Exists(contentpfad & "\Masterdaten\" & masterpfad) Then
            Directory.CreateDirectory(contentpfad & "\Masterdaten\" & masterpfad)
        End If

        If Not Directory.Exists(System.Windows.Forms.Application.StartupPath & "\response") Then
            Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath & "\response")
        End If

        n = 6

        Label20.Text = Strings.Left(masterpfad, Len(masterpfad) - 1)

        ' masterpfad already ends with a separator, so quellpfad ends with one too and file names
        ' can be appended directly.
        quellpfad = contentpfad & "\masterdaten\" & masterpfad

        menge = 0
        Button2.BackColor = Color.FromArgb(244, 240, 225)
        Button5.BackColor = Color.FromArgb(244, 240, 225)
        Button7.BackColor = Color.FromArgb(244, 240, 225)
        Button9.BackColor = Color.FromArgb(244, 240, 225)
        Button27.BackColor = Color.FromArgb(244, 240, 225)
        Button29.BackColor = Color.FromArgb(244, 240, 225)
        Button31.BackColor = Color.FromArgb(244, 240, 225)
        Button15.BackColor = Color.FromArgb(0, 70, 160)
        Button15.ForeColor = Color.FromArgb(255, 255, 255)
        ' These three totals are only ever added to by masterdaten_ermitteln, so they must be
        ' reset before the scan.
        dateianzahl = 0
        dateispeicher = 0
        ordneranzahl = 0

        n = 7

        masterdaten_ermitteln(New DirectoryInfo(quellpfad))

        ' When ucb.img is present in the master folder, CheckBox3 is unchecked and locked.
        If File.Exists(quellpfad & "ucb.img") And File.Exists(quellpfad & "ucb.img") Then
            Label47.Text = sprachdatei(69)
            CheckBox3.Enabled = False
            CheckBox3.Checked = False
        Else
            Label47.Text = sprachdatei(71)
            CheckBox3.Enabled = True
        End If

        mmp_ = "0"
        MenuItem22.Checked = False
        Label46.Visible = False
        Label46.Text = ""

        TextBox12.Text = ordneranzahl
        TextBox13.Text = dateianzahl

        ' The unit is chosen by the digit count of the whole-byte total. For example, 2500000 has
        ' 7 digits, so it shows as 2500000/1024/1024 = 2.38 MB. Each later test overrides the
        ' earlier ones, so the largest threshold passed wins.
        dateispeicher_ = Fix(dateispeicher)

        If Len(dateispeicher_) <= 3 Then
            Label18.Text = "Byte"
            textbox14.Text = Format(dateispeicher, "0.00")
        End If

        If Len(dateispeicher_) > 3 Then
            Label18.Text = "KB"
            textbox14.Text = Format(dateispeicher / 1024, "0.00")
        End If

        If Len(dateispeicher_) > 6 Then
            Label18.Text = "MB"
            textbox14.Text = Format(dateispeicher / 1024 / 1024, "0.00")
        End If

        If Len(dateispeicher_) > 9 Then
            Label18.Text = "GB"
            textbox14.Text = Format(dateispeicher / 1024 / 1024 / 1024, "0.00")
        End If

        ' Format follows the current culture and may produce a decimal comma; only the first comma
        ' is replaced, giving a dot-separated display such as "2.38".
        textbox14.Text = Replace(textbox14.Text, ",", ".", 1)
        TextBox12.Refresh()
        TextBox13.Refresh()
        textbox14.Refresh()
        ProgressBar1.Minimum = 0
        ProgressBar2.Minimum = 0
        ProgressBar3.Minimum = 0
        ProgressBar4.Minimum = 0
        ProgressBar6.Minimum = 0
        ProgressBar7.Minimum = 0
        ProgressBar8.Minimum = 0
        ' Every progress bar counts up to the number of master files, so one step per copied file
        ' fills it exactly.
        ProgressBar1.Maximum = Int(TextBox13.Text)
        ProgressBar2.Maximum = Int(TextBox13.Text)
        ProgressBar3.Maximum = Int(TextBox13.Text)
        ProgressBar4.Maximum = Int(TextBox13.Text)
        ProgressBar6.Maximum = Int(TextBox13.Text)
        ProgressBar7.Maximum = Int(TextBox13.Text)
        ProgressBar8.Maximum = Int(TextBox13.Text)
        n = 8

        If USB_SN_LOG = "1" Then
            usb_startkonfiguration()
        End If

        ' startstick runs unless both OEM markers were found in oem.ini.
        If oem_ < 2 Then
            startstick()
        End If

        Dim Dokument3 As String

        zähler_reset()

        If File.Exists(Application.StartupPath & "\counter.dat") Then
            FileOpen(1, Application.StartupPath & "\counter.dat", OpenMode.Input)
            Input(1, Dokument3)
            FileClose(1)
            teile_ = Split(Dokument3, ";")

            ' counter.dat must hold exactly eleven ";"-separated fields. Fields 0 to 7 go to the
            ' counter text boxes, 8 and 9 to the two checkboxes, and 10 to both menu items. Any
            ' other field count deletes the file.
            If UBound(teile_) = 10 Then

                TextBox1.Text = teile_(0)
                TextBox3.Text = teile_(1)
                TextBox6.Text = teile_(2)
                TextBox9.Text = teile_(3)
                TextBox33.Text = teile_(4)
                TextBox30.Text = teile_(5)
                TextBox27.Text = teile_(6)
                textbox15.Text = teile_(7)

                If teile_(8) = "true" Then
                    CheckBox1.Checked = True
                Else
                    CheckBox1.Checked = False
                End If

                If teile_(9) = "true" Then
                    CheckBox3.Checked = True
                Else
                    CheckBox3.Checked = False
                End If

                If teile_(10) = "true" Then
                    MenuItem21.Checked = True
                Else
                    MenuItem21.Checked = False
                End If

                If teile_(10) = "true" Then
                    MenuItem29.Checked = True
                Else
                    MenuItem29.Checked = False
                End If

            Else
                Kill(System.Windows.Forms.Application.StartupPath & "\counter.dat")
            End If

        End If

        If PROG_ID = "" Then PROG_ID = "1"

        ' o_ still holds the " Version=..." text taken from the assembly name.
        Me.Text = "7xCopyBox 3.0 V2     " & o_

        If oem_ = 1 Then
            Me.Text = Me.Text & "   OEM-Version "
        End If

        If oem_ = 2 Then
            Me.Text = Me.Text & "   OEM-Version-OD"
        End If

        ' log.txt is removed at every start, so it only ever holds entries from the current
        ' session.
        If File.Exists(Application.StartupPath & "\log.txt") Then
            File.Delete(Application.StartupPath & "\log.txt")
        End If

        Timer4.Enabled = True

        If File.Exists("drive.ini") Then
            MsgBox("Achtung: drive.ini wurde aktiviert !!")
        End If

        Button15.Focus()

        ' A lock.dat in the working directory disables the two menu items and both checkboxes, so
        ' the copy options stay as loaded.
        If File.Exists("lock.dat") Then
            MenuItem4.Enabled = False
            MenuItem6.Enabled = False
            CheckBox1.Enabled = False
            CheckBox3.Enabled = False
        End If

        Exit Sub
fehler:
        MsgBox(sprachdatei(27) & Err.Description)
        End
    End Sub

    ''' <summary>
    ''' Loads every line of the chosen language file into sprachdatei, starting at index 1, so entry
    ''' n is line n of the file.
    ''' </summary>
    Private Sub sprachversion()
        On Error GoTo fehler
        Dim a As Integer
        Dim b As String, c As String
        Dim Sprache_ As sprache_wählen
        a = 1

        If File.Exists(Application.StartupPath & "\language.dat") Then
            FileOpen(1, Application.StartupPath & "\language.dat", OpenMode.Input)
            b = LineInput(1)
            c = b
            FileClose(1)
        Else
            c = "$$$"
        End If

        ' With no language.dat, or when its first line is "$$$", the language dialog opens with
        ' "english1.dat" preset in sprache1, and whatever sprache1 holds after the dialog closes
        ' is used.
        If c = "$$$" Then

            Sprache_ = New sprache_wählen
            sprache1 = "english1.dat"
            Sprache_.ShowDialog()
            Sprache_.Dispose()
            c = sprache1

        End If

        ' Maps the label's current text back to its entry number 69, 70 or 71, using the
        ' sprachdatei entries held before the reload below.
        If Label47.Text = sprachdatei(69) Then
            kopyformat = 69
        End If

        If Label47.Text = sprachdatei(70) Then
            kopyformat = 70
        End If

        If Label47.Text = sprachdatei(71) Then
            kopyformat = 71
        End If

        If File.Exists(Application.StartupPath & "\" & c) Then
            FileOpen(1, Application.StartupPath & "\" & c, OpenMode.Input)

            While Not EOF(1)
                b = LineInput(1)
                sprachdatei(a) = b
                a += 1
            End While

            FileClose(1)

            If c = "german1.dat" Then
                MenuItem10.Checked = True
                MenuItem11.Checked = False
            End If

            If c = "english1.dat" Then
                MenuItem11.Checked = True
                MenuItem10.Checked = False
            End If
        Else
            ' Without the language file no text can be shown, so the program ends here.
            MsgBox("error no languagedata")
            End
        End If

        sprache_visualisieren()
        Exit Sub
' Unlike Form1_Load, this handler only reports the error, closes file 1 and returns, so startup
' continues.
fehler:
        MsgBox("language error \ " & Err.Description)
        FileClose(1)
    End Sub

    ''' <summary>
    ''' Recursively adds file count, byte total and subfolder count for dir and everything below it
    ''' to the shared totals. For example, a root holding files of 100 and 200 bytes plus one
    ''' subfolder holding a 50-byte file gives dateianzahl 3, ordneranzahl 1 and dateispeicher 350.
    ''' </summary>
    Private Sub masterdaten_ermitteln(ByVal dir As IO.DirectoryInfo)

        For Each file_ As IO.FileInfo In dir.GetFiles
            dateianzahl += 1
            dateispeicher += file_.Length
        Next

        For Each unterdir As IO.DirectoryInfo In dir.GetDirectories
            ordneranzahl += 1
            masterdaten_ermitteln(unterdir)
        Next

        ' This runs at every recursion level, but the outermost call returns last, so
        ' masterspeicher ends equal to the full total.
        masterspeicher = dateispeicher

    End Sub

End Class
