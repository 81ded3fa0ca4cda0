' Holds the copy workflow of the main form, which copies a source folder to up to seven drive
' ports, checks the copies by hash and reports progress. starten switches between start and stop.
' On start, copy_start clears the per-port arrays and controls and resolves the physical drive
' numbers. It then either runs kopie_s1 to kopie_s7 in turn or hands the ports to kopiertimer. The
' calcN event handlers receive results, verify messages and progress from the copy workers and
' write them into the port's controls. Ports are numbered 1 to 7, and every per-port array is read
' at those indexes only.
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Threading
Imports System.IO
Imports System.Management


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "protokoll"
    Private Sub prot_2(ByVal info As String)
        ' Eintragungen zum hinzufügen
        On Error GoTo fehler
        ' The check ignores case, so "on", "On" and "ON" all enable the Debug.txt log; any other
        ' value writes nothing.
        If UCase(protokoll_2) = "ON" Then
            ' FreeFile hands out an unused file number, so this log cannot collide with other
            ' files opened through the VB file functions.
            Dim dateinr As Integer = FreeFile()
            FileOpen(dateinr, "Debug.txt", OpenMode.Append)
            PrintLine(dateinr, Now, " " & info)
            FileClose(dateinr)
        Else
            ' Jumping to the empty handler just ends the sub, the same as a normal exit.
            GoTo fehler
        End If
        Exit Sub
fehler:
    End Sub

#End Region

