' Handles the completion events of five worker objects, calcV6 to calcV10, together with one menu
' command and two linked check boxes. Each done_very handler switches itself to the UI thread,
' hides its own busy picture and sets the slot's portstatus entry to "0". It then stores the
' result in status unless the slot's Vstatus flag is already "1", and shows the text in the result
' box for that slot. The slot number arrives as the string ii, from 1 to 10, and indexes the
' shared arrays portstatus, Vstatus and status. When CheckBox2 is ticked, each completion also
' totals ten counter boxes into textbox15 and calls counter_write, and every handler ends by
' calling status_abfrage.
Imports System.Management
Imports System.Drawing.Printing
Imports System.IO.File
Imports System.IO.Ports
Imports System.Security.Cryptography

Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

#Region "Variablen"

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can bind to them. PictureBox13, 14, 3, 2 and 1
    ''' are hidden by the completion of calcV6, calcV7, calcV8, calcV9 and calcV10 respectively.
    ''' </summary>
    Friend WithEvents PictureBox14 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox13 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Can only be ticked while CheckBox2 is ticked, and ticking it clears MenuItem21.
    ''' </summary>
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem

#End Region

#Region "Sub Menu"


    ''' <summary>
    ''' End stops the whole program at once instead of closing only this form.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        End
    End Sub


#End Region

#Region "Dim Plätze 2 - 10"
    ''' <summary>
    ''' Runs when calcV6 raises done_very, with the finished text in result and the slot number 1 to
    ''' 10 in ii.
    ''' </summary>
    Sub calcv6_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV6.done_very
        ' The event can arrive on a worker thread. Invoke runs this same handler again on the UI
        ' thread with the same arguments, and Exit Sub keeps the rest of the body from running a
        ' second time off that thread.
        If InvokeRequired Then Invoke(New datavery6.done_veryEventHandler(AddressOf calcv6_done_very), obj, result, ii) : Exit Sub
        PictureBox13.Visible = False
        ' Sets the slot back to "0" in portstatus before anything else in the handler runs.
        portstatus(ii) = "0"
        ' This runs before the Vstatus check below, so a result that first sets the flag is still
        ' stored. Example: Vstatus(3) is "0" and the result contains sprachdatei(25). status(3)
        ' gets the text, then Vstatus(3) becomes "1", and later results for slot 3 leave status(3)
        ' alone.
        If Vstatus(ii) = "0" Then status(ii) = result

        ' InStr with vbTextCompare ignores case and returns 0 when the text is not found, so a
        ' match of either language entry anywhere in result sets the flag.
        If InStr(result, sprachdatei(25), vbTextCompare) > 0 Or InStr(result, sprachdatei(33), vbTextCompare) > 0 Then
            Vstatus(ii) = "1"
        End If
        ' ii is a String. With loose typing, the comparison converts it to a number, so "4"
        ' selects TextBox4. Slots map to boxes that are not in numeric order, so each one is named
        ' explicitly.
        If ii = 1 Then TextBox2.Text = result
        If ii = 2 Then TextBox4.Text = result
        If ii = 3 Then TextBox7.Text = result
        If ii = 4 Then TextBox10.Text = result
        If ii = 5 Then TextBox34.Text = result
        If ii = 6 Then TextBox31.Text = result
        If ii = 7 Then TextBox28.Text = result
        If ii = 8 Then TextBox24.Text = result
        If ii = 9 Then TextBox20.Text = result
        If ii = 10 Then TextBox17.Text = result
        '*********************************************
        If Vstatus(ii) = "0" Then
            ' Reached only while the flag is still "0". At that point the line before the InStr
            ' test has already stored the same text, so status(ii) ends up equal to result
            ' whenever the flag was "0" on entry.
            If ii = 1 Then status(1) = result
            If ii = 2 Then status(2) = result
            If ii = 3 Then status(3) = result
            If ii = 4 Then status(4) = result
            If ii = 5 Then status(5) = result
            If ii = 6 Then status(6) = result
            If ii = 7 Then status(7) = result
            If ii = 8 Then status(8) = result
            If ii = 9 Then status(9) = result
            If ii = 10 Then status(10) = result
        End If
        ' Only the fixed text boxes are read here, so the total does not depend on which slot
        ' finished.
        If CheckBox2.Checked = True Then

            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            ' Int turns each box's text into a number before adding. Without it, + on two strings
            ' would join them. Example: "12" and "7" give 19, not "127", and "3.9" counts as 3.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + _
                                   Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            ' Called after textbox15 is updated, so counter_write sees the new total.
            Call counter_write()
        End If
        ' Runs on every completion, whether or not CheckBox2 is ticked.
        status_abfrage()

    End Sub
    ''' <summary>
    ''' Same steps as calcv6_done_very, for calcV7, with PictureBox14 as the busy picture.
    ''' </summary>
    Sub calcv7_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV7.done_very
        ' Marshals onto the UI thread using the calcV7 delegate type,
        ' datavery7.done_veryEventHandler.
        If InvokeRequired Then Invoke(New datavery7.done_veryEventHandler(AddressOf calcv7_done_very), obj, result, ii) : Exit Sub
        PictureBox14.Visible = False
        portstatus(ii) = "0"
        If Vstatus(ii) = "0" Then status(ii) = result


        If InStr(result, sprachdatei(25), vbTextCompare) > 0 Or InStr(result, sprachdatei(33), vbTextCompare) > 0 Then
            Vstatus(ii) = "1"
        End If
        If ii = 1 Then TextBox2.Text = result
        If ii = 2 Then TextBox4.Text = result
        If ii = 3 Then TextBox7.Text = result
        If ii = 4 Then TextBox10.Text = result
        If ii = 5 Then TextBox34.Text = result
        If ii = 6 Then TextBox31.Text = result
        If ii = 7 Then TextBox28.Text = result
        If ii = 8 Then TextBox24.Text = result
        If ii = 9 Then TextBox20.Text = result
        If ii = 10 Then TextBox17.Text = result
        '*********************************************
        If Vstatus(ii) = "0" Then
            If ii = 1 Then status(1) = result
            If ii = 2 Then status(2) = result
            If ii = 3 Then status(3) = result
            If ii = 4 Then status(4) = result
            If ii = 5 Then status(5) = result
            If ii = 6 Then status(6) = result
            If ii = 7 Then status(7) = result
            If ii = 8 Then status(8) = result
            If ii = 9 Then status(9) = result
            If ii = 10 Then status(10) = result
        End If
        If CheckBox2.Checked = True Then

            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            ' Recomputes the same ten-box total as the other handlers, so the value does not
            ' depend on which worker finished last.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + _
                                   Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            Call counter_write()
        End If
        status_abfrage()

    End Sub
    ''' <summary>
    ''' Same steps for calcV8, which hides PictureBox3.
    ''' </summary>
    Sub calcv8_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV8.done_very
        ' The delegate must match datavery8's event signature for Invoke to re-enter this method.
        If InvokeRequired Then Invoke(New datavery8.done_veryEventHandler(AddressOf calcv8_done_very), obj, result, ii) : Exit Sub
        PictureBox3.Visible = False
        portstatus(ii) = "0"
        If Vstatus(ii) = "0" Then status(ii) = result


        ' The same two entries of sprachdatei decide the flag for every worker.
        If InStr(result, sprachdatei(25), vbTextCompare) > 0 Or InStr(result, sprachdatei(33), vbTextCompare) > 0 Then
            Vstatus(ii) = "1"
        End If
        If ii = 1 Then TextBox2.Text = result
        If ii = 2 Then TextBox4.Text = result
        If ii = 3 Then TextBox7.Text = result
        If ii = 4 Then TextBox10.Text = result
        If ii = 5 Then TextBox34.Text = result
        If ii = 6 Then TextBox31.Text = result
        If ii = 7 Then TextBox28.Text = result
        If ii = 8 Then TextBox24.Text = result
        If ii = 9 Then TextBox20.Text = result
        If ii = 10 Then TextBox17.Text = result
        '*********************************************
        If Vstatus(ii) = "0" Then
            If ii = 1 Then status(1) = result
            If ii = 2 Then status(2) = result
            If ii = 3 Then status(3) = result
            If ii = 4 Then status(4) = result
            If ii = 5 Then status(5) = result
            If ii = 6 Then status(6) = result
            If ii = 7 Then status(7) = result
            If ii = 8 Then status(8) = result
            If ii = 9 Then status(9) = result
            If ii = 10 Then status(10) = result
        End If
        If CheckBox2.Checked = True Then

            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + _
                                   Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            Call counter_write()
        End If
        status_abfrage()

    End Sub
    ''' <summary>
    ''' Same steps for calcV9, which hides PictureBox2.
    ''' </summary>
    Sub calcv9_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV9.done_very
        If InvokeRequired Then Invoke(New datavery9.done_veryEventHandler(AddressOf calcv9_done_very), obj, result, ii) : Exit Sub
        PictureBox2.Visible = False
        portstatus(ii) = "0"
        ' The status entry is kept only while the flag is "0".
        If Vstatus(ii) = "0" Then status(ii) = result


        If InStr(result, sprachdatei(25), vbTextCompare) > 0 Or InStr(result, sprachdatei(33), vbTextCompare) > 0 Then
            Vstatus(ii) = "1"
        End If
        If ii = 1 Then TextBox2.Text = result
        If ii = 2 Then TextBox4.Text = result
        If ii = 3 Then TextBox7.Text = result
        If ii = 4 Then TextBox10.Text = result
        If ii = 5 Then TextBox34.Text = result
        If ii = 6 Then TextBox31.Text = result
        If ii = 7 Then TextBox28.Text = result
        If ii = 8 Then TextBox24.Text = result
        If ii = 9 Then TextBox20.Text = result
        If ii = 10 Then TextBox17.Text = result
        '*********************************************
        If Vstatus(ii) = "0" Then
            If ii = 1 Then status(1) = result
            If ii = 2 Then status(2) = result
            If ii = 3 Then status(3) = result
            If ii = 4 Then status(4) = result
            If ii = 5 Then status(5) = result
            If ii = 6 Then status(6) = result
            If ii = 7 Then status(7) = result
            If ii = 8 Then status(8) = result
            If ii = 9 Then status(9) = result
            If ii = 10 Then status(10) = result
        End If
        If CheckBox2.Checked = True Then

            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + _
                                   Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            Call counter_write()
        End If
        status_abfrage()

    End Sub
    ''' <summary>
    ''' Same steps for calcV10, which hides PictureBox1.
    ''' </summary>
    Sub calcv10_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV10.done_very
        If InvokeRequired Then Invoke(New datavery10.done_veryEventHandler(AddressOf calcv10_done_very), obj, result, ii) : Exit Sub
        PictureBox1.Visible = False
        ' The slot index comes from the event, not from the worker, so any of the five workers can
        ' report on any slot 1 to 10.
        portstatus(ii) = "0"
        If Vstatus(ii) = "0" Then status(ii) = result

        If InStr(result, sprachdatei(25), vbTextCompare) > 0 Or InStr(result, sprachdatei(33), vbTextCompare) > 0 Then
            Vstatus(ii) = "1"
        End If
        If ii = 1 Then TextBox2.Text = result
        If ii = 2 Then TextBox4.Text = result
        If ii = 3 Then TextBox7.Text = result
        If ii = 4 Then TextBox10.Text = result
        If ii = 5 Then TextBox34.Text = result
        If ii = 6 Then TextBox31.Text = result
        If ii = 7 Then TextBox28.Text = result
        If ii = 8 Then TextBox24.Text = result
        If ii = 9 Then TextBox20.Text = result
        If ii = 10 Then TextBox17.Text = result
        '*********************************************
        If Vstatus(ii) = "0" Then
            If ii = 1 Then status(1) = result
            If ii = 2 Then status(2) = result
            If ii = 3 Then status(3) = result
            If ii = 4 Then status(4) = result
            If ii = 5 Then status(5) = result
            If ii = 6 Then status(6) = result
            If ii = 7 Then status(7) = result
            If ii = 8 Then status(8) = result
            If ii = 9 Then status(9) = result
            If ii = 10 Then status(10) = result
        End If
        If CheckBox2.Checked = True Then

            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + _
                                   Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            Call counter_write()
        End If
        ' Called last, after the text boxes, the status array and any counter total are up to
        ' date.
        status_abfrage()

    End Sub

#End Region


#Region "sub Check Box"

    ''' <summary>
    ''' Only the change to ticked acts. Unticking CheckBox3 leaves MenuItem21 as it is.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked = True Then
            MenuItem21.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Ties CheckBox3 to CheckBox2.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged

        ' Both branches untick CheckBox3, so any change to CheckBox2 clears it. Only the Enabled
        ' state follows CheckBox2. Unticking CheckBox3 here fires its own handler, which does
        ' nothing when unticked.
        If CheckBox2.Checked = False Then
            CheckBox3.Checked = False
            CheckBox3.Enabled = False
        Else
            CheckBox3.Checked = False
            CheckBox3.Enabled = True
        End If

    End Sub

#End Region

End Class
