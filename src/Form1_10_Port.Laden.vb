' Sets up the ten-port copy form when it loads. It first loads the UI language into sprachdatei.
' It then reads optional settings files into shared fields, makes sure the working folders exist
' and scans the current master folder for folder, file and byte totals. Those totals drive the
' size display and every progress bar maximum. Saved counters are restored from counter.dat. Any
' runtime error in the Load handler jumps to L2, which shows a message and ends the process, so a
' bad settings line stops startup. sprachversion has its own handler and returns normally on
' error.
Imports System.IO

Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    Private Sub Form1_10_Port_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim zeile As String
        Dim liste() As String
        Dim d, e1, PortNr As Long
        Dim dateinr As Integer
        Dim ela As String
        Dim online_status As String
        Dim reg_laufwerk As String
        Dim SplitString() As String

        ' Default logging flag; a DEBUG line in copybox.ini replaces it.
        protokoll_2 = "ON"
        On Error GoTo L2
        ' Turns off cross-thread checks for all forms, so code on other threads can touch these
        ' controls without an InvalidOperationException.
        Form.CheckForIllegalCrossThreadCalls = False

        ' Default conversion flag; a "CPC SYNCHRON" key in oem.ini turns it off.
        cpc_convert = True

        Dim s() As String = Environment.GetCommandLineArgs
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' Assembly.FullName has the form "Name, Version=a.b.c.d, Culture=..., PublicKeyToken=...",
        ' so element 1 is " Version=a.b.c.d"; splitting that on "=" yields "a.b.c.d", and "-" is
        ' used if no "=" is present.
        SplitString = a.FullName.Split(CChar(","))
        Dim SplitStringVersion As Object
        SplitStringVersion = SplitString(1)

        Dim liste_versionsnummer() As String

        liste_versionsnummer = Split(SplitStringVersion, "=")
        If UBound(liste_versionsnummer) > 0 Then
            versions_nr = liste_versionsnummer(1)
        Else
            versions_nr = "-"
        End If

        kopie_start = "off"
        kopie_start_nr = 0
        PortNr = 1
        ' Clears portstatus(1) through portstatus(10); index 0 is left as it was.
        Do Until PortNr > 10
            portstatus(PortNr) = 0
            PortNr = PortNr + 1
        Loop

        PROG_ID = "1"
        contentpfad = System.Windows.Forms.Application.StartupPath.ToString
        masterpfad = ""
        mastering_auswahl = "dateistruktur"
        mmp_ = "0"
        driveini = "0"
        Label26.Text = "standby"
        Produktionsstatus = "standby"
        hub_abfrage = 1
        Label46.Text = ""

        tasten_zeit = timer() - 50000
        Label47.Text = ""
        ' Fills sprachdatei; the sprachdatei(...) lookups further down and the L2 error message
        ' read from it, so this call has to come first.
        Call sprachversion()

        d = 1
        oemversion = "false"
        d = 2
        reg_laufwerk = "c:"
        USB_SN_LOG = "1"
        copy_anzahl_vorgabe = 1


        Me.laufwerk1.Text = ""
        Me.TextBox5.Text = ""
        Me.TextBox8.Text = ""
        Me.TextBox11.Text = ""
        Me.TextBox35.Text = ""
        Me.TextBox32.Text = ""
        Me.TextBox29.Text = ""
        Me.TextBox25.Text = ""
        Me.TextBox21.Text = ""
        Me.TextBox18.Text = ""

        ' testen, ob eine zusatzliche Software eingesetzt wird=OEM VERSION
        If File.Exists(System.Windows.Forms.Application.StartupPath & "\oem.ini") Then
            oem_ = 0
            ProjektPfad = ""
            'Datei oeffnen und auslesen
            FileOpen(1, System.Windows.Forms.Application.StartupPath & "\oem.ini", OpenMode.Input)
            Do While EOF(1) = False
                ' Input reads comma-delimited fields, not whole lines, so a line containing a
                ' comma arrives as separate values.
                Input(1, zeile)
                If zeile = "oem" Then oem_ = oem_ + 1
                If zeile = "jasper" Then oem_ = oem_ + 1

                ' Keys are trimmed and compared in upper case; Split cuts at every "=", so
                ' "PROJEKTPFAD=D:\a=b" yields "D:\a".
                liste = Split(zeile, "=")
                Select Case UCase(Trim(liste(0)))
                    Case "PROJEKTPFAD"
                        ProjektPfad = Trim(liste(1))
                        cpc_volume = True
                    Case "CPC SYNCHRON"
                        cpc_convert = False
                End Select
            Loop

            FileClose(1)
            If oem_ > 0 Then
                oemversion = "true"
                Button4.Visible = True
                MenuItem20.Visible = True
                MenuItem21.Checked = False
                MenuItem21.Visible = True

            End If
        End If

        'Volume Name des eingelegten Masters anzeigen
        VolumeName = ""
        Label1.Text = ""
        Label1.Text = ""


        online_status = "on"
        ' A "$$$" line acts as a reset marker: the file is closed and control jumps to L0, which
        ' overwrites copybox.ini with defaults.
        If File.Exists(System.Windows.Forms.Application.StartupPath & "\copybox.ini") Then
            'Datei oeffnen und auslesen
            FileOpen(1, System.Windows.Forms.Application.StartupPath & "\copybox.ini", OpenMode.Input)
            Do While EOF(1) = False
                Input(1, zeile)
                If zeile = "$$$" Then
                    FileClose(1)
                    GoTo L0
                End If

                liste = Split(zeile, "=")
                'Masterpfad festlegen
                Select Case UCase(Trim(liste(0)))
                    Case "MASTERPFAD"
                        masterpfad = Trim(liste(1))
                    Case "PROG_ID"
                        PROG_ID = Trim(liste(1))
                    Case "CONTENTPFAD"
                        contentpfad = Trim(liste(1))
                    Case "CONTENT"
                        contenttrue = Trim(liste(1))
                    Case "FORMAT"
                        DriveFormat_system = Trim(liste(1))
                    Case "DEBUG"
                        protokoll_2 = Trim(liste(1))
                    Case "ONLINE"
                        online_status = Trim(liste(1))
                    ' FV and FF drive CheckBox1 and CheckBox3; only the exact value "1" checks
                    ' them.
                    Case "FV"
                        If Trim(liste(1)) = "1" Then
                            CheckBox1.Checked = True
                        Else
                            CheckBox1.Checked = False
                        End If
                    Case "FF"
                        If Trim(liste(1)) = "1" Then
                            CheckBox3.Checked = True
                        Else
                            CheckBox3.Checked = False
                        End If
                End Select
            Loop

            FileClose(1)
            ' Fallbacks applied after reading: the project path follows contentpfad, contenttrue
            ' "false" moves content to the startup folder, and an empty master path becomes
            ' "Temp\".
            If ProjektPfad = "" Then ProjektPfad = contentpfad
            If contenttrue = "false" Then contentpfad = System.Windows.Forms.Application.StartupPath
            If masterpfad = "" Then masterpfad = "Temp\"

            dateinr = FreeFile()
            ' Left(masterpfad, Len - 1) drops the trailing character, so "Temp\" becomes "Temp"
            ' and the lookup is ProjektPfad\7xCopyBox_info\Temp.dat; the volume name is its first
            ' line.
            If System.IO.File.Exists(ProjektPfad & "\7xCopyBox_info\" & Strings.Left(masterpfad, Len(masterpfad) - 1) & ".dat") Then
                FileOpen(dateinr, ProjektPfad & "\7xCopyBox_info\" & Strings.Left(masterpfad, Len(masterpfad) - 1) & ".dat", OpenMode.Input)
                zeile = LineInput(dateinr)

                FileClose(dateinr)
                VolumeName = zeile
            Else
                'Masterdaten ucb.info
                If System.IO.File.Exists(contentpfad & "/Masterdaten/" & Strings.Left(masterpfad, Len(masterpfad) - 1) & "\ucb.info") Then
                    FileOpen(dateinr, contentpfad & "/Masterdaten/" & Strings.Left(masterpfad, Len(masterpfad) - 1) & "\ucb.info", OpenMode.Input)

                    zeile = LineInput(dateinr)
                    zeile = LineInput(dateinr)
                    zeile = LineInput(dateinr)
                    zeile = LineInput(dateinr)

                    FileClose(dateinr)
                    VolumeName = zeile
                End If
            End If
            Label1.Text = VolumeName
        Else
' Reached when copybox.ini is missing or holds "$$$". The defaults are only written to disk here;
' masterpfad stays empty in this run until it is defaulted again further down.
L0:
            FileOpen(1, System.Windows.Forms.Application.StartupPath & "\copybox.ini", OpenMode.Output)
            PrintLine(1, "MASTERPFAD= Temp\")
            PrintLine(1, "CONTENTPFAD=" & System.Windows.Forms.Application.StartupPath.ToString)
            PrintLine(1, "PROG_ID=1")
            PrintLine(1, "FORMAT=FAT32")
            PrintLine(1, "FV=0")
            PrintLine(1, "FF=0")
            FileClose(1)
            CheckBox1.Checked = False
            CheckBox3.Checked = False
        End If

L1:
        '.........................................................................
        d = 3
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\copybox1.ini") Then
            'Datei oeffnen und auslesen
            FileOpen(1, System.Windows.Forms.Application.StartupPath & "\copybox1.ini", OpenMode.Input)
            ' copybox1.ini is only searched for USB_SN_LOG; without the file the default "1" set
            ' earlier stays.
            Do While EOF(1) = False
                Input(1, zeile)
                liste = Split(zeile, "=")
                Select Case UCase(Trim(liste(0)))

                    Case "USB_SN_LOG"
                        USB_SN_LOG = Trim(liste(1))
                End Select
            Loop

            FileClose(1)
        End If

        ' A bare file name resolves against the current working directory, not StartupPath. At
        ' most five fields are read, into reg_kennung(1) to reg_kennung(5).
        If System.IO.File.Exists("registri.dat") Then
            e1 = 0
            FileOpen(8, "registri.dat", OpenMode.Input)

            Do While EOF(8) = False And e1 < 5
                e1 = e1 + 1
                Input(8, ela)
                reg_kennung(e1) = ela
            Loop
            FileClose(8)
        End If


        '............................................................................
        d = 4
        d = 5
        ' Repeated because the L0 path skips the earlier default, leaving masterpfad empty.
        If masterpfad = "" Then masterpfad = "Temp\"

        ' These folders must exist before quellpfad is scanned below.
        If Not IO.Directory.Exists(contentpfad & "\Masterdaten") Then
            Directory.CreateDirectory(contentpfad & "\Masterdaten")
        End If

        If Not IO.Directory.Exists(contentpfad & "\7xCopyBox_info") Then
            Directory.CreateDirectory(contentpfad & "\7xCopyBox_info")
        End If

        If Not IO.Directory.Exists(contentpfad & "\Masterdaten\" & masterpfad) Then
            Directory.CreateDirectory(contentpfad & "\Masterdaten\" & masterpfad)
        End If

        If Not IO.Directory.Exists(System.Windows.Forms.Application.StartupPath & "\response") Then
            Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath & "\response")
        End If

        d = 6
        ' Shows the master folder name without its trailing backslash.
        Label20.Text = Strings.Left(masterpfad, Len(masterpfad) - 1)
        ' quellpfad keeps the trailing backslash, so file names are appended directly, as in
        ' quellpfad & "ucb.img".
        quellpfad = contentpfad & "\masterdaten\" & masterpfad
        menge = 0


        'Buttonfarbe grundeinstellung
        Button2.BackColor = Color.FromArgb(244, 240, 225)
        Button5.BackColor = Color.FromArgb(244, 240, 225)
        Button7.BackColor = Color.FromArgb(244, 240, 225)
        Button9.BackColor = Color.FromArgb(244, 240, 225)
        Button27.BackColor = Color.FromArgb(244, 240, 225)
        Button29.BackColor = Color.FromArgb(244, 240, 225)
        Button31.BackColor = Color.FromArgb(244, 240, 225)
        Button21.BackColor = Color.FromArgb(244, 240, 225)
        Button11.BackColor = Color.FromArgb(244, 240, 225)
        Button10.BackColor = Color.FromArgb(244, 240, 225)

        Button15.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(70, Byte), CType(160, Byte))
        Button15.ForeColor = Color.FromArgb(255, 255, 255)
        'Daten von Masterdaten ermitteln
        dateianzahl = 0
        dateispeicher = 0
        ordneranzahl = 0
        d = 7

        masterdaten_ermitteln(New System.IO.DirectoryInfo(quellpfad))

        If System.IO.File.Exists(quellpfad & "ucb.img") And System.IO.File.Exists(quellpfad & "ucb.img") Then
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
        TextBox12.Text = CStr(ordneranzahl)
        TextBox13.Text = CStr(dateianzahl)
        ' The unit is chosen by the digit count of the whole byte total, and each later test
        ' overrides the earlier one. For example, 5242880 bytes has 7 digits, so the display is
        ' "MB" with 5242880/1024/1024 = "5.00". 1000 bytes has 4 digits and shows "0.98" KB.
        dateispeicher_ = CStr(Fix(dateispeicher))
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
        ' Format follows the current culture, so a decimal comma is turned into a dot.
        textbox14.Text = Replace(textbox14.Text, ",", ".")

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
        ProgressBar13.Minimum = 0
        ProgressBar12.Minimum = 0
        ProgressBar11.Minimum = 0


        ' Every bar's maximum is the file count, so each bar can advance one step per file.
        ProgressBar1.Maximum = Int(TextBox13.Text)
        ProgressBar2.Maximum = Int(TextBox13.Text)
        ProgressBar3.Maximum = Int(TextBox13.Text)
        ProgressBar4.Maximum = Int(TextBox13.Text)
        ProgressBar6.Maximum = Int(TextBox13.Text)
        ProgressBar7.Maximum = Int(TextBox13.Text)
        ProgressBar8.Maximum = Int(TextBox13.Text)
        ProgressBar13.Maximum = Int(TextBox13.Text)
        ProgressBar12.Maximum = Int(TextBox13.Text)
        ProgressBar11.Maximum = Int(TextBox13.Text)
        'Serialnummer Log
        d = 8
        If USB_SN_LOG = "1" Then
            usb_startkonfiguration()
        End If


        ' startstick runs unless both OEM markers were found.
        If oem_ < 2 Then
            startstick()

        End If
        zähler_reset()

        '7xCopyBox Informationen aus Datei übernehmen
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\counter.dat") Then
            FileOpen(1, System.Windows.Forms.Application.StartupPath & "\counter.dat", OpenMode.Input)
            Input(1, zeile)
            FileClose(1)
            '7xCopyBox Informationen zerlegen und übertragen
            liste = Split(zeile, ";")
            ' Only a record of exactly eleven ";"-separated parts is used, and the first ten fill
            ' the counter boxes in a fixed order. Any other count deletes counter.dat.
            If UBound(liste) = 10 Then
                TextBox1.Text = liste(0)
                TextBox3.Text = liste(1)
                TextBox6.Text = liste(2)
                TextBox9.Text = liste(3)
                TextBox33.Text = liste(4)
                TextBox30.Text = liste(5)
                textbox15.Text = liste(6)
                TextBox22.Text = liste(7)
                TextBox19.Text = liste(8)
                TextBox16.Text = liste(9)
                If liste(10) = "true" Then
                    CheckBox1.Checked = True
                Else
                    CheckBox1.Checked = False
                End If
                If liste(11) = "true" Then
                    CheckBox3.Checked = True
                Else
                    CheckBox3.Checked = False
                End If
                If liste(12) = "true" Then
                    MenuItem21.Checked = True
                Else
                    MenuItem21.Checked = False
                End If
            Else
                Kill(System.Windows.Forms.Application.StartupPath & "\counter.dat")
            End If

        End If


        ' An empty PROG_ID value from copybox.ini falls back to "1".
        If PROG_ID = "" Then PROG_ID = "1"

        ' The title uses the raw " Version=a.b.c.d" piece, not versions_nr.
        Me.Text = "7xCopyBox 3.0 V2+     " & SplitStringVersion

        If oem_ = 1 Then Me.Text = Me.Text & "   OEM-Version "
        If oem_ = 2 Then Me.Text = Me.Text & "   OEM-Version-OD"

        ' log.txt is removed at every start.
        If File.Exists(System.Windows.Forms.Application.StartupPath & "\log.txt") Then File.Delete(System.Windows.Forms.Application.StartupPath & "\log.txt")

        Timer4.Enabled = True


        ' Resolved against the working directory; the message only warns and does not stop
        ' startup.
        If File.Exists("drive.ini") Then
            MsgBox("Achtung: drive.ini wurde aktiviert !!")
        End If
        Button15.Focus()


        ' When lock.dat is present in the working directory, the settings menus and both
        ' checkboxes are disabled.
        If System.IO.File.Exists("lock.dat") Then
            MenuItem4.Enabled = False
            MenuItem29.Enabled = False
            CheckBox1.Enabled = False
            CheckBox3.Enabled = False
        End If

        Exit Sub

L2:
        MsgBox(sprachdatei(27) & Err.Description)
        End
    End Sub

    ''' <summary>
    ''' Gets the language file name from the first line of language.dat. If that file is missing or
    ''' holds "$$$", it shows the sprache_wählen dialog with sprache1 preset to "english1.dat" and
    ''' uses whatever sprache1 holds afterwards. Each line of the chosen file is stored in
    ''' sprachdatei, starting at index 1. A missing language file ends the program. Finally
    ''' sprache_visualisieren is called.
    ''' </summary>
    Sub sprachversion()
        Dim x As Integer
        Dim zeile, sprache As String
        Dim printer_auswahl As sprache_wählen

        On Error GoTo L0

        x = 1

        If File.Exists(System.Windows.Forms.Application.StartupPath & "\language.dat") Then
            FileOpen(1, System.Windows.Forms.Application.StartupPath & "\language.dat", OpenMode.Input)
            zeile = LineInput(1)
            sprache = zeile
            FileClose(1)
        Else
            sprache = "$$$"

        End If
        If sprache = "$$$" Then
            printer_auswahl = New sprache_wählen()
            sprache1 = "english1.dat"
            printer_auswahl.ShowDialog()
            printer_auswahl.Dispose()
            sprache = sprache1

        End If


        ' Compares Label47 with entries 69 to 71 as they stand before the reload below; if several
        ' match, the last one wins.
        If Label47.Text = sprachdatei(69) Then kopyformat = 69
        If Label47.Text = sprachdatei(70) Then kopyformat = 70
        If Label47.Text = sprachdatei(71) Then kopyformat = 71


        If File.Exists(System.Windows.Forms.Application.StartupPath & "\" & sprache) Then
            FileOpen(1, System.Windows.Forms.Application.StartupPath & "\" & sprache, OpenMode.Input)

            ' Line n of the file becomes sprachdatei(n).
            Do While EOF(1) = False
                zeile = LineInput(1)
                sprachdatei(x) = zeile
                x = x + 1
            Loop
            FileClose(1)
            ' Only these two file names update the language menu checks; any other file leaves
            ' them unchanged.
            If sprache = "german1.dat" Then
                MenuItem10.Checked = True
                MenuItem11.Checked = False
            End If
            If sprache = "english1.dat" Then
                MenuItem11.Checked = True
                MenuItem10.Checked = False
            End If

        Else
            MsgBox("error no languagedata")
            End
        End If

        sprache_visualisieren()
        Exit Sub

' Closes file 1 and reports the error, then returns normally, so Load continues with whatever
' sprachdatei already holds.
L0:
        FileClose(1)
        MsgBox("language error \ " & Err.Description)
    End Sub

End Class