#Region "subs"

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        ' F12 is shown on the button as the same action, so both paths should go through starten
        ' rather than copy_start directly.
        Call starten()
    End Sub

    Private Sub starten()
        '****************steuerung (copy start oder stop )*************

        If Button15.BackColor = Color.FromArgb(0, 70, 160) Then 'blau = start 
            ' Blue marks the idle state, so this branch starts a run. The button turns yellow and
            ' reads "Stop" before copy_start runs on this same call.
            copystop = 0
            TextBox23.Text = ""
            Button15.ForeColor = Color.FromArgb(0, 70, 160)
            Button15.BackColor = Color.FromArgb(255, 255, 0)
            Button15.Text = "Stop"
            Button15.Refresh()
            Me.Refresh()
            Call copy_start()
        Else
            ' Stopping only sets copystop to 1 and does not touch the button. The button turns
            ' blue again through copy_start's unchecked branch, calc1_done or kopiertimer.
            copystop = 1
        End If
    End Sub

    'Beginn_copy-Start
    Private Sub copy_start()

        ' The status label is refreshed at once because the copy that follows can keep the UI
        ' thread busy before the next paint.
        Produktionsstatus = "copy"
        Label26.Text = "copy"
        Label26.Refresh()

        If mmp_ = "1" Then
            TextBox23.Visible = True
        Else
            TextBox23.Visible = False
        End If
        ListBox1.Visible = False


        ' Index 0 of these per-port arrays is never used. Ports 1 to 7 map to indexes 1 to 7.
        verify_marker(1) = 0
        verify_marker(2) = 0
        verify_marker(3) = 0
        verify_marker(4) = 0
        verify_marker(5) = 0
        verify_marker(6) = 0
        verify_marker(7) = 0
        verify_marker2 = 0

        Label27.Text = ""
        Label28.Text = ""
        Label29.Text = ""
        Label42.Text = ""
        Label43.Text = ""
        Label44.Text = ""
        Label45.Text = ""

        Call startstick()


        ' Serial numbers are saved only when USB_SN_LOG is exactly "1".
        If USB_SN_LOG = "1" Then Call seriennummer_save()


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


        '***********variable loeschen ******************

        status(1) = sprachdatei(18)
        status(2) = sprachdatei(18)
        status(3) = sprachdatei(18)
        status(4) = sprachdatei(18)
        status(5) = sprachdatei(18)
        status(6) = sprachdatei(18)
        status(7) = sprachdatei(18)
        ' Vstatus "0" means the port has not failed. verifying and calc1_done set it to "1", and
        ' then a later result no longer overwrites status().
        Vstatus(1) = "0"
        Vstatus(2) = "0"
        Vstatus(3) = "0"
        Vstatus(4) = "0"
        Vstatus(5) = "0"
        Vstatus(6) = "0"
        Vstatus(7) = "0"


        TextBox2.Text = sprachdatei(18)
        TextBox4.Text = sprachdatei(18)
        TextBox7.Text = sprachdatei(18)
        TextBox10.Text = sprachdatei(18)
        TextBox28.Text = sprachdatei(18)
        TextBox31.Text = sprachdatei(18)
        TextBox34.Text = sprachdatei(18)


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

        ' copydata, copydata2 and copydata3 hold the byte-rate bookkeeping read by
        ' calc1_refresh_22. They must start at 0, or the first rate of a new run would include
        ' bytes from the previous run.
        copydata(1) = 0
        copydata(2) = 0
        copydata(3) = 0
        copydata(4) = 0
        copydata(5) = 0
        copydata(6) = 0
        copydata(7) = 0



        copydata2(1) = 0
        copydata2(2) = 0
        copydata2(3) = 0
        copydata2(4) = 0
        copydata2(5) = 0
        copydata2(6) = 0
        copydata2(7) = 0
        copydata3(1) = 0
        copydata3(2) = 0
        copydata3(3) = 0
        copydata3(4) = 0
        copydata3(5) = 0
        copydata3(6) = 0
        copydata3(7) = 0
        ' This must run before the copies start so that physical_drive() matches the drive letters
        ' currently entered for each port.
        Physikal_Laufwerke()


        ' When unchecked, kopie_s1 to kopie_s7 handle the ports one after another before the
        ' button turns blue again and the total is written. When checked, kopiertimer starts the
        ' ports, the done handlers write the total and kopiertimer turns the button blue again.
        If CheckBox2.Checked = False Then


            Call kopie_s1()
            Call kopie_s2()
            Call kopie_s3()
            Call kopie_s4()
            Call kopie_s5()
            Call kopie_s6()
            Call kopie_s7()
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            Button15.Text = sprachdatei(22) & "  <F12>"

            ' The total is the sum of the seven per-port counters. With seven counters reading 3
            ' each, textbox15 shows 21.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text)


            Call counter_write()
        Else
            kopie_start = "start"
            kopie_start_nr = 0
            kopiertimer.Enabled = True
            Call counter_write()
        End If

        ' In the unchecked branch this starts only after all seven ports have returned. In the
        ' checked branch it starts right after kopiertimer is enabled.
        Call img_copy_fortschrittsüberwachung()


    End Sub



    Private Sub Physikal_Laufwerke()
        ' A failed lookup for one port leaves that port's physical_drive entry unchanged, and the
        ' loop moves on to the next port.
        On Error Resume Next
        Dim physikal As String


        If Not laufwerk1.Text = "" Then
            ' The first character of the drive text becomes a zero-based letter index, with A as
            ' 0. A drive text of "E:\" gives 69 - 65 = 4.
            physikal = Get_USB_Information2(True, 6, Asc(Strings.Left(laufwerk1.Text, 1)) - 65)
            ' Results of 15 characters or fewer count as no physical drive. Longer results keep
            ' only the part after the "\\.\PhysicalDrive" prefix, so "\\.\PhysicalDrive3" becomes
            ' "3".
            If Len(physikal) > 15 Then
                physikal = Replace(physikal, "\\.\PhysicalDrive", "")
                physikal = physikal
            Else
                physikal = ""
            End If
            physical_drive(1) = physikal
        End If

        If Not TextBox5.Text = "" Then
            physikal = Get_USB_Information2(True, 6, Asc(Strings.Left(TextBox5.Text, 1)) - 65)
            If Len(physikal) > 15 Then
                physikal = Replace(physikal, "\\.\PhysicalDrive", "")
                physikal = physikal
            Else
                physikal = ""
            End If
            physical_drive(2) = physikal
        End If

        If Not TextBox8.Text = "" Then
            physikal = Get_USB_Information2(True, 6, Asc(Strings.Left(TextBox8.Text, 1)) - 65)
            If Len(physikal) > 15 Then
                physikal = Replace(physikal, "\\.\PhysicalDrive", "")
                physikal = physikal
            Else
                physikal = ""
            End If
            physical_drive(3) = physikal
        End If

        If Not TextBox11.Text = "" Then
            physikal = Get_USB_Information2(True, 6, Asc(Strings.Left(TextBox11.Text, 1)) - 65)
            If Len(physikal) > 15 Then
                physikal = Replace(physikal, "\\.\PhysicalDrive", "")
                physikal = physikal
            Else
                physikal = ""
            End If
            physical_drive(4) = physikal
        End If

        If Not TextBox35.Text = "" Then
            physikal = Get_USB_Information2(True, 6, Asc(Strings.Left(TextBox35.Text, 1)) - 65)
            If Len(physikal) > 15 Then
                physikal = Replace(physikal, "\\.\PhysicalDrive", "")
                physikal = physikal
            Else
                physikal = ""
            End If
            physical_drive(5) = physikal
        End If

        If Not TextBox32.Text = "" Then
            physikal = Get_USB_Information2(True, 6, Asc(Strings.Left(TextBox32.Text, 1)) - 65)
            If Len(physikal) > 15 Then
                physikal = Replace(physikal, "\\.\PhysicalDrive", "")
                physikal = physikal
            Else
                physikal = ""
            End If
            physical_drive(6) = physikal
        End If

        If Not TextBox29.Text = "" Then
            physikal = Get_USB_Information2(True, 6, Asc(Strings.Left(TextBox29.Text, 1)) - 65)
            If Len(physikal) > 15 Then
                physikal = Replace(physikal, "\\.\PhysicalDrive", "")
                physikal = physikal
            Else
                physikal = ""
            End If
            physical_drive(7) = physikal
        End If
    End Sub


    'Fortschrittsüberwachung
    Private Sub img_copy_fortschrittsüberwachung()
        ' A new progress monitor is created on each run over quellpfad for seven ports, and it
        ' replaces the one held in img_prog.
        img_prog = New IMG_Write_Progress
        img_prog.starten(quellpfad, 7)
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim i As Integer
        ' portprüfung is local and starts at 0 on every tick, so only the current portstatus
        ' values count.
        Dim portprüfung As Integer
        TextBox23.Text = ""

        For i = 1 To 7
            If portstatus(i) = 1 Then
                portprüfung = 1

            End If
        Next

        ' The hub is queried only while no port has portstatus 1, so a running copy is not
        ' disturbed.
        If portprüfung = 0 Then
            ' Adding 86400000 before the Mod keeps the elapsed value non-negative when timer()
            ' wraps at that value. With hub_timer at 86399000 and timer() at 2000, the result is
            ' 3000, so no query runs until more than 5000 has passed.
            If (timer() - hub_timer + 86400000) Mod 86400000 > 5 * 1000 Then
                hub_abfrage = 1
            End If
            If hub_abfrage = 1 Then
                hub_abfrage = 0
                hub_timer = timer()
                Call status_2()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Walks the source tree under dir and compares each file with its copy under laufwerk(ii) by
    ''' hash. The first missing file or mismatch marks port ii as failed in Vstatus.
    ''' </summary>
    Private Sub verifying(ByVal dir As IO.DirectoryInfo, ByVal ii As Integer)
        On Error GoTo fehler

        Dim sub_dir As IO.DirectoryInfo
        Dim file_1 As IO.FileInfo
        Dim text1 As String
        Dim hash1 As String
        Dim hash2 As String

        For Each file_1 In dir.GetFiles
            ' Cutting Len(quellpfad) characters from the front gives the path relative to the
            ' source. With quellpfad "D:\src", the file "D:\src\a\b.txt" becomes "\a\b.txt", which
            ' is appended to the port's drive path.
            text1 = Strings.Right(file_1.FullName, Len(file_1.FullName) - Len(quellpfad))

            If Not IO.File.Exists(laufwerk(ii) & text1) Then
                text1 = sprachdatei(31)
                text1 = Replace(text1, "&ii&", ii)
                MsgBox(text1)
                Vstatus(ii) = "1"
                ' Exit Sub ends only this directory level. Each calling level checks Vstatus(ii)
                ' after its call and stops as well.
                Exit Sub
            End If
            hash1 = getHash(file_1.FullName)
            hash2 = getHash(laufwerk(ii) & text1)

            If Not hash1 = hash2 Then
                text1 = sprachdatei(32)
                text1 = Replace(text1, "&ii&", ii)
                MsgBox(text1)
                Vstatus(ii) = "1"
                Exit Sub
            End If
            ' zähler() is not reset here, so the caller must zero it before a pass. A count above
            ' the progress bar's Maximum raises an error, which lands in fehler and marks the port
            ' as failed.
            zähler(ii) = zähler(ii) + 1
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
                ' Ports 5, 6 and 7 use ProgressBar8, ProgressBar7 and ProgressBar6, in that
                ' reversed order.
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
            ' status_abfrage is called after every file, once per file counted.
            Call status_abfrage()
        Next


        For Each sub_dir In dir.GetDirectories
            text1 = Strings.Right(sub_dir.FullName, Len(sub_dir.FullName) - Len(quellpfad))
            If Not (IO.Directory.Exists(laufwerk(ii) & text1)) Then
                ' Target folders missing at this point are created, so a run still descends into
                ' empty or absent copies and reports any missing files per file.
                IO.Directory.CreateDirectory(laufwerk(ii) & text1)
            End If
            verifying(sub_dir, ii)
            If Vstatus(ii) = "1" Then Exit Sub
        Next
        Exit Sub

