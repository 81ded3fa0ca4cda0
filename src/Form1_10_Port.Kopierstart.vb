' Runs a copy job that writes one source folder tree to up to ten USB ports and can check the
' copies by hash. A click on Button15 either starts a run through copy_start or, while a run is
' active, only sets copystop. copy_start clears the shared per-port arrays (slots 1 to 10), labels
' and progress bars, and maps each port's drive letter to a physical drive number. It then either
' calls kopie_s1 to kopie_s10 one after another or hands the run to kopiertimer. pd1 and verifying
' walk the source tree recursively, map each path onto the port's target by stripping quellpfad,
' and raise zähler once per file.
Option Strict Off
Option Explicit On

Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When this holds "1", copy_start calls seriennummer_save right after startstick on every run.
    ''' </summary>
    Dim USB_SN_LOG As String

    ''' <summary>
    ''' Cleared to 0 by copy_start together with the ten verify_marker slots, so no marker carries
    ''' over from an earlier run.
    ''' </summary>
    Public verify_marker2 As Long

    ''' <summary>
    ''' Native call with ANSI string marshalling. Physikal_Laufwerke calls it with command 6 and a
    ''' zero-based drive index (A = 0) and expects a device path such as "\\.\PhysicalDrive3" back.
    ''' </summary>
    Private Declare Ansi Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String

    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Progress_7 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_6 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_5 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_4 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_3 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_2 As System.Windows.Forms.ProgressBar
    Friend WithEvents progress_1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents textbox15 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar5 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar9 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar10 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar11 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar12 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar13 As System.Windows.Forms.ProgressBar
    Friend WithEvents loadbal_grün As System.Windows.Forms.ProgressBar
    Friend WithEvents Label57 As System.Windows.Forms.Label

    ''' <summary>
    ''' Appends one timestamped line to Debug.txt in the working directory, but only when
    ''' protokoll_2 is "ON" in any letter case. The file is opened and closed on each call, so no
    ''' handle stays open between calls, and On Error Resume Next drops any I/O failure without
    ''' notice.
    ''' </summary>
    Private Sub prot_2(ByVal info As String)
        On Error Resume Next 'keine Fehlerbehandlung!!!

        If UCase(protokoll_2) = "ON" Then
            Dim ff As Int32 = FreeFile() ' Verfügbare Dateinummer ermitteln
            FileOpen(ff, "Debug.txt", OpenMode.Append, OpenAccess.Default, OpenShare.Default)
            PrintLine(ff, Now, " " & info) 'Text in Datei schreiben
            FileClose(ff)

        End If
    End Sub

    Private Sub Button15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button15.Click
        starten()
    End Sub

    ''' <summary>
    ''' Button15's back colour holds the run state. Blue (0,70,160) means idle, so a click starts a
    ''' run. Any other colour means a run is active, so a click only sets copystop to 1 for the copy
    ''' code to notice.
    ''' </summary>
    Private Sub starten()

        If Button15.BackColor = Color.FromArgb(0, 70, 160) Then
            copystop = 0
            TextBox23.Text = ""
            Button15.ForeColor = Color.FromArgb(0, 70, 160)
            Button15.BackColor = Color.FromArgb(255, 255, 0)
            Button15.Text = "Stop"
            ' copy_start runs on the UI thread and keeps the form busy until it returns, so these
            ' explicit repaints are what make "Stop" and the yellow colour visible during the run.
            Button15.Refresh()
            Me.Refresh()
            copy_start()

        Else
            copystop = 1
        End If


    End Sub


    Private Sub copy_start()
        Produktionsstatus = "copy"
        Label26.Text = "copy"
        Label26.Refresh()


        ' TextBox23 is shown only when mmp_ is exactly "1".
        If mmp_ = "1" Then
            TextBox23.Visible = True
        Else
            TextBox23.Visible = False
        End If

        ListBox1.Visible = False

        ' Every per-port array here is indexed 1 to 10, one slot per port. All of them are reset
        ' before a run so that results from an earlier run cannot leak into this one.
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
        verify_marker2 = 0

        Ürate(1) = 0
        Ürate(2) = 0
        Ürate(3) = 0
        Ürate(4) = 0
        Ürate(5) = 0
        Ürate(6) = 0
        Ürate(7) = 0
        Ürate(8) = 0
        Ürate(9) = 0
        Ürate(10) = 0

        Label27.Text = ""
        Label28.Text = ""
        Label29.Text = ""
        Label42.Text = ""
        Label43.Text = ""
        Label44.Text = ""
        Label45.Text = ""
        Label12.Text = ""
        Label16.Text = ""
        Label33.Text = ""
        Label57.Text = "0%"
        loadbal_grün.Value = 0


        ' startstick runs before the optional serial-number save and before the drive mapping
        ' below.
        startstick()

        If USB_SN_LOG = "1" Then
            seriennummer_save()
        End If


        Button2.BackColor = Color.FromArgb(244, 240, 225)
        Button2.Refresh()
        Button5.BackColor = Color.FromArgb(244, 240, 225)
        Button5.Refresh()
        Button7.BackColor = Color.FromArgb(244, 240, 225)
        Button7.Refresh()
        Button9.BackColor = Color.FromArgb(244, 240, 225)
        Button9.Refresh()
        Button27.BackColor = Color.FromArgb(244, 240, 225)
        Button29.BackColor = Color.FromArgb(244, 240, 225)
        Button31.BackColor = Color.FromArgb(244, 240, 225)
        Button27.Refresh()
        Button29.Refresh()
        Button31.Refresh()
        Button21.BackColor = Color.FromArgb(244, 240, 225)
        Button11.BackColor = Color.FromArgb(244, 240, 225)
        Button10.BackColor = Color.FromArgb(244, 240, 225)
        Button21.Refresh()
        Button11.Refresh()
        Button10.Refresh()


        ' Each port's status slot and its text box are reset to entry 18 of the language table.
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

        ' Vstatus(ii) stays "0" until verifying hits its first missing file, hash mismatch or
        ' error on that port. The "1" it then sets is also what unwinds verifying's recursion.
        Vstatus(1) = "0" 'für verify-Fehler
        Vstatus(2) = "0" 'für verify-Fehler
        Vstatus(3) = "0" 'für verify-Fehler
        Vstatus(4) = "0" 'für verify-Fehler
        Vstatus(5) = "0" 'für verify-Fehler
        Vstatus(6) = "0" 'für verify-Fehler
        Vstatus(7) = "0" 'für verify-Fehler
        Vstatus(8) = "0" 'für verify-Fehler
        Vstatus(9) = "0" 'für verify-Fehler
        Vstatus(10) = "0" 'für verify-Fehler


        TextBox2.Text = sprachdatei(18)
        TextBox4.Text = sprachdatei(18)
        TextBox7.Text = sprachdatei(18)
        TextBox10.Text = sprachdatei(18)
        TextBox28.Text = sprachdatei(18)
        TextBox31.Text = sprachdatei(18)
        TextBox34.Text = sprachdatei(18)
        TextBox24.Text = sprachdatei(18)
        TextBox20.Text = sprachdatei(18)
        TextBox17.Text = sprachdatei(18)

        ' This group follows the port order used by verifying: ports 1 to 7 map to bars 1, 2, 3,
        ' 4, 8, 7, 6, and ports 8 to 10 map to bars 13, 12, 11 further down.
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

        ProgressBar10.Value = 0
        ProgressBar13.Value = 0
        ProgressBar9.Value = 0
        ProgressBar12.Value = 0
        ProgressBar5.Value = 0
        ProgressBar11.Value = 0

        ' The three copy counters per port are zeroed together, so all ten slots start every run
        ' from 0.
        copydata(1) = 0
        copydata(2) = 0
        copydata(3) = 0
        copydata(4) = 0
        copydata(5) = 0
        copydata(6) = 0
        copydata(7) = 0
        copydata(8) = 0
        copydata(9) = 0
        copydata(10) = 0

        copydata2(1) = 0
        copydata2(2) = 0
        copydata2(3) = 0
        copydata2(4) = 0
        copydata2(5) = 0
        copydata2(6) = 0
        copydata2(7) = 0
        copydata2(8) = 0
        copydata2(9) = 0
        copydata2(10) = 0


        copydata3(1) = 0
        copydata3(2) = 0
        copydata3(3) = 0
        copydata3(4) = 0
        copydata3(5) = 0
        copydata3(6) = 0
        copydata3(7) = 0
        copydata3(8) = 0
        copydata3(9) = 0
        copydata3(10) = 0

        ' Must run before any kopie_s call or kopiertimer tick so that physical_drive holds this
        ' run's drive numbers.
        Physikal_Laufwerke()

        ' With CheckBox2 cleared, the ports are copied one after another inside this call, and the
        ' form stays busy until port 10 has finished.
        If CheckBox2.Checked = False Then
            kopie_s1()
            kopie_s2()
            kopie_s3()
            kopie_s4()
            kopie_s5()
            kopie_s6()
            kopie_s7()
            kopie_s8()
            kopie_s9()
            kopie_s10()
            ' All ten kopie_s calls have returned by now, so the button goes back to idle blue and
            ' the next click starts a new run.
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            Button15.Text = sprachdatei(22) & "  <F12>"

            ' Each of the ten port boxes must hold a number, because Int on empty or non-numeric
            ' text raises an error and no handler in this method catches it. For example, 3, 5 and
            ' eight zeros give 8.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)


            counter_write()
        Else
            ' With CheckBox2 set, nothing is copied here. The run is handed on through kopie_start
            ' = "start" and kopie_start_nr = 0; kopiertimer starts one port per tick.
            kopie_start = "start"
            kopie_start_nr = 0
            kopiertimer.Enabled = True
            counter_write()
        End If


        ' Runs in both branches after the copy has been started, whether it ran directly or was
        ' handed to kopiertimer.
        img_copy_fortschrittsüberwachung()

    End Sub

    ''' <summary>
    ''' Handles each port's drive field the same way: laufwerk1 for port 1, then TextBox5, 8, 11,
    ''' 35, 32, 29, 25, 21 and 18 for ports 2 to 10. It takes the first letter and computes Asc
    ''' minus 65, so "E:" gives 69 − 65 = 4. A field left empty keeps that port's physical_drive
    ''' value from the previous run.
    ''' </summary>
    Private Sub Physikal_Laufwerke()
        On Error Resume Next 'keine Fehlerbehandlung!!!

        Dim buf As String

        If laufwerk1.Text <> "" Then
            buf = Get_USB_Information2(True, 6, Asc(Microsoft.VisualBasic.Left(laufwerk1.Text, 1)) - 65)
            ' A reply longer than 15 characters is taken as a device path. For example,
            ' "\\.\PhysicalDrive3" has 18 characters and becomes "3" once the prefix is removed. A
            ' shorter reply clears the slot. Errors are skipped by On Error Resume Next.
            If Len(buf) > 15 Then
                buf = Replace(buf, "\\.\PhysicalDrive", "")

                physical_drive(1) = buf
            Else
                physical_drive(1) = ""
            End If
        End If

        If TextBox5.Text <> "" Then
            buf = Get_USB_Information2(True, 6, Asc(Microsoft.VisualBasic.Left(TextBox5.Text, 1)) - 65)
            If Len(buf) > 15 Then
                buf = Replace(buf, "\\.\PhysicalDrive", "")

                physical_drive(2) = buf
            Else
                physical_drive(2) = ""
            End If
        End If

        If TextBox8.Text <> "" Then
            buf = Get_USB_Information2(True, 6, Asc(Microsoft.VisualBasic.Left(TextBox8.Text, 1)) - 65)
            If Len(buf) > 15 Then
                buf = Replace(buf, "\\.\PhysicalDrive", "")

                physical_drive(3) = buf
            Else
                physical_drive(3) = ""
            End If
        End If

        If TextBox11.Text <> "" Then
            buf = Get_USB_Information2(True, 6, Asc(Microsoft.VisualBasic.Left(TextBox11.Text, 1)) - 65)
            If Len(buf) > 15 Then
                buf = Replace(buf, "\\.\PhysicalDrive", "")

                physical_drive(4) = buf
            Else
                physical_drive(4) = ""
            End If
        End If

        If TextBox35.Text <> "" Then
            buf = Get_USB_Information2(True, 6, Asc(Microsoft.VisualBasic.Left(TextBox35.Text, 1)) - 65)
            If Len(buf) > 15 Then
                buf = Replace(buf, "\\.\PhysicalDrive", "")

                physical_drive(5) = buf
            Else
                physical_drive(5) = ""
            End If
        End If

        If TextBox32.Text <> "" Then
            buf = Get_USB_Information2(True, 6, Asc(Microsoft.VisualBasic.Left(TextBox32.Text, 1)) - 65)
            If Len(buf) > 15 Then
                buf = Replace(buf, "\\.\PhysicalDrive", "")

                physical_drive(6) = buf
            Else
                physical_drive(6) = ""
            End If
        End If

        If TextBox29.Text <> "" Then
            buf = Get_USB_Information2(True, 6, Asc(Microsoft.VisualBasic.Left(TextBox29.Text, 1)) - 65)
            If Len(buf) > 15 Then
                buf = Replace(buf, "\\.\PhysicalDrive", "")

                physical_drive(7) = buf
            Else
                physical_drive(7) = ""
            End If
        End If

        If TextBox25.Text <> "" Then
            buf = Get_USB_Information2(True, 6, Asc(Microsoft.VisualBasic.Left(TextBox25.Text, 1)) - 65)
            If Len(buf) > 15 Then
                buf = Replace(buf, "\\.\PhysicalDrive", "")

                physical_drive(8) = buf
            Else
                physical_drive(8) = ""
            End If
        End If

        If TextBox21.Text <> "" Then
            buf = Get_USB_Information2(True, 6, Asc(Microsoft.VisualBasic.Left(TextBox21.Text, 1)) - 65)
            If Len(buf) > 15 Then
                buf = Replace(buf, "\\.\PhysicalDrive", "")

                physical_drive(9) = buf
            Else
                physical_drive(9) = ""
            End If
        End If

        If TextBox18.Text <> "" Then
            buf = Get_USB_Information2(True, 6, Asc(Microsoft.VisualBasic.Left(TextBox18.Text, 1)) - 65)
            If Len(buf) > 15 Then
                buf = Replace(buf, "\\.\PhysicalDrive", "")

                physical_drive(10) = buf
            Else
                physical_drive(10) = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Polls the hub through status_2 only while no port has portstatus 1, and then at most once
    ''' per 5000 units of timer().
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim i As Integer
        Dim empty_port As Integer

        TextBox23.Text = ""

        For i = 1 To 10

            If portstatus(i) = 1 Then
                empty_port = 1
            End If
        Next

        If empty_port = 0 Then
            ' Adding 86400000 before Mod keeps the difference non-negative once timer() has
            ' wrapped below hub_timer. For example, hub_timer 86399000 and timer() 2000 give (2000
            ' − 86399000 + 86400000) Mod 86400000 = 3000, which is not yet past 5000. A
            ' hub_abfrage already set to 1 also forces a poll.
            If (timer() - hub_timer + 86400000) Mod 86400000 > 5000 Then
                hub_abfrage = 1
            End If
            If hub_abfrage = 1 Then
                hub_abfrage = 0
                hub_timer = timer()

                status_2()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Recursively compares every file under dir with its copy on port ii's drive. It checks the
    ''' file exists, compares the two getHash results as strings, and on a match raises zähler(ii)
    ''' and that port's progress bar. It stops at the first failure and leaves Vstatus(ii) = "1".
    ''' </summary>
    Private Sub verifying(ByVal dir As IO.DirectoryInfo, ByVal ii As Integer)
        On Error GoTo Verify_Error

        Dim infodatei4 As IO.FileInfo
        Dim infoordner4 As IO.DirectoryInfo
        Dim verify_string As String
        Dim zielstring As String
        Dim vstring1 As String
        Dim vstring2 As String

        For Each infodatei4 In dir.GetFiles
            ' dir must lie under quellpfad, because the relative path is what remains after
            ' cutting Len(quellpfad) characters from the left. For example, quellpfad "C:\src" and
            ' file "C:\src\a\b.txt" give "\a\b.txt", which is appended to laufwerk(ii).
            zielstring = Microsoft.VisualBasic.Right(infodatei4.FullName, Len(infodatei4.FullName) - Len(quellpfad))

            ' The message text from the language table has its "&ii&" placeholder replaced by the
            ' port number.
            If System.IO.File.Exists(Form1_10_Port.laufwerk(ii) & zielstring) = False Then
                zielstring = sprachdatei(31)
                zielstring = Replace(zielstring, "&ii&", ii)
                MsgBox(zielstring)
                Vstatus(ii) = "1" 'für verify-Fehler
                ' Exit Sub leaves only this directory level. Each caller higher up the recursion
                ' checks Vstatus(ii) after its call and stops as well.
                Exit Sub
            End If

            vstring1 = getHash(infodatei4.FullName)
            vstring2 = getHash(Form1_10_Port.laufwerk(ii) & zielstring)

            If vstring1 <> vstring2 Then
                zielstring = sprachdatei(32)
                zielstring = Replace(zielstring, "&ii&", ii)
                MsgBox(zielstring)
                Vstatus(ii) = "1" 'für verify-Fehler
                Exit Sub
            End If


            ' zähler(ii) keeps rising across all directory levels. Setting a progress bar Value
            ' above its Maximum raises an error, which lands in Verify_Error and marks the port as
            ' failed.
            Form1_10_Port.zähler(ii) = Form1_10_Port.zähler(ii) + 1

            If ii = 1 Then
                ProgressBar1.Value = zähler(ii)
                ProgressBar1.Refresh()

            End If

            If ii = 2 Then
                ProgressBar2.Value = zähler(ii)
                ProgressBar2.Refresh()

            End If

            If ii = 3 Then
                ProgressBar3.Value = zähler(ii)
                ProgressBar3.Refresh()

            End If

            If ii = 4 Then
                ProgressBar4.Value = zähler(ii)
                ProgressBar4.Refresh()

            End If

            If ii = 5 Then
                ProgressBar8.Value = zähler(ii)
                ProgressBar8.Refresh()

            End If

            If ii = 6 Then
                ProgressBar7.Value = zähler(ii)
                ProgressBar7.Refresh()

            End If

            If ii = 7 Then
                ProgressBar6.Value = zähler(ii)
                ProgressBar6.Refresh()

            End If

            If ii = 8 Then
                ProgressBar13.Value = zähler(ii)
                ProgressBar13.Refresh()

            End If

            If ii = 9 Then
                ProgressBar12.Value = zähler(ii)
                ProgressBar12.Refresh()

            End If

            If ii = 10 Then
                ProgressBar11.Value = zähler(ii)
                ProgressBar11.Refresh()

            End If

            ' Runs after every checked file, so status_abfrage is called as often as files are
            ' verified.
            status_abfrage()
        Next

        For Each infoordner4 In dir.GetDirectories
            zielstring = Microsoft.VisualBasic.Right(infoordner4.FullName, Len(infoordner4.FullName) - Len(quellpfad))
            ' A missing target folder is created rather than reported, so an empty source folder
            ' never fails verification. Only missing files do.
            If System.IO.Directory.Exists(Form1_10_Port.laufwerk(ii) & zielstring) = False Then
                System.IO.Directory.CreateDirectory(Form1_10_Port.laufwerk(ii) & zielstring)
            End If
            Call verifying(infoordner4, ii)
            If Vstatus(ii) = "1" Then Exit Sub
        Next

        Exit Sub

