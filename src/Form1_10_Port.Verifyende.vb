' Handles completion events from five sources, calcV1 to calcV5, which may raise them on another
' thread, and applies each port's result to the form on the UI thread. Each handler hides the busy
' picture box tied to its source and clears the port's portstatus flag. It also writes the result
' into the port's text box and, while the port's Vstatus flag is "0", into the shared status
' array. A result containing either of two language-file strings latches Vstatus to "1", so later
' results for that port still reach its text box but no longer update status. When CheckBox2 is
' checked, the ten counter text boxes are summed into textbox15 and counter_write runs, and each
' handler ends with status_abfrage.
Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Busy indicators, one per source: PictureBox5 for calcV1, PictureBox9 for calcV2,
    ''' PictureBox10 for calcV3, PictureBox11 for calcV4 and PictureBox12 for calcV5; each handler
    ''' hides only its own.
    ''' </summary>
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' ii arrives as a String and is converted implicitly when used as an index or compared with
    ''' numbers, so "3" selects port 3; a value outside 1 to 10 fills no text box and matches no
    ''' branch of the second status block.
    ''' </summary>
    Public Sub calcv1_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV1.done_very
        ' Off the UI thread, the handler re-enters itself through Invoke with the same arguments
        ' and then exits; Invoke waits for that call to finish, so the raising thread blocks until
        ' the form is updated, and Exit Sub keeps the control code below from running on the wrong
        ' thread.
        If InvokeRequired Then Invoke(New datavery1.done_veryEventHandler(AddressOf calcv1_done_very), obj, result, ii) : Exit Sub
        PictureBox5.Visible = False
        ' portstatus is cleared first, so the port no longer reads as busy even if a later step
        ' throws.
        portstatus(ii) = "0"
        ' This write comes before the latch test, so the result that first sets Vstatus to "1" is
        ' still stored in status.
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If


        ' InStr with CompareMethod.Text matches without regard to case and returns 0 when the text
        ' is absent; a match at position 5 gives 5 and latches the port. These handlers never set
        ' Vstatus back to "0".
        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If
        ' Port to text box: 1 TextBox2, 2 TextBox4, 3 TextBox7, 4 TextBox10, 5 TextBox34, 6
        ' TextBox31, 7 TextBox28, 8 TextBox24, 9 TextBox20, 10 TextBox17; the box gets the result
        ' whether or not the port is latched.
        If ii = 1 Then : TextBox2.Text = result : End If
        If ii = 2 Then : TextBox4.Text = result : End If
        If ii = 3 Then : TextBox7.Text = result : End If
        If ii = 4 Then : TextBox10.Text = result : End If
        If ii = 5 Then : TextBox34.Text = result : End If
        If ii = 6 Then : TextBox31.Text = result : End If
        If ii = 7 Then : TextBox28.Text = result : End If
        If ii = 8 Then : TextBox24.Text = result : End If
        If ii = 9 Then : TextBox20.Text = result : End If
        If ii = 10 Then : TextBox17.Text = result : End If

        ' For ports 1 to 10, status is written here only while Vstatus is still "0".
        If Vstatus(ii) = "0" Then
            ' Vstatus is re-read after the latch test, so a result that has just latched the port
            ' skips this block.
            If ii = 1 Then : status(1) = result : End If
            If ii = 2 Then : status(2) = result : End If
            If ii = 3 Then : status(3) = result : End If
            If ii = 4 Then : status(4) = result : End If
            If ii = 5 Then : status(5) = result : End If
            If ii = 6 Then : status(6) = result : End If
            If ii = 7 Then : status(7) = result : End If
            If ii = 8 Then : status(8) = result : End If
            If ii = 9 Then : status(9) = result : End If
            If ii = 10 Then : status(10) = result : End If
        End If

        ' Button15 turns blue with white text and the total is refreshed only while CheckBox2 is
        ' checked.
        If CheckBox2.Checked = True Then
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            ' Int converts each box's text to a number and rounds down, so "3.7" counts as 3 and
            ' "-2.5" as -3, and text that is not a number raises an exception; boxes holding 4, 2
            ' and eight zeros give 6, written back as "6".
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            ' counter_write runs only after textbox15 holds the new sum.
            counter_write()
        End If

        ' status_abfrage runs last, after status, Vstatus and the text boxes have taken this
        ' result.
        status_abfrage()
    End Sub

    ''' <summary>
    ''' Same steps as calcv1_done_very for results from calcV2, except that it marshals through
    ''' datavery2.done_veryEventHandler and hides PictureBox9.
    ''' </summary>
    Public Sub calcv2_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV2.done_very
        ' The delegate must match this handler's signature for Invoke to call it with obj, result
        ' and ii.
        If InvokeRequired Then Invoke(New datavery2.done_veryEventHandler(AddressOf calcv2_done_very), obj, result, ii) : Exit Sub
        PictureBox9.Visible = False
        portstatus(ii) = "0"
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If


        ' Checks both language strings; either one alone latches the port.
        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If

        If ii = 1 Then : TextBox2.Text = result : End If
        If ii = 2 Then : TextBox4.Text = result : End If
        If ii = 3 Then : TextBox7.Text = result : End If
        If ii = 4 Then : TextBox10.Text = result : End If
        If ii = 5 Then : TextBox34.Text = result : End If
        If ii = 6 Then : TextBox31.Text = result : End If
        If ii = 7 Then : TextBox28.Text = result : End If
        If ii = 8 Then : TextBox24.Text = result : End If
        If ii = 9 Then : TextBox20.Text = result : End If
        If ii = 10 Then : TextBox17.Text = result : End If

        If Vstatus(ii) = "0" Then
            If ii = 1 Then : status(1) = result : End If
            If ii = 2 Then : status(2) = result : End If
            If ii = 3 Then : status(3) = result : End If
            If ii = 4 Then : status(4) = result : End If
            If ii = 5 Then : status(5) = result : End If
            If ii = 6 Then : status(6) = result : End If
            If ii = 7 Then : status(7) = result : End If
            If ii = 8 Then : status(8) = result : End If
            If ii = 9 Then : status(9) = result : End If
            If ii = 10 Then : status(10) = result : End If
        End If

        If CheckBox2.Checked = True Then
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            ' Only the sum matters, so the order of the ten boxes does not change the result.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If

        status_abfrage()
    End Sub

    ''' <summary>
    ''' Same steps as calcv1_done_very for results from calcV3, marshaling through
    ''' datavery3.done_veryEventHandler and hiding PictureBox10.
    ''' </summary>
    Public Sub calcv3_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV3.done_very
        If InvokeRequired Then Invoke(New datavery3.done_veryEventHandler(AddressOf calcv3_done_very), obj, result, ii) : Exit Sub
        PictureBox10.Visible = False
        portstatus(ii) = "0"
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If


        ' A port latched by any of the five sources stays latched for all of them, since they
        ' share Vstatus.
        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If

        If ii = 1 Then : TextBox2.Text = result : End If
        If ii = 2 Then : TextBox4.Text = result : End If
        If ii = 3 Then : TextBox7.Text = result : End If
        If ii = 4 Then : TextBox10.Text = result : End If
        If ii = 5 Then : TextBox34.Text = result : End If
        If ii = 6 Then : TextBox31.Text = result : End If
        If ii = 7 Then : TextBox28.Text = result : End If
        If ii = 8 Then : TextBox24.Text = result : End If
        If ii = 9 Then : TextBox20.Text = result : End If
        If ii = 10 Then : TextBox17.Text = result : End If

        If Vstatus(ii) = "0" Then
            If ii = 1 Then : status(1) = result : End If
            If ii = 2 Then : status(2) = result : End If
            If ii = 3 Then : status(3) = result : End If
            If ii = 4 Then : status(4) = result : End If
            If ii = 5 Then : status(5) = result : End If
            If ii = 6 Then : status(6) = result : End If
            If ii = 7 Then : status(7) = result : End If
            If ii = 8 Then : status(8) = result : End If
            If ii = 9 Then : status(9) = result : End If
            If ii = 10 Then : status(10) = result : End If
        End If

        If CheckBox2.Checked = True Then
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If

        status_abfrage()
    End Sub

    ''' <summary>
    ''' Same steps as calcv1_done_very for results from calcV4, marshaling through
    ''' datavery4.done_veryEventHandler and hiding PictureBox11.
    ''' </summary>
    Public Sub calcv4_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV4.done_very
        If InvokeRequired Then Invoke(New datavery4.done_veryEventHandler(AddressOf calcv4_done_very), obj, result, ii) : Exit Sub
        PictureBox11.Visible = False
        ' portstatus, Vstatus and status are indexed by the port number ii, not by the source, so
        ' two sources reporting on one port overwrite each other's entries.
        portstatus(ii) = "0"
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If


        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If

        If ii = 1 Then : TextBox2.Text = result : End If
        If ii = 2 Then : TextBox4.Text = result : End If
        If ii = 3 Then : TextBox7.Text = result : End If
        If ii = 4 Then : TextBox10.Text = result : End If
        If ii = 5 Then : TextBox34.Text = result : End If
        If ii = 6 Then : TextBox31.Text = result : End If
        If ii = 7 Then : TextBox28.Text = result : End If
        If ii = 8 Then : TextBox24.Text = result : End If
        If ii = 9 Then : TextBox20.Text = result : End If
        If ii = 10 Then : TextBox17.Text = result : End If

        If Vstatus(ii) = "0" Then
            If ii = 1 Then : status(1) = result : End If
            If ii = 2 Then : status(2) = result : End If
            If ii = 3 Then : status(3) = result : End If
            If ii = 4 Then : status(4) = result : End If
            If ii = 5 Then : status(5) = result : End If
            If ii = 6 Then : status(6) = result : End If
            If ii = 7 Then : status(7) = result : End If
            If ii = 8 Then : status(8) = result : End If
            If ii = 9 Then : status(9) = result : End If
            If ii = 10 Then : status(10) = result : End If
        End If

        If CheckBox2.Checked = True Then
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If

        status_abfrage()
    End Sub

    ''' <summary>
    ''' Same steps as calcv1_done_very for results from calcV5, marshaling through
    ''' datavery5.done_veryEventHandler and hiding PictureBox12.
    ''' </summary>
    Public Sub calcv5_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV5.done_very
        If InvokeRequired Then Invoke(New datavery5.done_veryEventHandler(AddressOf calcv5_done_very), obj, result, ii) : Exit Sub
        PictureBox12.Visible = False
        ' Clearing portstatus comes before the status write and the latch test, as in the other
        ' handlers.
        portstatus(ii) = "0"
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If


        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If

        If ii = 1 Then : TextBox2.Text = result : End If
        If ii = 2 Then : TextBox4.Text = result : End If
        If ii = 3 Then : TextBox7.Text = result : End If
        If ii = 4 Then : TextBox10.Text = result : End If
        If ii = 5 Then : TextBox34.Text = result : End If
        If ii = 6 Then : TextBox31.Text = result : End If
        If ii = 7 Then : TextBox28.Text = result : End If
        If ii = 8 Then : TextBox24.Text = result : End If
        If ii = 9 Then : TextBox20.Text = result : End If
        If ii = 10 Then : TextBox17.Text = result : End If

        If Vstatus(ii) = "0" Then
            If ii = 1 Then : status(1) = result : End If
            If ii = 2 Then : status(2) = result : End If
            If ii = 3 Then : status(3) = result : End If
            If ii = 4 Then : status(4) = result : End If
            If ii = 5 Then : status(5) = result : End If
            If ii = 6 Then : status(6) = result : End If
            If ii = 7 Then : status(7) = result : End If
            If ii = 8 Then : status(8) = result : End If
            If ii = 9 Then : status(9) = result : End If
            If ii = 10 Then : status(10) = result : End If
        End If

        ' The total is recomputed from all ten boxes on each result, not only from the port that
        ' just reported.
        If CheckBox2.Checked = True Then
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If

        ' Because every handler ends here, status_abfrage runs once per completed result from any
        ' source.
        status_abfrage()
    End Sub

End Class
