Imports System.Threading
Imports System
Imports System.Management
Imports Microsoft.Win32

Imports System.Security.Cryptography
Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Vstatus "0" means the port's status is still open. After a failure sets it to "1", later
    ''' results no longer overwrite status(ii).
    ''' </summary>
    Sub calc1_done(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calc1.done
        ' ii is the port number 1 to 10 passed with the event. It indexes the shared per-port
        ' arrays that copy_start resets before each run. Ürate(ii) is cleared next, which drops
        ' the speed value the refresh handlers computed for this port.
        If Vstatus(ii) = "0" Then status(ii) = result
        Ürate(ii) = 0
        ' Only an exact match with the failure text counts here. The other done handlers use InStr
        ' instead. The decrement cancels the unconditional +1 below, so the per-port counter only
        ' grows on non-failure results.
        If result = sprachdatei(25) Then
            Vstatus(ii) = "1"
            If ii = 1 Then TextBox1.Text = Int(TextBox1.Text) - 1
            If ii = 2 Then TextBox3.Text = Int(TextBox3.Text) - 1
            If ii = 3 Then TextBox6.Text = Int(TextBox6.Text) - 1
            If ii = 4 Then TextBox9.Text = Int(TextBox9.Text) - 1
            If ii = 5 Then TextBox33.Text = Int(TextBox33.Text) - 1
            If ii = 6 Then TextBox30.Text = Int(TextBox30.Text) - 1
            If ii = 7 Then TextBox27.Text = Int(TextBox27.Text) - 1
            If ii = 8 Then TextBox22.Text = Int(TextBox22.Text) - 1
            If ii = 9 Then TextBox19.Text = Int(TextBox19.Text) - 1
            If ii = 10 Then TextBox16.Text = Int(TextBox16.Text) - 1
        End If
        ' Each branch bumps the port's counter and shows the raw result in that port's text box.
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
        ' From port 5 on, the counter boxes run downward (33, 30, 27, 22, 19, 16). This is the
        ' same order used in the decrements above and in the textbox15 sum below.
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
        If ii = 8 Then
            TextBox22.Text = Int(TextBox22.Text) + 1
            TextBox24.Text = result
        End If
        If ii = 9 Then
            TextBox19.Text = Int(TextBox19.Text) + 1
            TextBox20.Text = result
        End If
        If ii = 10 Then
            TextBox16.Text = Int(TextBox16.Text) + 1
            TextBox17.Text = result
        End If
        ' With CheckBox2 set, copy_start leaves Button15 in its yellow Stop colour. This block
        ' sets it back to idle blue (0,70,160), so the next click on Button15 starts a new run
        ' instead of only setting copystop.
        If CheckBox2.Checked = True Then
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            ' Sums the ten per-port counters into the running total, which counter_write then
            ' persists. Int throws if any box holds non-numeric text.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If
    End Sub

    ''' <summary>
    ''' Every verify event is forwarded to prüfen2 with "0" and the reporting port. This is the same
    ''' for all ten calc instances.
    ''' </summary>
    Sub calc1_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc1.verivy_11
        prüfen2("0", meldung, port)
    End Sub
    Sub calc2_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc2.verivy_11
        prüfen2("0", meldung, port)
    End Sub
    Sub calc3_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc3.verivy_11
        prüfen2("0", meldung, port)
    End Sub
    Sub calc4_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc4.verivy_11
        prüfen2("0", meldung, port)
    End Sub
    Sub calc5_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc5.verivy_11
        prüfen2("0", meldung, port)
    End Sub
    Sub calc6_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc6.verivy_11
        prüfen2("0", meldung, port)
    End Sub
    Private Sub calc7_done_8(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc7.done_8
    End Sub
    Sub calc7_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc7.verivy_11
        prüfen2("0", meldung, port)
    End Sub
    Private Sub calc8_done_8(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc8.done_8
        ' done_8 may be raised off the UI thread. The handler posts itself back through Invoke
        ' with the same four arguments and returns, so every control update below runs on the
        ' thread that owns the form.
        If InvokeRequired Then Invoke(New datacopy8.done_8EventHandler(AddressOf calc8_done_8), obj, result, ii, rate) : Exit Sub
        ' Any runtime error, such as Int on non-numeric text, skips to the next statement, so the
        ' rest of the handler still runs.
        On Error Resume Next
        ' Timer2_Tick calls status_2 only while no port has portstatus 1. Clearing port 8 here
        ' lets that polling resume once the other ports are clear too.
        portstatus(8) = 0
        Ürate(ii) = 0
        ' PictureBox3, Button21, Label33, ProgressBar10 and ProgressBar13 are the controls for
        ' port 8. calc9_done_9 and calc10_done_10 use their own sets.
        PictureBox3.Visible = False
        If Vstatus(ii) = "0" Then status(ii) = result
        ' Containment with case-insensitive compare, so a result only has to include the failure
        ' text.
        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
            If ii = 8 Then TextBox22.Text = Int(TextBox22.Text) - 1
            ' Red marks a failed port. copy_start sets every port button back to (244,240,225)
            ' before the next run.
            Button21.BackColor = Color.FromArgb(255, 0, 0)
        End If
        ' Checked after the failure test, so a result containing both texts ends up green.
        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Button21.BackColor = Color.FromArgb(0, 255, 0)
            ' ProgressBar13 is the bar that verifying advances for port 8, so it is emptied along
            ' with ProgressBar10 when the success text arrives.
            ProgressBar10.Value = 0
            ProgressBar13.Value = 0
            If MenuItem24.Checked = True Then
                ' rate is floored at 1 to avoid dividing by zero. For example, textbox14 holding
                ' 64 and rate 8000 give 64 * 1000 / 8000 = "8.000", followed by Label18's unit.
                Label33.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") + " " + Label18.Text + "\s"
            Else
                ' Elapsed seconds are shown as m:ss with minutes uncapped. For example, 125 gives
                ' "2:05" and 3725 gives "62:05".
                Dim bb As Long = (timer - copytime(8)) / 1000
                Label33.Text = Fix(bb / 60) & ":" & Format(bb - Fix(bb / 60) * 60, "00")
            End If
        End If
        ' Pairs with the decrement in the failure branch, so a failed copy leaves TextBox22
        ' unchanged.
        If ii = 8 Then 'OK
            TextBox22.Text = Int(TextBox22.Text) + 1
            TextBox24.Text = result
        End If
        If CheckBox2.Checked = True Then
            ' Under On Error Resume Next, a non-numeric counter box makes this assignment fail, so
            ' textbox15 keeps its old value and counter_write still runs.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If
    End Sub
    Sub calc8_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc8.verivy_11
        prüfen2("0", meldung, port)
    End Sub
    Private Sub calc9_done_9(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc9.done_9
        ' The flow is the same as calc8_done_8, for port 9. The handler re-invokes on the UI
        ' thread, clears portstatus(9), then applies the failure test and then the success test.
        If InvokeRequired Then Invoke(New datacopy9.done_9EventHandler(AddressOf calc9_done_9), obj, result, ii, rate) : Exit Sub
        On Error Resume Next
        portstatus(9) = 0
        Ürate(ii) = 0
        PictureBox2.Visible = False
        If Vstatus(ii) = "0" Then status(ii) = result
        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
            If ii = 9 Then
                TextBox19.Text = Int(TextBox19.Text) - 1
            End If
            Button11.BackColor = Color.FromArgb(255, 0, 0)
        End If
        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Button11.BackColor = Color.FromArgb(0, 255, 0)
            ' ProgressBar12 is the bar that verifying advances for port 9.
            ProgressBar9.Value = 0
            ProgressBar12.Value = 0

            If MenuItem24.Checked = True Then
                Label16.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") + " " + Label18.Text + "\s"
            Else
                ' The difference is divided by 1000 and stored in a Long, so it is rounded to
                ' whole seconds. For example, 125400 gives 125, which is shown as 2:05.
                Dim bb As Long = (timer - copytime(9)) / 1000
                Label16.Text = Fix(bb / 60) & ":" & Format(bb - Fix(bb / 60) * 60, "00")
            End If
        End If
        If ii = 9 Then 'OK
            TextBox19.Text = Int(TextBox19.Text) + 1
            TextBox20.Text = result
        End If
        If CheckBox2.Checked = True Then
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If
    End Sub
    Sub calc9_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc9.verivy_11
        prüfen2("0", meldung, port)
    End Sub
    Private Sub calc10_done_10(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc10.done_10
        If InvokeRequired Then Invoke(New datacopy10.done_10EventHandler(AddressOf calc10_done_10), obj, result, ii, rate) : Exit Sub
        On Error Resume Next
        portstatus(10) = 0
        Ürate(ii) = 0
        PictureBox1.Visible = False
        If Vstatus(ii) = "0" Then status(ii) = result
        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
            ' Only port 10's counter is adjusted here. status and Vstatus are still written for
            ' whatever ii arrives.
            If ii = 10 Then TextBox16.Text = Int(TextBox16.Text) - 1
            Button10.BackColor = Color.FromArgb(255, 0, 0)
        End If
        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Button10.BackColor = Color.FromArgb(0, 255, 0)
            ProgressBar5.Value = 0
            ProgressBar11.Value = 0
            If MenuItem24.Checked = True Then
                ' Label12 shows port 10's rate or elapsed time. copy_start clears it at the start
                ' of each run.
                Label12.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") + " " + Label18.Text + "\s"
            Else
                Dim bb As Long = (timer - copytime(10)) / 1000
                Label12.Text = Fix(bb / 60) & ":" & Format(bb - Fix(bb / 60) * 60, "00")
            End If
        End If
        If ii = 10 Then 'OK
            TextBox16.Text = Int(TextBox16.Text) + 1
            TextBox17.Text = result
        End If
        If CheckBox2.Checked = True Then
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If
    End Sub
    Sub calc10_verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String) Handles calc10.verivy_11
        prüfen2("0", meldung, port)
    End Sub

    Sub calc1_refresh_22(ByVal obj As System.Object, ByVal wert As System.String, ByVal wertmax As System.String, ByVal rate As Integer) Handles calc1.refresh_22
        ' refresh_22 reports wert bytes done out of wertmax for the current file, and rate as the
        ' start tick. Like the done handlers, it re-invokes itself on the UI thread before
        ' touching controls.
        If InvokeRequired Then Invoke(New datacopy1.refresh_22EventHandler(AddressOf calc1_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        ' A failing statement, such as a Value outside the bar's range, is skipped, and the rest
        ' of the update still runs.
        On Error Resume Next
        ' ProgressBar.Maximum and Value are Integer, so totals above Int32.MaxValue are scaled
        ' down by 1024 to fit. For example, 4294967296 bytes gives a maximum of 4194304. Value is
        ' scaled by the same factor, so the fill ratio stays the same.
        If wertmax > 2147483647 Then
            progress_1.Maximum = wertmax / 1024
            progress_1.Value = wert / 1024
        Else
            progress_1.Maximum = wertmax
            progress_1.Value = wert
        End If
        Ürate(1) = Format((copydata(1) + Val(wert)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00")
        ' The speed uses rate as a start tick in milliseconds. For example, copydata 0, wert
        ' 52428800 and 10000 ms elapsed give 50 / 10 = "5.00".
        If MenuItem24.Checked = True Then
            Label27.Text = Ürate(1) & " MB\s"
        Else
            ' Splits elapsed seconds into hh:mm:ss. For example, 3725 s gives 01:02:05.
            copytime_(1) = (timer - Val(rate)) / 1000
            Dim tt As Long = Fix(copytime_(1) / 3600)
            Dim t2 As Long = Fix((copytime_(1) - tt * 3600) / 60)
            Dim t3 As Long = Fix(copytime_(1) - (tt * 3600) - (t2 * 60))
            ' Hours are not capped at 99. The "00" format only pads, so 100 hours shows as "100".
            Label27.Text = Format(tt, "00") + ":" + Format(t2, "00") + ":" + Format(t3, "00")
        End If
        ' A wert of 0 after an earlier event marks the start of a new file, so the previous file's
        ' full size, kept in copydata3, is added to copydata. Because copy_start sets copydata2 to
        ' 0, the first zero event of a run adds nothing. For example, after a 10485760-byte file,
        ' the next file's bytes are counted on top of 10 MB in the speed above.
        If Val(wert) = 0 And copydata2(1) = 1 Then copydata(1) = copydata(1) + copydata3(1)
        copydata2(1) = 1
        ' copydata2 = 1 records that at least one event has arrived since copy_start. copydata3
        ' keeps the latest total, so the next zero event can add it.
        copydata3(1) = Val(wertmax)
    End Sub
    Sub calc2_refresh_22(ByVal obj As System.Object, ByVal wert As System.String, ByVal wertmax As System.String, ByVal rate As Integer) Handles calc2.refresh_22
        ' This is the port 2 counterpart of calc1_refresh_22, using Progress_2, Label28 and the
        ' index 2 entries of the shared arrays.
        If InvokeRequired Then Invoke(New datacopy2.refresh_22EventHandler(AddressOf calc2_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            Progress_2.Maximum = wertmax / 1024
            Progress_2.Value = wert / 1024
        Else
            Progress_2.Maximum = wertmax
            Progress_2.Value = wert
        End If
        Ürate(2) = Format((copydata(2) + Val(wert)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00")
        If MenuItem24.Checked = True Then
            Label28.Text = Ürate(2) & " MB\s"
        Else
            copytime_(2) = (timer - Val(rate)) / 1000
            Dim tt As Long = Fix(copytime_(2) / 3600)
            Dim t2 As Long = Fix((copytime_(2) - tt * 3600) / 60)
            Dim t3 As Long = Fix(copytime_(2) - (tt * 3600) - (t2 * 60))
            Label28.Text = Format(tt, "00") + ":" + Format(t2, "00") + ":" + Format(t3, "00")
        End If
        ' This is the same file-boundary accumulation as for port 1. copydata(2) grows by the
        ' previous file's wertmax each time wert restarts at 0.
        If Val(wert) = 0 And copydata2(2) = 1 Then copydata(2) = copydata(2) + copydata3(2)
        copydata2(2) = 1
        copydata3(2) = Val(wertmax)
    End Sub

End Class