' Any runtime error in this frame marks port ii as failed, for example a hash read that throws.
' This message puts a space before the port number, unlike the two messages above.
Verify_Error:
        Vstatus(ii) = "1" 'für verify-Fehler
        zielstring = Replace(sprachdatei(32), "&ii&", " " & ii)
        ' The MsgBox result is stored but not used afterwards.
        verify_string = MsgBox(zielstring, MsgBoxStyle.OkOnly, sprachdatei(33))

    End Sub




    ''' <summary>
    ''' Copies the tree under dir to port 1's drive and overwrites any existing files. Target
    ''' folders are created before the recursion enters them, and zähler(1) and ProgressBar1 advance
    ''' once per copied file.
    ''' </summary>
    Private Sub pd1(ByVal dir As IO.DirectoryInfo)
        On Error GoTo Copy_Error

        Dim infodatei As IO.FileInfo
        Dim infoordner As IO.DirectoryInfo

        Dim meldung As String
        Dim zielstring As String

        For Each infodatei In dir.GetFiles
            zielstring = Microsoft.VisualBasic.Right(infodatei.FullName, Len(infodatei.FullName) - Len(quellpfad))

            System.IO.File.Copy(infodatei.FullName,
                Form1_10_Port.laufwerk(1) & zielstring, True)

            ' ProgressBar1 follows zähler(1), so its Maximum has to cover the total file count or
            ' the assignment raises an error into Copy_Error.
            Form1_10_Port.zähler(1) = Form1_10_Port.zähler(1) + 1

            ProgressBar1.Value = zähler(1)
            ProgressBar1.Refresh()

            status_abfrage()

        Next

        For Each infoordner In dir.GetDirectories
            zielstring = Microsoft.VisualBasic.Right(infoordner.FullName, Len(infoordner.FullName) - Len(quellpfad))
            If System.IO.Directory.Exists(Form1_10_Port.laufwerk(1) & zielstring) = False Then
                System.IO.Directory.CreateDirectory(Form1_10_Port.laufwerk(1) & zielstring)
            End If

            ' Each recursive call has its own error handler. A failure inside a subfolder
            ' therefore shows a message and ends only that call, and this loop continues with the
            ' next sibling folder.
            pd1(infoordner)


        Next

        Exit Sub
' The message text uses the value of stick, not a port number, in place of "&ii&".
Copy_Error:
        zielstring = sprachdatei(29)
        zielstring = Replace(zielstring, "&ii&", stick)
        meldung = MsgBox(zielstring, MsgBoxStyle.OkOnly, sprachdatei(28)) 'Das Kopieren ... auf USB-Stick ... ist fehlgeschlagen
    End Sub

    ''' <summary>
    ''' Reads the volume serial number through WMI class Win32_LogicalDisk. drv must match DeviceID
    ''' in letter-colon form, such as "E:". Any failure, including a null property value, shows the
    ''' exception text and returns String.Empty.
    ''' </summary>
    Private Function GetHDSerialNumber(ByVal drv As String) As String
        'Get the specified drive's wmi object.
        Try
            Dim driv As New Management.ManagementObject("Win32_LogicalDisk.DeviceID=""" & drv & """")
            GetHDSerialNumber = driv.Properties("VolumeSerialNumber").Value.ToString()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Info")
            GoTo ende
        End Try


        ' Leaves before the ende label so that a value read successfully is not overwritten with
        ' String.Empty.
        Exit Function
ende:
        GetHDSerialNumber = String.Empty
    End Function

End Class
