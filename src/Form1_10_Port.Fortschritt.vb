' Forwards progress events from per-slot worker objects to this form's progress bars and labels.
' Every handler first re-invokes itself on the UI thread when called from another thread. The copy
' handlers for slots 3 to 10 scale byte counts to fit a progress bar and store a transfer speed in
' Ürate. They show either that speed or the elapsed time, depending on MenuItem24, and keep a
' running byte total across files in copydata, copydata2 and copydata3. The create handlers (slots
' 1 to 10) set a bar and store a status string in status(n), and the verify handlers set the same
' bar for their slot, so every array and control is keyed by slot number.
Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    Public Shared s As String

    ''' <summary>
    ''' Its Checked state decides what each copy handler writes into its slot's label: the speed in
    ''' MB per second when checked, the elapsed time as hh:mm:ss otherwise.
    ''' </summary>
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem

#Region "COPY_1"
    ''' <summary>
    ''' Runs for each refresh_22 event from calc3 and drives slot 3 only: Progress_3, Label29 and
    ''' index 3 of Ürate, copytime_, copydata, copydata2 and copydata3. wert is the byte count
    ''' reached in the current file and wertmax is that file's size, both as strings. rate is used
    ''' as the start value that timer() is measured against.
    ''' </summary>
    Sub calc3_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc3.refresh_22
        ' A call from a worker thread is re-posted to the UI thread through Invoke with the same
        ' arguments. Exit Sub stops the original call, so the body runs once, on the thread that
        ' owns the controls.
        If InvokeRequired Then Invoke(New datacopy3.refresh_22EventHandler(AddressOf calc3_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        ' From here on, any failing statement is skipped and the next one runs. For example, if
        ' setting Progress_3.Value throws, the speed, label and counters below are still updated.
        On Error Resume Next
        ' The string wertmax is compared as a number. ProgressBar.Maximum and Value are Integer,
        ' so sizes above Int32.MaxValue are shown in KiB. For example, wertmax "4294967296" gives
        ' a Maximum of 4194304, and wert "2147483648" gives a Value of 2097152. Both values are
        ' divided, so the bar's proportion stays the same.
        If wertmax > 2147483647 Then
            Progress_3.Maximum = wertmax / 1024
            Progress_3.Value = wert / 1024
        Else
            Progress_3.Maximum = wertmax
            Progress_3.Value = wert
        End If
        'SPEED
        Ürate(3) = CDbl(Format((copydata(3) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))

        ' Ürate(3) above holds the same figure as the label, rounded to two decimals by Format and
        ' then turned back into a number by CDbl. The bytes counted are copydata(3), the total of
        ' earlier files, plus wert. They are divided by 1024 twice to get MB, then by (timer() -
        ' rate) / 1000 as seconds. For example, 0 plus 52428800 bytes after a difference of 10000
        ' gives 50 / 10 = "5.00 MB\s". A difference of zero yields no usable number, and On Error
        ' Resume Next skips whatever fails.
        If MenuItem24.Checked Then
            Label29.Text = Format((copydata(3) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            ' The elapsed seconds are stored per slot and split with Fix, which truncates. For
            ' example, 3725.4 seconds gives uh = 1, then 125.4 seconds remain, so um = 2 and us =
            ' 5, shown as "01:02:05". Hours are not capped at 24.
            copytime_(3) = ((timer() - Val(rate)) / 1000)
            Dim uh As Long = Fix(copytime_(3) / 3600)
            Dim um As Long = Fix((copytime_(3) - (uh * 3600)) / 60)
            Dim us As Long = Fix((copytime_(3) - (uh * 3600)) - (um * 60))
            Label29.Text = Format(uh, "00") & ":" & Format(um, "00") & ":" & Format(us, "00")
        End If
        ' A wert of 0 after at least one earlier event marks the start of a new file. The size of
        ' the previous file, held in copydata3(3) from the last call, is then added to
        ' copydata(3), so the speed covers every file copied in this slot. For example, after a
        ' 100 MB file the next file's first event adds 104857600. This runs after the speed was
        ' computed, so that first event's speed still excludes the finished file.
        If Val(wert) = 0 And copydata2(3) = 1 Then
            copydata(3) = copydata(3) + copydata3(3)
        End If
        ' These two assignments must stay after the check above. copydata2 stays 0 until the first
        ' event, so the very first wert of 0 adds nothing. copydata3 then holds this call's
        ' wertmax, ready for the next file boundary.
        copydata2(3) = 1
        copydata3(3) = Val(wertmax)
    End Sub

#End Region
#Region "Copy_2"
    ''' <summary>
    ''' Same steps as calc3_refresh_22 for slot 4, using Progress_4, Label42 and index 4 of the
    ''' shared arrays.
    ''' </summary>
    Sub calc4_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc4.refresh_22
        If InvokeRequired Then Invoke(New datacopy4.refresh_22EventHandler(AddressOf calc4_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            Progress_4.Maximum = wertmax / 1024
            Progress_4.Value = wert / 1024
        Else
            Progress_4.Maximum = wertmax
            Progress_4.Value = wert
        End If
        'SPEED
        Ürate(4) = CDbl(Format((copydata(4) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If MenuItem24.Checked Then
            Label42.Text = Format((copydata(4) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(4) = ((timer() - Val(rate)) / 1000)
            Dim uh As Long = Fix(copytime_(4) / 3600)
            Dim um As Long = Fix((copytime_(4) - (uh * 3600)) / 60)
            Dim us As Long = Fix((copytime_(4) - (uh * 3600)) - (um * 60))
            Label42.Text = Format(uh, "00") & ":" & Format(um, "00") & ":" & Format(us, "00")
        End If
        If Val(wert) = 0 And copydata2(4) = 1 Then
            copydata(4) = copydata(4) + copydata3(4)
        End If
        copydata2(4) = 1
        copydata3(4) = Val(wertmax)
    End Sub
#End Region
#Region "COPY_3"
    ''' <summary>
    ''' Same steps as calc3_refresh_22 for slot 5, using Progress_5, Label43 and index 5.
    ''' </summary>
    Sub calc5_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc5.refresh_22
        If InvokeRequired Then Invoke(New datacopy5.refresh_22EventHandler(AddressOf calc5_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            Progress_5.Maximum = wertmax / 1024
            Progress_5.Value = wert / 1024
        Else
            Progress_5.Maximum = wertmax
            Progress_5.Value = wert
        End If
        'SPEED
        Ürate(5) = CDbl(Format((copydata(5) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If MenuItem24.Checked Then
            Label43.Text = Format((copydata(5) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(5) = ((timer() - Val(rate)) / 1000)
            Dim uh As Long = Fix(copytime_(5) / 3600)
            Dim um As Long = Fix((copytime_(5) - (uh * 3600)) / 60)
            Dim us As Long = Fix((copytime_(5) - (uh * 3600)) - (um * 60))
            Label43.Text = Format(uh, "00") & ":" & Format(um, "00") & ":" & Format(us, "00")
        End If
        If Val(wert) = 0 And copydata2(5) = 1 Then
            copydata(5) = copydata(5) + copydata3(5)
        End If
        copydata2(5) = 1
        copydata3(5) = Val(wertmax)
    End Sub

#End Region
#Region "COPY_4"
    ''' <summary>
    ''' Same steps as calc3_refresh_22 for slot 6, using Progress_6, Label44 and index 6.
    ''' </summary>
    Sub calc6_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc6.refresh_22
        If InvokeRequired Then Invoke(New datacopy6.refresh_22EventHandler(AddressOf calc6_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            Progress_6.Maximum = wertmax / 1024
            Progress_6.Value = wert / 1024
        Else
            Progress_6.Maximum = wertmax
            Progress_6.Value = wert
        End If
        'SPEED
        Ürate(6) = CDbl(Format((copydata(6) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If MenuItem24.Checked Then
            Label44.Text = Format((copydata(6) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(6) = ((timer() - Val(rate)) / 1000)
            Dim uh As Long = Fix(copytime_(6) / 3600)
            Dim um As Long = Fix((copytime_(6) - (uh * 3600)) / 60)
            Dim us As Long = Fix((copytime_(6) - (uh * 3600)) - (um * 60))
            Label44.Text = Format(uh, "00") & ":" & Format(um, "00") & ":" & Format(us, "00")
        End If
        If Val(wert) = 0 And copydata2(6) = 1 Then
            copydata(6) = copydata(6) + copydata3(6)
        End If
        copydata2(6) = 1
        copydata3(6) = Val(wertmax)
    End Sub

#End Region
#Region "COPY_5"
    ''' <summary>
    ''' Same steps as calc3_refresh_22 for slot 7, using Progress_7, Label45 and index 7.
    ''' </summary>
    Sub calc7_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc7.refresh_22
        If InvokeRequired Then Invoke(New datacopy7.refresh_22EventHandler(AddressOf calc7_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            Progress_7.Maximum = wertmax / 1024
            Progress_7.Value = wert / 1024
        Else
            Progress_7.Maximum = wertmax
            Progress_7.Value = wert
        End If

        Ürate(7) = CDbl(Format((copydata(7) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))

        If MenuItem24.Checked Then
            Label45.Text = Format((copydata(7) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(7) = ((timer() - Val(rate)) / 1000)
            Dim uh As Long = Fix(copytime_(7) / 3600)
            Dim um As Long = Fix((copytime_(7) - (uh * 3600)) / 60)
            Dim us As Long = Fix((copytime_(7) - (uh * 3600)) - (um * 60))
            Label45.Text = Format(uh, "00") & ":" & Format(um, "00") & ":" & Format(us, "00")
        End If
        If Val(wert) = 0 And copydata2(7) = 1 Then
            copydata(7) = copydata(7) + copydata3(7)
        End If
        copydata2(7) = 1
        copydata3(7) = Val(wertmax)
    End Sub

#End Region
#Region "COPY_6"
    ''' <summary>
    ''' Same steps as calc3_refresh_22 for slot 8. This slot drives ProgressBar10 and Label33, not a
    ''' Progress_ control, together with index 8.
    ''' </summary>
    Sub calc8_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc8.refresh_22
        If InvokeRequired Then Invoke(New datacopy8.refresh_22EventHandler(AddressOf calc8_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            ProgressBar10.Maximum = wertmax / 1024
            ProgressBar10.Value = wert / 1024
        Else
            ProgressBar10.Maximum = wertmax
            ProgressBar10.Value = wert
        End If
        'SPEED
        Ürate(8) = CDbl(Format((copydata(8) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If MenuItem24.Checked Then
            Label33.Text = Format((copydata(8) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(8) = ((timer() - Val(rate)) / 1000)
            Dim uh As Long = Fix(copytime_(8) / 3600)
            Dim um As Long = Fix((copytime_(8) - (uh * 3600)) / 60)
            Dim us As Long = Fix((copytime_(8) - (uh * 3600)) - (um * 60))
            Label33.Text = Format(uh, "00") & ":" & Format(um, "00") & ":" & Format(us, "00")
        End If
        If Val(wert) = 0 And copydata2(8) = 1 Then
            copydata(8) = copydata(8) + copydata3(8)
        End If
        copydata2(8) = 1
        copydata3(8) = Val(wertmax)
    End Sub

#End Region
#Region "COPY_7"
    ''' <summary>
    ''' Same steps as calc3_refresh_22 for slot 9, using ProgressBar9, Label16 and index 9.
    ''' </summary>
    Sub calc9_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc9.refresh_22
        If InvokeRequired Then Invoke(New datacopy9.refresh_22EventHandler(AddressOf calc9_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            ProgressBar9.Maximum = wertmax / 1024
            ProgressBar9.Value = wert / 1024
        Else
            ProgressBar9.Maximum = wertmax
            ProgressBar9.Value = wert
        End If
        'SPEED
        Ürate(9) = CDbl(Format((copydata(9) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If MenuItem24.Checked Then
            Label16.Text = Format((copydata(9) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(9) = ((timer() - Val(rate)) / 1000)
            Dim uh As Long = Fix(copytime_(9) / 3600)
            Dim um As Long = Fix((copytime_(9) - (uh * 3600)) / 60)
            Dim us As Long = Fix((copytime_(9) - (uh * 3600)) - (um * 60))
            Label16.Text = Format(uh, "00") & ":" & Format(um, "00") & ":" & Format(us, "00")
        End If
        If Val(wert) = 0 And copydata2(9) = 1 Then
            copydata(9) = copydata(9) + copydata3(9)
        End If
        copydata2(9) = 1
        copydata3(9) = Val(wertmax)
    End Sub

#End Region
#Region "COPY_8"
    ''' <summary>
    ''' Same steps as calc3_refresh_22 for slot 10, using ProgressBar5, Label12 and index 10.
    ''' </summary>
    Sub calc10_refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer) Handles calc10.refresh_22
        If InvokeRequired Then Invoke(New datacopy10.refresh_22EventHandler(AddressOf calc10_refresh_22), obj, wert, wertmax, rate) : Exit Sub
        On Error Resume Next
        If wertmax > 2147483647 Then
            ProgressBar5.Maximum = wertmax / 1024
            ProgressBar5.Value = wert / 1024
        Else
            ProgressBar5.Maximum = wertmax
            ProgressBar5.Value = wert
        End If
        'SPEED
        Ürate(10) = CDbl(Format((copydata(10) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00"))
        If MenuItem24.Checked Then
            Label12.Text = Format((copydata(10) + Val(wert)) / 1024 / 1024 / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(10) = ((timer() - Val(rate)) / 1000)
            Dim uh As Long = Fix(copytime_(10) / 3600)
            Dim um As Long = Fix((copytime_(10) - (uh * 3600)) / 60)
            Dim us As Long = Fix((copytime_(10) - (uh * 3600)) - (um * 60))
            Label12.Text = Format(uh, "00") & ":" & Format(um, "00") & ":" & Format(us, "00")
        End If
        If Val(wert) = 0 And copydata2(10) = 1 Then
            copydata(10) = copydata(10) + copydata3(10)
        End If
        copydata2(10) = 1
        copydata3(10) = Val(wertmax)
    End Sub

#End Region
#Region "CREAT DB TO FILE"
    ''' <summary>
    ''' Handles calc1.refresh_1 and updates only ProgressBar1 and status(1) from zähler_ and
    ''' status_. These create handlers have no On Error Resume Next. A zähler_ that is not numeric,
    ''' or that lies outside the bar's Minimum to Maximum range, therefore raises an exception
    ''' instead of being skipped.
    ''' </summary>
    Sub calc1_refresh_1(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc1.refresh_1
        If InvokeRequired Then Invoke(New datacopy1.refresh_1EventHandler(AddressOf calc1_refresh_1), obj, zähler_, dateiname, ii, status_) : Exit Sub
        ' zähler_ is a string, converted to Integer when assigned to Value, so it must be a whole
        ' number within the bar's range.
        ProgressBar1.Value = zähler_

        ' status(n) keeps the latest status string per slot, and each event overwrites it.
        status(1) = status_
    End Sub

    ''' <summary>
    ''' Same steps for slot 2, using ProgressBar2 and status(2).
    ''' </summary>
    Sub calc2_refresh_2(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc2.refresh_2
        If InvokeRequired Then Invoke(New datacopy2.refresh_2EventHandler(AddressOf calc2_refresh_2), obj, zähler_, dateiname, ii, status_) : Exit Sub
        ProgressBar2.Value = zähler_
        status(2) = status_
    End Sub
    ''' <summary>
    ''' Same steps for slot 3. ProgressBar3 is separate from the Progress_3 bar that the slot-3 copy
    ''' handler drives.
    ''' </summary>
    Sub calc3_refresh_3(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc3.refresh_3
        If InvokeRequired Then Invoke(New datacopy3.refresh_3EventHandler(AddressOf calc3_refresh_3), obj, zähler_, dateiname, ii, status_) : Exit Sub
        ProgressBar3.Value = zähler_

        status(3) = status_
    End Sub
    Sub calc4_refresh_4(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc4.refresh_4
        If InvokeRequired Then Invoke(New datacopy4.refresh_4EventHandler(AddressOf calc4_refresh_4), obj, zähler_, dateiname, ii, status_) : Exit Sub
        ProgressBar4.Value = zähler_
        status(4) = status_
    End Sub
    Sub calc5_refresh_5(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc5.refresh_5
        If InvokeRequired Then Invoke(New datacopy5.refresh_5EventHandler(AddressOf calc5_refresh_5), obj, zähler_, dateiname, ii, status_) : Exit Sub
        ' From slot 5 on, the bars are not numbered after the slot: slots 5 to 10 use
        ' ProgressBar8, 7, 6, 13, 12 and 11. The verify handlers below follow the same mapping.
        ProgressBar8.Value = zähler_
        status(5) = status_
    End Sub
    Sub calc6_refresh_6(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc6.refresh_6
        If InvokeRequired Then Invoke(New datacopy6.refresh_6EventHandler(AddressOf calc6_refresh_6), obj, zähler_, dateiname, ii, status_) : Exit Sub
        ProgressBar7.Value = zähler_
        status(6) = status_
    End Sub
    Sub calc7_refresh_7(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc7.refresh_7
        If InvokeRequired Then Invoke(New datacopy7.refresh_7EventHandler(AddressOf calc7_refresh_7), obj, zähler_, dateiname, ii, status_) : Exit Sub
        ProgressBar6.Value = zähler_
        status(7) = status_
    End Sub
    Sub calc8_refresh_8(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc8.refresh_8
        If InvokeRequired Then Invoke(New datacopy8.refresh_8EventHandler(AddressOf calc8_refresh_8), obj, zähler_, dateiname, ii, status_) : Exit Sub
        ' Slot 8 writes ProgressBar13 and status(8).
        ProgressBar13.Value = zähler_
        status(8) = status_
    End Sub
    Sub calc9_refresh_9(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc9.refresh_9
        If InvokeRequired Then Invoke(New datacopy9.refresh_9EventHandler(AddressOf calc9_refresh_9), obj, zähler_, dateiname, ii, status_) : Exit Sub
        ProgressBar12.Value = zähler_
        status(9) = status_
    End Sub
    Sub calc10_refresh_10(ByVal obj As Object, ByVal zähler_ As String, ByVal dateiname As String, ByVal ii As String, ByVal status_ As String) Handles calc10.refresh_10
        If InvokeRequired Then Invoke(New datacopy10.refresh_10EventHandler(AddressOf calc10_refresh_10), obj, zähler_, dateiname, ii, status_) : Exit Sub
        ' Slot 10 writes ProgressBar11 and status(10).
        ProgressBar11.Value = zähler_
        status(10) = status_
    End Sub
#End Region
#Region "BfileVerify"
    ''' <summary>
    ''' Each verify handler reuses its slot's create bar, here ProgressBar1, so whichever of the two
    ''' events came last sets the bar's position. Only wert is used. It is converted to Integer and,
    ''' with no error trapping, must fit the bar's range.
    ''' </summary>
    Sub calcv1_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV1.done1
        If InvokeRequired Then Invoke(New datavery1.done1EventHandler(AddressOf calcv1_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar1.Value = wert
    End Sub
    Sub calcv2_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV2.done1
        If InvokeRequired Then Invoke(New datavery2.done1EventHandler(AddressOf calcv2_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar2.Value = wert
    End Sub
    Sub calcv3_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV3.done1
        If InvokeRequired Then Invoke(New datavery3.done1EventHandler(AddressOf calcv3_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar3.Value = wert
    End Sub
    Sub calcv4_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV4.done1
        If InvokeRequired Then Invoke(New datavery4.done1EventHandler(AddressOf calcv4_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar4.Value = wert
    End Sub
    Sub calcv5_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV5.done1
        If InvokeRequired Then Invoke(New datavery5.done1EventHandler(AddressOf calcv5_done1), obj, wert, dateiname, port) : Exit Sub
        ' Slot 5 verify writes ProgressBar8, matching calc5_refresh_5.
        ProgressBar8.Value = wert
    End Sub
    Sub calcv6_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV6.done1
        If InvokeRequired Then Invoke(New datavery6.done1EventHandler(AddressOf calcv6_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar7.Value = wert
    End Sub
    Sub calcv7_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV7.done1
        If InvokeRequired Then Invoke(New datavery7.done1EventHandler(AddressOf calcv7_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar6.Value = wert
    End Sub
    Sub calcv8_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV8.done1
        If InvokeRequired Then Invoke(New datavery8.done1EventHandler(AddressOf calcv8_done1), obj, wert, dateiname, port) : Exit Sub
        ' Slot 8 verify writes ProgressBar13, matching calc8_refresh_8.
        ProgressBar13.Value = wert
    End Sub
    Sub calcv9_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV9.done1
        If InvokeRequired Then Invoke(New datavery9.done1EventHandler(AddressOf calcv9_done1), obj, wert, dateiname, port) : Exit Sub
        ProgressBar12.Value = wert
    End Sub
    Sub calcv10_done1(ByVal obj As Object, ByVal wert As String, ByVal dateiname As String, ByVal port As String) Handles calcV10.done1
        If InvokeRequired Then Invoke(New datavery10.done1EventHandler(AddressOf calcv10_done1), obj, wert, dateiname, port) : Exit Sub
        ' Slot 10 verify writes ProgressBar11, matching calc10_refresh_10.
        ProgressBar11.Value = wert
    End Sub
#End Region
End Class
