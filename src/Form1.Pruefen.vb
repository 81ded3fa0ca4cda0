' Runs the verification phase of a multi-port copy station and several menu actions of the main
' form. A manual check (Button4, then manuelles_prüfen) resets the per-port status, marker and
' progress state before calling prüfen2. prüfen1 walks a source tree recursively, compares each
' file with the same relative path on a target drive through the native CheckFilesEqual, and
' records the first problem in fehler_very. Completion events for port 7 update its status,
' counters and speed or time display. Timer3 copies the shared status array to the screen and
' returns the form to standby once every port has settled. Choosing a master recounts folders,
' files and size and sets every progress bar's maximum to the file count.
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.Management
Imports System.Drawing.Printing
Imports System.Net.Sockets
Imports System.Globalization.CultureInfo
Imports System.Security.Cryptography
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared with the counting routine: MenuItem13 sets this and the next two to zero before
    ''' calling masterdaten_ermitteln and reads them afterwards for display.
    ''' </summary>
    Public Shared dateianzahl As Double 'Dateianzahl
    Public Shared ordneranzahl As Double 'Ordneranzahl
    Public Shared dateispeicher As Double 'Quellpfadspeicher
    ''' <summary>
    ''' Holds the byte total as digit text; MenuItem13 picks the size unit from its number of
    ''' digits.
    ''' </summary>
    Public Shared dateispeicher_ As String
    ''' <summary>
    ''' Index 0 to 7; manuelles_prüfen sets entries 1 to 7 to zero before each manual check.
    ''' </summary>
    Public verify_marker(7) As Long 'Vergleicher
    ''' <summary>
    ''' Set by prüfen1 to a language message when a check fails; nothing in this code clears it.
    ''' </summary>
    Public fehler_very As String 'Verifyfehler
    ''' <summary>
    ''' Declared Ansi, so both paths are passed as ANSI strings. prüfen1 treats any result other
    ''' than 0 or 1 as a comparison failure.
    ''' </summary>
    Public Declare Ansi Function CheckFilesEqual Lib "oem_usb_support.dll" (ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean, ByVal port As Integer) As Integer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents textbox14 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label

    'fertig ********************************************************************************************************************************************************************************
    Private Sub calc7_done_7(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc7.done_7
        ' The event may arrive on a worker thread, so the call is re-posted to the UI thread. Exit
        ' Sub stops the worker-thread call from going on to touch controls.
        If InvokeRequired Then Invoke(New datacopy7.done_7EventHandler(AddressOf calc7_done_7), obj, result, ii, rate) : Exit Sub
        ' Any failing line below, such as Int on a non-numeric text box, is skipped and the rest
        ' still runs.
        On Error Resume Next
        portstatus(7) = 0
        PictureBox14.Visible = False ' Button verbergen

        If Vstatus(CInt(ii)) = "0" Then 'manuelle Prüfung *************************
            status(CInt(ii)) = result
        End If


        If InStr(result, sprachdatei(25), vbTextCompare) > 0 Then
            Vstatus(CInt(ii)) = "1"
            If CDbl(ii) = 7 Then
                TextBox27.Text = CType(Int(TextBox27.Text) - 1, String)
            End If
            Button27.BackColor = Color.FromArgb(255, 0, 0)
        End If


        ' A result containing language entry 26 marks success. Both port-7 bars are reset, and
        ' either a speed or an elapsed time is shown, depending on MenuItem24.
        If InStr(result, sprachdatei(26), vbTextCompare) > 0 Then
            Button27.BackColor = Color.FromArgb(0, 255, 0)
            ProgressBar6.Value = 0
            Progress_7.Value = 0
            Dim zeit7 As Long

            If MenuItem24.Checked = True Then 'MB/Min(10:6 Overhead+16kB) ************
                Label45.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") & " " & Label18.Text & "\s" 'MB/s(10:6 Overhead) ***********************************************************
            Else

                zeit7 = CType((timer() - copytime(7)) / 1000, Long)
                Label45.Text = CStr(Fix(zeit7 / (60))) & ":" & Format(zeit7 - Fix(zeit7 / (60)) * (60), "00")
            End If
        End If

        If CDbl(ii) = 7 Then
            TextBox27.Text = CType(Int(TextBox27.Text) + 1, String)
            TextBox28.Text = result
        End If
        If CheckBox2.Checked = True Then
            ' Adds up the seven per-port counters into the total, then saves everything to
            ' counter.dat.
            textbox15.Text = CType(Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text), String)
            counter_write()
        End If
    End Sub

    ''' <summary>
    ''' Returns the SHA-512 of a file as 128 uppercase hex characters, or a fixed text if the file
    ''' does not exist.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String 'Hash
        ' Any failure while opening or reading jumps to the error label below.
        On Error GoTo fehler

        If System.IO.File.Exists(input2) = False Then
            Return "Datei nicht gefunden"
        End If

        Dim dateiLaenge As Long = FileLen(input2)
        Dim fileHash As String = ""
        Dim fileData As New System.IO.FileStream(input2, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)
        Dim SHA512 As New System.Security.Cryptography.SHA512Managed
        Dim SHAHash() As Byte
        Dim u As String = ""

        SHAHash = SHA512.ComputeHash(fileData) 'Hash ermitteln

        fileData.Close() 'Datei schließen

        ' Hex drops leading zeros, so one-digit results are padded: byte 0x0A gives "A", which
        ' becomes "0A". Every byte thus adds exactly two characters.
        For i As Integer = 0 To SHAHash.Length - 1 'sortieren
            u = Hex(SHAHash(i))

            If Len(u) = 1 Then
                u = "0" & u
            End If
            fileHash = fileHash & u
        Next

        Return fileHash
' After an error the stream is closed and a text unique to this call is returned, so two failed
' reads never compare as equal.
fehler:
        If fileData IsNot Nothing Then fileData.Close()
        Return "Lesefehler " & Guid.NewGuid().ToString()
    End Function

    '################################################################ Menü Produktion ************************************************************************************
    '**************** bestätigt *******************************************************************************************
    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        End
    End Sub 'Exit ************

    ''' <summary>
    ''' The dialog runs first so that masterpfad is current before all paths and counts below are
    ''' rebuilt from it.
    ''' </summary>
    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click '  Information masterdaten
        Dim masterdaten As New master_auswaehlen
        masterdaten.ShowDialog()
        masterdaten.Dispose()

        zähler_reset()
        dateianzahl = 0
        dateispeicher = 0
        ordneranzahl = 0

        quellpfad = contentpfad & "\masterdaten\" & masterpfad '************************ quellverzeichnis **********************************
        Label20.Text = Microsoft.VisualBasic.Left(masterpfad, Len(masterpfad) - 1)
        masterdaten_ermitteln(New DirectoryInfo(quellpfad))
        ' When ucb.img is present in the master folder, CheckBox3 is forced off and locked.
        If System.IO.File.Exists(quellpfad & "ucb.img") = True And System.IO.File.Exists(quellpfad & "ucb.img") = True Then
            Label47.Text = sprachdatei(69)
            CheckBox3.Enabled = False
            CheckBox3.Checked = False
        Else
            Label47.Text = sprachdatei(71)
            CheckBox3.Enabled = True
        End If
        Dim schlüssel As String 'Schlüsselspeicher
        schlüssel = contentpfad & "\mmp_licence\" & masterpfad
        ' The trailing separator is removed so ".dat" can follow. For example, masterpfad "abc\"
        ' gives contentpfad\mmp_licence\abc.dat.
        schlüssel = Microsoft.VisualBasic.Left(schlüssel, Len(schlüssel) - 1)

        ' A key file for this master turns on the same mode as MenuItem22 and switches off the two
        ' other key menu entries.
        If System.IO.File.Exists(schlüssel & ".dat") = True Then 'Schlüssel *************************************
            MenuItem22.Checked = True
            mmp_ = "1"
            Label46.Text = "Licence Protector"
            Label46.Visible = True
            MenuItem21.Checked = False
            MenuItem29.Checked = False

        Else
            mmp_ = "0"
            MenuItem22.Checked = False
            Label46.Visible = False
            Label46.Text = ""
        End If

        TextBox12.Text = CType(ordneranzahl, String)
        TextBox13.Text = CType(dateianzahl, String)
        ' The unit comes from the digit count of the whole byte total, while the value is divided
        ' by 1024. 1500 bytes has four digits, so it shows "1.46" KB; 5,000,000 has seven, so it
        ' shows "4.77" MB.
        dateispeicher_ = CType(Fix(dateispeicher), String)

        If Len(dateispeicher_) <= 3 Then 'byt
            Label18.Text = "Byte"
            textbox14.Text = Format(dateispeicher, "0.00")
        End If

        If Len(dateispeicher_) > 3 Then 'KB
            Label18.Text = "KB"
            textbox14.Text = Format(CDbl((dateispeicher / (1024))), "0.00")
        End If
        If Len(dateispeicher_) > 6 Then 'MB
            Label18.Text = "MB"
            textbox14.Text = Format(CDbl(dateispeicher / (1024) / (1024)), "0.00")
        End If
        If Len(dateispeicher_) > 9 Then 'GB
            Label18.Text = "GB"
            textbox14.Text = Format(CDbl(dateispeicher / (1024) / (1024) / (1024)), "0.00")
        End If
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

        ' Each bar's maximum is the master's file count, and prüfen1 sets a bar's Value to its
        ' running per-file count.
        ProgressBar1.Maximum = (Int(TextBox13.Text))
        ProgressBar2.Maximum = (Int(TextBox13.Text))
        ProgressBar3.Maximum = (Int(TextBox13.Text))
        ProgressBar4.Maximum = (Int(TextBox13.Text))
        ProgressBar6.Maximum = (Int(TextBox13.Text))
        ProgressBar7.Maximum = (Int(TextBox13.Text))
        ProgressBar8.Maximum = (Int(TextBox13.Text))
        Label1.Text = VolumeName

    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click 'Versions Info ***************************************
        Dim info1 As New info
        info1.ShowDialog()
        info1.Dispose()
    End Sub
    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click

    End Sub
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click 'Manual
        Dim manual1 As String

        ' Reads the first line of language.dat, keeps the part before the first dot and drops that
        ' part's last character. "abc1.txt" gives "abc1", then "abc", then manual_abc.pdf. The
        ' default "english1" gives manual_english.pdf.
        If System.IO.File.Exists(Application.StartupPath & "\language.dat") = True Then
            FileOpen(1, Application.StartupPath & "\language.dat", OpenMode.Input)
            manual1 = LineInput(1)

            FileClose(1)
            Dim Color2() As String
            Color2 = Split(manual1, ".")
            manual1 = Color2(0)
        Else
            manual1 = "english1"
        End If

        manual1 = Microsoft.VisualBasic.Left(manual1, Len(manual1) - 1)
        manual1 = "manual_" & manual1 & ".pdf"

        ' The manual name has no folder, so it is looked up relative to the current directory.
        If System.IO.File.Exists(manual1) = True Then

            Process.Start(manual1)
        Else
            MsgBox(sprachdatei(66))
        End If

    End Sub
    ''' <summary>
    ''' Overwrites counter.dat with one semicolon-separated line: the seven port counters in the
    ''' order 1, 3, 6, 9, 33, 30, 27, then the total, then three true/false flags.
    ''' </summary>
    Private Sub counter_write() 'Textdateien löschen; ruft den counter.dat auf

        ' Any error, including a failure to open the file, is passed over silently.
        On Error Resume Next

        Dim cd_laufwerke_write As String
        Dim dvd_medien_write As String
        Dim mmp_write As String

        If CheckBox1.Checked = True Then
            cd_laufwerke_write = "true"
        Else
            cd_laufwerke_write = "false"
        End If

        If CheckBox3.Checked = True Then
            dvd_medien_write = "true"
        Else
            dvd_medien_write = "false"
        End If
        ' The key-mode flag is true when either of the two key menu entries is checked.
        If MenuItem21.Checked = True Or MenuItem29.Checked = True Then
            mmp_write = "true"
        Else
            mmp_write = "false"
        End If
        '-------------------------------- counter.dat erstellen *****************************************************************************************************************************

        FileOpen(3, Application.StartupPath & "\counter.dat", OpenMode.Output)
        PrintLine(3, TextBox1.Text & ";" & TextBox3.Text & ";" & TextBox6.Text & ";" & TextBox9.Text & ";" & TextBox33.Text & ";" & TextBox30.Text & ";" & TextBox27.Text & ";" & textbox15.Text & ";" & cd_laufwerke_write & ";" & dvd_medien_write & ";" & mmp_write)
        FileClose(3)

    End Sub

    Private Sub Button35_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Label26.Refresh()
        Dim time As Double = 0
        Dim kopiergroesse As Integer = 0

        ' Timer2 stays off while copying or verifying and runs in every other state.
        If (Produktionsstatus = "copy") Or (Produktionsstatus = "verify") Then
            Timer2.Enabled = False

        Else
            Timer2.Enabled = True
        End If

        TextBox2.Text = status(1)
        TextBox4.Text = status(2)
        TextBox7.Text = status(3)
        TextBox10.Text = status(4)
        TextBox34.Text = status(5)
        TextBox31.Text = status(6)
        TextBox28.Text = status(7)
        '################################################################################################################### aktuell kopierte Größe in Mbyte
        time = Ürate(1) + Ürate(2) + Ürate(3) + Ürate(4) + Ürate(5) + Ürate(6) + Ürate(7) + Ürate(8) + Ürate(9) + Ürate(10)
        If usb_version = 2 Then
            If time > 60 Then
                time = 60
            End If
            kopiergroesse = CInt(Math.Round((100 / 60) * time, 0))
        End If
        If usb_version = 3 Then
            If time > 625 Then
                time = 625
            End If
            kopiergroesse = CInt(Math.Round((100 / 625) * time, 0))
        End If
        '################################################################################################################### aktuell kopierte Größe in Mbyte

        If ((status(1) = "") Or (status(1) = sprachdatei(18)) Or (status(1) = sprachdatei(26)) Or (status(1) = sprachdatei(25)) Or (status(1) = sprachdatei(33))) And _
            ((status(2) = "") Or (status(2) = sprachdatei(18)) Or (status(2) = sprachdatei(26)) Or (status(2) = sprachdatei(25)) Or (status(2) = sprachdatei(33))) And _
            ((status(3) = "") Or (status(3) = sprachdatei(18)) Or (status(3) = sprachdatei(26)) Or (status(3) = sprachdatei(25)) Or (status(3) = sprachdatei(33))) And _
            ((status(4) = "") Or (status(4) = sprachdatei(18)) Or (status(4) = sprachdatei(26)) Or (status(4) = sprachdatei(25)) Or (status(4) = sprachdatei(33))) And _
            ((status(5) = "") Or (status(5) = sprachdatei(18)) Or (status(5) = sprachdatei(26)) Or (status(5) = sprachdatei(25)) Or (status(5) = sprachdatei(33))) And _
            ((status(6) = "") Or (status(6) = sprachdatei(18)) Or (status(6) = sprachdatei(26)) Or (status(6) = sprachdatei(25)) Or (status(6) = sprachdatei(33))) And _
            ((status(7) = "") Or (status(7) = sprachdatei(18)) Or (status(7) = sprachdatei(26)) Or (status(7) = sprachdatei(25)) Or (status(7) = sprachdatei(33))) Then

            Produktionsstatus = "standby"
            Label26.Text = "standby"
            ProgressBar1.Value = 0
            ProgressBar2.Value = 0
            ProgressBar3.Value = 0
            ProgressBar4.Value = 0
            ProgressBar8.Value = 0
            ProgressBar7.Value = 0
            ProgressBar6.Value = 0

            progress_1.Value = 0
            Progress_2.Value = 0
            Progress_3.Value = 0
            Progress_4.Value = 0
            Progress_5.Value = 0
            Progress_6.Value = 0
            Progress_7.Value = 0

            Label27.Text = ""
            Label28.Text = ""
            Label29.Text = ""
            Label42.Text = ""
            Label43.Text = ""
            Label44.Text = ""
            Label45.Text = ""

        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click 'Stop ###########################################Button  4
        ' The steps must run in this order: the stop marker and drive list are set up, progress
        ' monitoring starts, and only then does the manual check begin.
        Button4.Enabled = False
        Button15.ForeColor = Color.FromArgb(0, 70, 160)
        Button15.BackColor = Color.FromArgb(255, 255, 0)
        Button15.Text = "Stop"
        copystop = 0
        Physikal_Laufwerke() '***********************************************************************************
        img_copy_fortschrittsüberwachung()
        manuelles_prüfen()
    End Sub
    ''' <summary>
    ''' Every port is set to "check" and its Vstatus to "0", so completion handlers such as
    ''' calc7_done_7 will store their results. Then prüfen2 runs for all ports.
    ''' </summary>
    Private Sub manuelles_prüfen()

        Produktionsstatus = "verify"
        Label26.Text = "verify"
        status(1) = sprachdatei(18) ' Prüfen
        status(2) = sprachdatei(18) ' Prüfen
        status(3) = sprachdatei(18) ' Prüfen
        status(4) = sprachdatei(18) ' Prüfen
        status(5) = sprachdatei(18) ' Prüfen
        status(6) = sprachdatei(18) ' Prüfen
        status(7) = sprachdatei(18) ' Prüfen

        verify_marker(1) = 0
        verify_marker(2) = 0
        verify_marker(3) = 0
        verify_marker(4) = 0
        verify_marker(5) = 0
        verify_marker(6) = 0
        verify_marker(7) = 0
        Vstatus(1) = "0"
        Vstatus(2) = "0"
        Vstatus(3) = "0"
        Vstatus(4) = "0"
        Vstatus(5) = "0"
        Vstatus(6) = "0"
        Vstatus(7) = "0"
        ProgressBar1.Value = 0
        ProgressBar2.Value = 0
        ProgressBar3.Value = 0
        ProgressBar4.Value = 0
        ProgressBar8.Value = 0
        ProgressBar7.Value = 0
        ProgressBar6.Value = 0

        prüfen2("alle", "button", "0")

    End Sub
    ''' <summary>
    ''' Compares every file under dir with the file at the same relative path under laufwerk, and
    ''' recurses into subfolders. It stops at the first missing or failed file of a folder.
    ''' </summary>
    Private Sub prüfen1(ByVal dir As System.IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String) ' Prüfen
        'Anzahl
        On Error GoTo FehlerAnzahl
        Dim Dateiname As System.IO.DirectoryInfo
        Dim dp As String = ""
        Dim fi As FileInfo
        Dim fehler As String
        Dim zähler As Long
        Dim fileNameTeil As String

        ' zähler is local, so each folder's files are counted from 1 again, and the progress bar
        ' shows progress within the current folder.
        For Each fi In dir.GetFiles()
            zähler = zähler + 1

            If ii = 1 Then ProgressBar1.Value = zähler '#######################################################################
            If ii = 2 Then ProgressBar2.Value = zähler '#######################################################################
            If ii = 3 Then ProgressBar3.Value = zähler '#######################################################################
            If ii = 4 Then ProgressBar4.Value = zähler '#######################################################################
            If ii = 5 Then ProgressBar8.Value = zähler '#######################################################################
            If ii = 6 Then ProgressBar7.Value = zähler '#######################################################################
            If ii = 7 Then ProgressBar6.Value = zähler '#######################################################################
            ' Strips the source prefix by its length: quellpfad "C:\m\" and file "C:\m\a\b.txt"
            ' give "a\b.txt". That is appended directly to laufwerk, so laufwerk must end with a
            ' separator.
            fileNameTeil = Microsoft.VisualBasic.Right(fi.FullName, Len(fi.FullName) - Len(quellpfad)) ' löscht den Quellpfad aus dem Dateinamen

            If Not System.IO.File.Exists(laufwerk & fileNameTeil) Then ' Prüfen ob Datei existiert
                ' Language entry 31 with its placeholder "&ii&" replaced by the port number.
                fehler = Replace(sprachdatei(31), "&ii&", " " & CType(ii, String))
                fehler_very = fehler
                Exit Sub
            End If


            ' The native result is stored as text and accepted only when it is 0 or 1.
            dp = CheckFilesEqual(CStr(fi.FullName), CStr(laufwerk & fileNameTeil), CType(ii, Boolean), -1)
            If dp <> "0" And dp <> "1" Then
                fehler_very = sprachdatei(33)
                Exit Sub
            End If
            dp = ""
        Next fi

        For Each Dateiname In dir.GetDirectories
            fileNameTeil = Microsoft.VisualBasic.Right(Dateiname.FullName, Len(Dateiname.FullName) - Len(quellpfad)) ' löscht den Quellpfad aus dem Dateinamen
            ' A failure in a subfolder only sets fehler_very. The parent loop goes on with its
            ' next subfolder, and the message stays recorded because nothing here clears it.
            prüfen1(Dateiname, ii, laufwerk, quellpfad)
        Next Dateiname

        Exit Sub

' Any runtime error during the walk, such as an access error, records language entry 33.
FehlerAnzahl:  ' bei zugriffsfehler
        fehler_very = sprachdatei(33)
    End Sub

    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click 'key kd2007 version 5
        ' The key version is set to "1" on every click, whether the entry is being turned on or
        ' off.
        schlüsselversion = "1"
        If MenuItem21.Checked = True Then 'deaktivieren
            MenuItem21.Checked = False

            Label46.Text = ""
            Label46.Visible = False

        Else

            ' Turning this key mode on switches off the two other key modes and CheckBox3, and
            ' sets mmp_ to "0", so only one key mode is active at a time.
            MenuItem21.Checked = True
            MenuItem29.Checked = False
            CheckBox3.Checked = False
            Label46.Text = "# Key-Dat V1"
            Label46.Visible = True
            MenuItem22.Checked = False
            mmp_ = "0"
        End If
    End Sub
    Private Sub Label28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label28.Click
    End Sub
    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        ' MenuItem23 and MenuItem24 act as a radio pair: clicking the one already checked changes
        ' nothing, so exactly one stays checked. MenuItem24 selects the speed display in
        ' calc7_done_7.
        If MenuItem23.Checked = False Then
            MenuItem23.Checked = True
            MenuItem24.Checked = False
        End If
    End Sub

    Private Sub MenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem24.Click
        If MenuItem24.Checked = False Then
            MenuItem24.Checked = True
            MenuItem23.Checked = False
        End If
    End Sub

    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click '*************************************Button 22
        ' Toggles the same state that MenuItem13 sets when a key file exists. Turning it on clears
        ' the other two key modes.
        If MenuItem22.Checked = False Then
            MenuItem22.Checked = True
            mmp_ = "1"
            Label46.Text = "Licence Protector"
            Label46.Visible = True
            MenuItem21.Checked = False
            MenuItem29.Checked = False
        Else
            mmp_ = "0"
            MenuItem22.Checked = False
            Label46.Visible = False
            Label46.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Milliseconds since midnight, taken from the wall clock. At 01:02:03.004 it returns
    ''' (3600+120+3)*1000+4 = 3723004.
    ''' </summary>
    Public Function timer() As Long
        Dim jetzt As Date = Now
        timer = ((jetzt.Hour * 3600) + (jetzt.Minute * 60) + (jetzt.Second)) * 1000 + jetzt.Millisecond
    End Function
End Class
