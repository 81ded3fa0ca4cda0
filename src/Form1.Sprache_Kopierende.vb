' Switches the user interface language and handles the completion events of six copy workers. The
' language menu handler reloads the sprachdatei string table from a data file and records the
' chosen file name in language.dat. It then calls sprache_visualisieren, which copies table
' entries onto menus, labels, buttons and text boxes. Each calcN_done_N handler moves onto the UI
' thread and clears its portstatus slot. It then records the result text under index ii, colours
' its button by whether the result contains table entry 25 or 26, updates its counter and its time
' or rate label, and can refresh a grand total. Entry numbers are shared by the loader, the label
' filler and the result matching, so the data file's line order has to stay stable.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        ' Any runtime error, such as a failed open or read, jumps to Fehler, shows the message and
        ' skips sprache_visualisieren, so the screen keeps its previous texts.
        On Error GoTo Fehler
        ' The copy format shown in Label47 is identified before the table is replaced, because
        ' afterwards the label still holds the old language's text and would match nothing.
        ' sprache_visualisieren later rewrites Label47 from kopyformat in the new language. If
        ' none of entries 69 to 71 match, kopyformat keeps its previous value.
        If Label47.Text = sprachdatei(69) Then kopyformat = 69
        If Label47.Text = sprachdatei(70) Then kopyformat = 70
        If Label47.Text = sprachdatei(71) Then kopyformat = 71

        Dim i%, k$, datei_name$
        ' Filling starts at index 1, so line n of the file becomes sprachdatei(n); for example the
        ' third line becomes entry 3, which sprache_visualisieren puts on MenuItem4.
        i = 1
        datei_name = "english1.dat"

        ' The file is looked for next to the executable. If it is absent, only the message is
        ' shown, but sprache_visualisieren still runs with the unchanged table.
        If File.Exists(Application.StartupPath + "\" + datei_name) Then
            ' language.dat is opened for output, so its previous content is replaced by the single
            ' file name of the language being loaded.
            FileOpen(1, (Application.StartupPath + "\language.dat"), OpenMode.Output)
            PrintLine(1, datei_name)
            FileClose(1)

            FileOpen(1, (Application.StartupPath + "\" + datei_name), OpenMode.Input)

            ' Every line up to end of file is copied in order; entries beyond the file's line
            ' count keep whatever they held before.
            While Not (EOF(1))
                k = LineInput(1)
                sprachdatei(i) = k
                i = i + 1
            End While
            FileClose(1)
            ' The checkmarks move to this menu item, leaving MenuItem10 unchecked.
            MenuItem11.Checked = True
            MenuItem10.Checked = False

        Else
            MsgBox("error no languagedata")
        End If

        sprache_visualisieren()
        Exit Sub
Fehler:
        MsgBox(Err.Description)

    End Sub


    '##############################################################################################################################
    '#################################################### Sprache ausfüllen #######################################################
    '##############################################################################################################################
    Private Sub sprache_visualisieren()

        ' Must run after sprachdatei is filled, since it only reads fixed entries. One entry can
        ' serve several controls, as entry 4 does for MenuItem8 and MenuItem14.
        MenuItem1.Text = sprachdatei(59)
        MenuItem12.Text = sprachdatei(1)
        MenuItem2.Text = sprachdatei(2)
        MenuItem4.Text = sprachdatei(3)
        MenuItem8.Text = sprachdatei(4)
        MenuItem14.Text = sprachdatei(4)
        MenuItem7.Text = sprachdatei(6)
        MenuItem5.Text = sprachdatei(7)
        MenuItem9.Text = sprachdatei(52)
        MenuItem13.Text = sprachdatei(63)
        MenuItem15.Text = sprachdatei(65)

        MenuItem26.Text = sprachdatei(73)
        MenuItem20.Text = sprachdatei(74)
        MenuItem23.Text = sprachdatei(75)
        MenuItem24.Text = sprachdatei(76)
        MenuItem27.Text = sprachdatei(77)

        ' The seven channel headings share entry 8 and differ only by the number appended after a
        ' space, 1 through 7.
        Label2.Text = sprachdatei(8) & " 1"
        Label7.Text = sprachdatei(8) & " 2"
        Label11.Text = sprachdatei(8) & " 3"
        Label15.Text = sprachdatei(8) & " 4"
        Label40.Text = sprachdatei(8) & " 5"
        Label36.Text = sprachdatei(8) & " 6"
        Label32.Text = sprachdatei(8) & " 7"

        Label3.Text = sprachdatei(10)
        Label6.Text = sprachdatei(10)
        Label10.Text = sprachdatei(10)
        Label14.Text = sprachdatei(10)
        Label39.Text = sprachdatei(10)
        Label35.Text = sprachdatei(10)
        Label31.Text = sprachdatei(10)

        ' Entry 10 captions both the seven labels above and these seven buttons, one per channel.
        Button2.Text = sprachdatei(10)
        Button5.Text = sprachdatei(10)
        Button7.Text = sprachdatei(10)
        Button9.Text = sprachdatei(10)
        Button31.Text = sprachdatei(10)
        Button29.Text = sprachdatei(10)
        Button27.Text = sprachdatei(10)

        Label4.Text = sprachdatei(11)
        Label5.Text = sprachdatei(11)
        Label9.Text = sprachdatei(11)
        Label13.Text = sprachdatei(11)
        Label38.Text = sprachdatei(11)
        Label34.Text = sprachdatei(11)
        Label30.Text = sprachdatei(11)

        Label19.Text = sprachdatei(12)
        Label21.Text = sprachdatei(60)
        GroupBox2.Text = sprachdatei(13)
        GroupBox1.Text = sprachdatei(3)
        GroupBox3.Text = sprachdatei(58)

        Label17.Text = sprachdatei(14)
        CheckBox2.Text = sprachdatei(15)
        CheckBox1.Text = sprachdatei(16)
        'laufzeit prognose
        CheckBox3.Text = sprachdatei(79)
        Label22.Text = sprachdatei(18)
        Label23.Text = sprachdatei(19)
        Label24.Text = sprachdatei(20)
        Label25.Text = sprachdatei(21)
        ' The F12 hint is appended after two spaces and is not taken from the table, so it reads
        ' the same in every language.
        Button15.Text = sprachdatei(22) & "  <F12>"
        ' The seven result boxes are reset to entry 23; the done handlers later overwrite each one
        ' with its worker's result text.
        TextBox2.Text = sprachdatei(23)
        TextBox4.Text = sprachdatei(23)
        TextBox7.Text = sprachdatei(23)
        TextBox10.Text = sprachdatei(23)
        TextBox28.Text = sprachdatei(23)
        TextBox31.Text = sprachdatei(23)
        TextBox34.Text = sprachdatei(23)
        ' kopyformat is used as a table index here (69, 70 or 71 when MenuItem11_Click found a
        ' match), so the format label follows the language switch.
        Label47.Text = sprachdatei(kopyformat)
    End Sub


    Private Sub calc1_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer, ByVal f_meldung As String, ByVal lic_meldung1 As String) Handles calc1.done_1
        ' The event can arrive from a worker thread; the handler then re-invokes itself
        ' synchronously on the UI thread with the same arguments and returns, so the code below
        ' touches controls only on the UI thread.
        If InvokeRequired Then Invoke(New datacopy1.done_1EventHandler(AddressOf calc1_done_1), obj, result, ii, rate, f_meldung, lic_meldung1) : Exit Sub
        ' From here on a failing line, such as Int on non-numeric counter text, is skipped and
        ' execution continues with the next line.
        On Error Resume Next
        portstatus(1) = 0
        Me.PictureBox5.Visible = False

        ' status(ii) follows the latest result only while Vstatus(ii) is "0"; once a result
        ' containing entry 25 sets it to "1", later results no longer overwrite the stored text.
        If Me.Vstatus(ii) = "0" Then
            Me.status(ii) = result
        End If

        ' CompareMethod.Text makes the search case-insensitive. For ii = 1 the subtraction cancels
        ' the increment further down, so such a result leaves TextBox1 unchanged: 7 goes to 6 and
        ' back to 7.
        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Me.Vstatus(ii) = "1"
            If ii = 1 Then Me.TextBox1.Text = Int(Me.TextBox1.Text) - 1
            Me.Button2.BackColor = Color.FromArgb(255, 0, 0)
        End If

        ' A result containing entry 26 turns the button green, resets both progress bars and fills
        ' Label27 with either a rate or an elapsed time, chosen by MenuItem24's checkmark.
        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Me.Button2.BackColor = Color.FromArgb(0, 255, 0)
            Me.ProgressBar1.Value = 0
            Me.progress_1.Value = 0

            Dim laufzeit As Long
            If Me.MenuItem24.Checked Then
                ' Math.Max turns a rate of 0 into 1, avoiding division by zero. With textbox14 = 2
                ' and rate = 500, 2 * 1000 / 500 = 4, shown as 4.000 followed by Label18's text
                ' and \s.
                Label27.Text = Format(Val(Me.textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") & " " & Label18.Text & "\s"                    '213k/s
            Else
                ' The difference from copytime(1) is divided by 1000 and rounded into the Long,
                ' then split into minutes and two-digit seconds: 125 gives Fix(125 / 60) = 2 and
                ' 125 - 120 = 5, shown as 2:05.
                laufzeit = (timer() - copytime(1)) / 1000
                Label27.Text = Fix(laufzeit / 60) & ":" & Format(laufzeit - Fix(laufzeit / 60) * 60, "00")
            End If

        End If

        ' The counter and result box change only when ii is 1; a result reported under another
        ' index is only recorded through status and Vstatus.
        If ii = 1 Then
            Me.TextBox1.Text = Int(Me.TextBox1.Text) + 1
            Me.TextBox2.Text = result
        End If


        If Me.CheckBox2.Checked = True Then

            ' The total is recomputed after this worker's increment, so it already includes the
            ' run just reported; it adds all seven channel counters before counter_write is
            ' called.
            textbox15.Text = Int(Me.TextBox9.Text) + Int(Me.TextBox6.Text) + Int(Me.TextBox3.Text) + Int(Me.TextBox1.Text) + Int(Me.TextBox27.Text) + Int(Me.TextBox30.Text) + Int(Me.TextBox33.Text)
            counter_write()

        End If

    End Sub

    Private Sub calc2_done_2(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer, ByVal f_meldung As String, ByVal lic_meldung1 As String) Handles calc2.done_2
        ' Same flow as calc1_done_1 for the second worker: slot 2 of portstatus and copytime,
        ' Button5, ProgressBar2 and Progress_2, Label28, counter TextBox3 and result box TextBox4,
        ' updated only when ii is 2.
        If InvokeRequired Then Invoke(New datacopy2.done_2EventHandler(AddressOf calc2_done_2), obj, result, ii, rate, f_meldung, lic_meldung1) : Exit Sub
        On Error Resume Next
        portstatus(2) = 0
        Me.PictureBox9.Visible = False

        If Me.Vstatus(ii) = "0" Then
            Me.status(ii) = result
        End If

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Me.Vstatus(ii) = "1"
            If ii = 2 Then Me.TextBox3.Text = Int(Me.TextBox3.Text) - 1
            Me.Button5.BackColor = Color.FromArgb(255, 0, 0)
        End If

        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Me.Button5.BackColor = Color.FromArgb(0, 255, 0)
            Me.ProgressBar2.Value = 0
            Me.Progress_2.Value = 0

            Dim laufzeit As Long
            If Me.MenuItem24.Checked Then
                Label28.Text = Format(Val(Me.textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") & " " & Label18.Text & "\s"                    '213k/s
            Else
                laufzeit = (timer() - copytime(2)) / 1000
                Label28.Text = Fix(laufzeit / 60) & ":" & Format(laufzeit - Fix(laufzeit / 60) * 60, "00")
            End If

        End If

        If ii = 2 Then
            Me.TextBox3.Text = Int(Me.TextBox3.Text) + 1
            Me.TextBox4.Text = result
        End If

        If Me.CheckBox2.Checked = True Then

            textbox15.Text = Int(Me.TextBox9.Text) + Int(Me.TextBox6.Text) + Int(Me.TextBox3.Text) + Int(Me.TextBox1.Text) + Int(Me.TextBox27.Text) + Int(Me.TextBox30.Text) + Int(Me.TextBox33.Text)
            counter_write()

        End If
    End Sub

    Private Sub calc3_done_3(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc3.done_3
        ' Same flow for the third worker, but the event carries only four arguments; it uses slot
        ' 3, Button7, ProgressBar3 and Progress_3, Label29, counter TextBox6 and result box
        ' TextBox7.
        If InvokeRequired Then Invoke(New datacopy3.done_3EventHandler(AddressOf calc3_done_3), obj, result, ii, rate) : Exit Sub
        On Error Resume Next
        portstatus(3) = 0
        Me.PictureBox10.Visible = False

        If Me.Vstatus(ii) = "0" Then
            Me.status(ii) = result
        End If

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Me.Vstatus(ii) = "1"
            If ii = 3 Then Me.TextBox6.Text = Int(Me.TextBox6.Text) - 1
            Me.Button7.BackColor = Color.FromArgb(255, 0, 0)
        End If

        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Me.Button7.BackColor = Color.FromArgb(0, 255, 0)
            Me.ProgressBar3.Value = 0
            Me.Progress_3.Value = 0

            Dim laufzeit As Long

            If Me.MenuItem24.Checked Then
                Label29.Text = Format(Val(Me.textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") & " " & Label18.Text & "\s"                    '213k/s
            Else
                laufzeit = (timer() - copytime(3)) / 1000
                Label29.Text = Fix(laufzeit / 60) & ":" & Format(laufzeit - Fix(laufzeit / 60) * 60, "00")
            End If

        End If

        If ii = 3 Then
            Me.TextBox6.Text = Int(Me.TextBox6.Text) + 1
            Me.TextBox7.Text = result
        End If

        If Me.CheckBox2.Checked = True Then

            textbox15.Text = Int(Me.TextBox9.Text) + Int(Me.TextBox6.Text) + Int(Me.TextBox3.Text) + Int(Me.TextBox1.Text) + Int(Me.TextBox27.Text) + Int(Me.TextBox30.Text) + Int(Me.TextBox33.Text)
            counter_write()

        End If
    End Sub
    Private Sub calc4_done_4(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc4.done_4
        ' Fourth worker: slot 4, Button9, ProgressBar4 and Progress_4, Label42, counter TextBox9
        ' and result box TextBox10, with the same four-argument marshalling.
        If InvokeRequired Then Invoke(New datacopy4.done_4EventHandler(AddressOf calc4_done_4), obj, result, ii, rate) : Exit Sub
        On Error Resume Next
        portstatus(4) = 0
        Me.PictureBox11.Visible = False

        If Me.Vstatus(ii) = "0" Then
            Me.status(ii) = result
        End If

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Me.Vstatus(ii) = "1"
            If ii = 4 Then Me.TextBox9.Text = Int(Me.TextBox9.Text) - 1
            Me.Button9.BackColor = Color.FromArgb(255, 0, 0)
        End If

        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Me.Button9.BackColor = Color.FromArgb(0, 255, 0)
            Me.ProgressBar4.Value = 0
            Me.Progress_4.Value = 0

            Dim laufzeit As Long
            If Me.MenuItem24.Checked Then
                Label42.Text = Format(Val(Me.textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") & " " & Label18.Text & "\s"                    '213k/s
            Else
                laufzeit = (timer() - copytime(4)) / 1000
                Label42.Text = Fix(laufzeit / 60) & ":" & Format(laufzeit - Fix(laufzeit / 60) * 60, "00")
            End If

        End If

        If ii = 4 Then
            Me.TextBox9.Text = Int(Me.TextBox9.Text) + 1
            Me.TextBox10.Text = result
        End If

        If Me.CheckBox2.Checked = True Then

            textbox15.Text = Int(Me.TextBox9.Text) + Int(Me.TextBox6.Text) + Int(Me.TextBox3.Text) + Int(Me.TextBox1.Text) + Int(Me.TextBox27.Text) + Int(Me.TextBox30.Text) + Int(Me.TextBox33.Text)
            counter_write()

        End If
    End Sub

    Private Sub calc5_done_5(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc5.done_5
        ' Fifth worker: slot 5, Button31, ProgressBar8 and Progress_5, Label43, counter TextBox33
        ' and result box TextBox34; the channel numbers and control numbers do not run in
        ' parallel.
        If InvokeRequired Then Invoke(New datacopy5.done_5EventHandler(AddressOf calc5_done_5), obj, result, ii, rate) : Exit Sub
        On Error Resume Next
        portstatus(5) = 0
        Me.PictureBox12.Visible = False

        If Me.Vstatus(ii) = "0" Then
            Me.status(ii) = result
        End If

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Me.Vstatus(ii) = "1"
            ' As in the other handlers, this decrement and the increment below together leave
            ' TextBox33 unchanged for a result containing entry 25 when ii is 5.
            If ii = 5 Then Me.TextBox33.Text = Int(Me.TextBox33.Text) - 1
            Me.Button31.BackColor = Color.FromArgb(255, 0, 0)
        End If

        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Me.Button31.BackColor = Color.FromArgb(0, 255, 0)
            Me.ProgressBar8.Value = 0
            Me.Progress_5.Value = 0

            Dim laufzeit As Long
            If Me.MenuItem24.Checked Then
                Label43.Text = Format(Val(Me.textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") & " " & Label18.Text & "\s"                    '213k/s
            Else
                laufzeit = (timer() - copytime(5)) / 1000
                Label43.Text = Fix(laufzeit / 60) & ":" & Format(laufzeit - Fix(laufzeit / 60) * 60, "00")
            End If

        End If

        If ii = 5 Then
            Me.TextBox33.Text = Int(Me.TextBox33.Text) + 1
            Me.TextBox34.Text = result
        End If

        If Me.CheckBox2.Checked = True Then

            textbox15.Text = Int(Me.TextBox9.Text) + Int(Me.TextBox6.Text) + Int(Me.TextBox3.Text) + Int(Me.TextBox1.Text) + Int(Me.TextBox27.Text) + Int(Me.TextBox30.Text) + Int(Me.TextBox33.Text)
            counter_write()

        End If
    End Sub

    Private Sub calc6_done_6(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc6.done_6
        ' Sixth worker: slot 6, Button29, ProgressBar7 and Progress_6, Label44, counter TextBox30
        ' and result box TextBox31.
        If InvokeRequired Then Invoke(New datacopy6.done_6EventHandler(AddressOf calc6_done_6), obj, result, ii, rate) : Exit Sub
        On Error Resume Next
        portstatus(6) = 0
        Me.PictureBox13.Visible = False

        If Me.Vstatus(ii) = "0" Then
            Me.status(ii) = result
        End If

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Me.Vstatus(ii) = "1"
            If ii = 6 Then Me.TextBox30.Text = Int(Me.TextBox30.Text) - 1
            Me.Button29.BackColor = Color.FromArgb(255, 0, 0)
        End If

        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Me.Button29.BackColor = Color.FromArgb(0, 255, 0)
            Me.ProgressBar7.Value = 0
            Me.Progress_6.Value = 0

            Dim laufzeit As Long
            If Me.MenuItem24.Checked Then
                Label44.Text = Format(Val(Me.textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") & " " & Label18.Text & "\s"                    '213k/s
            Else
                laufzeit = (timer() - copytime(6)) / 1000
                Label44.Text = Fix(laufzeit / 60) & ":" & Format(laufzeit - Fix(laufzeit / 60) * 60, "00")
            End If

        End If

        If ii = 6 Then
            Me.TextBox30.Text = Int(Me.TextBox30.Text) + 1
            Me.TextBox31.Text = result
        End If

        If Me.CheckBox2.Checked = True Then

            ' The same seven-counter total as in the other handlers; whichever worker finishes
            ' last leaves the current sum in textbox15.
            textbox15.Text = Int(Me.TextBox9.Text) + Int(Me.TextBox6.Text) + Int(Me.TextBox3.Text) + Int(Me.TextBox1.Text) + Int(Me.TextBox27.Text) + Int(Me.TextBox30.Text) + Int(Me.TextBox33.Text)
            counter_write()

        End If
    End Sub

End Class
