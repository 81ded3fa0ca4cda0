Imports System.IO
Imports System.Threading

Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parallel copy: kopiertimer_Tick starts one port per tick. A port with a stick that is
    ''' ready (sprachdatei(18)) gets its copy thread.
    ''' </summary>
    Private Sub kopie_sp1()
        ' port_bereit gets the port's drive letter and its current status text; only when it
        ' returns True is a new datacopy1 assigned to calc1. Because calc1 is WithEvents, the
        ' reassignment moves calc_verify_done_1 onto the new instance. kopie_sp then gets port
        ' number 1, the port's picture box, the master path, the shared status array and the two
        ' checkbox flags.
        If port_bereit(laufwerk1.Text, status(1)) Then calc1 = New datacopy1 : kopie_sp(calc1, 1, laufwerk1.Text, PictureBox5, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub
    ''' <summary>
    ''' Ports 2 to 10 repeat this pattern, each with its own datacopy type, calc field, drive-letter
    ''' box and picture box.
    ''' </summary>
    Private Sub kopie_sp2()
        If port_bereit(TextBox5.Text, status(2)) Then calc2 = New datacopy2 : kopie_sp(calc2, 2, TextBox5.Text, PictureBox9, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub
    Private Sub kopie_sp3()
        If port_bereit(TextBox8.Text, status(3)) Then calc3 = New datacopy3 : kopie_sp(calc3, 3, TextBox8.Text, PictureBox10, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub
    Private Sub kopie_sp4()
        If port_bereit(TextBox11.Text, status(4)) Then calc4 = New datacopy4 : kopie_sp(calc4, 4, TextBox11.Text, PictureBox11, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub
    Private Sub kopie_sp5()
        If port_bereit(TextBox35.Text, status(5)) Then calc5 = New datacopy5 : kopie_sp(calc5, 5, TextBox35.Text, PictureBox12, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub
    Private Sub kopie_sp6()
        If port_bereit(TextBox32.Text, status(6)) Then calc6 = New datacopy6 : kopie_sp(calc6, 6, TextBox32.Text, PictureBox13, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub
    Private Sub kopie_sp7()
        If port_bereit(TextBox29.Text, status(7)) Then calc7 = New datacopy7 : kopie_sp(calc7, 7, TextBox29.Text, PictureBox14, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub
    Private Sub kopie_sp8()
        ' Picture boxes run backwards for the last three ports: port 8 uses PictureBox3, port 9
        ' PictureBox2 and port 10 PictureBox1.
        If port_bereit(TextBox25.Text, status(8)) Then calc8 = New datacopy8 : kopie_sp(calc8, 8, TextBox25.Text, PictureBox3, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub
    Private Sub kopie_sp9()
        If port_bereit(TextBox21.Text, status(9)) Then calc9 = New datacopy9 : kopie_sp(calc9, 9, TextBox21.Text, PictureBox2, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub
    Private Sub kopie_sp10()
        If port_bereit(TextBox18.Text, status(10)) Then calc10 = New datacopy10 : kopie_sp(calc10, 10, TextBox18.Text, PictureBox1, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub

    Private Sub img_copy_fortschrittsüberwachung()
        ' A new IMG_Write_Progress replaces any earlier one in the WithEvents field img_prog, so
        ' progress events then come only from this instance.
        img_prog = New IMG_Write_Progress
        img_prog.starten(quellpfad, 10)
    End Sub

    ''' <summary>
    ''' Write progress of an image master (img_prog): the bytes written to the port, in its
    ''' bar, as refresh_22 fills it.
    ''' </summary>
    Private Sub img_prog_IMG_Progress_Response(ByVal obj As Object, ByVal Port As String, ByVal sector_ist As Double, ByVal Bytes_soll As Double, ByVal sectorprobytes As Long, ByVal sector_verivy_ist As Double) Handles img_prog.IMG_Progress_Response
        ' The event can arrive off the UI thread. In that case the call is re-posted to the form's
        ' thread with the same arguments and this invocation returns, so the bar updates below run
        ' only on the UI thread.
        If InvokeRequired Then Invoke(New IMG_Write_Progress.IMG_Progress_ResponseEventHandler(AddressOf img_prog_IMG_Progress_Response), obj, Port, sector_ist, Bytes_soll, sectorprobytes, sector_verivy_ist) : Exit Sub
        ' An error here is skipped silently, for example a Port value outside 1 to 10 or a Value
        ' above Maximum.
        On Error Resume Next
        ' Slot 0 is Nothing so the 1-based port number indexes the array directly. The string Port
        ' converts implicitly, so "3" selects Progress_3. Ports 8, 9 and 10 use ProgressBar10,
        ' ProgressBar9 and ProgressBar5.
        Dim balken() As ProgressBar = {Nothing, progress_1, Progress_2, Progress_3, Progress_4, Progress_5, Progress_6, Progress_7, ProgressBar10, ProgressBar9, ProgressBar5}
        ' ProgressBar limits are Integer, so totals near Integer.MaxValue are scaled to KiB.
        ' Example: 4294967296 bytes gives Maximum 4194304, and 1000000 sectors of 512 bytes give
        ' Value 500000.
        If Bytes_soll > 2147483640 Then
            balken(Port).Maximum = Bytes_soll / 1024
            balken(Port).Value = sector_ist * sectorprobytes / 1024
        Else
            balken(Port).Maximum = Bytes_soll
            ' Bytes written are the sector count times bytes per sector. sector_verivy_ist takes
            ' no part in the bar.
            balken(Port).Value = sector_ist * sectorprobytes
        End If
    End Sub

    ''' <summary>
    ''' A copy thread reports that it is verifying (sprachdatei(53)).
    ''' </summary>
    Private Sub calc_verify_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calc1.verify_done_1, calc2.verify_done_1, calc3.verify_done_1, calc4.verify_done_1, calc5.verify_done_1, calc6.verify_done_1, calc7.verify_done_1, calc8.verify_done_1, calc9.verify_done_1, calc10.verify_done_1
        ' Re-posted to the UI thread like the image progress handler. All ten calc sources share
        ' this one method.
        If InvokeRequired Then Invoke(New datacopy1.verify_done_1EventHandler(AddressOf calc_verify_done_1), obj, result, ii) : Exit Sub
        ' ii converts implicitly to the port index. Timer3_Tick copies the new text into the
        ' port's status box on its next tick.
        status(ii) = result
    End Sub

    ''' <summary>
    ''' Manual verify: "alle" starts a verify thread for each port with a stick, otherwise only
    ''' for the port in port. kopiertimer watches, as in the parallel copy, until no port is
    ''' working any more (then Button15 and Button4 are free again).
    ''' </summary>
    Private Sub prüfen2(ByVal auswahl As String, ByVal meldung As String, ByVal port As String)
        ' The timer is enabled before any verify thread starts.
        kopiertimer.Enabled = True
        ' prüfport decides from auswahl, port and the drive letter whether this port takes part.
        ' Each port uses the same drive-letter box and picture box as in kopie_sp, but
        ' verify_start gets no checkbox flags.
        If prüfport(1, auswahl, port, laufwerk1.Text) Then calcV1 = New datavery1 : verify_start(calcV1, 1, laufwerk1.Text, PictureBox5, quellpfad, status)
        If prüfport(2, auswahl, port, TextBox5.Text) Then calcV2 = New datavery2 : verify_start(calcV2, 2, TextBox5.Text, PictureBox9, quellpfad, status)
        If prüfport(3, auswahl, port, TextBox8.Text) Then calcV3 = New datavery3 : verify_start(calcV3, 3, TextBox8.Text, PictureBox10, quellpfad, status)
        If prüfport(4, auswahl, port, TextBox11.Text) Then calcV4 = New datavery4 : verify_start(calcV4, 4, TextBox11.Text, PictureBox11, quellpfad, status)
        If prüfport(5, auswahl, port, TextBox35.Text) Then calcV5 = New datavery5 : verify_start(calcV5, 5, TextBox35.Text, PictureBox12, quellpfad, status)
        If prüfport(6, auswahl, port, TextBox32.Text) Then calcV6 = New datavery6 : verify_start(calcV6, 6, TextBox32.Text, PictureBox13, quellpfad, status)
        If prüfport(7, auswahl, port, TextBox29.Text) Then calcV7 = New datavery7 : verify_start(calcV7, 7, TextBox29.Text, PictureBox14, quellpfad, status)
        If prüfport(8, auswahl, port, TextBox25.Text) Then calcV8 = New datavery8 : verify_start(calcV8, 8, TextBox25.Text, PictureBox3, quellpfad, status)
        If prüfport(9, auswahl, port, TextBox21.Text) Then calcV9 = New datavery9 : verify_start(calcV9, 9, TextBox21.Text, PictureBox2, quellpfad, status)
        If prüfport(10, auswahl, port, TextBox18.Text) Then calcV10 = New datavery10 : verify_start(calcV10, 10, TextBox18.Text, PictureBox1, quellpfad, status)
    End Sub

End Class
