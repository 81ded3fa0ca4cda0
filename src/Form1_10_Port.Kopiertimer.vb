' Drives the copy session on the main form for ten ports. A timer polls the per-port arrays status
' and portstatus to switch the Start/Stop button, and writes a response report once all ports fall
' idle after a busy phase. The same timer starts kopie_sp1 to kopie_sp10 one per tick. Worker
' events from IMG2 and calc1 to calc5 update progress bars and speed or elapsed-time labels,
' adding finished item sizes into copydata so the speed covers every item. CPC_Sync writes
' USB.info folders from list files, and versionsabfrage asks a web service whether a newer version
' exists.
Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button4 As System.Windows.Forms.Button

    Private Sub kopiertimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles kopiertimer.Tick
        ' Any error jumps to the empty label and ends this tick quietly; the next tick starts over
        ' from the arrays.
        On Error GoTo fehler
        ' isbusy becomes 1 if any port has portstatus 1, and imgbup counts the ports whose status
        ' text equals sprachdatei(26).
        Dim i As Integer, isbusy As Integer = 0, imgbup As Integer = 0

        TextBox23.Text = ""

        ' Ports are indexed 1 to 10 in every per-port array.
        For i = 1 To 10
            If portstatus(i) = 1 Then
                isbusy = 1
            End If

            If status(i) = sprachdatei(26) Then
                imgbup += 1
            End If

        Next i

        ' While any port is busy, the button turns into Stop, Button4 is locked, and an old
        ' resp.txt is deleted so an external reader cannot take a previous result for the current
        ' run.
        If isbusy = 1 Then
            Button15.ForeColor = Color.FromArgb(0, 70, 160)
            Button15.BackColor = Color.FromArgb(255, 255, 0)
            Button15.Text = "Stop"
            Button4.Enabled = False
            ' Set on every busy tick, so the report below is written on the first idle tick after
            ' a busy phase.
            responsefile = True
            If IO.File.Exists(Application.StartupPath & "\response\resp.txt") = True Then
                IO.File.Delete(Application.StartupPath & "\response\resp.txt")
            End If
        Else
            Button15.ForeColor = Color.FromArgb(255, 255, 255)
            Button15.BackColor = Color.FromArgb(0, 70, 160)
            Button15.Text = "Start <F12>"
            Button4.Enabled = True
            ' The flag is cleared before writing, so later idle ticks skip this block. For
            ' example, ticks busy, busy, idle, idle write the file once, on the third tick.
            If responsefile = True Then
                responsefile = False
                Dim filenumber As Integer = FreeFile()
                ' Output mode creates or overwrites the file, and the response folder must already
                ' exist. If opening fails, control goes to fehler with the flag already cleared,
                ' so no report is written for that run.
                FileOpen(filenumber, Application.StartupPath & "\response\resp.txt", OpenMode.Output)
                PrintLine(filenumber, Now)
                ' Example: if three ports show the sprachdatei(26) text, the line reads
                ' finished=3, followed by one PortN= line per port.
                PrintLine(filenumber, "finished=" & imgbup)
                PrintLine(filenumber, "Port1=" & status(1))
                PrintLine(filenumber, "Port2=" & status(2))
                PrintLine(filenumber, "Port3=" & status(3))
                PrintLine(filenumber, "Port4=" & status(4))
                PrintLine(filenumber, "Port5=" & status(5))
                PrintLine(filenumber, "Port6=" & status(6))
                PrintLine(filenumber, "Port7=" & status(7))
                PrintLine(filenumber, "Port8=" & status(8))
                PrintLine(filenumber, "Port9=" & status(9))
                PrintLine(filenumber, "Port10=" & status(10))
                FileClose(filenumber)

            End If

        End If
        Button15.Refresh()
        ' A requested start is staggered, with one kopie_spN call per tick, so the ten ports start
        ' over ten ticks instead of all at once.
        If kopie_start = "start" Then
            If kopie_start_nr = 0 Then
                kopie_sp1()
            End If
            If kopie_start_nr = 1 Then
                kopie_sp2()
            End If
            If kopie_start_nr = 2 Then
                kopie_sp3()
            End If
            If kopie_start_nr = 3 Then
                kopie_sp4()
            End If
            If kopie_start_nr = 4 Then
                kopie_sp5()
            End If
            If kopie_start_nr = 5 Then
                kopie_sp6()
            End If
            If kopie_start_nr = 6 Then
                kopie_sp7()
            End If
            If kopie_start_nr = 7 Then
                kopie_sp8()
            End If
            If kopie_start_nr = 8 Then
                kopie_sp9()
            End If
            ' After the tenth routine the sequence switches itself off. kopie_start_nr then goes
            ' from 9 to 10 and wraps to 0, ready for the next start.
            If kopie_start_nr = 9 Then
                kopie_sp10()
                kopie_start = "off"
            End If
            kopie_start_nr += 1
            If kopie_start_nr > 9 Then
                kopie_start_nr = 0
            End If

        End If

        Debug.WriteLine(kopie_start_nr)
        Exit Sub
