''' <summary>
''' Watches the write and verify progress of up to ten ports while an image file is written, and
''' reports it through the IMG_Progress_Response event. starten sizes the job from the image file,
''' flags the ports to watch in fort1 to fort10, and runs start on a background thread. start polls
''' the native GetWriteProgress for each flagged port every 100 ms, keeps the last readings in the
''' änderung arrays, and raises one event per flagged port on each pass. Polling stops once no
''' flagged port's readings have changed for 35 seconds, measured with the millisecond clock from
''' timer.
''' </summary>
Public Class IMG_Write_Progress

    ''' <summary>
    ''' The event is raised on the polling thread, not the caller's. sector_ist gets the reading
    ''' taken with the port number, and sector_verivy_ist the one taken with the negated port
    ''' number.
    ''' </summary>
    Public Event IMG_Progress_Response(ByVal obj As Object, ByVal Port As String, ByVal sector_ist As Double, ByVal Bytes_soll As Double, ByVal sectorprobytes As Long, ByVal sector_verivy_ist As Double)

    Public Port_ As String
    Public Masterpfad_ As Long
    ''' <summary>
    ''' Image length minus 100 bytes, set by starten. For example, a 1,000,100-byte file gives
    ''' 1,000,000. It is passed as Bytes_soll in every event.
    ''' </summary>
    Public bytes_max_ As Long
    ''' <summary>
    ''' Fixed at 512 by starten and passed as sectorprobytes in every event.
    ''' </summary>
    Public bytes_prosector_ As Long

    ''' <summary>
    ''' A value of "1" marks the port with that number as watched. Any other value, Nothing
    ''' included, leaves the port out of polling, change checks and events. starten only sets these
    ''' flags, so ports flagged by an earlier call stay flagged.
    ''' </summary>
    Public fort1 As String
    Public fort2 As String
    Public fort3 As String
    Public fort4 As String
    Public fort5 As String
    Public fort6 As String
    Public fort7 As String
    Public fort8 As String
    Public fort9 As String
    Public fort10 As String

    ''' <summary>
    ''' Millisecond time of day of the last change on any flagged port. The loop ends once 35,000 ms
    ''' have passed since it.
    ''' </summary>
    Dim zeit As Long
    ''' <summary>
    ''' Last readings seen for each port, indexed by port number from 1. They are compared with
    ''' result and result_v to detect a change.
    ''' </summary>
    Dim änderung(11) As Long
    Dim änderung_v(11) As Long
    Dim result(11) As Int32
    Dim result_v(11) As Int32
    Dim i1 As Long
    Dim looptime As Long

    ''' <summary>
    ''' Native call that takes a port number. start calls it with the number and with its negation
    ''' to get two readings per port.
    ''' </summary>
    Private Declare Function GetWriteProgress Lib "oem_usb_support.dll" (ByVal Port As Int32) As Int32

    ''' <summary>
    ''' For an image master (ucb.img), watches ports 1 to ports on a thread of its own.
    ''' </summary>
    Public Sub starten(ByVal quellpfad As String, ByVal ports As Integer)
        ' Without the image, nothing is flagged, no thread starts and no event is raised.
        If Not System.IO.File.Exists(quellpfad & "ucb.img") Then Exit Sub
        bytes_max_ = FileLen(quellpfad & "ucb.img") - 100
        bytes_prosector_ = 512
        For i As Integer = 1 To ports
            ' Sets the field fort1, fort2 and so on by name to "1". Only fort1 to fort10 exist, so
            ' ports is expected to be at most 10; with 0 or less, no port is flagged.
            CallByName(Me, "fort" & i, CallType.Let, "1")
        Next
        Dim t As New System.Threading.Thread(AddressOf start)
        ' A background thread does not keep the process running once the other threads end.
        t.IsBackground = True
        t.Start()
    End Sub
    ''' <summary>
    ''' Runs on the thread started by starten. With On Error Resume Next, a failing statement is
    ''' skipped and the loop goes on; a failed native call leaves the previous reading in place.
    ''' </summary>
    Public Sub start()

        On Error Resume Next
        ' Zeroing the stored readings means a first non-zero reading counts as a change and
        ' restarts the timeout.
        For i1 = 1 To 11
            änderung(i1) = 0
            result(i1) = 0
            änderung_v(i1) = 0
            result_v(i1) = 0
        Next i1

        looptime = timer()
        zeit = timer()

        Dim eventging As Integer

        ' Time of day wraps at midnight, so the difference is shifted by a day's 86,400,000 ms and
        ' taken modulo. With zeit at 86,390,000 (23:59:50) and now at 5,000, (5,000 − 86,390,000 +
        ' 86,400,000) mod 86,400,000 = 15,000, which is still under the 35,000 limit.
        While (timer() - zeit + 86400000) Mod 86400000 < 35000
            If fort1 = "1" Then
                ' Each pass overwrites the readings for every flagged port before any change
                ' check, so all checks in a pass see the same snapshot.
                result(1) = GetWriteProgress(1)

                result_v(1) = GetWriteProgress(-1)
            End If

            If fort2 = "1" Then
                result(2) = GetWriteProgress(2)
                result_v(2) = GetWriteProgress(-2)
            End If

            If fort3 = "1" Then
                result(3) = GetWriteProgress(3)
                result_v(3) = GetWriteProgress(-3)
            End If

            If fort4 = "1" Then
                result(4) = GetWriteProgress(4)
                result_v(4) = GetWriteProgress(-4)
            End If

            If fort5 = "1" Then
                result(5) = GetWriteProgress(5)
                result_v(5) = GetWriteProgress(-5)
            End If

            If fort6 = "1" Then
                result(6) = GetWriteProgress(6)
                result_v(6) = GetWriteProgress(-6)
            End If

            If fort7 = "1" Then
                result(7) = GetWriteProgress(7)
                result_v(7) = GetWriteProgress(-7)
            End If

            If fort8 = "1" Then
                result(8) = GetWriteProgress(8)
                result_v(8) = GetWriteProgress(-8)
            End If

            If fort9 = "1" Then
                result(9) = GetWriteProgress(9)
                result_v(9) = GetWriteProgress(-9)
            End If

            If fort10 = "1" Then
                result(10) = GetWriteProgress(10)
                result_v(10) = GetWriteProgress(-10)
            End If

            If fort1 = "1" Then
                ' A change in either reading stores both and restarts the 35-second timeout for
                ' all ports, so the loop runs while any port still moves. For example, port 1
                ' going from 40 to 41 resets zeit.
                If result(1) <> änderung(1) Or result_v(1) <> änderung_v(1) Then
                    änderung(1) = result(1)
                    zeit = timer()
                    eventging = 1
                    änderung_v(1) = result_v(1)
                End If

            End If
            If fort2 = "1" Then
                If result(2) <> änderung(2) Or result_v(2) <> änderung_v(2) Then
                    änderung(2) = result(2)
                    zeit = timer()
                    eventging = 1
                    änderung_v(2) = result_v(2)
                End If

            End If
            If fort3 = "1" Then
                If result(3) <> änderung(3) Or result_v(3) <> änderung_v(3) Then
                    änderung(3) = result(3)
                    zeit = timer()
                    eventging = 1
                    änderung_v(3) = result_v(3)
                End If

            End If
            If fort4 = "1" Then
                If result(4) <> änderung(4) Or result_v(4) <> änderung_v(4) Then
                    änderung(4) = result(4)
                    zeit = timer()
                    eventging = 1
                    änderung_v(4) = result_v(4)
                End If

            End If
            If fort5 = "1" Then
                If result(5) <> änderung(5) Or result_v(5) <> änderung_v(5) Then
                    änderung(5) = result(5)
                    zeit = timer()
                    eventging = 1
                    änderung_v(5) = result_v(5)
                End If

            End If
            If fort6 = "1" Then
                If result(6) <> änderung(6) Or result_v(6) <> änderung_v(6) Then
                    änderung(6) = result(6)
                    zeit = timer()
                    eventging = 1
                    änderung_v(6) = result_v(6)
                End If

            End If
            If fort7 = "1" Then
                If result(7) <> änderung(7) Or result_v(7) <> änderung_v(7) Then
                    änderung(7) = result(7)
                    zeit = timer()
                    eventging = 1
                    änderung_v(7) = result_v(7)
                End If

            End If
            If fort8 = "1" Then
                If result(8) <> änderung(8) Or result_v(8) <> änderung_v(8) Then
                    änderung(8) = result(8)
                    zeit = timer()
                    eventging = 1
                    änderung_v(8) = result_v(8)
                End If

            End If
            If fort9 = "1" Then
                If result(9) <> änderung(9) Or result_v(9) <> änderung_v(9) Then
                    änderung(9) = result(9)
                    zeit = timer()
                    eventging = 1
                    änderung_v(9) = result_v(9)
                End If

            End If
            If fort10 = "1" Then
                If result(10) <> änderung(10) Or result_v(10) <> änderung_v(10) Then
                    änderung(10) = result(10)
                    zeit = timer()
                    eventging = 1
                    änderung_v(10) = result_v(10)
                End If

            End If

            ' This is raised on every pass for every active port, whether or not its readings
            ' changed. Handlers therefore get repeated values; a window's handler hands the call to
            ' its own thread and returns when that has run it.
            If fort1 = "1" Then RaiseEvent IMG_Progress_Response(Me, "1", result(1), bytes_max_, bytes_prosector_, result_v(1))
            If fort2 = "1" Then RaiseEvent IMG_Progress_Response(Me, "2", result(2), bytes_max_, bytes_prosector_, result_v(2))
            If fort3 = "1" Then RaiseEvent IMG_Progress_Response(Me, "3", result(3), bytes_max_, bytes_prosector_, result_v(3))
            If fort4 = "1" Then RaiseEvent IMG_Progress_Response(Me, "4", result(4), bytes_max_, bytes_prosector_, result_v(4))
            If fort5 = "1" Then RaiseEvent IMG_Progress_Response(Me, "5", result(5), bytes_max_, bytes_prosector_, result_v(5))
            If fort6 = "1" Then RaiseEvent IMG_Progress_Response(Me, "6", result(6), bytes_max_, bytes_prosector_, result_v(6))
            If fort7 = "1" Then RaiseEvent IMG_Progress_Response(Me, "7", result(7), bytes_max_, bytes_prosector_, result_v(7))
            If fort8 = "1" Then RaiseEvent IMG_Progress_Response(Me, "8", result(8), bytes_max_, bytes_prosector_, result_v(8))
            If fort9 = "1" Then RaiseEvent IMG_Progress_Response(Me, "9", result(9), bytes_max_, bytes_prosector_, result_v(9))
            If fort10 = "1" Then RaiseEvent IMG_Progress_Response(Me, "10", result(10), bytes_max_, bytes_prosector_, result_v(10))

            If result(1) = 0 And result(1) = 0 And result(2) = 0 And result(3) = 0 And result(4) = 0 And result(5) = 0 And result(6) = 0 And result(7) = 0 And result(8) = 0 And result(9) = 0 And result(10) = 0 And eventging = 1 Then
            End If

            ' A pause between passes, so that the readings reach a window no faster than it draws them.
            System.Threading.Thread.Sleep(100)
            looptime = timer()
        End While
    End Sub


    ''' <summary>
    ''' Milliseconds since local midnight, from 0 to 86,399,999. At 01:02:03.456 it gives (3,600 +
    ''' 120 + 3) × 1,000 + 456 = 3,723,456.
    ''' </summary>
    Function timer() As Long
        Dim jetzt As Date

        jetzt = Now()
        Return ((jetzt.Hour * 3600) + (jetzt.Minute * 60) + jetzt.Second) * 1000 + jetzt.Millisecond
    End Function


    ''' <summary>
    ''' Appends the current time followed by message as one line to log.txt in the application's
    ''' startup folder, using file number 17. With On Error Resume Next, a failure to open or write
    ''' is passed over.
    ''' </summary>
    Function LOGprint(message As String)
        On Error Resume Next

        FileOpen(17, Application.StartupPath + "\log.txt", OpenMode.Append)
        PrintLine(17, Now + message)
        FileClose(17)

    End Function



End Class