fehler:

        ' Any runtime error, including a failing hash or a progress value out of range, counts as
        ' a failed verification for this port.
        Vstatus(ii) = "1"
        text1 = Replace(sprachdatei(32), "&ii&", " " & ii)
        MsgBox(text1, , sprachdatei(33))

        Exit Sub

    End Sub


    ''' <summary>
    ''' Copies the tree under dir to port 1's drive with overwrite on, mirroring the folder layout
    ''' through the same relative-path rule as verifying.
    ''' </summary>
    Private Sub pd1(ByVal dir As IO.DirectoryInfo)
        On Error GoTo fehler

        Dim sub_dir As IO.DirectoryInfo
        Dim file_1 As IO.FileInfo
        Dim text1 As String
        For Each file_1 In dir.GetFiles
            text1 = Strings.Right(file_1.FullName, Len(file_1.FullName) - Len(quellpfad))
            IO.File.Copy(file_1.FullName, laufwerk(1) & text1, True)
            zähler(1) = zähler(1) + 1
            ProgressBar1.Value = zähler(1)
            ProgressBar1.Refresh()
            Call status_abfrage()
        Next


        For Each sub_dir In dir.GetDirectories
            text1 = Strings.Right(sub_dir.FullName, Len(sub_dir.FullName) - Len(quellpfad))
            If Not (IO.Directory.Exists(laufwerk(1) & text1)) Then
                IO.Directory.CreateDirectory(laufwerk(1) & text1)
            End If
            ' Each recursion level has its own error handler, so a failure in a subfolder shows a
            ' message and returns, and the parent goes on with its remaining folders.
            pd1(sub_dir)
        Next
        Exit Sub

