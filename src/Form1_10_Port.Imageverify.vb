' Feeds per-port progress reports from background workers into the form. Each handler is bound to
' one worker's img_verify_response1 event, moves onto the UI thread, and updates one progress bar,
' one label and the per-port arrays. The label shows either a running throughput in MB\s or
' elapsed time as hh:mm:ss, depending on whether MenuItem24 is checked at that moment. The arrays
' status, copydata, copydata2, copydata3 and copytime_ are indexed by port and shared by every
' handler. A calcN handler and the calcVN handler that drive the same bar and label also build on
' the same running totals when they report the same port. The refresh_1 handler only records a
' status string for port 1.
Imports System.Threading
Imports System.Management
Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

#Region " Write Image Function Report Percent rate "
#Region "Write Image func1 "

    ''' <summary>
    ''' Handles calc6 progress for ProgressBar7 and Label44. ist is the amount done and soll the
    ''' total for the current item. rate is a start mark subtracted from timer(), and the code
    ''' treats the difference as milliseconds. port arrives as a String and is used directly as an
    ''' array index, which relies on implicit conversion to a number.
    ''' </summary>
    Public Sub calc6_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calc6.img_verify_response1
        ' The event can be raised on a worker thread. Invoke re-runs this same method on the
        ' thread that owns the form, with the same arguments, and blocks the worker until it
        ' returns. Exit Sub then stops the worker-thread call from touching any controls itself.
        If InvokeRequired Then Invoke(New datacopy6.img_verify_response1EventHandler(AddressOf calc6_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        ' From here on, a runtime error such as a Value outside Minimum..Maximum skips only the
        ' failing statement. The method keeps going, so the status, label and running-total
        ' updates below still happen.
        On Error Resume Next

        ' ProgressBar.Maximum and Value are Integer, so totals just under Int32.MaxValue or above
        ' are shown in units of 1024. Example: soll 4,294,967,296 and ist 2,147,483,648 give
        ' Maximum 4,194,304 and Value 2,097,152, still half full. The "/" yields a Double, which
        ' is converted back to Integer on assignment.
        If soll > 2147483640 Then
            ProgressBar7.Maximum = (soll / 1024)
            ProgressBar7.Value = (ist / 1024)
        Else
            ' Maximum is set before Value so that a new, larger total is in place before the
            ' position moves past the old limit.
            ProgressBar7.Maximum = soll
            ProgressBar7.Value = ist
        End If
        status(port) = status_
        ' The display mode is read on every call, so toggling MenuItem24 mid-run switches the
        ' label on the next report.
        If Me.MenuItem24.Checked = True Then
            ' Throughput is the bytes of earlier items on this port (copydata) plus ist, converted
            ' to MiB and divided by elapsed seconds. Example: copydata 0, ist 52,428,800 and
            ' timer() - rate = 10,000 give 50 / 10, shown as "5.00 MB\s".
            Label44.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            ' Elapsed seconds are kept in copytime_ per port, so the value outlives this call.
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            ' Fix truncates toward zero to split the seconds into whole hours, minutes and
            ' seconds. Example: 3725.4 s gives hh 1, mm Fix(125.4 / 60) = 2 and ss Fix(5.4) = 5,
            ' shown as "01:02:05". Hours are not wrapped at 24.
            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label44.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' An ist of 0 after an earlier report on this port marks the start of a new item. The
        ' previous item's total, held in copydata3, is added to copydata so the throughput keeps
        ' counting every byte. Example: for items of 1000 and 500 bytes, when the second starts at
        ' ist 0, copydata grows by 1000 and later rates use 1000 + ist. This runs after the label
        ' update, so the report at ist 0 still shows the old total.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        ' Marks that this port has had a report. A first report with ist 0, made while copydata2
        ' is not yet 1, therefore adds nothing.
        copydata2(port) = 1
        ' Holds this item's total for the item-start check above. It is overwritten on every
        ' report, so only the latest soll is carried forward.
        copydata3(port) = Val(soll)
    End Sub
    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar6 and Label45 from calc7 reports.
    ''' </summary>
    Public Sub calc7_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calc7.img_verify_response1
        ' The delegate type comes from datacopy7 and must match this method's parameter list for
        ' Invoke to re-enter it.
        If InvokeRequired Then Invoke(New datacopy7.img_verify_response1EventHandler(AddressOf calc7_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        ' Same 1024 scaling as in the calc6 handler, for totals that would not fit the Integer
        ' range of ProgressBar6.
        If soll > 2147483640 Then
            ProgressBar6.Maximum = (soll / 1024)
            ProgressBar6.Value = (ist / 1024)
        Else
            ProgressBar6.Maximum = soll
            ProgressBar6.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label45.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label45.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' Same new-item rule: ist 0 after an earlier report folds the last soll into copydata for
        ' this port.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub
    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar13 and Label33 from calc8 reports.
    ''' </summary>
    Public Sub calc8_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calc8.img_verify_response1
        If InvokeRequired Then Invoke(New datacopy8.img_verify_response1EventHandler(AddressOf calc8_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar13.Maximum = (soll / 1024)
            ProgressBar13.Value = (ist / 1024)
        Else
            ProgressBar13.Maximum = soll
            ProgressBar13.Value = ist
        End If
        ' status is shared per port, so a later report for the same port from any handler replaces
        ' this value.
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label33.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label33.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' New-item accumulation for the port, as described in the calc6 handler.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub
    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar12 and Label16 from calc9 reports.
    ''' </summary>
    Public Sub calc9_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calc9.img_verify_response1
        If InvokeRequired Then Invoke(New datacopy9.img_verify_response1EventHandler(AddressOf calc9_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar12.Maximum = (soll / 1024)
            ProgressBar12.Value = (ist / 1024)
        Else
            ProgressBar12.Maximum = soll
            ProgressBar12.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label16.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            ' Example: timer() - rate = 59,999 gives 59.999 s, which Fix turns into "00:00:59".
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label16.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub
    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar11 and Label12 from calc10 reports.
    ''' </summary>
    Public Sub calc10_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calc10.img_verify_response1
        If InvokeRequired Then Invoke(New datacopy10.img_verify_response1EventHandler(AddressOf calc10_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar11.Maximum = (soll / 1024)
            ProgressBar11.Value = (ist / 1024)
        Else
            ProgressBar11.Maximum = soll
            ProgressBar11.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            ' With elapsed time 0 the division gives a non-finite Double, which Format renders as
            ' text instead of raising an error.
            Label12.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label12.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub

    ''' <summary>
    ''' Drives ProgressBar1 and Label27 from calcV1 reports. Unlike the other handlers, it ignores
    ''' port and always uses index 1 of every shared array. rate is Long here rather than Integer.
    ''' </summary>
    Private Sub calcV1_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Long) Handles calcV1.img_verify_response1
        ' Marshals through datavery1's delegate type, which carries the Long rate parameter.
        If InvokeRequired Then Invoke(New datavery1.img_verify_response1EventHandler(AddressOf calcV1_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar1.Maximum = (soll / 1024)
            ProgressBar1.Value = (ist / 1024)
        Else
            ProgressBar1.Maximum = soll
            ProgressBar1.Value = ist
        End If
        ' Whatever port the event passes, status and totals land in slot 1, the same slot that
        ' calcV1_refresh_1 writes.
        status(1) = status_
        If Me.MenuItem24.Checked = True Then
            Label27.Text = Format((copydata(1) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(1) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(1) / 3600)
            mm = Fix((copytime_(1) - (hh * 3600)) / 60)
            ss = Fix(copytime_(1) - (hh * 3600) - (mm * 60))

            Label27.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' New-item accumulation as in the other handlers, but fixed to slot 1, so every calcV1
        ' item adds to the same running total.
        If Val(ist) = 0 And copydata2(1) = 1 Then copydata(1) += copydata3(1)
        copydata2(1) = 1
        copydata3(1) = Val(soll)

    End Sub


    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar2 and Label28 from calcV2 reports,
    ''' indexed by the port passed in.
    ''' </summary>
    Public Sub calcv2_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calcV2.img_verify_response1
        If InvokeRequired Then Invoke(New datavery2.img_verify_response1EventHandler(AddressOf calcv2_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar2.Maximum = (soll / 1024)
            ProgressBar2.Value = (ist / 1024)
        Else
            ProgressBar2.Maximum = soll
            ProgressBar2.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label28.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label28.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' New-item accumulation for this port. copydata keeps growing across items until something
        ' else resets it.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)

    End Sub

    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar3 and Label29 from calcV3 reports.
    ''' </summary>
    Public Sub calcv3_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calcV3.img_verify_response1
        If InvokeRequired Then Invoke(New datavery3.img_verify_response1EventHandler(AddressOf calcv3_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar3.Maximum = (soll / 1024)
            ProgressBar3.Value = (ist / 1024)
        Else
            ProgressBar3.Maximum = soll
            ProgressBar3.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label29.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            ' Stores elapsed seconds for this port only in this display mode. In MB\s mode
            ' copytime_ is left unchanged.
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label29.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)

    End Sub

    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar4 and Label42 from calcV4 reports.
    ''' </summary>
    Public Sub calcv4_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calcV4.img_verify_response1
        If InvokeRequired Then Invoke(New datavery4.img_verify_response1EventHandler(AddressOf calcv4_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar4.Maximum = (soll / 1024)
            ProgressBar4.Value = (ist / 1024)
        Else
            ProgressBar4.Maximum = soll
            ProgressBar4.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label42.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label42.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' New-item accumulation for this port, as in the calc6 handler.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)

    End Sub
    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar8 and Label43 from calcV5 reports.
    ''' </summary>
    Public Sub calcv5_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calcV5.img_verify_response1
        If InvokeRequired Then Invoke(New datavery5.img_verify_response1EventHandler(AddressOf calcv5_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar8.Maximum = (soll / 1024)
            ProgressBar8.Value = (ist / 1024)
        Else
            ProgressBar8.Maximum = soll
            ProgressBar8.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label43.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label43.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' New-item accumulation for this port, as in the calc6 handler.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)

    End Sub
    ''' <summary>
    ''' Same steps as the calc6 handler, for ProgressBar7 and Label44.
    ''' </summary>
    Public Sub calcv6_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calcV6.img_verify_response1
        If InvokeRequired Then Invoke(New datavery6.img_verify_response1EventHandler(AddressOf calcv6_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar7.Maximum = (soll / 1024)
            ProgressBar7.Value = (ist / 1024)
        Else
            ProgressBar7.Maximum = soll
            ProgressBar7.Value = ist
        End If
        ' Shares ProgressBar7, Label44 and the per-port arrays with calc6. Reports from both for
        ' one port build on the same copydata total.
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label44.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label44.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' Because copydata2 and copydata3 are shared with calc6, an ist of 0 here can also fold in
        ' a total last set by calc6 for the same port.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)

    End Sub
    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar6 and Label45 from calcV7 reports. These
    ''' controls are shared with calc7.
    ''' </summary>
    Public Sub calcv7_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calcV7.img_verify_response1
        If InvokeRequired Then Invoke(New datavery7.img_verify_response1EventHandler(AddressOf calcv7_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar6.Maximum = (soll / 1024)
            ProgressBar6.Value = (ist / 1024)
        Else
            ProgressBar6.Maximum = soll
            ProgressBar6.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label45.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label45.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' New-item accumulation shared with calc7 for the same port.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)

    End Sub
    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar13 and Label33 from calcV8 reports.
    ''' These controls are shared with calc8.
    ''' </summary>
    Public Sub calcv8_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calcV8.img_verify_response1
        If InvokeRequired Then Invoke(New datavery8.img_verify_response1EventHandler(AddressOf calcv8_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar13.Maximum = (soll / 1024)
            ProgressBar13.Value = (ist / 1024)
        Else
            ProgressBar13.Maximum = soll
            ProgressBar13.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label33.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label33.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' New-item accumulation shared with calc8 for the same port.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)

    End Sub
    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar12 and Label16 from calcV9 reports.
    ''' These controls are shared with calc9.
    ''' </summary>
    Public Sub calcv9_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calcV9.img_verify_response1
        If InvokeRequired Then Invoke(New datavery9.img_verify_response1EventHandler(AddressOf calcv9_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar12.Maximum = (soll / 1024)
            ProgressBar12.Value = (ist / 1024)
        Else
            ProgressBar12.Maximum = soll
            ProgressBar12.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label16.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label16.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' New-item accumulation shared with calc9 for the same port.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)

    End Sub
    ''' <summary>
    ''' Same steps as the calc6 handler, driving ProgressBar11 and Label12 from calcV10 reports.
    ''' These controls are shared with calc10.
    ''' </summary>
    Public Sub calcv10_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status_ As String, ByVal rate As Integer) Handles calcV10.img_verify_response1
        If InvokeRequired Then Invoke(New datavery10.img_verify_response1EventHandler(AddressOf calcv10_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next

        If soll > 2147483640 Then
            ProgressBar11.Maximum = (soll / 1024)
            ProgressBar11.Value = (ist / 1024)
        Else
            ProgressBar11.Maximum = soll
            ProgressBar11.Value = ist
        End If
        status(port) = status_
        If Me.MenuItem24.Checked = True Then
            Label12.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer() - Val(rate)) / 1000
            Dim hh, mm, ss As Long

            hh = Fix(copytime_(port) / 3600)
            mm = Fix((copytime_(port) - (hh * 3600)) / 60)
            ss = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            Label12.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        End If
        ' New-item accumulation shared with calc10 for the same port.
        If Val(ist) = 0 And copydata2(port) = 1 Then copydata(port) += copydata3(port)
        copydata2(port) = 1
        copydata3(port) = Val(soll)

    End Sub

    ''' <summary>
    ''' calcV1 reports the start and end of its image verify (checking, stopped, error, ok) as the
    ''' status of port 1.
    ''' </summary>
    Private Sub calcV1_refresh_1(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calcV1.refresh_1
        ' Re-enters on the UI thread through datavery1's refresh_1 delegate, so the status write
        ' happens on the form's thread.
        If InvokeRequired Then Invoke(New datavery1.refresh_1EventHandler(AddressOf calcV1_refresh_1), obj, zähler_, dateiname, ii, status_) : Exit Sub
        On Error Resume Next
        ' Only slot 1 of status is written. The counter, file name and ii arguments are received
        ' but not used, and the progress bar and label are left as they are.
        status(1) = status_
    End Sub
#End Region


#End Region
End Class
