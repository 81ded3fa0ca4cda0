' Event handlers that let background workers report copy and verify progress to this form, one
' numbered slot per worker. Each handler is raised off the UI thread, calls itself again through
' Invoke so its body runs on the UI thread, and then writes to that slot's controls and to shared
' arrays indexed by the slot number. The refresh_22 handlers scale byte counts for a progress bar.
' They also show either throughput or elapsed time, and carry completed item sizes forward in
' copydata through copydata2 and copydata3. The refresh_N and done1 handlers set each slot's
' overall bar and status. The done_very handlers record verify results, lock the status once a
' matching message is seen, then update the totals and call status_abfrage.
Imports System.ArrayTypeMismatchException
Imports System.Management
Imports System.Security.cryptography
Imports System.Security.Cryptography.asn1
Imports System.Math
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recoloured and paired with the textbox15 total inside the done_very handlers whenever
    ''' CheckBox2 is checked.
    ''' </summary>
    Friend WithEvents Button15 As System.Windows.Forms.Button

    Public Shared s As String
    ''' <summary>
    ''' Per-item progress for slot 2. wert is the bytes done on the current item and wertmax is that
    ''' item's size. rate is a start stamp, and the code treats (timer() - rate) / 1000 as elapsed
    ''' seconds.
    ''' </summary>
    Public Sub calc2_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc2.refresh_22
        ' Invoke blocks the worker until the same handler finishes on the UI thread. Exit Sub then
        ' stops the worker-thread call, so the body runs only once, on the UI thread.
        If InvokeRequired Then Invoke(New datacopy2.refresh_22EventHandler(AddressOf calc2_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        ' From here on, any statement that throws is skipped and execution moves on. For example,
        ' a Value outside 0..Maximum or a division by zero elapsed time leaves that one control or
        ' array entry unchanged.
        On Error Resume Next
        ' The string is converted to a number for the compare. ProgressBar limits are Integer, so
        ' items larger than Int32.MaxValue are shown in units of 1024 bytes. For example, wertmax
        ' "5368709120" gives Maximum 5242880.
        If wertmax > 2147483647 Then
            Progress_2.Maximum = wertmax / 1024
            Progress_2.Value = wert / 1024
        Else
            Progress_2.Maximum = wertmax
            Progress_2.Value = wert
        End If
        Ürate(2) = (Format((copydata(2) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        ' MenuItem24 picks the label text. When checked, the label shows throughput; otherwise it
        ' shows elapsed time. Ürate is updated with the throughput in both cases.
        If Me.MenuItem24.Checked = True Then
            ' Throughput counts all bytes of earlier items (copydata) plus the current item's
            ' progress. Example: copydata 104857600 and wert 52428800 give 150 MB, and timer() -
            ' rate = 30000 gives 30 s, so the label reads "5.00 MB\s".
            Label28.Text = Format((copydata(2) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"


        Else
            ' Elapsed seconds are kept per slot in copytime_ so they can be read elsewhere.
            copytime_(2) = (timer() - Val(rate)) / 1000
            Dim x, y, z As Long
            ' Fix truncates each part. For example, 3725.4 s gives x = 1, y = Fix(125.4 / 60) = 2
            ' and z = Fix(3725.4 - 3600 - 120) = 5, so the label shows "01:02:05".
            x = Fix(copytime_(2) / 3600)
            y = Fix((copytime_(2) - x * 3600) / 60)
            z = Fix(copytime_(2) - (x * 3600) - (y * 60))
            Label28.Text = Format(x, "00") & ":" & Format(y, "00") & ":" & Format(z, "00")



        End If
        ' A progress of 0 after at least one earlier call marks the start of a new item. The
        ' previous item's full size, kept in copydata3, is then added to copydata so throughput
        ' keeps counting finished items.
        If Val(wert) = 0 And copydata2(2) = 1 Then
            copydata(2) = copydata(2) + copydata3(2)
        End If
        ' These two writes must stay after the check above. Otherwise the previous item's size
        ' would be overwritten before it is added to copydata.
        copydata2(2) = 1
        copydata3(2) = Val(wertmax)

    End Sub

    ''' <summary>
    ''' Same logic as the slot 2 handler, applied to slot 3 with Progress_3 and Label29.
    ''' </summary>
    Public Sub calc3_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc3.refresh_22
        If InvokeRequired Then Invoke(New datacopy3.refresh_22EventHandler(AddressOf calc3_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        ' String-to-number compare, so wertmax must be numeric text for the KB scaling to apply.
        If wertmax > 2147483647 Then
            Progress_3.Maximum = wertmax / 1024
            Progress_3.Value = wert / 1024
        Else

            Progress_3.Maximum = wertmax
            Progress_3.Value = wert
        End If
        Ürate(3) = (Format((copydata(3) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If Me.MenuItem24.Checked = True Then
            Label29.Text = Format((copydata(3) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"

        Else
            copytime_(3) = (timer() - Val(rate)) / 1000
            Dim x, y, z As Long
            x = Fix(copytime_(3) / 3600)
            y = Fix((copytime_(3) - x * 3600) / 60)
            z = Fix(copytime_(3) - (x * 3600) - (y * 60))
            Label29.Text = Format(x, "00") & ":" & Format(y, "00") & ":" & Format(z, "00")
        End If
        ' Adds the last item's size to slot 3's running total when a new item starts at 0.
        If Val(wert) = 0 And copydata2(3) = 1 Then
            copydata(3) = copydata(3) + copydata3(3)
        End If
        copydata2(3) = 1
        copydata3(3) = Val(wertmax)

    End Sub

    ''' <summary>
    ''' Same logic for slot 4, writing Progress_4 and Label42.
    ''' </summary>
    Public Sub calc4_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc4.refresh_22
        If InvokeRequired Then Invoke(New datacopy4.refresh_22EventHandler(AddressOf calc4_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            Progress_4.Maximum = wertmax / 1024
            Progress_4.Value = wert / 1024
        Else

            Progress_4.Maximum = wertmax
            Progress_4.Value = wert
        End If
        Ürate(4) = (Format((copydata(4) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If Me.MenuItem24.Checked = True Then
            Label42.Text = Format((copydata(4) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"

        Else
            copytime_(4) = (timer() - Val(rate)) / 1000
            Dim x, y, z As Long
            x = Fix(copytime_(4) / 3600)
            y = Fix((copytime_(4) - x * 3600) / 60)
            z = Fix(copytime_(4) - (x * 3600) - (y * 60))
            Label42.Text = Format(x, "00") & ":" & Format(y, "00") & ":" & Format(z, "00")

        End If
        ' Carries slot 4's completed item size into copydata, then remembers the current size
        ' below.
        If Val(wert) = 0 And copydata2(4) = 1 Then
            copydata(4) = copydata(4) + copydata3(4)
        End If
        copydata2(4) = 1
        copydata3(4) = Val(wertmax)

    End Sub

    ''' <summary>
    ''' Same logic for slot 5, writing Progress_5 and Label43.
    ''' </summary>
    Public Sub calc5_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc5.refresh_22
        If InvokeRequired Then Invoke(New datacopy5.refresh_22EventHandler(AddressOf calc5_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            Progress_5.Maximum = wertmax / 1024
            Progress_5.Value = wert / 1024
        Else

            Progress_5.Maximum = wertmax
            Progress_5.Value = wert
        End If
        Ürate(5) = (Format((copydata(5) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If Me.MenuItem24.Checked = True Then
            Label43.Text = Format((copydata(5) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"


        Else
            copytime_(5) = (timer() - Val(rate)) / 1000
            Dim x, y, z As Long
            x = Fix(copytime_(5) / 3600)
            y = Fix((copytime_(5) - x * 3600) / 60)
            z = Fix(copytime_(5) - (x * 3600) - (y * 60))
            Label43.Text = Format(x, "00") & ":" & Format(y, "00") & ":" & Format(z, "00")
        End If
        ' Carries slot 5's completed item size into copydata on the first call of a new item.
        If Val(wert) = 0 And copydata2(5) = 1 Then
            copydata(5) = copydata(5) + copydata3(5)
        End If
        copydata2(5) = 1
        copydata3(5) = Val(wertmax)

    End Sub

    ''' <summary>
    ''' Same logic for slot 6, writing Progress_6 and Label44.
    ''' </summary>
    Public Sub calc6_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc6.refresh_22
        If InvokeRequired Then Invoke(New datacopy6.refresh_22EventHandler(AddressOf calc6_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            Progress_6.Maximum = wertmax / 1024
            Progress_6.Value = wert / 1024
        Else

            Progress_6.Maximum = wertmax
            Progress_6.Value = wert
        End If
        Ürate(6) = (Format((copydata(6) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If Me.MenuItem24.Checked = True Then
            Label44.Text = Format((copydata(6) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"


        Else

            copytime_(6) = (timer() - Val(rate)) / 1000
            Dim x, y, z As Long
            x = Fix(copytime_(6) / 3600)
            y = Fix((copytime_(6) - x * 3600) / 60)
            z = Fix(copytime_(6) - (x * 3600) - (y * 60))
            Label44.Text = Format(x, "00") & ":" & Format(y, "00") & ":" & Format(z, "00")
        End If
        ' Carries slot 6's completed item size into copydata on the first call of a new item.
        If Val(wert) = 0 And copydata2(6) = 1 Then
            copydata(6) = copydata(6) + copydata3(6)
        End If
        copydata2(6) = 1
        copydata3(6) = Val(wertmax)

    End Sub

    ''' <summary>
    ''' Same logic for slot 7, writing Progress_7 and Label45.
    ''' </summary>
    Public Sub calc7_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc7.refresh_22
        If InvokeRequired Then Invoke(New datacopy7.refresh_22EventHandler(AddressOf calc7_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            Progress_7.Maximum = wertmax / 1024
            Progress_7.Value = wert / 1024
        Else

            Progress_7.Maximum = wertmax
            Progress_7.Value = wert
        End If

        Ürate(7) = (Format((copydata(7) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If Me.MenuItem24.Checked = True Then
            Label45.Text = Format((copydata(7) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"

        Else
            copytime_(7) = (timer() - Val(rate)) / 1000
            Dim x, y, z As Long
            x = Fix(copytime_(7) / 3600)
            y = Fix((copytime_(7) - x * 3600) / 60)
            z = Fix(copytime_(7) - (x * 3600) - (y * 60))
            Label45.Text = Format(x, "00") & ":" & Format(y, "00") & ":" & Format(z, "00")
        End If
        ' Carries slot 7's completed item size into copydata on the first call of a new item.
        If Val(wert) = 0 And copydata2(7) = 1 Then
            copydata(7) = copydata(7) + copydata3(7)
        End If
        copydata2(7) = 1
        copydata3(7) = Val(wertmax)

    End Sub

    ''' <summary>
    ''' Overall progress and status text for slot 1. There is no On Error here, so zähler_ must
    ''' convert to an Integer within the bar's range. Otherwise the exception is raised on the UI
    ''' thread and passes back through Invoke to the raising worker.
    ''' </summary>
    Public Sub calc1_refresh_1(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc1.refresh_1
        If InvokeRequired Then Invoke(New datacopy1.refresh_1EventHandler(AddressOf calc1_refresh_1), obj, zähler_, dateiname, ii, status_) : Exit Sub

        ' Implicit string-to-Integer conversion sets the bar value.
        ProgressBar1.Value = zähler_
        ' status(1) holds the latest text for the slot.
        status(1) = status_

    End Sub

    ''' <summary>
    ''' Slot 2 overall progress, same pattern as slot 1.
    ''' </summary>
    Public Sub calc2_refresh_2(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc2.refresh_2
        If InvokeRequired Then Invoke(New datacopy2.refresh_2EventHandler(AddressOf calc2_refresh_2), obj, zähler_, dateiname, ii, status_) : Exit Sub

        ProgressBar2.Value = zähler_
        status(2) = status_

    End Sub

    ''' <summary>
    ''' Slot 3 overall progress, same pattern as slot 1.
    ''' </summary>
    Public Sub calc3_refresh_3(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc3.refresh_3
        If InvokeRequired Then Invoke(New datacopy3.refresh_3EventHandler(AddressOf calc3_refresh_3), obj, zähler_, dateiname, ii, status_) : Exit Sub

        ProgressBar3.Value = zähler_
        status(3) = status_

    End Sub

    ''' <summary>
    ''' Slot 4 overall progress, same pattern as slot 1.
    ''' </summary>
    Public Sub calc4_refresh_4(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc4.refresh_4
        If InvokeRequired Then Invoke(New datacopy4.refresh_4EventHandler(AddressOf calc4_refresh_4), obj, zähler_, dateiname, ii, status_) : Exit Sub

        ProgressBar4.Value = zähler_
        status(4) = status_

    End Sub

    ''' <summary>
    ''' Slot 5 overall progress, same pattern as slot 1.
    ''' </summary>
    Public Sub calc5_refresh_5(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc5.refresh_5
        If InvokeRequired Then Invoke(New datacopy5.refresh_5EventHandler(AddressOf calc5_refresh_5), obj, zähler_, dateiname, ii, status_) : Exit Sub

        ' Bar numbering runs in reverse for slots 5 to 7: slot 5 uses ProgressBar8, slot 6 uses
        ' ProgressBar7 and slot 7 uses ProgressBar6.
        ProgressBar8.Value = zähler_
        status(5) = status_

    End Sub

    ''' <summary>
    ''' Slot 6 overall progress, drawn on ProgressBar7.
    ''' </summary>
    Public Sub calc6_refresh_6(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc6.refresh_6
        If InvokeRequired Then Invoke(New datacopy6.refresh_6EventHandler(AddressOf calc6_refresh_6), obj, zähler_, dateiname, ii, status_) : Exit Sub

        ProgressBar7.Value = zähler_
        status(6) = status_

    End Sub

    ''' <summary>
    ''' Slot 7 overall progress, drawn on ProgressBar6.
    ''' </summary>
    Public Sub calc7_refresh_7(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc7.refresh_7
        If InvokeRequired Then Invoke(New datacopy7.refresh_7EventHandler(AddressOf calc7_refresh_7), obj, zähler_, dateiname, ii, status_) : Exit Sub

        ProgressBar6.Value = zähler_
        status(7) = status_

    End Sub

    ''' <summary>
    ''' Verify progress for worker V1. It drives the same bar as the copy progress of slot 1, so
    ''' both kinds of report share one bar.
    ''' </summary>
    Public Sub calcv1_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV1.done1
        If InvokeRequired Then Invoke(New datavery1.done1EventHandler(AddressOf calcv1_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar1.Value = wert
    End Sub

    ''' <summary>
    ''' V2 uses ProgressBar2, the bar of slot 2.
    ''' </summary>
    Public Sub calcv2_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV2.done1
        If InvokeRequired Then Invoke(New datavery2.done1EventHandler(AddressOf calcv2_done1), obj, wert, dateiname, port) : Exit Sub

        ProgressBar2.Value = wert
    End Sub

    ''' <summary>
    ''' V3 uses ProgressBar3, the bar of slot 3.
    ''' </summary>
    Public Sub calcv3_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV3.done1
        If InvokeRequired Then Invoke(New datavery3.done1EventHandler(AddressOf calcv3_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar3.Value = wert
    End Sub

    ''' <summary>
    ''' V4 uses ProgressBar4, the bar of slot 4.
    ''' </summary>
    Public Sub calcv4_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV4.done1
        If InvokeRequired Then Invoke(New datavery4.done1EventHandler(AddressOf calcv4_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar4.Value = wert
    End Sub

    ''' <summary>
    ''' V5 uses ProgressBar8, matching slot 5's bar above.
    ''' </summary>
    Public Sub calcv5_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV5.done1
        If InvokeRequired Then Invoke(New datavery5.done1EventHandler(AddressOf calcv5_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar8.Value = wert
    End Sub

    ''' <summary>
    ''' V6 uses ProgressBar7, matching slot 6's bar above.
    ''' </summary>
    Public Sub calcv6_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV6.done1
        If InvokeRequired Then Invoke(New datavery6.done1EventHandler(AddressOf calcv6_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar7.Value = wert
    End Sub

    ''' <summary>
    ''' V7 uses ProgressBar6, matching slot 7's bar above.
    ''' </summary>
    Public Sub calcv7_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV7.done1
        If InvokeRequired Then Invoke(New datavery7.done1EventHandler(AddressOf calcv7_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar6.Value = wert
    End Sub

    ''' <summary>
    ''' Final verify result from worker V1. ii is the slot number as text and is converted
    ''' implicitly both for array indexing and for the numeric compares below.
    ''' </summary>
    Public Sub calcv1_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV1.done_very
        If InvokeRequired Then Invoke(New datavery1.done_veryEventHandler(AddressOf calcv1_done_very), obj, result, ii) : Exit Sub
        PictureBox5.Visible = False
        ' Resets the slot's portstatus entry to "0".
        portstatus(ii) = "0"

        ' The status is overwritten only while Vstatus is "0". The result that first trips the
        ' check below is still stored, because this write comes before it.
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If
        ' If the result contains either language-file text 25 or 33 (case-insensitive), Vstatus is
        ' set to "1". From then on, later results no longer replace this slot's status.
        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Or InStr(result, sprachdatei(33), CompareMethod.Text) > 0 Then
            Vstatus(ii) = "1"
        End If
        ' The result text goes to the slot's box: slot 1 uses TextBox2, 2 TextBox4, 3 TextBox7, 4
        ' TextBox10, 5 TextBox34, 6 TextBox31 and 7 TextBox28.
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
        ' This runs after Vstatus may have changed, so a result containing text 25 or 33 is
        ' skipped here. Only slots 1 to 7 are handled.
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

        ' There is no On Error in this handler. Int throws if any of the seven boxes holds
        ' non-numeric text, and then counter_write and status_abfrage are not reached.
        If CheckBox2.Checked Then

            Button15.BackColor = System.Drawing.Color.FromArgb(0, 70, 160)
            Button15.ForeColor = System.Drawing.Color.FromArgb(255, 255, 255)
            ' textbox15 gets the numeric sum of the seven per-slot counter boxes.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text)
            counter_write()
        End If
        ' Called on every completion, whether or not CheckBox2 is checked.
        status_abfrage()


    End Sub

    ''' <summary>
    ''' Identical to the V1 completion handler except that it hides PictureBox9.
    ''' </summary>
    Public Sub calcv2_done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String) Handles calcV2.done_very
        If InvokeRequired Then Invoke(New datavery2.done_veryEventHandler(AddressOf calcv2_done_very), obj, result, ii) : Exit Sub
        PictureBox9.Visible = False
        portstatus(ii) = "0"

        ' Same rule: the status changes only while the slot is not yet flagged.
        If Vstatus(ii) = "0" Then
            status(ii) = result
        End If

        ' Flags the slot once text 25 or 33 appears, so later results stop replacing its status.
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

        ' Skipped once the check above has flagged the slot.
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
        ' The sum throws if any counter box holds non-numeric text, and the calls after it are
        ' then skipped.
        If CheckBox2.Checked Then

            Button15.BackColor = System.Drawing.Color.FromArgb(0, 70, 160)
            Button15.ForeColor = System.Drawing.Color.FromArgb(255, 255, 255)
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text)
            counter_write()
        End If
        ' Refreshes status after each V2 completion.
        status_abfrage()


    End Sub

End Class