fehler:

        ' Errors only show a message and leave Vstatus(1) as it is, so a failed copy is caught
        ' only by a later verification.
        text1 = sprachdatei(29)
        text1 = Replace(text1, "&ii&", stick)
        MsgBox(text1, , sprachdatei(28))

        Exit Sub

    End Sub

    Private Function GetHDSerialNumber(ByVal drv As String) As String
        Try
            ' WMI looks up the logical disk whose DeviceID equals drv, a drive name such as "C:".
            Dim oHDID As _
               New System.Management.ManagementObject _
                 ("Win32_LogicalDisk.DeviceID=""" & drv & """")
            Return oHDID.Properties("VolumeSerialNumber").Value.ToString()
        Catch exc As Exception
            ' On any error the message is shown and an empty string is returned instead of a
            ' serial number.
            MessageBox.Show(exc.Message, "Info")
        End Try
        Return String.Empty

    End Function

    Public Sub calc1_done(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calc1.done
        ' A port already marked failed keeps its earlier status text, so a later success cannot
        ' hide the failure.
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If

        ' On the failure text, the counter is first lowered by 1 and then raised again below, so
        ' the port's count stays the same. A counter reading 5 goes to 4 and back to 5.
        If result = sprachdatei(25) Then
            Vstatus(ii) = "1"
            If ii = 1 Then TextBox1.Text = Int(TextBox1.Text) - 1
            If ii = 2 Then TextBox3.Text = Int(TextBox3.Text) - 1
            If ii = 3 Then TextBox6.Text = Int(TextBox6.Text) - 1
            If ii = 4 Then TextBox9.Text = Int(TextBox9.Text) - 1
            If ii = 5 Then TextBox33.Text = Int(TextBox33.Text) - 1
            If ii = 6 Then TextBox30.Text = Int(TextBox30.Text) - 1
            If ii = 7 Then TextBox27.Text = Int(TextBox27.Text) - 1
        Else

        End If

        ' ii arrives as a String and is compared with numbers through VB's implicit conversion. A
        ' value of "3" selects TextBox6 and TextBox7.
        If ii = 1 Then
            TextBox1.Text = Int(TextBox1.Text) + 1
            TextBox2.Text = result
        End If
        If ii = 2 Then
            TextBox3.Text = Int(TextBox3.Text) + 1
            TextBox4.Text = result
        End If
        If ii = 3 Then
            TextBox6.Text = Int(TextBox6.Text) + 1
            TextBox7.Text = result
        End If
        If ii = 4 Then
            TextBox9.Text = Int(TextBox9.Text) + 1
            TextBox10.Text = result
        End If

        If ii = 5 Then
            TextBox33.Text = Int(TextBox33.Text) + 1
            TextBox34.Text = result
        End If
        If ii = 6 Then
            TextBox30.Text = Int(TextBox30.Text) + 1
            TextBox31.Text = result
        End If
        If ii = 7 Then
            TextBox27.Text = Int(TextBox27.Text) + 1
            TextBox28.Text = result
        End If

        ' In timer mode every done event turns the button blue again and rewrites the total, so
        ' the total is correct after each finished port.
        If CheckBox2.Checked Then
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text)
            Call counter_write()
        End If
    End Sub

    Public Sub calc1_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc1.verivy_11
        ' All seven verify handlers forward the same way, with "0" as the first argument and the
        ' port and message as given.
        prüfen2("0", meldung, port)
    End Sub

    Public Sub calc2_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc2.verivy_11
        prüfen2("0", meldung, port)
    End Sub

    Public Sub calc3_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc3.verivy_11
        prüfen2("0", meldung, port)
    End Sub

    Public Sub calc4_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc4.verivy_11
        prüfen2("0", meldung, port)
    End Sub

    Public Sub calc5_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc5.verivy_11
        prüfen2("0", meldung, port)
    End Sub

    Public Sub calc6_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc6.verivy_11
        prüfen2("0", meldung, port)
    End Sub

    Public Sub calc7_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc7.verivy_11
        prüfen2("0", meldung, port)
    End Sub

    Public Sub calc1_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc1.refresh_22
        ' The worker raises this event from another thread, so the call is sent back to the UI
        ' thread before any control is touched.
        If InvokeRequired Then Invoke(New datacopy1.refresh_22EventHandler(AddressOf calc1_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        ' A ProgressBar only holds Integer values, so sizes above roughly the Integer limit are
        ' shown in units of 1024 bytes. 4294967296 then becomes a Maximum of 4194304.
        If CDbl(wertmax) > 2147483640.0 Then
            progress_1.Maximum = CInt(CDbl(wertmax) / 1024)
            progress_1.Value = CInt(CDbl(wert) / 1024)
        Else
            progress_1.Maximum = CInt(wertmax)
            progress_1.Value = CInt(wert)
        End If

        Ürate(1) = CDbl(Format((copydata(1) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))

        If MenuItem24.Checked Then
            Label27.Text = Format((copydata(1) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            ' With copytime_ at 3725 seconds, this splits into 1 hour, 2 minutes and 5 seconds and
            ' is shown as "01:02:05".
            copytime_(1) = CLng((timer() - Val(rate)) / 1000)
            Dim stunden As Long = CLng(Fix(copytime_(1) / 3600))
            Dim minuten As Long = CLng(Fix((copytime_(1) - stunden * 3600) / 60))
            Dim sekunden As Long = Fix(copytime_(1) - stunden * 3600 - minuten * 60)
            Label27.Text = Format(stunden, "00") & ":" & Format(minuten, "00") & ":" & Format(sekunden, "00")
        End If

        ' A wert of 0 after an earlier event means a new file has started. The previous file's
        ' size, kept in copydata3, is then added to the completed total.
        If Val(wert) = 0 And copydata2(1) = 1 Then
            copydata(1) = copydata(1) + copydata3(1)
        End If
        copydata2(1) = 1
        copydata3(1) = CLng(Val(wertmax))
    End Sub

#End Region

End Class
