' Receives finished results from five background workers, calcV3 to calcV7, and writes them into
' the form's per-slot arrays and text boxes for slots 1 to 7. Each of the five handlers hides its
' own PictureBox and first moves itself onto the UI thread. It then clears the slot's portstatus
' and stores the result in status unless Vstatus has already flagged that slot. It raises the flag
' when the text contains either of two sprachdatei entries. When CheckBox2 is on, the seven
' counter boxes are summed into textbox15 before counter_write, and status_abfrage always runs
' last. The remaining handlers link the option checkboxes to menu items and reload drive paths
' from copybox.ini after the konfiguration dialog closes.
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Management


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cleared together with MenuItem21 whenever CheckBox3 becomes checked.
    ''' </summary>
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Can only be checked while CheckBox2 is checked; CheckBox2_CheckedChanged resets it on every
    ''' change.
    ''' </summary>
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Handles calcV3. ii arrives as a String and is converted implicitly when it indexes
    ''' portstatus, status and Vstatus and when it is compared with 1 to 7, so "3" selects slot 3
    ''' and TextBox7. A slot number outside 1 to 7 updates no text box.
    ''' </summary>
    Public Sub calcv3_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV3.done_very
        ' A call raised on a worker thread re-enters this same method through Invoke on the UI
        ' thread, and the worker-thread call then exits. Every line below therefore touches
        ' controls only on the UI thread.
        If InvokeRequired Then Invoke(New datavery3.done_veryEventHandler(AddressOf calcv3_done_very), obj, result, ii) : Exit Sub
        PictureBox10.Visible = False

        ' The slot's port is marked free again whatever the result text says.
        portstatus(ii) = "0"
        Dim farbe As Color
        ' Only drives not yet flagged take the result, here and below.
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If

        ' Case-insensitive substring test against two language-table entries. A match sets
        ' Vstatus(ii) to "1", which stops later results from changing status(ii), although the
        ' text box below still shows every result. Because status(ii) was already written above,
        ' the result that raises the flag is itself kept.
        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If

        ' Slots map to text boxes: 1 to TextBox2, 2 to TextBox4, 3 to TextBox7, 4 to TextBox10, 5
        ' to TextBox34, 6 to TextBox31 and 7 to TextBox28.
        If ii = 1 Then
            TextBox2.Text = result
        End If

        If ii = 2 Then
            TextBox4.Text = result

        End If

        If ii = 3 Then
            TextBox7.Text = result

        End If

        If ii = 4 Then
            TextBox10.Text = result

        End If

        If ii = 5 Then
            TextBox34.Text = result

        End If

        If ii = 6 Then
            TextBox31.Text = result

        End If

        If ii = 7 Then
            TextBox28.Text = result

        End If

        ' The store is repeated per slot after the flag test, so it writes only when this result
        ' did not raise the flag. In that case it stores the same value already written at the
        ' top.
        If Vstatus(ii) = "0" Then
            If ii = 1 Then
                status(1) = result
            End If

            If ii = 2 Then
                status(2) = result
            End If
            If ii = 3 Then
                status(3) = result
            End If
            If ii = 4 Then
                status(4) = result
            End If
            If ii = 5 Then
                status(5) = result
            End If
            If ii = 6 Then
                status(6) = result
            End If
            If ii = 7 Then
                status(7) = result
            End If
        End If

        ' Counter mode: highlights Button15 and totals the seven per-slot counter boxes.
        If CheckBox2.Checked Then

            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            ' Int turns each box's text into a number and truncates it, so + adds rather than
            ' concatenates. For example, "4", "2.7" and five "0" give 4 + 2 = 6. Text that does
            ' not convert to a number raises an exception here, before counter_write runs.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text)
            counter_write()

        End If
        ' Runs for every result, whether or not counter mode is on.
        status_abfrage()
    End Sub

    ''' <summary>
    ''' Same steps as calcv3_done_very, for calcV4; it differs only in the delegate type and in
    ''' hiding PictureBox11.
    ''' </summary>
    Public Sub calcv4_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV4.done_very
        If InvokeRequired Then Invoke(New datavery4.done_veryEventHandler(AddressOf calcv4_done_very), obj, result, ii) : Exit Sub
        PictureBox11.Visible = False
        portstatus(ii) = "0"
        Dim farbe As Color
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If

        If ii = 1 Then
            TextBox2.Text = result
        End If

        If ii = 2 Then
            TextBox4.Text = result

        End If

        If ii = 3 Then
            TextBox7.Text = result

        End If

        If ii = 4 Then
            TextBox10.Text = result

        End If

        If ii = 5 Then
            TextBox34.Text = result

        End If

        If ii = 6 Then
            TextBox31.Text = result

        End If

        If ii = 7 Then
            TextBox28.Text = result

        End If

        If Vstatus(ii) = "0" Then
            If ii = 1 Then
                status(1) = result
            End If

            If ii = 2 Then
                status(2) = result
            End If
            If ii = 3 Then
                status(3) = result
            End If
            If ii = 4 Then
                status(4) = result
            End If
            If ii = 5 Then
                status(5) = result
            End If
            If ii = 6 Then
                status(6) = result
            End If
            If ii = 7 Then
                status(7) = result
            End If
        End If

        If CheckBox2.Checked Then

            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            ' Each handler recomputes the full total from all seven boxes instead of adding only
            ' its own slot, so the order in which the workers finish does not change the total.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text)
            counter_write()
        End If
        status_abfrage()
    End Sub

    ''' <summary>
    ''' calcV5 counterpart of calcv3_done_very, hiding PictureBox12.
    ''' </summary>
    Public Sub calcv5_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV5.done_very
        If InvokeRequired Then Invoke(New datavery5.done_veryEventHandler(AddressOf calcv5_done_very), obj, result, ii) : Exit Sub
        PictureBox12.Visible = False
        portstatus(ii) = "0"
        Dim farbe As Color
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If

        If ii = 1 Then
            TextBox2.Text = result
        End If

        If ii = 2 Then
            TextBox4.Text = result

        End If

        If ii = 3 Then
            TextBox7.Text = result

        End If

        If ii = 4 Then
            TextBox10.Text = result

        End If

        If ii = 5 Then
            TextBox34.Text = result

        End If

        If ii = 6 Then
            TextBox31.Text = result

        End If

        If ii = 7 Then
            TextBox28.Text = result

        End If

        If Vstatus(ii) = "0" Then
            If ii = 1 Then
                status(1) = result
            End If

            If ii = 2 Then
                status(2) = result
            End If
            If ii = 3 Then
                status(3) = result
            End If
            If ii = 4 Then
                status(4) = result
            End If
            If ii = 5 Then
                status(5) = result
            End If
            If ii = 6 Then
                status(6) = result
            End If
            If ii = 7 Then
                status(7) = result
            End If
        End If

        If CheckBox2.Checked Then

            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text)
            counter_write()
        End If
        status_abfrage()
    End Sub

    ''' <summary>
    ''' calcV6 counterpart of calcv3_done_very, hiding PictureBox13.
    ''' </summary>
    Public Sub calcv6_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV6.done_very
        If InvokeRequired Then Invoke(New datavery6.done_veryEventHandler(AddressOf calcv6_done_very), obj, result, ii) : Exit Sub
        PictureBox13.Visible = False
        portstatus(ii) = "0"
        Dim farbe As Color
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If

        If ii = 1 Then
            TextBox2.Text = result
        End If

        If ii = 2 Then
            TextBox4.Text = result

        End If

        If ii = 3 Then
            TextBox7.Text = result

        End If

        If ii = 4 Then
            TextBox10.Text = result

        End If

        If ii = 5 Then
            TextBox34.Text = result

        End If

        If ii = 6 Then
            TextBox31.Text = result

        End If

        If ii = 7 Then
            TextBox28.Text = result

        End If

        If Vstatus(ii) = "0" Then
            If ii = 1 Then
                status(1) = result
            End If

            If ii = 2 Then
                status(2) = result
            End If
            If ii = 3 Then
                status(3) = result
            End If
            If ii = 4 Then
                status(4) = result
            End If
            If ii = 5 Then
                status(5) = result
            End If
            If ii = 6 Then
                status(6) = result
            End If
            If ii = 7 Then
                status(7) = result
            End If
        End If


        If CheckBox2.Checked Then

            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text)
            counter_write()
        End If
        status_abfrage()
    End Sub

    ''' <summary>
    ''' calcV7 counterpart of calcv3_done_very, hiding PictureBox14.
    ''' </summary>
    Public Sub calcv7_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV7.done_very
        If InvokeRequired Then Invoke(New datavery7.done_veryEventHandler(AddressOf calcv7_done_very), obj, result, ii) : Exit Sub
        PictureBox14.Visible = False
        portstatus(ii) = "0"
        Dim farbe As Color
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If

        If ii = 1 Then
            TextBox2.Text = result
        End If

        If ii = 2 Then
            TextBox4.Text = result

        End If

        If ii = 3 Then
            TextBox7.Text = result

        End If

        If ii = 4 Then
            TextBox10.Text = result

        End If

        If ii = 5 Then
            TextBox34.Text = result

        End If

        If ii = 6 Then
            TextBox31.Text = result

        End If

        If ii = 7 Then
            TextBox28.Text = result

        End If

        If Vstatus(ii) = "0" Then
            If ii = 1 Then
                status(1) = result
            End If

            If ii = 2 Then
                status(2) = result
            End If
            If ii = 3 Then
                status(3) = result
            End If
            If ii = 4 Then
                status(4) = result
            End If
            If ii = 5 Then
                status(5) = result
            End If
            If ii = 6 Then
                status(6) = result
            End If
            If ii = 7 Then
                status(7) = result
            End If
        End If


        If CheckBox2.Checked Then

            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text)
            counter_write()
        End If
        status_abfrage()
    End Sub

    ''' <summary>
    ''' End stops the whole application at once, without the usual form-closing sequence.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        End

    End Sub

    ''' <summary>
    ''' Checking CheckBox3 unchecks MenuItem21 and MenuItem29; unchecking it leaves both menu items
    ''' as they are.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged

        If CheckBox3.Checked Then
        End If
        If CheckBox3.Checked = True Then

            MenuItem21.Checked = False
            MenuItem29.Checked = False

        End If

    End Sub

    ''' <summary>
    ''' Both branches uncheck CheckBox3, so toggling CheckBox2 always resets it, and it can be
    ''' checked again only while CheckBox2 is on. Unchecking CheckBox3 here does not touch the menu
    ''' items, because its handler acts only when it becomes checked.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged

        If CheckBox2.Checked = False Then
            CheckBox3.Checked = False
            CheckBox3.Enabled = False
        Else
            CheckBox3.Checked = False
            CheckBox3.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Shows konfiguration modally, then reloads the drive entries from copybox.ini in the startup
    ''' folder. If the file is absent, the text boxes keep their current values.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim zeile As String
        Dim wert() As String

        Dim schieber2 As New konfiguration
        schieber2.ShowDialog()
        ' Disposed as soon as ShowDialog returns, because a form shown modally is not disposed
        ' when it closes.
        schieber2.Dispose()

        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath + "\copybox.ini") Then

            ' File number 1 is used for every read and for the FileClose in Finally.
            FileOpen(1, System.Windows.Forms.Application.StartupPath + "\copybox.ini", OpenMode.Input)
            Try
            Do While Not EOF(1)
                ' Input reads one comma- or line-delimited field, so an entry whose value contains
                ' a comma is split across two reads.
                Input(1, zeile)
                ' Only the text between the first and second "=" is used as the value: "Laufwerk 2
                ' = E:\a=b" sets TextBox5 to "E:\a".
                wert = Split(zeile, "=")
                ' Keys are matched after trimming and upper-casing, and fields with other keys are
                ' ignored. A later duplicate key overwrites the earlier value. A matching key with
                ' no "=" makes wert(1) raise an index error, which still passes through Finally.
                If UCase(Trim(wert(0))) = "LAUFWERK 1" Then laufwerk1.Text = Trim(wert(1))
                If UCase(Trim(wert(0))) = "LAUFWERK 2" Then TextBox5.Text = Trim(wert(1))

                If UCase(Trim(wert(0))) = "LAUFWERK 3" Then TextBox8.Text = Trim(wert(1))
                If UCase(Trim(wert(0))) = "LAUFWERK 4" Then TextBox11.Text = Trim(wert(1))
                If UCase(Trim(wert(0))) = "LAUFWERK 5" Then TextBox35.Text = Trim(wert(1))
                If UCase(Trim(wert(0))) = "LAUFWERK 6" Then TextBox32.Text = Trim(wert(1))
                If UCase(Trim(wert(0))) = "LAUFWERK 7" Then TextBox29.Text = Trim(wert(1))
            Loop
            Finally
            ' Runs even when a read or the wert(1) lookup throws, so file number 1 is not left
            ' open.
            FileClose(1)
            End Try
        End If
    End Sub

End Class
