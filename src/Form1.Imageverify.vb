Imports System.Threading
Imports System.Management
Imports System.Runtime.InteropServices.Marshal
Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Handles progress for the port shown by ProgressBar2 and Label28. Each call refreshes the
    ''' bar, stores the status and shows throughput or elapsed time. When a new image starts, it
    ''' adds the size of the finished one to the port's byte total.
    ''' </summary>
    Public Sub calc2_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc2.img_verify_response1
        ' Progress events can arrive on a worker thread. A call made off the UI thread re-enters
        ' this same method through Invoke with the same six arguments. Invoke waits until the UI
        ' thread has run the handler, and Exit Sub stops the body from also running on the calling
        ' thread.
        If InvokeRequired Then Invoke(New datacopy2.img_verify_response1EventHandler(AddressOf calc2_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        ' A failing statement is skipped and the rest still runs. A port string that is not a
        ' number, or a Value outside the bar's range, leaves only that one update undone.
        On Error Resume Next
        ' ProgressBar.Maximum and Value are Integer, so sizes near or above 2^31 are shown in
        ' units of 1024 bytes. An image of 8589934592 bytes gives a Maximum of 8388608.
        If soll > 2147483640 Then

            ' The / operator yields a Double, which is narrowed to Integer on assignment and
            ' rounded to the nearest whole number. Each scaled figure may therefore differ from
            ' the exact value by up to half a unit of 1024 bytes.
            ProgressBar2.Maximum = (soll / 1024)

            ' Scaled by the same 1024 as the Maximum so the bar stays in proportion.
            ProgressBar2.Value = (ist / 1024)

        Else

            ' Maximum is set before Value so that a position larger than the old Maximum still
            ' fits the new range. In the reverse order, that Value assignment would fail and be
            ' skipped.
            ProgressBar2.Maximum = (soll)

            ' ist must lie between 0 and soll. A position outside that range is refused by the
            ' bar, so the bar keeps its previous position.
            ProgressBar2.Value = (ist)

        End If
        ' The port string is converted to a number to index status, so each port holds only its
        ' latest status text.
        status(port) = status_
        ' The checked menu item picks throughput; unchecked shows elapsed time.
        If MenuItem24.Checked = True Then
            ' copydata(2) plus the current position, in MB, divided by the seconds since rate.
            ' With copydata(2) at 0, a position of 104857600 bytes and a time difference of 10000,
            ' the label shows 10.00.
            Label28.Text = Format((copydata(CInt(2)) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            ' timer minus rate is in thousandths of a second. A difference of 3725000 gives 3725
            ' s, shown as 01:02:05.
            copytime_(port) = (timer - Val(rate)) / 1000
            ' Fix truncates, so hh is whole hours. A run of 100 hours or more prints with three
            ' digits, because the "00" format sets only a minimum width.
            Dim hh As Long = Fix(copytime_(port) / 3600)
            ' Minutes are taken from what is left after the whole hours are removed, so mm stays
            ' between 0 and 59 for a non-negative elapsed time.
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            ' Seconds are what remains after hours and minutes. For 3725 s, hh is 1, mm is (3725 -
            ' 3600) / 60 truncated to 2, and ss is 3725 - 3600 - 120 = 5.
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))

            ' Each part is zero-padded to two digits, so 1, 2 and 5 show as 01:02:05.
            Label28.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        ' A position of 0 after an earlier event means a new image has begun. The previous image's
        ' size, still held in copydata3, is then added to the port's total, so this must run
        ' before copydata3 is overwritten below. A port's first event adds nothing because
        ' copydata2 is not yet 1. Every further event at 0 adds the held size again.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            ' The total only grows at an image boundary. A finished image is counted once, by the
            ' event that starts the next image.
            copydata(port) = copydata(port) + copydata3(port)
        End If
        ' Marks that this port has reported at least once.
        copydata2(port) = 1
        ' Kept so that the next image's first event can count this image's full size.
        copydata3(port) = Val(soll)
    End Sub


    ''' <summary>
    ''' Same steps for ProgressBar3 and Label29.
    ''' </summary>
    Public Sub calc3_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc3.img_verify_response1
        ' The delegate comes from datacopy3's event type. The arguments pass through unchanged, so
        ' the re-entered call takes the same branch on the UI thread.
        If InvokeRequired Then Invoke(New datacopy3.img_verify_response1EventHandler(AddressOf calc3_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ' With soll 4294967296 and ist 1073741824, Maximum becomes 4194304 and Value becomes
            ' 1048576, which fills a quarter of the bar.
            ProgressBar3.Maximum = (soll / 1024)

            ProgressBar3.Value = (ist / 1024)

        Else

            ProgressBar3.Maximum = (soll)

            ProgressBar3.Value = (ist)

        End If
        status(port) = status_
        If MenuItem24.Checked = True Then
            ' The MB figure covers the images already counted for this port plus the current
            ' position. With copydata(port) at 209715200, ist at 104857600 and a time difference
            ' of 20000, the label shows 300 MB / 20 = 15.00.
            Label29.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(port) / 3600)
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            Label29.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        ' An image whose first reported position is above 0 never meets this test. In that case
        ' the previous image's size is not added to the total.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        ' The size stored here is the value that the next image's first event at position 0 adds
        ' to copydata(port).
        copydata3(port) = Val(soll)
    End Sub


    ''' <summary>
    ''' Same steps for ProgressBar4 and Label42.
    ''' </summary>
    Public Sub calc4_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc4.img_verify_response1
        ' This uses datacopy4's delegate type. It is the same re-entry onto the UI thread as in
        ' the other handlers.
        If InvokeRequired Then Invoke(New datacopy4.img_verify_response1EventHandler(AddressOf calc4_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ' Sizes above 2147483640 switch both Maximum and Value to units of 1024 together. A
            ' bar that shows a large image and then a small one switches back to bytes at the next
            ' small-image event.
            ProgressBar4.Maximum = (soll / 1024)

            ProgressBar4.Value = (ist / 1024)

        Else

            ProgressBar4.Maximum = (soll)

            ' When soll is 0, Maximum becomes 0, and only a Value of 0 is accepted.
            ProgressBar4.Value = (ist)

        End If
        status(port) = status_
        If MenuItem24.Checked = True Then
            ' Val returns a Double, so the division is floating point. A zero time difference
            ' gives an infinite or undefined result rather than an error, and the label shows
            ' whatever Format produces for it.
            Label42.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            ' Elapsed time is stored per port in copytime_. Only the label is rebuilt from it
            ' here.
            Dim hh As Long = Fix(copytime_(port) / 3600)
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            Label42.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        ' Several consecutive events at position 0 each add the held size again. This is because
        ' copydata3 still holds the same soll at every one of them.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        ' Val(soll) is evaluated even though soll is already a Long. The stored value is the image
        ' size in bytes, not the 1024-byte units the bar may be using.
        copydata3(port) = Val(soll)
    End Sub

    ''' <summary>
    ''' Handler 5 drives ProgressBar8 and Label43; the bar numbers do not follow the handler
    ''' numbers.
    ''' </summary>
    Public Sub calc5_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc5.img_verify_response1
        ' The re-entry through Invoke uses datacopy5's delegate type. Control returns to the
        ' worker only after the UI thread finishes this handler.
        If InvokeRequired Then Invoke(New datacopy5.img_verify_response1EventHandler(AddressOf calc5_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ' This handler drives ProgressBar8. The scaled Maximum and Value follow the same
            ' rounding as the other bars.
            ProgressBar8.Maximum = (soll / 1024)

            ProgressBar8.Value = (ist / 1024)

        Else

            ProgressBar8.Maximum = (soll)

            ProgressBar8.Value = (ist)

        End If
        status(port) = status_
        If MenuItem24.Checked = True Then
            ' Throughput is written to Label43 only while the menu item is checked. Otherwise the
            ' same label is overwritten with the elapsed time, so it never shows both.
            Label43.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(port) / 3600)
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            ' The time text replaces any MB\s text left in Label43 from an earlier event.
            Label43.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        ' Once set, the flag stays 1 for this port. Every later event at position 0 is therefore
        ' treated as the start of a new image.
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub

    ''' <summary>
    ''' Handler 6 drives ProgressBar7 and Label44.
    ''' </summary>
    Public Sub calc6_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc6.img_verify_response1
        ' The re-entry through Invoke uses datacopy6's delegate type for the pair of ProgressBar7
        ' and Label44.
        If InvokeRequired Then Invoke(New datacopy6.img_verify_response1EventHandler(AddressOf calc6_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ProgressBar7.Maximum = (soll / 1024)

            ProgressBar7.Value = (ist / 1024)

        Else

            ProgressBar7.Maximum = (soll)

            ProgressBar7.Value = (ist)

        End If
        ' The status is written before the label update. A failure in the label or total steps
        ' still leaves the new status stored.
        status(port) = status_
        If MenuItem24.Checked = True Then
            Label44.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(port) / 3600)
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            ' Label44 shows hours, minutes and seconds separated by colons, each at least two
            ' digits.
            Label44.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        If Val(ist) = 0 And copydata2(port) = 1 Then
            ' If the port string cannot be converted to an index, this addition is skipped, and so
            ' are the two assignments below it.
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub

    ''' <summary>
    ''' Handler 7 drives ProgressBar6 and Label45.
    ''' </summary>
    Public Sub calc7_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc7.img_verify_response1
        ' The re-entry through Invoke uses datacopy7's delegate type for the pair of ProgressBar6
        ' and Label45.
        If InvokeRequired Then Invoke(New datacopy7.img_verify_response1EventHandler(AddressOf calc7_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ProgressBar6.Maximum = (soll / 1024)

            ProgressBar6.Value = (ist / 1024)

        Else

            ProgressBar6.Maximum = (soll)

            ProgressBar6.Value = (ist)

        End If
        ' Each event overwrites the port's status, so only the text of the most recent event is
        ' kept.
        status(port) = status_
        If MenuItem24.Checked = True Then
            Label45.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(port) / 3600)
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            Label45.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        If Val(ist) = 0 And copydata2(port) = 1 Then
            ' The total is kept in bytes. It is divided by 1024 twice only when it is shown as MB.
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        ' This is the last step, so the next event compares against the size stored here.
        copydata3(port) = Val(soll)
    End Sub

    ''' <summary>
    ''' Drives ProgressBar1 and Label27. It always writes slot 1 of the per-port arrays, whatever
    ''' port is passed, and takes rate as a Long.
    ''' </summary>
    Private Sub calcV1_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Long) Handles calcV1.img_verify_response1, calc1.img_verify_response1
        ' This handler takes both calcV1's and calc1's events. Either source drives ProgressBar1
        ' and Label27, and both share the slot 1 total, flag and held size.
        If InvokeRequired Then Invoke(New datavery1.img_verify_response1EventHandler(AddressOf calcV1_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ProgressBar1.Maximum = (soll / 1024)

            ProgressBar1.Value = (ist / 1024)

        Else

            ProgressBar1.Maximum = (soll)

            ProgressBar1.Value = (ist)

        End If
        ' The index is the fixed 1 instead of the port string, so no port conversion takes place
        ' in this handler.
        status(1) = status_
        If MenuItem24.Checked = True Then
            ' With copydata(1) at 0, ist at 52428800 and a time difference of 5000, the label
            ' shows 50 MB / 5 = 10.00.
            Label27.Text = Format((copydata(1) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            ' rate is a Long here. Val turns it into a Double before the subtraction, just as in
            ' the Integer handlers.
            copytime_(1) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(1) / 3600)
            Dim mm As Long = Fix((copytime_(1) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(1) - (hh * 3600) - (mm * 60))
            Label27.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        ' Events from calcV1 and calc1 both count toward the slot 1 total. An image start reported
        ' by either one adds the size last stored by either one.
        If Val(ist) = 0 And copydata2(1) = 1 Then
            copydata(1) = copydata(1) + copydata3(1)
        End If
        copydata2(1) = 1
        ' The held size for slot 1 is shared by the two sources named in the Handles clause.
        copydata3(1) = Val(soll)
    End Sub
    ''' <summary>
    ''' Image-verify progress of calcV2. It updates the same bar and label as calc2's handler.
    ''' </summary>
    Public Sub calcv2_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calcV2.img_verify_response1
        ' This handler writes the same ProgressBar2 and Label28 as calc2's handler. When both
        ' report, the display shows whichever event ran last on the UI thread.
        If InvokeRequired Then Invoke(New datavery2.img_verify_response1EventHandler(AddressOf calcv2_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ProgressBar2.Maximum = (soll / 1024)

            ProgressBar2.Value = (ist / 1024)

        Else

            ProgressBar2.Maximum = (soll)

            ProgressBar2.Value = (ist)

        End If
        status(port) = status_
        If MenuItem24.Checked = True Then
            ' The MB figure is read from slot 2 of copydata, the same slot calc2's handler reads.
            Label28.Text = Format((copydata(CInt(2)) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(port) / 3600)
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            Label28.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        ' The per-port arrays are indexed by the port passed in. If calc2 and calcV2 report the
        ' same port, they share its total and its first-report flag.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub
    ''' <summary>
    ''' Same as calc3's handler, for the image-verify progress of calcV3.
    ''' </summary>
    Public Sub calcv3_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calcV3.img_verify_response1
        ' The re-entry through Invoke uses datavery3's delegate type, while the handler drives the
        ' same controls as calc3's handler.
        If InvokeRequired Then Invoke(New datavery3.img_verify_response1EventHandler(AddressOf calcv3_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ProgressBar3.Maximum = (soll / 1024)

            ProgressBar3.Value = (ist / 1024)

        Else

            ProgressBar3.Maximum = (soll)

            ProgressBar3.Value = (ist)

        End If
        status(port) = status_
        If MenuItem24.Checked = True Then
            ' The port's running total plus the current position, in MB, is divided by the seconds
            ' since rate.
            Label29.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(port) / 3600)
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            Label29.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        ' The image-boundary test depends only on ist and the port's flag. It does not depend on
        ' which of calc3 or calcV3 raised the event.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub
    ''' <summary>
    ''' Same as calc4's handler, for the image-verify progress of calcV4.
    ''' </summary>
    Public Sub calcv4_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calcV4.img_verify_response1
        ' The re-entry through Invoke uses datavery4's delegate type, for ProgressBar4 and
        ' Label42.
        If InvokeRequired Then Invoke(New datavery4.img_verify_response1EventHandler(AddressOf calcv4_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ProgressBar4.Maximum = (soll / 1024)

            ProgressBar4.Value = (ist / 1024)

        Else

            ProgressBar4.Maximum = (soll)

            ProgressBar4.Value = (ist)

        End If
        status(port) = status_
        If MenuItem24.Checked = True Then
            ' Two decimals are always shown. A throughput of 7.456 MB per second displays as 7.46
            ' MB\s.
            Label42.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(port) / 3600)
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            Label42.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        ' A new image adds its predecessor's size only if this port had already reported once, in
        ' this handler or in calc4's handler.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub
    ''' <summary>
    ''' Same steps as calcv4_img_verify_response1, for calcV5 with ProgressBar8 and Label43.
    ''' </summary>
    Public Sub calcv5_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calcV5.img_verify_response1
        ' The re-entry through Invoke uses datavery5's delegate type, for ProgressBar8 and
        ' Label43.
        If InvokeRequired Then Invoke(New datavery5.img_verify_response1EventHandler(AddressOf calcv5_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ProgressBar8.Maximum = (soll / 1024)

            ' With soll at 3221225472 and ist at 1610612736, Maximum becomes 3145728 and Value
            ' becomes 1572864, which fills half the bar.
            ProgressBar8.Value = (ist / 1024)

        Else

            ProgressBar8.Maximum = (soll)

            ProgressBar8.Value = (ist)

        End If
        status(port) = status_
        If MenuItem24.Checked = True Then
            Label43.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(port) / 3600)
            ' The remainder after hours is split into whole minutes. For 7199 s, hh is 1, mm is 59
            ' and ss is 59.
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            Label43.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub
    ''' <summary>
    ''' The same for calcV6 with ProgressBar7 and Label44.
    ''' </summary>
    Public Sub calcv6_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calcV6.img_verify_response1
        ' The re-entry through Invoke uses datavery6's delegate type, for ProgressBar7 and
        ' Label44.
        If InvokeRequired Then Invoke(New datavery6.img_verify_response1EventHandler(AddressOf calcv6_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ProgressBar7.Maximum = (soll / 1024)

            ' The position is scaled by the same 1024 as the Maximum set just before, so the
            ' filled fraction matches the unscaled ratio.
            ProgressBar7.Value = (ist / 1024)

        Else

            ProgressBar7.Maximum = (soll)

            ProgressBar7.Value = (ist)

        End If
        status(port) = status_
        If MenuItem24.Checked = True Then
            Label44.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(port) / 3600)
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            Label44.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        ' The sum uses the size stored by the previous event for this port, before the assignments
        ' below replace it.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        copydata3(port) = Val(soll)
    End Sub
    ''' <summary>
    ''' The same for calcV7 with ProgressBar6 and Label45.
    ''' </summary>
    Public Sub calcv7_img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calcV7.img_verify_response1
        ' The re-entry through Invoke uses datavery7's delegate type, for ProgressBar6 and
        ' Label45.
        If InvokeRequired Then Invoke(New datavery7.img_verify_response1EventHandler(AddressOf calcv7_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then

            ProgressBar6.Maximum = (soll / 1024)

            ProgressBar6.Value = (ist / 1024)

        Else

            ProgressBar6.Maximum = (soll)

            ProgressBar6.Value = (ist)

        End If
        status(port) = status_
        If MenuItem24.Checked = True Then
            ' A time difference of 1000 with copydata(port) at 0 and ist at 1048576 gives 1.00
            ' MB\s.
            Label45.Text = Format((copydata(port) + Val(ist)) / 1024 / 1024 / ((timer - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(port) = (timer - Val(rate)) / 1000
            Dim hh As Long = Fix(copytime_(port) / 3600)
            Dim mm As Long = Fix((copytime_(port) - hh * 3600) / 60)
            Dim ss As Long = Fix(copytime_(port) - (hh * 3600) - (mm * 60))
            Label45.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")

        End If
        ' At the first event of a port, the flag is not yet 1, so nothing is added even when ist
        ' is 0.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        ' The held size is replaced on every event, not only at image starts. Whatever soll the
        ' last event of an image carried is what the next image start adds.
        copydata3(port) = Val(soll)
    End Sub

End Class
