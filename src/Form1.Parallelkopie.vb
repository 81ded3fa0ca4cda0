Imports System.IO
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public WithEvents img_prog As IMG_Write_Progress

    ''' <summary>
    ''' Manual verify: "alle" starts a verify thread for each port with a stick, otherwise only
    ''' for the port in port. kopiertimer watches, as in the parallel copy, until no port is
    ''' working any more (then Button15 and Button4 are free again).
    ''' </summary>
    Private Sub prüfen2(ByVal auswahl As String, ByVal meldung As String, ByVal port As String)
        ' kopiertimer is switched on here only so it tracks the busy ports and the Stop caption;
        ' it starts no copies unless kopie_start is "start".
        kopiertimer.Enabled = True
        ' Each port gets a fresh verify object only when prüfport accepts it. The pairing of port
        ' number, drive text box and picture box here must match the one in kopie_sp1 to
        ' kopie_sp7.
        If prüfport(1, auswahl, port, laufwerk1.Text) Then calcV1 = New datavery1 : verify_start(calcV1, 1, laufwerk1.Text, PictureBox5, quellpfad, status)
        If prüfport(2, auswahl, port, TextBox5.Text) Then calcV2 = New datavery2 : verify_start(calcV2, 2, TextBox5.Text, PictureBox9, quellpfad, status)
        If prüfport(3, auswahl, port, TextBox8.Text) Then calcV3 = New datavery3 : verify_start(calcV3, 3, TextBox8.Text, PictureBox10, quellpfad, status)
        If prüfport(4, auswahl, port, TextBox11.Text) Then calcV4 = New datavery4 : verify_start(calcV4, 4, TextBox11.Text, PictureBox11, quellpfad, status)
        If prüfport(5, auswahl, port, TextBox35.Text) Then calcV5 = New datavery5 : verify_start(calcV5, 5, TextBox35.Text, PictureBox12, quellpfad, status)
        If prüfport(6, auswahl, port, TextBox32.Text) Then calcV6 = New datavery6 : verify_start(calcV6, 6, TextBox32.Text, PictureBox13, quellpfad, status)
        If prüfport(7, auswahl, port, TextBox29.Text) Then calcV7 = New datavery7 : verify_start(calcV7, 7, TextBox29.Text, PictureBox14, quellpfad, status)
    End Sub

    ''' <summary>
    ''' Parallel copy (CheckBox2): copy_start sets kopie_start = "start", then each tick starts
    ''' one port; Button15 shows "Stop" while a port is working.
    ''' </summary>
    Private Sub kopiertimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles kopiertimer.Tick
        ' An error anywhere in a tick ends that tick silently, and the next tick runs again from
        ' the top.
        On Error GoTo fehler
        Dim i As Integer, isbusy As Integer = 0
        ' A port counts as busy only while its portstatus entry is 1, so one busy port is enough
        ' to keep Button4 disabled.
        For i = 1 To 7
            If portstatus(i) = 1 Then isbusy = 1
        Next i
        If isbusy = 1 Then
            Button15.ForeColor = Color.FromArgb(0, 70, 160)
            Button15.BackColor = Color.FromArgb(255, 255, 0)
            Button15.Text = "Stop"
            Button4.Enabled = False
        Else
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.Text = sprachdatei(22) & "  <F12>"
            Button4.Enabled = True
        End If
        ' Copies are staggered: each tick starts only the port whose turn kopie_start_nr holds, so
        ' all seven are tried over seven ticks.
        If kopie_start = "start" Then
            If kopie_start_nr = 0 Then kopie_sp1()
            If kopie_start_nr = 1 Then kopie_sp2()
            If kopie_start_nr = 2 Then kopie_sp3()
            If kopie_start_nr = 3 Then kopie_sp4()
            If kopie_start_nr = 4 Then kopie_sp5()
            If kopie_start_nr = 5 Then kopie_sp6()
            ' Both statements depend on the If, so the run stops only after port 7 has been tried.
            If kopie_start_nr = 6 Then kopie_sp7() : kopie_start = "off"
            kopie_start_nr += 1
            ' After port 7 the counter goes from 6 to 7 and wraps to 0, so the next parallel run
            ' starts again at port 1.
            If kopie_start_nr > 6 Then kopie_start_nr = 0
        End If
        Exit Sub
fehler:
    End Sub

    Private Sub kopie_sp1()
        ' A port that port_bereit rejects is skipped for this run, because the tick advances
        ' kopie_start_nr either way. Each start makes a new copy object for the port.
        If port_bereit(laufwerk1.Text, status(1)) Then calc1 = New datacopy1 : kopie_sp(calc1, 1, laufwerk1.Text, PictureBox5, quellpfad, status, CheckBox3.Checked, CheckBox1.Checked)
    End Sub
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

    ''' <summary>
    ''' A copy thread reports that it is verifying (sprachdatei(53)).
    ''' </summary>
    Private Sub calc_verify_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calc1.verify_done_1, calc2.verify_done_1, calc3.verify_done_1, calc4.verify_done_1, calc5.verify_done_1, calc6.verify_done_1, calc7.verify_done_1
        ' The event arrives on a copy thread, so it is raised again on the UI thread through
        ' Invoke, and this call ends.
        If InvokeRequired Then Invoke(New datacopy1.verify_done_1EventHandler(AddressOf calc_verify_done_1), obj, result, ii) : Exit Sub
        ' ii is the port number as text and selects the slot in status; Timer3_Tick later copies
        ' that slot into the port's text box.
        status(ii) = result
    End Sub

    ''' <summary>
    ''' A V2+ hub was found: the 10-port window takes over, this window's detection ends.
    ''' </summary>
    Private Sub copybox_10port()
        ' With Timer2 and Timer3 stopped, this window no longer refreshes status or checks drives
        ' while it is hidden.
        Timer2.Enabled = False
        Timer3.Enabled = False
        ' The window is hidden, not closed, so its fields and controls keep their values.
        Me.Hide()
        My.Forms.Form1_10_Port.Show()
    End Sub

    ''' <summary>
    ''' A port's drive data for the USB info.
    ''' </summary>
    Private Function ld(ByVal port As String, ByVal pfad As String) As String
        ' port must be numeric text because of CInt. For example, port "3" with pfad "F:\" gives
        ' "Port 3: F:\ \ " followed by physical_drive(3), the free space and " Bytes frei", ending
        ' with a line break.
        Return "Port " & port & ": " & pfad & " \ " & physical_drive(CInt(port)) & " \ " & freier_speicher(pfad) & " Bytes frei" & vbNewLine
    End Function

End Class
