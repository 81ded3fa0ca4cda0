' Does three jobs for one copier form: it writes a hashed USB-stick serial to copybox.dat, it
' switches the UI language, and it reacts when the first four copy workers finish. regdat reads
' the USBSTOR enum key from the registry. MenuItem10_Click and MenuItem11_Click fill the shared
' sprachdatei array, and sprache_visualisieren pushes those strings onto the controls. The
' calcN_doneN handlers run on the UI thread and update portstatus, status, Vstatus and the
' per-port counters. They match result text against sprachdatei(25) and sprachdatei(26), so the
' worker messages and the loaded language must agree.
Imports System
Imports System.Threading
Imports System.IO
Imports System.IO.StreamWriter
Imports System.IO.StreamReader
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Threading.Semaphore
Imports System.security.Cryptography
Imports iTextSharp.text
Imports iTextSharp.text.Font
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.xml
Imports System.Management
Imports Microsoft.Win32

Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the hash string of the last serial written, Nothing on missing drive, too many
    ''' sticks or when no file was written, and "" after an error; drv must end in a path separator
    ''' because "copybox.dat" is appended directly.
    ''' </summary>
    Private Function regdat(ByVal drv As String) As String

        On Error GoTo fehler
        If drv = "" Then
            MsgBox("Es wurde kein Ziellaufwerk angegeben. Copybox.dat kann nicht geschrieben werden")
            Return Nothing
        End If
        ' Count and the numbered values "0", "1", … under this key list the currently enumerated
        ' USB mass-storage devices.
        Dim pStrSK As String = "system\currentcontrolset\services\usbstor\enum"
        Dim values() As String

        Dim anz As Long
        Dim ss As String
        Dim i As Integer
        Dim j As Integer
        Dim rp As String
        Dim h As Microsoft.Win32.RegistryKey

        Dim bytes As Byte()
        Dim hash As String
        Dim strS(0) As String
        Dim ct As String
        Dim sn As String

        Dim t() As Byte

        h = Registry.LocalMachine.OpenSubKey(pStrSK)

        anz = CLng(h.GetValue("Count"))

        ' Count 3 or more aborts; Count 1 or 2 continues.
        If anz > 2 Then
            MsgBox("Achtung: Es wurden mehr als ein Stick gefunden - die Copybox.dat Datei ist fehlerhaft! In diesem Modus darf max 1 Stick gleichzeitig kopiert werden")
            Return Nothing
        End If
        ' Sizes strS to exactly Count entries, e.g. Count 2 gives strS(0..1).
        If anz > 0 Then

            ReDim strS(CInt(anz - 1))

        Else : Exit Function
        End If


        'Der String wird aufgesplittet und richtig in ein Array gespeichert

        For i = 0 To (anz - 1)
            ' Each enum value is a backslash-separated device path; index 2 is its third segment,
            ' the instance id used here as the serial.
            values = Split(h.GetValue(CStr(i)), "\", -1)
            strS(i) = values(2)

        Next i

        If anz = 0 Then Exit Function

        For i = 0 To (UBound(strS))
            ' A serial already present in USB_SN jumps to nicht_schreiben, so no file is written
            ' for it.
            For j = 0 To UBound(USB_SN)
                If USB_SN(j) = strS(i) Then GoTo nicht_schreiben
            Next
            ' Instance ids that contain "&" are generated by Windows rather than read from the
            ' stick, hence the swap warning; the file is still written.
            If InStr((strS(i)), "&") > 0 Then
                MsgBox("Achtung der Stick hat keine feste S/N  : " & strS(i) & " Bitte tauschen !!")
            End If

            ' For a serial of length n, bytes gets indices 0..n+3. For n=3 the characters fill
            ' 0..2 and the loop leaves j=4, so "V2+" lands in 4..6 and index 3 stays 0.
            ReDim bytes(Len(strS(i)) + 3)

            rp = ""
            For j = 1 To Len(strS(i))

                bytes(j - 1) = CByte(Asc(Mid$(strS(i), j, 1)))
            Next j

            bytes(j) = CByte(Asc("V"))
            bytes(j + 1) = CByte(Asc("2"))
            bytes(j + 2) = CByte(Asc("+"))

            Dim hash1 As SHA512Managed = New SHA512Managed()

            ' SHA-512 yields 64 bytes, t(0)..t(63).
            t = hash1.ComputeHash(bytes)
            ' Appends the decimal values of t(0) through t(62) with no separator, e.g. bytes 7,
            ' 200 give "7200".
            For j = 1 To UBound(t)
                rp = rp + CStr(t(j - 1))
            Next


            regdat = rp

            ' Clears ReadOnly first, since a previous run left the file read-only and Delete would
            ' otherwise fail.
            If System.IO.File.Exists(drv & "copybox.dat") Then
                File.SetAttributes(drv & "copybox.dat", IO.FileAttributes.Archive)
                File.Delete(drv & "copybox.dat")
            End If
            ' Uses file number 1, which the language handlers also use, so it must be closed
            ' before any other FileOpen(1).
            FileOpen(1, drv & "copybox.dat", OpenMode.Output)
            PrintLine(1, rp)
            FileClose(1)
            ' Marks the new file read-only; the next call relies on the Archive reset above to
            ' replace it.
            System.IO.File.SetAttributes(drv & "copybox.dat", IO.FileAttributes.ReadOnly)
nicht_schreiben:
        Next
        Exit Function
' Any runtime error in the function, including a missing registry key (h is Nothing), lands here.
fehler:
        MsgBox("Copybox.dat konnte nicht geschrieben werden! " & Err.Description)
        Return ""
    End Function 'regdat


    ''' <summary>
    ''' Switches to German by loading german1.dat into sprachdatei and remembering it in
    ''' language.dat.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        'deutsch
        On Error GoTo fehler
        ' Records which of entries 69–71 Label47 currently shows, before the array is overwritten,
        ' so sprache_visualisieren can show the same choice in the new language.
        If Label47.Text = sprachdatei(69) Then kopyformat = 69
        If Label47.Text = sprachdatei(70) Then kopyformat = 70
        If Label47.Text = sprachdatei(71) Then kopyformat = 71
        Dim i As Integer = 1
        Dim inhalt As String
        Dim datei As String = "german1.dat"

        If System.IO.File.Exists(Application.StartupPath & "\" & datei) Then

            ' language.dat gets just the file name, so the selection can be read back later.
            FileOpen(1, Application.StartupPath & "\language.dat", OpenMode.Output)
            PrintLine(1, (datei))
            FileClose(1)

            FileOpen(1, Application.StartupPath & "\" & datei, OpenMode.Input)
            Do While Not EOF(1)
                inhalt = LineInput(1)
                ' Line k of the file becomes sprachdatei(k), starting at 1; index 0 is never
                ' filled here.
                sprachdatei(i) = inhalt
                i = i + 1
            Loop

            FileClose(1)
            MenuItem10.Checked = True
            MenuItem11.Checked = False
        Else
            MsgBox("error no languagedata")
        End If

        ' Runs even when the language file is missing, which re-applies the current strings.
        sprache_visualisieren()
        Exit Sub
fehler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Same flow as MenuItem10_Click for English with english1.dat; the two check marks are kept
    ''' mutually exclusive.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        'englisch
        On Error GoTo fehler
        If Label47.Text = sprachdatei(69) Then kopyformat = 69
        If Label47.Text = sprachdatei(70) Then kopyformat = 70
        If Label47.Text = sprachdatei(71) Then kopyformat = 71
        Dim i As Integer = 1
        Dim inhalt As String
        Dim datei As String = "english1.dat"

        If System.IO.File.Exists(Application.StartupPath & "\" & datei) Then
            FileOpen(1, Application.StartupPath & "\language.dat", OpenMode.Output)
            PrintLine(1, (datei))
            FileClose(1)
            FileOpen(1, Application.StartupPath & "\" & datei, OpenMode.Input)
            Do While Not EOF(1)
                inhalt = LineInput(1)
                sprachdatei(i) = inhalt
                i = i + 1
            Loop

            FileClose(1)
            MenuItem11.Checked = True
            MenuItem10.Checked = False
        Else
            MsgBox("error no languagedata")

        End If


        sprache_visualisieren()
        Exit Sub
fehler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Fixed mapping from sprachdatei indices to control texts; it depends on every language file
    ''' keeping the same line order.
    ''' </summary>
    Private Sub sprache_visualisieren()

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

        ' Port captions are entry 8 plus the port number, e.g. "Port 1" if entry 8 is "Port".
        Label2.Text = sprachdatei(8) + " 1"
        Label7.Text = sprachdatei(8) + " 2"
        Label11.Text = sprachdatei(8) + " 3"
        Label15.Text = sprachdatei(8) + " 4"
        Label40.Text = sprachdatei(8) + " 5"
        Label36.Text = sprachdatei(8) + " 6"
        Label32.Text = sprachdatei(8) + " 7"


        Label3.Text = sprachdatei(10)
        Label6.Text = sprachdatei(10)
        Label10.Text = sprachdatei(10)
        Label14.Text = sprachdatei(10)
        Label39.Text = sprachdatei(10)
        Label35.Text = sprachdatei(10)
        Label31.Text = sprachdatei(10)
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
        CheckBox3.Text = sprachdatei(79)
        Label22.Text = sprachdatei(18)
        Label23.Text = sprachdatei(19)
        Label24.Text = sprachdatei(20)
        Label25.Text = sprachdatei(21)
        Button15.Text = sprachdatei(22) + "  <F12>"


        ' Entry 23 is the idle status text shown in each port's result box.
        TextBox2.Text = sprachdatei(23)
        TextBox4.Text = sprachdatei(23)
        TextBox7.Text = sprachdatei(23)
        TextBox10.Text = sprachdatei(23)
        TextBox28.Text = sprachdatei(23)
        TextBox31.Text = sprachdatei(23)
        TextBox34.Text = sprachdatei(23)
        ' kopyformat must already hold 69, 70 or 71 as set by the menu handlers.
        Label47.Text = sprachdatei(kopyformat)
    End Sub


    ''' <summary>
    ''' Completion handler for worker 1; result is the worker's message text and ii is its port
    ''' number as a string.
    ''' </summary>
    Private Sub calc1_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String _
           , ByVal rate As Integer, ByVal f_meldung As String, ByVal lic_meldung1 As String) Handles calc1.done_1
        ' The event may be raised on the worker thread, so it re-enters itself on the UI thread
        ' through Invoke and returns.
        If InvokeRequired Then Invoke(New datacopy1.done_1EventHandler(AddressOf calc1_done_1), obj, result, ii, rate, f_meldung, lic_meldung1) : Exit Sub
        ' Conversion errors, such as a non-numeric counter text, skip the line and do not stop the
        ' handler.
        On Error Resume Next

        Dim zeit As Long
        ' Port 1 is marked idle again.
        portstatus(1) = 0
        PictureBox5.Visible = False

        ' status(ii) takes the result only while Vstatus(ii) is "0", so once a sprachdatei(25)
        ' result has set it to "1" later results no longer overwrite status.
        If Vstatus(CInt(ii)) = "0" Then status(CInt(ii)) = result
        Ürate(CInt(ii)) = 0

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Vstatus(CInt(ii)) = "1"
            ' Combined with the +1 below, a sprachdatei(25) result leaves TextBox1 unchanged, e.g.
            ' 10 → 9 → 10.
            If ii = 1 Then TextBox1.Text = Int(TextBox1.Text) - 1
            Button2.BackColor = Color.FromArgb(255, 0, 0)
        End If


        ' Success path: green button and reset progress, then either a throughput or an elapsed
        ' time in Label27.
        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Button2.BackColor = Color.FromArgb(0, 255, 0)
            ProgressBar1.Value = 0
            progress_1.Value = 0
            If MenuItem24.Checked Then
                ' The value in textbox14 times 1000 divided by rate; Math.Max avoids dividing by
                ' zero, e.g. 64 and rate 2000 give "32.000".
                Label27.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") + " " + Label18.Text + "\s"
            Else

                ' zeit is a Long, so the quotient is rounded to a whole number; zeit 125 is shown
                ' as "2:05".
                zeit = (timer() - copytime(1)) / 1000
                Label27.Text = CStr(Fix(zeit / 60)) + ":" + Format(zeit - Fix(zeit / 60) * 60, "00")
            End If

        End If

        ' ii is compared numerically, so only port "1" updates this port's counter and result box.
        If ii = 1 Then
            TextBox1.Text = Int(TextBox1.Text) + 1
            TextBox2.Text = result
        End If
        If CheckBox2.Checked Then
            ' Total of all ten port counters, saved by counter_write only when CheckBox2 is
            ' checked.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()

        End If

    End Sub

    ''' <summary>
    ''' Same handling as calc1_done_1 for port 2, with Button5, ProgressBar2 and TextBox3/TextBox4.
    ''' </summary>
    Private Sub calc2_done_2(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer _
                             , ByVal f_meldung As String, ByVal lic_meldung1 As String) Handles calc2.done_2
        If InvokeRequired Then Invoke(New datacopy2.done_2EventHandler(AddressOf calc2_done_2), obj, result, ii, rate, f_meldung, lic_meldung1) : Exit Sub
        On Error Resume Next
        Dim zeit As Long

        portstatus(2) = 0
        PictureBox9.Visible = False
        If Vstatus(CInt(ii)) = "0" Then status(CInt(ii)) = result

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Vstatus(CInt(ii)) = "1"
            ' Like port 1, the failure decrement is cancelled by the increment further down when
            ' ii is "2".
            If ii = 2 Then TextBox3.Text = Int(TextBox3.Text) - 1
            Button5.BackColor = Color.FromArgb(255, 0, 0)
        End If

        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Button5.BackColor = Color.FromArgb(0, 255, 0)
            ProgressBar2.Value = 0
            Progress_2.Value = 0
            If MenuItem24.Checked Then
                Label28.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") + " " + Label18.Text + "\s"
            Else
                zeit = (timer() - copytime(2)) / 1000
                Label28.Text = CStr(Fix(zeit / 60)) + ":" + Format(zeit - Fix(zeit / 60) * 60, "00")
            End If

        End If


        If ii = 2 Then
            TextBox3.Text = Int(TextBox3.Text) + 1
            TextBox4.Text = result
        End If

        ' Recomputes the ten-counter total after every finished copy, so the saved counts follow
        ' each result.
        If CheckBox2.Checked Then
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If
    End Sub

    ''' <summary>
    ''' Port 3 handler; this event carries no message arguments, otherwise it follows the port 1
    ''' logic.
    ''' </summary>
    Private Sub calc3_done_3(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc3.done_3
        If InvokeRequired Then Invoke(New datacopy3.done_3EventHandler(AddressOf calc3_done_3), obj, result, ii, rate) : Exit Sub

        On Error Resume Next
        Dim zeit As Long

        portstatus(3) = 0
        PictureBox10.Visible = False
        If Vstatus(CInt(ii)) = "0" Then status(CInt(ii)) = result

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Vstatus(CInt(ii)) = "1"
            ' TextBox6 is port 3's counter and is also part of the textbox15 total.
            If ii = 3 Then TextBox6.Text = Int(TextBox6.Text) - 1
            Button7.BackColor = Color.FromArgb(255, 0, 0)
        End If

        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Button7.BackColor = Color.FromArgb(0, 255, 0)
            ProgressBar3.Value = 0
            Progress_3.Value = 0
            If MenuItem24.Checked Then
                Label29.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") + " " + Label18.Text + "\s"
            Else
                zeit = (timer() - copytime(3)) / 1000
                Label29.Text = CStr(Fix(zeit / 60)) + ":" + Format(zeit - Fix(zeit / 60) * 60, "00")
            End If

        End If

        If ii = 3 Then
            TextBox6.Text = Int(TextBox6.Text) + 1
            TextBox7.Text = result
        End If
        If CheckBox2.Checked Then
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If
    End Sub

    ''' <summary>
    ''' Port 4 handler using Button9, ProgressBar4, Label42 and TextBox9/TextBox10.
    ''' </summary>
    Private Sub calc4_done_4(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc4.done_4
        If InvokeRequired Then Invoke(New datacopy4.done_4EventHandler(AddressOf calc4_done_4), obj, result, ii, rate) : Exit Sub

        On Error Resume Next

        Dim zeit As Long

        portstatus(4) = 0
        PictureBox11.Visible = False
        If Vstatus(CInt(ii)) = "0" Then status(CInt(ii)) = result

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Vstatus(CInt(ii)) = "1"
            If ii = 4 Then TextBox9.Text = Int(TextBox9.Text) - 1
            Button9.BackColor = Color.FromArgb(255, 0, 0)
        End If


        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Button9.BackColor = Color.FromArgb(0, 255, 0)
            ProgressBar4.Value = 0
            Progress_4.Value = 0
            If MenuItem24.Checked Then
                Label42.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") + " " + Label18.Text + "\s"
            Else
                ' Uses copytime(4), the start value recorded for port 4, for the minutes:seconds
                ' display.
                zeit = (timer() - copytime(4)) / 1000

                Label42.Text = CStr(Fix(zeit / 60)) + ":" + Format(zeit - Fix(zeit / 60) * 60, "00")
            End If

        End If
        If ii = 4 Then
            TextBox9.Text = Int(TextBox9.Text) + 1
            TextBox10.Text = result
        End If
        If CheckBox2.Checked Then
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If
    End Sub

End Class
