' Runs the verify side of a ten-port copy form and keeps its display current. A periodic tick
' copies the shared per-port status array into text boxes and shows the summed transfer rate as a
' load bar. Once every port reports an idle or finished status, the tick returns the form to
' standby. A manual verify, started by button or by the F8 key check, resets the shared per-port
' arrays and hands off to prüfen2. prüfen1 walks the master folder recursively and compares each
' file with its copy on one port's drive, reporting failure through fehler_very.
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Management
Imports System
Imports System.Diagnostics
Imports System.Timers
Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Refreshes the whole dashboard from shared state on every tick, so any worker only needs to
    ''' write status(), Ürate() and Produktionsstatus.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick

        Label26.Refresh()

        Dim last_read_data As Double = 0
        Dim read_data_percent As Integer = 0
        Dim farbe_last_balken As Color


        ' Timer2 is held off while a copy or verify runs and re-enabled as soon as the status is
        ' anything else.
        If Produktionsstatus = "copy" Or Produktionsstatus = "verify" Then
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
        TextBox24.Text = status(8)
        TextBox20.Text = status(9)
        TextBox17.Text = status(10)

        ' The load figure is the sum of the ten per-port rates, and its full-scale value depends
        ' on usb_version.
        last_read_data = Ürate(1) + Ürate(2) + Ürate(3) + Ürate(4) + Ürate(5) + Ürate(6) + Ürate(7) + Ürate(8) + Ürate(9) + Ürate(10)
        ' For USB 2.0 the sum is capped at 60 and scaled to percent: 45 gives 75%, and 60 or more
        ' gives 100%. The bar is green up to 45, yellow up to 55 and red above 55.
        If usb_version = 2 Then
            If last_read_data > 60 Then
                last_read_data = 60
            End If
            read_data_percent = Math.Round(1.6666666666666667 * last_read_data, 0)
            Label57.Text = read_data_percent & "%"
            Label56.Text = "USB 2.0 Data"

            If CInt(last_read_data) <= 45 Then
                loadbal_grün.ForeColor = Color.Green
            ElseIf CInt(last_read_data) <= 55 Then
                loadbal_grün.ForeColor = Color.Yellow
            ElseIf CInt(last_read_data) > 55 Then
                loadbal_grün.ForeColor = Color.Red
            End If
        End If
        ' For USB 3.0 the cap is 625 and the factor 0.16: 469 gives 75%, 590 gives 94%, and 625
        ' gives 100%. The colour limits are 469 and 590. If usb_version is neither 2 nor 3,
        ' read_data_percent stays 0.
        If usb_version = 3 Then
            If last_read_data > 625 Then
                last_read_data = 625
            End If
            read_data_percent = Math.Round(0.16 * last_read_data, 0)
            Label57.Text = read_data_percent & "%"
            Label56.Text = "USB 3.0 Data"
            If CInt(last_read_data) <= 469 Then
                loadbal_grün.ForeColor = Color.Green
            ElseIf CInt(last_read_data) <= 590 Then
                loadbal_grün.ForeColor = Color.Yellow
            ElseIf CInt(last_read_data) > 590 Then
                loadbal_grün.ForeColor = Color.Red
            End If
        End If
        ' read_data_percent is at most 100 because of the caps above, so this stays inside the
        ' bar's range as long as its Maximum is 100.
        loadbal_grün.Value = read_data_percent
        ' Standby is entered only when all ten ports are empty or show one of four specific
        ' language-file entries. A single port with any other text keeps the current state and
        ' leaves the progress bars untouched.
        If (status(1) = "" Or status(1) = sprachdatei(18) Or status(1) = sprachdatei(26) Or status(1) = sprachdatei(25) Or status(1) = sprachdatei(33)) And (status(2) = "" Or status(2) = sprachdatei(18) Or status(2) = sprachdatei(26) Or status(2) = sprachdatei(25) Or status(2) = sprachdatei(33)) And (status(3) = "" Or status(3) = sprachdatei(18) Or status(3) = sprachdatei(26) Or status(3) = sprachdatei(25) Or status(3) = sprachdatei(33)) And (status(4) = "" Or status(4) = sprachdatei(18) Or status(4) = sprachdatei(26) Or status(4) = sprachdatei(25) Or status(4) = sprachdatei(33)) And (status(5) = "" Or status(5) = sprachdatei(18) Or status(5) = sprachdatei(26) Or status(5) = sprachdatei(25) Or status(5) = sprachdatei(33)) And (status(6) = "" Or status(6) = sprachdatei(18) Or status(6) = sprachdatei(26) Or status(6) = sprachdatei(25) Or status(6) = sprachdatei(33)) And (status(7) = "" Or status(7) = sprachdatei(18) Or status(7) = sprachdatei(26) Or status(7) = sprachdatei(25) Or status(7) = sprachdatei(33)) And (status(8) = "" Or status(8) = sprachdatei(18) Or status(8) = sprachdatei(26) Or status(8) = sprachdatei(25) Or status(8) = sprachdatei(33)) And (status(9) = "" Or status(9) = sprachdatei(18) Or status(9) = sprachdatei(26) Or status(9) = sprachdatei(25) Or status(9) = sprachdatei(33)) And (status(10) = "" Or status(10) = sprachdatei(18) Or status(10) = sprachdatei(26) Or status(10) = sprachdatei(25) Or status(10) = sprachdatei(33)) Then

            ' The reset clears every per-port progress bar and label plus the load bar, so the
            ' next run starts from zero.
            Produktionsstatus = "standby"
            Label26.Text = "standby"
            ProgressBar1.Value = 0
            ProgressBar2.Value = 0
            ProgressBar3.Value = 0
            ProgressBar4.Value = 0
            ProgressBar8.Value = 0
            ProgressBar7.Value = 0
            ProgressBar6.Value = 0
            ProgressBar13.Value = 0
            ProgressBar12.Value = 0
            ProgressBar11.Value = 0
            progress_1.Value = 0
            Progress_2.Value = 0
            Progress_3.Value = 0
            Progress_4.Value = 0
            Progress_5.Value = 0
            Progress_6.Value = 0
            Progress_7.Value = 0
            ProgressBar10.Value = 0
            ProgressBar9.Value = 0
            ProgressBar5.Value = 0

            Label27.Text = ""
            Label28.Text = ""
            Label29.Text = ""
            Label42.Text = ""
            Label43.Text = ""
            Label44.Text = ""
            Label45.Text = ""
            Label33.Text = ""
            Label16.Text = ""
            Label12.Text = ""

            loadbal_grün.Value = 0

            Label57.Text = "0%"

        End If


    End Sub

    ''' <summary>
    ''' Disables this button for the run, turns Button15 into a yellow Stop button and clears
    ''' copystop before the verify starts. The three calls run in this order: drives are detected
    ''' first, then progress monitoring is set up, then the verify begins.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Button4.Enabled = False
        Button15.ForeColor = Color.FromArgb(0, 70, 160)
        Button15.BackColor = Color.FromArgb(255, 255, 0)
        Button15.Text = "Stop"

        copystop = 0

        Physikal_Laufwerke()

        img_copy_fortschrittsüberwachung()
        manuelles_prüfen()

    End Sub


    ''' <summary>
    ''' Puts all ten ports into a common starting state before prüfen2 runs. Each port's status is
    ''' set to the same language entry, its verify marker to 0 and its Vstatus to "0", and its
    ''' progress bar is emptied. This is shared by the button and by the F8 path in CompKey.
    ''' </summary>
    Private Sub manuelles_prüfen()

        Produktionsstatus = "verify"
        Label26.Text = "verify"

        status(1) = sprachdatei(18)
        status(2) = sprachdatei(18)
        status(3) = sprachdatei(18)
        status(4) = sprachdatei(18)
        status(5) = sprachdatei(18)
        status(6) = sprachdatei(18)
        status(7) = sprachdatei(18)
        status(8) = sprachdatei(18)
        status(9) = sprachdatei(18)
        status(10) = sprachdatei(18)

        verify_marker(1) = 0
        verify_marker(2) = 0
        verify_marker(3) = 0
        verify_marker(4) = 0
        verify_marker(5) = 0
        verify_marker(6) = 0
        verify_marker(7) = 0
        verify_marker(8) = 0
        verify_marker(9) = 0
        verify_marker(10) = 0

        Vstatus(1) = "0"
        Vstatus(2) = "0"
        Vstatus(3) = "0"
        Vstatus(4) = "0"
        Vstatus(5) = "0"
        Vstatus(6) = "0"
        Vstatus(7) = "0"
        Vstatus(8) = "0"
        Vstatus(9) = "0"
        Vstatus(10) = "0"

        ProgressBar1.Value = 0
        ProgressBar2.Value = 0
        ProgressBar3.Value = 0
        ProgressBar4.Value = 0
        ProgressBar8.Value = 0
        ProgressBar7.Value = 0
        ProgressBar6.Value = 0
        ProgressBar13.Value = 0
        ProgressBar12.Value = 0
        ProgressBar11.Value = 0

        prüfen2("alle", "button", "0")

    End Sub

    ''' <summary>
    ''' Recursively compares every file below dir with the file at the same relative path under
    ''' laufwerk, for port ii. The relative path is FullName minus the first Len(quellpfad)
    ''' characters. With quellpfad "C:\m\" and file "C:\m\a\b.txt" the result is "a\b.txt", so
    ''' laufwerk needs its own trailing separator, as in "E:\".
    ''' </summary>
    Private Sub prüfen1(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        On Error GoTo ErrorHandler
        Dim error_ As String = ""
        Dim fi As FileInfo
        Dim Content As String
        Dim temp_pfad As String
        Dim i As Long
        ' i is local, so the port's progress bar counts the files of the current directory only
        ' and restarts at 1 in each subdirectory.
        For Each fi In dir.GetFiles()

            i += 1
            If ii = 1 Then
                ProgressBar1.Value = i
            End If
            If ii = 2 Then
                ProgressBar2.Value = i
            End If
            If ii = 3 Then
                ProgressBar3.Value = i
            End If
            If ii = 4 Then
                ProgressBar4.Value = i
            End If
            If ii = 5 Then
                ProgressBar8.Value = i
            End If
            If ii = 6 Then
                ProgressBar7.Value = i
            End If
            If ii = 7 Then
                ProgressBar6.Value = i
            End If
            If ii = 8 Then
                ProgressBar13.Value = i
            End If
            If ii = 9 Then
                ProgressBar12.Value = i
            End If
            If ii = 10 Then
                ProgressBar11.Value = i
            End If
            ' The port-to-bar mapping above is not sequential: ports 5 to 10 use bars 8, 7, 6, 13,
            ' 12 and 11.
            temp_pfad = Strings.Right(fi.FullName, Len(fi.FullName) - Len(quellpfad))
            ' A missing target file stops this directory level and stores the language text with
            ' "&ii&" replaced by the port number.
            If File.Exists(laufwerk & temp_pfad) = False Then
                error_ = Replace(sprachdatei(31), "&ii&", " " & ii)

                fehler_very = error_

                Exit Sub
            End If

            ' Only the results "0" and "1" from CheckFilesEqual count as passing. Any other value
            ' is treated as a verify failure.
            Content = CheckFilesEqual(fi.FullName, laufwerk & temp_pfad, ii, -1)

            If Content <> "0" And Content <> "1" Then

                fehler_very = sprachdatei(33)

                Exit Sub
            End If

            Content = ""
        Next

        Dim di As DirectoryInfo
        ' An early Exit Sub in a subdirectory returns only to this loop, which then goes on with
        ' the remaining subdirectories.
        For Each di In dir.GetDirectories
            temp_pfad = Strings.Right(di.FullName, Len(di.FullName) - Len(quellpfad))
            prüfen1(di, ii, laufwerk, quellpfad)
        Next

        Exit Sub

' Any runtime error in this directory, such as an unreadable file or a bar value above its
' Maximum, is reported as the same verify failure text.
ErrorHandler:

        fehler_very = sprachdatei(33)

        Exit Sub
    End Sub

    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click

    End Sub

    Private Sub Label28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label28.Click

    End Sub

    ''' <summary>
    ''' MenuItem23 and MenuItem24 behave as a pair: checking one unchecks the other, and clicking
    ''' the one already checked changes nothing.
    ''' </summary>
    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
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

    ''' <summary>
    ''' Toggles the licence-protector mode flag mmp_ ("1" or "0") together with its visible label.
    ''' Turning it on also unchecks MenuItem21. MenuItem26 repeats the same two blocks when it finds
    ''' a licence file for the master.
    ''' </summary>
    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        If MenuItem22.Checked = False Then
            MenuItem22.Checked = True
            mmp_ = "1"
            Label46.Text = "Licence Protector"
            Label46.Visible = True
            MenuItem21.Checked = False
        Else
            mmp_ = "0"
            MenuItem22.Checked = False
            Label46.Visible = False
            Label46.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns the milliseconds since local midnight: 01:02:03.004 gives (3723 × 1000) + 4 =
    ''' 3723004. The value starts again from 0 after midnight.
    ''' </summary>
    Function timer() As Long
        Dim aktuelle_zeit As DateTime
        aktuelle_zeit = New DateTime
        aktuelle_zeit = Now
        timer = (((aktuelle_zeit.Hour) * 3600 + aktuelle_zeit.Minute * 60 + aktuelle_zeit.Second) * 1000) + aktuelle_zeit.Millisecond
        Return timer
    End Function
    ''' <summary>
    ''' Reloads the current master after the delete dialog closes. If the master folder no longer
    ''' exists, it falls back to a "Temp\" folder, creating it if needed. It then recounts folders,
    ''' files and bytes through masterdaten_ermitteln and updates the image label, the licence state
    ''' and the progress-bar ranges.
    ''' </summary>
    Private Sub MenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem26.Click

        Dim dlg_master_loeschen As New master_loeschen
        Dim mmp_licenceprotector_check As String
        dlg_master_loeschen.ShowDialog()
        dlg_master_loeschen.Dispose()

        If Not (Directory.Exists(contentpfad & "\masterdaten\" & masterpfad)) Then
            masterpfad = "Temp\"
            VolumeName = ""
            Label1.Text = ""
            If Not (Directory.Exists(contentpfad & "\masterdaten\" & masterpfad)) Then
                Directory.CreateDirectory(contentpfad & "\masterdaten\" & masterpfad)
            End If
        End If

        zähler_reset()
        dateianzahl = 0
        dateispeicher = 0
        ordneranzahl = 0

        quellpfad = contentpfad & "\masterdaten\" & masterpfad
        ' masterpfad is expected to end with a one-character separator, which is dropped both here
        ' and for the licence file name.
        Label20.Text = Strings.Left(masterpfad, Len(masterpfad) - 1)

        masterdaten_ermitteln(New DirectoryInfo(quellpfad))

        If File.Exists(quellpfad & "ucb.img") = True And File.Exists(quellpfad & "ucb.img") = True Then
            Label47.Text = sprachdatei(69)
            CheckBox3.Enabled = False
            CheckBox3.Checked = False
        Else
            Label47.Text = sprachdatei(71)
            CheckBox3.Enabled = True

        End If


        ' The licence file is contentpfad\mmp_licence\<master name>.dat. If it exists, licence
        ' mode is switched on exactly as in MenuItem22.
        mmp_licenceprotector_check = contentpfad & "\mmp_licence\" & masterpfad
        mmp_licenceprotector_check = Strings.Left(mmp_licenceprotector_check, Len(mmp_licenceprotector_check) - 1)

        If File.Exists(mmp_licenceprotector_check & ".dat") = True Then
            MenuItem22.Checked = True
            mmp_ = "1"
            Label46.Text = "Licence Protector"
            Label46.Visible = True
            MenuItem21.Checked = False
        Else
            mmp_ = "0"
            MenuItem22.Checked = False
            Label46.Visible = False
            Label46.Text = ""
        End If

        TextBox12.Text = CStr(ordneranzahl)

        TextBox13.Text = dateianzahl
        ' The unit is chosen by Len(dateispeicher_), and each later test overrides the earlier
        ' one, so the largest matching threshold decides. Sizes are divided by powers of 1024.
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
        ' Format follows the current culture, so a comma decimal separator is turned into a dot
        ' for display.
        textbox14.Text = Replace(textbox14.Text, ",", ".")
        TextBox12.Refresh()
        TextBox13.Refresh()
        textbox14.Refresh()
        'progressbar einstellen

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

        ' Every per-port bar gets the file count as its Maximum, which is the range prüfen1 fills
        ' one file at a time.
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

    End Sub


    Private Sub MenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem27.Click
        If MenuItem27.Checked = False Then
            MenuItem27.Checked = True

        Else
            MenuItem27.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' A result of -32767 from GetAsyncKeyState means the key is down and was pressed since the
    ''' previous query. Only then are the actions considered, and CompKey returns True whether or
    ''' not one ran.
    ''' </summary>
    Private Function CompKey(ByVal KCode As Long, ByVal KText As String) As Boolean
        Dim Res As Integer

        Res = GetAsyncKeyState(KCode)

        If Res = -32767 Then
            ' Debounces key actions to one every 5000 ms. The second test lets a press through
            ' when timer() has dropped below tasten_zeit after midnight.
            If (tasten_zeit + 5000) < timer() Or timer() < tasten_zeit Then

                tasten_zeit = timer()
                ' F8 starts a manual verify only when oemversion is "true". F5 starts a copy.
                If KCode = VK_F8 And oemversion = "true" Then
                    manuelles_prüfen()
                End If
                If KCode = VK_F5 Then
                    copy_start()
                End If
            End If
            CompKey = True
        Else
            CompKey = False
        End If
    End Function

    ''' <summary>
    ''' Maps the USB ports of one hub to drive letters. It reads three "|#X#|"-separated lists: hubs
    ''' in 5-field records, sticks in 4-field records and drives in 3-field records.
    ''' </summary>
    Sub hub2_hubermitteln(ByVal obj As Object, ByVal ergebnis As String) Handles hub2.done_hubermitteln

        Debug.WriteLine("hub2_hubermitteln")
        Dim split0() As String = Strings.Split(ergebnis, "|#X#|")
        Dim stick_status(7) As String
        Dim stick_port(7) As String
        Dim letter(7) As String
        Dim physical_nummer(7) As String
        Dim usb_hub_gefunden As String
        Dim i As Integer
        Dim ii As Integer
        Dim pos1 As Integer
        Dim dn As Long


        ' When PROG_ID is empty, the first hub matching the fixed vendor/product string is used.
        ' Otherwise the PROG_ID-th match is used, and field 2 of that record identifies the hub.
        If PROG_ID = "" Then
            PROG_ID = 1
        End If
        dn = 0
        For pos1 = 0 To UBound(split0) - 1 Step 5
            If InStr(UCase(split0(pos1)), "VID_2001&PID_F103", CompareMethod.Text) > 0 Then
                dn = dn + 1
                If dn = PROG_ID Then
                    hub_gefunden = "OK"
                    usb_hub_gefunden = split0(pos1 + 2)
                    Exit For
                End If
            End If
        Next pos1
        ' If the loop finished without Exit For, pos1 is past UBound - 1. For ten entries it ends
        ' at 10, above 8, which marks the hub as missing.
        If pos1 > UBound(split0) - 1 Then
            hub_gefunden = "error"
        Else

            ergebnis = sticks_ermitteln()
            split0 = Strings.Split(ergebnis, "|#X#|")
            ii = 0
            For pos1 = 0 To UBound(split0) - 1 Step 4
                ' A stick belongs to the hub when its field 2 contains the hub identifier followed
                ' by "-". The last two characters of that field are the port number, "01" to "07".
                If InStr(split0(pos1 + 2), usb_hub_gefunden & "-", CompareMethod.Text) > 0 Then

                    ii = ii + 1
                    stick_port(ii) = UCase(split0(pos1 + 3))
                    stick_port(ii) = ""
                    If stick_port(ii) = "" Then
                        ' The port key is the third part of field 0 split on "\", and it is set
                        ' only when there are exactly three parts.
                        Dim split11() As String = Strings.Split(split0(pos1), "\")
                        stick_id_(ii) = split0(pos1)
                        If UBound(split11) = 2 Then

                            stick_port(ii) = split11(2)
                        End If

                    End If

                    F_kennung(ii) = split0(pos1 + 0)
                    stick_status(ii) = Strings.Right(split0(pos1 + 2), 2)
                End If
            Next pos1
            If ii <> 0 Then
                ergebnis = laufwerk_ermitteln()
                split0 = Strings.Split(ergebnis, "|#X#|")


                ii = 0
                ' A drive record whose field 2 contains a stick's port key gives that stick its
                ' letter from field 1. Blank letters are skipped, and an empty port key never
                ' matches.
                For pos1 = 0 To UBound(split0) - 1 Step 3
                    For i = 1 To 7
                        If InStr(UCase(split0(pos1 + 2)), stick_port(i), CompareMethod.Text) > 0 And stick_port(i) <> "" Then
                            If Trim(split0(pos1 + 1)) <> "" Then

                                letter(i) = split0(pos1 + 1)
                            End If
                        End If
                    Next
                Next pos1
            End If
        End If

        ' All display boxes are cleared first, so ports with no stick found show nothing.
        TextBox8.Text = ""
        TextBox11.Text = ""
        TextBox32.Text = ""
        TextBox29.Text = ""
        laufwerk1.Text = ""
        TextBox5.Text = ""
        TextBox35.Text = ""
        TextBox25.Text = ""
        TextBox21.Text = ""
        TextBox18.Text = ""
        ' Hub ports map to form positions out of order: 01 and 02 go to drives 3 and 4, 03 and 04
        ' to 6 and 7, 05 and 06 to 1 and 2, and 07 to 5.
        For i = 1 To 7
            If stick_status(i) = "01" Then
                TextBox8.Text = letter(i)
                physical_drive(3) = physical_nummer(i)
            End If
            If stick_status(i) = "02" Then
                TextBox11.Text = letter(i)
                physical_drive(4) = physical_nummer(i)
            End If
            If stick_status(i) = "03" Then
                TextBox32.Text = letter(i)
                physical_drive(6) = physical_nummer(i)
            End If
            If stick_status(i) = "04" Then
                TextBox29.Text = letter(i)
                physical_drive(7) = physical_nummer(i)
            End If
            If stick_status(i) = "05" Then
                laufwerk1.Text = letter(i)
                physical_drive(1) = physical_nummer(i)
            End If
            If stick_status(i) = "06" Then
                TextBox5.Text = letter(i)
                physical_drive(2) = physical_nummer(i)
            End If
            If stick_status(i) = "07" Then
                TextBox35.Text = letter(i)
                physical_drive(5) = physical_nummer(i)
            End If
        Next


        ' hub_abfrage is set to 1 on every path, after the boxes are filled, whether or not the
        ' hub was found.
        hub_abfrage = 1
    End Sub

    Private Sub Timer4_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer4.Elapsed

    End Sub

    Private Sub textbox15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles textbox15.Click

    End Sub

    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
    End Sub
End Class