fehler:

    End Sub

    Private Sub Button25_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click

    End Sub

    ''' <summary>
    ''' Each file in dir yields a folder under zielpfad, named after the file without its last four
    ''' characters. That folder receives USB.info holding the name, the first line of the file, and
    ''' the fixed text "content file".
    ''' </summary>
    Public Sub CPC_Sync(ByVal dir As IO.DirectoryInfo, ByVal laufwerk As String, ByVal zielpfad As String)
        On Error GoTo fehler
        Dim i As IO.FileInfo
        Dim nr_ As String
        Dim nr As String
        Dim path As String
        For Each i In dir.GetFiles

            ' Example: "1234.txt" gives "1234". A name shorter than four characters makes Left
            ' raise an error, which ends the loop at fehler.
            nr_ = Microsoft.VisualBasic.Left(i.Name, Len(i.Name) - 4)
            Debug.WriteLine(i.Name)
            path = ""
            If IO.File.Exists(i.FullName) Then
                ' An existing file.info in the target folder is removed before USB.info is written
                ' there.
                If IO.File.Exists(zielpfad & "\" & nr_ & "\file.info") = True Then
                    IO.File.Delete(zielpfad & "\" & nr_ & "\file.info")
                End If
                nr = FreeFile()
                FileOpen(nr, i.FullName, OpenMode.Input, OpenAccess.Read)
                path = LineInput(1)
                ' FileClose without arguments closes every file opened through FileOpen.
                FileClose()
                If IO.Directory.Exists(zielpfad & "\" & nr_) = False Then
                    IO.Directory.CreateDirectory(zielpfad & "\" & nr_)
                End If

                nr = FreeFile()
                FileOpen(nr, zielpfad & "\" & nr_ & "\USB.info", OpenMode.Output)
                PrintLine(nr, nr_)
                PrintLine(nr, path)
                PrintLine(nr, "content file")
                FileClose()
            End If

        Next
        Exit Sub
' The first error stops the remaining files. The handler closes open files and shows the folder
' name being processed along with the error text.
fehler:
        FileClose()
        MsgBox("Es ist ein Fehler aufgetreten" & vbNewLine & "Master: " & nr_ & vbNewLine & Err.Description)
    End Sub
    Private Function versionsabfrage()
        On Error GoTo fehler
        Dim versionscheck As New System.Net.WebClient
        Dim b() As Byte
        Dim c As String
        Dim d() As String
        Dim proxy1 As System.Net.WebProxy
        Dim download_dtring As String
        Dim ip As String
        Dim version_up As String
        Dim version_akt As String

        ' Without an active proxy, Proxy is set to Nothing so the request goes out directly.
        ' Otherwise a WebProxy is built from the stored host, port and credentials.
        If proxy_activ = False Then
            versionscheck.Proxy = Nothing
        Else
            proxy1 = New Net.WebProxy(proxyip, CInt(proxyport))
            proxy1.Credentials = New System.Net.NetworkCredential(proxy_benutzer, proxy_paswort)
            versionscheck.Proxy = proxy1
        End If

        ip = "https://licensing.example/extern_Produktlizenz.aspx?produkt=7xCopybox2+&version=" & versions_nr & "&lizenz_nr=" & lizenz_nr & "&benutzer=&lizenz_pin=" & lizenz_pin
        b = versionscheck.DownloadData(ip)
        c = System.Text.Encoding.UTF8.GetString(b)

        ' The reply is only parsed if it contains "Version=", matched case-insensitively. Example:
        ' if the fifth "<" piece is "p>Version=2.1.5 || dl || msg || site", the splits give
        ' d(0)="2.1.5", d(1)="dl", d(2)="msg", d(3)="site".
        If InStr(c, "Version=", CompareMethod.Text) > 0 Then
            d = Split(c, "<")
            d = Split(d(4), ">")
            d = Split(d(1), "=")
            d = Split(d(1), " || ")


            ' Versions are compared with the dots removed, as whole numbers. For example, "2.1.5"
            ' becomes 215 against a current "2.1.4" as 214, so the notice is shown.
            version_up = Replace(d(0), ".", "")
            download_dtring = d(1)
            version_akt = Replace(versions_nr, ".", "")

            If CLng(version_akt) < CLng(version_up) Then
                MessageBox.Show("There is a new version available V." & d(0) & "." & vbNewLine & "Please visit the Homepage " & d(3) & vbNewLine & d(2), "7xCopyBox Service Info", MessageBoxButtons.OK, MessageBoxIcon.Information)


            End If
            If UBound(d) = 2 Then
            End If
ende:

        End If

        Exit Function
' Network, index or conversion errors all end the check without any message.
fehler:
        Exit Function

    End Function
    Private Sub MenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem29.Click
        ' Timer2 is stopped while the modal dialog is open, because a modal form still pumps
        ' messages and Timer2 would otherwise keep firing. It is restarted after the dialog
        ' closes.
        Timer2.Enabled = False
        Dim a As New image_lesen
        a.ShowDialog()
        a.Dispose()
        Timer2.Enabled = True
    End Sub
    Private Sub MenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem30.Click
        ' Same pause of Timer2 around this modal viewer as in MenuItem29_Click.
        Timer2.Enabled = False
        Dim a As New analyzer_img_viewer
        a.ShowDialog()
        a.Dispose()
        Timer2.Enabled = True

    End Sub
    Private Sub IMG2_refresh_221(ByVal obj As System.Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer, ByVal port As String) Handles IMG2.refresh_22

        ' Errors are skipped line by line. For example, a value above the maximum leaves the bar
        ' unchanged and the labels are still updated.
        On Error Resume Next
        progress_1.Maximum = CInt(wertmax)
        progress_1.Value = CInt(wert)
        If port = "1" Then
            ' With MenuItem24 checked, the label shows the bytes of earlier items plus the current
            ' position, in MiB, divided by (timer() - rate)/1000. Example: 104857600 + 52428800
            ' bytes is 150 MiB, and 30000/1000 is 30, which gives "5.000 MB\s".
            If MenuItem24.Checked = True Then
                Label27.Text = Format(((copydata(1) + Val(wert)) / 1024 / 1024) / ((timer() - Val(rate)) / 1000), "0.000") & " MB\s"
            Else
                ' Otherwise the label shows the same elapsed value split into hours, minutes and
                ' seconds. Example: 3725 gives 01:02:05.
                copytime_(1) = ((timer() - Val(rate)) / 1000)
                Dim stunden_ As Long = Fix(copytime_(1) / 3600)
                Dim minuten_ As Long = Fix((copytime_(1) - (stunden_ * 3600)) / 60)
                Dim sekunden_ As Long = Fix(copytime_(1) - (stunden_ * 3600) - (minuten_ * 60))
                Label27.Text = Format(stunden_, "00") & ":" & Format(minuten_, "00") & ":" & Format(sekunden_, "00")
            End If
            ' copydata3 holds the size from the previous update. When a new item reports position
            ' 0 after at least one earlier update, the size of the previous item is added to
            ' copydata. Example: after a 700 MB item, the next item's 0 update adds 700 MB.
            If Val(wert) = 0 And copydata2(1) = 1 Then
                copydata(1) = copydata(1) + copydata3(1)
            End If
            copydata2(1) = 1
            copydata3(1) = Val(wertmax)
        End If
    End Sub
    Public Sub calc1_img_verify_response1(ByVal obj As System.Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc1.img_verify_response1
        ' Worker events arrive off the UI thread, so the handler re-invokes itself on the form's
        ' thread before touching controls.
        If InvokeRequired Then Invoke(New datacopy1.img_verify_response1EventHandler(AddressOf calc1_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        ' ProgressBar limits are Integer, so larger sizes are scaled down by 1024. Example:
        ' 4294967296 gives a maximum of 4194304.
        If soll > 2147483640 Then
            ProgressBar1.Maximum = soll / 1024
            ProgressBar1.Value = ist / 1024
        Else
            ProgressBar1.Maximum = soll
            ProgressBar1.Value = ist
        End If

        ' This handler always writes slot 1. The calc2 to calc5 handlers use the port argument
        ' instead.
        status(1) = status_
        If MenuItem24.Checked = True Then
            Label27.Text = Format(((copydata(1) + Val(ist)) / 1024 / 1024) / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(1) = ((timer() - Val(rate)) / 1000)
            Dim stunden_ As Long = Fix(copytime_(1) / 3600)
            Dim minuten_ As Long = Fix((copytime_(1) - (stunden_ * 3600)) / 60)
            Dim sekunden_ As Long = Fix(copytime_(1) - (stunden_ * 3600) - (minuten_ * 60))
            Label27.Text = Format(stunden_, "00") & ":" & Format(minuten_, "00") & ":" & Format(sekunden_, "00")
        End If
        ' Same carry-over of the previous item's size as in IMG2_refresh_221.
        If Val(ist) = 0 And copydata2(1) = 1 Then
            copydata(1) = copydata(1) + copydata3(1)
        End If
        copydata2(1) = 1
        copydata3(1) = Val(soll)
        Exit Sub

    End Sub
    ''' <summary>
    ''' Same flow as calc1_img_verify_response1, drawn on ProgressBar2 and Label28. The port string,
    ''' for example "2", selects the slot in every array.
    ''' </summary>
    Public Sub calc2_img_verify_response1(ByVal obj As System.Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc2.img_verify_response1
        If InvokeRequired Then Invoke(New datacopy2.img_verify_response1EventHandler(AddressOf calc2_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then
            ProgressBar2.Maximum = soll / 1024
            ProgressBar2.Value = ist / 1024
        Else
            ProgressBar2.Maximum = soll
            ProgressBar2.Value = ist
        End If

        status(CInt(port)) = status_
        If MenuItem24.Checked = True Then
            Label28.Text = Format(((copydata(port) + Val(ist)) / 1024 / 1024) / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(CInt(port)) = ((timer() - Val(rate)) / 1000)
            Dim stunden_ As Long = Fix(copytime_(CInt(port)) / 3600)
            Dim minuten_ As Long = Fix((copytime_(CInt(port)) - (stunden_ * 3600)) / 60)
            Dim sekunden_ As Long = Fix(copytime_(CInt(port)) - (stunden_ * 3600) - (minuten_ * 60))
            Label28.Text = Format(stunden_, "00") & ":" & Format(minuten_, "00") & ":" & Format(sekunden_, "00")
        End If


        ' Because port is a string, the index is converted implicitly. A non-numeric port raises
        ' an error that Resume Next skips.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        copydata3(port) = Val(soll)
        Exit Sub


    End Sub
    ''' <summary>
    ''' Same flow as calc2_img_verify_response1, drawn on ProgressBar3 and Label29.
    ''' </summary>
    Public Sub calc3_img_verify_response1(ByVal obj As System.Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc3.img_verify_response1
        If InvokeRequired Then Invoke(New datacopy3.img_verify_response1EventHandler(AddressOf calc3_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then
            ProgressBar3.Maximum = soll / 1024
            ProgressBar3.Value = ist / 1024
        Else
            ProgressBar3.Maximum = soll
            ProgressBar3.Value = ist
        End If

        status(CInt(port)) = status_
        If MenuItem24.Checked = True Then
            Label29.Text = Format(((copydata(port) + Val(ist)) / 1024 / 1024) / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(CInt(port)) = ((timer() - Val(rate)) / 1000)
            Dim stunden_ As Long = Fix(copytime_(CInt(port)) / 3600)
            Dim minuten_ As Long = Fix((copytime_(CInt(port)) - (stunden_ * 3600)) / 60)
            Dim sekunden_ As Long = Fix(copytime_(CInt(port)) - (stunden_ * 3600) - (minuten_ * 60))
            Label29.Text = Format(stunden_, "00") & ":" & Format(minuten_, "00") & ":" & Format(sekunden_, "00")
        End If

        ' Adds the previous item's size once the next item reports position 0.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If

        copydata2(port) = 1
        copydata3(port) = Val(soll)
        Exit Sub

    End Sub
    ''' <summary>
    ''' Same flow as calc2_img_verify_response1, drawn on ProgressBar4 and Label42.
    ''' </summary>
    Public Sub calc4_img_verify_response1(ByVal obj As System.Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc4.img_verify_response1
        If InvokeRequired Then Invoke(New datacopy4.img_verify_response1EventHandler(AddressOf calc4_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then
            ProgressBar4.Maximum = soll / 1024
            ProgressBar4.Value = ist / 1024
        Else
            ProgressBar4.Maximum = soll
            ProgressBar4.Value = ist
        End If

        status(CInt(port)) = status_
        If MenuItem24.Checked = True Then
            Label42.Text = Format(((copydata(port) + Val(ist)) / 1024 / 1024) / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(CInt(port)) = ((timer() - Val(rate)) / 1000)
            Dim stunden_ As Long = Fix(copytime_(CInt(port)) / 3600)
            Dim minuten_ As Long = Fix((copytime_(CInt(port)) - (stunden_ * 3600)) / 60)
            Dim sekunden_ As Long = Fix(copytime_(CInt(port)) - (stunden_ * 3600) - (minuten_ * 60))
            Label42.Text = Format(stunden_, "00") & ":" & Format(minuten_, "00") & ":" & Format(sekunden_, "00")
        End If

        ' Adds the previous item's size once the next item reports position 0.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If

        copydata2(port) = 1
        copydata3(port) = Val(soll)
        Exit Sub

    End Sub
    ''' <summary>
    ''' Same flow as calc2_img_verify_response1, drawn on ProgressBar8 and Label43.
    ''' </summary>
    Public Sub calc5_img_verify_response1(ByVal obj As System.Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status_ As String, ByVal rate As Integer) Handles calc5.img_verify_response1
        If InvokeRequired Then Invoke(New datacopy5.img_verify_response1EventHandler(AddressOf calc5_img_verify_response1), obj, port, ist, soll, status_, rate) : Exit Sub
        On Error Resume Next
        If soll > 2147483640 Then
            ProgressBar8.Maximum = soll / 1024
            ProgressBar8.Value = ist / 1024
        Else
            ProgressBar8.Maximum = soll
            ProgressBar8.Value = ist
        End If

        status(CInt(port)) = status_
        If MenuItem24.Checked = True Then
            Label43.Text = Format(((copydata(port) + Val(ist)) / 1024 / 1024) / ((timer() - Val(rate)) / 1000), "0.00") & " MB\s"
        Else
            copytime_(CInt(port)) = ((timer() - Val(rate)) / 1000)
            Dim stunden_ As Long = Fix(copytime_(CInt(port)) / 3600)
            Dim minuten_ As Long = Fix((copytime_(CInt(port)) - (stunden_ * 3600)) / 60)
            Dim sekunden_ As Long = Fix(copytime_(CInt(port)) - (stunden_ * 3600) - (minuten_ * 60))
            Label43.Text = Format(stunden_, "00") & ":" & Format(minuten_, "00") & ":" & Format(sekunden_, "00")
        End If
        ' Adds the previous item's size once the next item reports position 0.
        If Val(ist) = 0 And copydata2(port) = 1 Then
            copydata(port) = copydata(port) + copydata3(port)
        End If
        copydata2(port) = 1
        copydata3(port) = Val(soll)
        Exit Sub

    End Sub


End Class
