' Handles the end of copy jobs on ports 5, 6 and 7 by updating each port's status arrays,
' counters, button colours and timing labels, then saving all counters through counter_write when
' CheckBox2 is checked. MenuItem13_Click loads a master data set and sets the size text in
' textbox14, the unit in Label18 and the progress bar maxima. The completion handlers later read
' textbox14 and Label18 to show a transfer rate, so a master must be chosen first. getHash returns
' a file's SHA-512 digest as hex text. The other menu handlers open dialogs or the manual, or end
' the program.
Imports System.IO
Imports System.Security.Cryptography

Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows "Licence Protector" only while a licence .dat file exists for the chosen master;
    ''' otherwise it is hidden and emptied.
    ''' </summary>
    Friend WithEvents Label46 As System.Windows.Forms.Label
    ''' <summary>
    ''' Its check mark follows the same licence file test in MenuItem13_Click.
    ''' </summary>
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Completion handler for port 5: resets its busy flag and activity picture, records the
    ''' result, shows red or green on Button31, and adjusts the port 5 counter in TextBox33.
    ''' </summary>
    Private Sub calc5_done_5(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc5.done_5
        ' When the event arrives from another thread, the same method is re-entered on the UI
        ' thread with the same arguments, and Exit Sub keeps this call from running the body a
        ' second time.
        If InvokeRequired Then Invoke(New datacopy5.done_5EventHandler(AddressOf calc5_done_5), obj, result, ii, rate) : Exit Sub
        ' Any failing line is skipped, such as a non-numeric ii or counter text, so a later step
        ' can still run after an earlier one fails.
        On Error Resume Next
        portstatus(5) = 0
        PictureBox12.Visible = False

        ' A failing result sets Vstatus to "1" just after being stored here, so status keeps that
        ' first failure and later results for the same index no longer replace it.
        If Vstatus(CInt(ii)) = "0" Then status(CInt(ii)) = result

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Vstatus(CInt(ii)) = "1"
            If CDbl(ii) = 5 Then TextBox33.Text = Int(TextBox33.Text) - 1
            Button31.BackColor = Color.FromArgb(255, 0, 0)
        End If

        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Button31.BackColor = Color.FromArgb(0, 255, 0)
            ProgressBar8.Value = 0
            Progress_5.Value = 0

            If MenuItem24.Checked = True Then
                ' Math.Max guards against a zero rate. For textbox14 "2.50" in MB and rate 500,
                ' 2.5*1000/500 gives "5.000 MB\s".
                Label43.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") + " " + Label18.Text + "\s"
            Else
                ' The quotient is rounded into a Long and shown as minutes:seconds; for 125,
                ' Fix(125/60) is 2 and 125-120 is 5, giving "2:05".
                Dim differenz As Long = (timer() - copytime(5)) / 1000
                Label43.Text = Fix(differenz / 60) & ":" & Format((differenz - Fix(differenz / 60) * 60), "00")
            End If

        End If

        If CDbl(ii) = 5 Then TextBox33.Text = Int(TextBox33.Text) + 1 : TextBox34.Text = result


        If CheckBox2.Checked = True Then
            ' The total covers all ten port counters and is only recomputed and saved while
            ' CheckBox2 is checked.
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If

    End Sub

    ''' <summary>
    ''' Same flow as port 5, using PictureBox13, Button29, ProgressBar7, Label44 and the counter in
    ''' TextBox30 with the last result in TextBox31.
    ''' </summary>
    Private Sub calc6_done_6(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc6.done_6
        If InvokeRequired Then Invoke(New datacopy6.done_6EventHandler(AddressOf calc6_done_6), obj, result, ii, rate) : Exit Sub
        On Error Resume Next
        portstatus(6) = 0
        PictureBox13.Visible = False
        If Vstatus(CInt(ii)) = "0" Then status(CInt(ii)) = result

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Vstatus(CInt(ii)) = "1"
            If CDbl(ii) = 6 Then TextBox30.Text = Int(TextBox30.Text) - 1
            Button29.BackColor = Color.FromArgb(255, 0, 0)
        End If

        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Button29.BackColor = Color.FromArgb(0, 255, 0)
            ProgressBar7.Value = 0
            Progress_6.Value = 0
            If MenuItem24.Checked = True Then
                Label44.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") + " " + Label18.Text + "\s"
            Else
                Dim differenz As Long = (timer() - copytime(6)) / 1000
                Label44.Text = Fix(differenz / 60) & ":" & Format((differenz - Fix(differenz / 60) * 60), "00")
            End If
        End If

        If CDbl(ii) = 6 Then TextBox30.Text = Int(TextBox30.Text) + 1 : TextBox31.Text = result

        If CheckBox2.Checked = True Then
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If

    End Sub

    ''' <summary>
    ''' Same flow as port 5, using PictureBox14, Button27, ProgressBar6, Label45 and the counter in
    ''' TextBox27 with the last result in TextBox28.
    ''' </summary>
    Private Sub calc7_done_7(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) Handles calc7.done_7
        If InvokeRequired Then Invoke(New datacopy7.done_7EventHandler(AddressOf calc7_done_7), obj, result, ii, rate) : Exit Sub
        On Error Resume Next
        portstatus(7) = 0
        PictureBox14.Visible = False
        If Vstatus(CInt(ii)) = "0" Then status(CInt(ii)) = result

        If InStr(result, sprachdatei(25), CompareMethod.Text) > 0 Then
            Vstatus(CInt(ii)) = "1"
            If CDbl(ii) = 7 Then TextBox27.Text = Int(TextBox27.Text) - 1
            Button27.BackColor = Color.FromArgb(255, 0, 0)
        End If

        If InStr(result, sprachdatei(26), CompareMethod.Text) > 0 Then
            Button27.BackColor = Color.FromArgb(0, 255, 0)
            ProgressBar6.Value = 0
            Progress_7.Value = 0
            If MenuItem24.Checked = True Then
                Label45.Text = Format(Val(textbox14.Text) * 1000 / Math.Max(rate, 1), "0.000") + " " + Label18.Text + "\s"
            Else
                Dim differenz As Long = ((timer() - copytime(7)) / 1000)
                Label45.Text = Fix(differenz / 60) & ":" & Format((differenz - Fix(differenz / 60) * 60), "00")
            End If
        End If

        If CDbl(ii) = 7 Then TextBox27.Text = Int(TextBox27.Text) + 1 : TextBox28.Text = result

        If CheckBox2.Checked = True Then
            textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)
            counter_write()
        End If
    End Sub

    ''' <summary>
    ''' Returns a status text instead of a digest when the file is missing or unreadable, so callers
    ''' compare the returned strings directly.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo es_gab_einen_fehler

        ' A missing file gives the same fixed text on every call, unlike a read error.
        If Not (System.IO.File.Exists(input2)) Then Return "Datei nicht gefunden"

        Dim dateigroesse As Long = FileLen(input2)
        Dim b() As Byte
        Dim filestream As FileStream
        Dim sha As SHA512Managed
        Dim sha_byte As String = ""
        Dim strz As String = ""

        filestream = New FileStream(input2, IO.FileMode.Open,
            IO.FileAccess.Read, IO.FileShare.Read, 8192)

        sha = New SHA512Managed()

        b = sha.ComputeHash(filestream)
        filestream.Close()

        ' Hex gives one digit for bytes below 16, so each is zero-padded; the 64 bytes always
        ' yield 128 uppercase characters.
        For i As Integer = 0 To b.Length - 1
            strz = Hex(b(i))
            If Len(strz) = 1 Then strz = "0" & strz
            sha_byte = sha_byte & strz
        Next
        Return sha_byte
' On any error, control jumps here; the stream is closed and a text unique to this call is
' returned, so two failed reads never compare as equal.
es_gab_einen_fehler:
        If filestream IsNot Nothing Then filestream.Close()
        Return "Lesefehler " & Guid.NewGuid().ToString()
    End Function


    ''' <summary>
    ''' End stops the application at once, and no later form-closing code runs.
    ''' </summary>
    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        End
    End Sub

    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        ' Shown modally, so the code below runs only after the dialog closes and masterpfad
        ' reflects the choice.
        Dim dialog1 As New master_auswaehlen
        dialog1.ShowDialog()
        dialog1.Dispose()
        zähler_reset()
        dateianzahl = 0
        dateispeicher = Nothing
        ordneranzahl = Nothing

        ' masterpfad is appended directly, and "ucb.img" is later appended straight to quellpfad,
        ' so masterpfad carries its own trailing separator.
        quellpfad = contentpfad + "\masterdaten\" + masterpfad

        ' Dropping the last character strips that separator for display; an empty masterpfad would
        ' make Left fail, and this method has no error handler.
        Label20.Text = Microsoft.VisualBasic.Left(masterpfad, Len(masterpfad) - 1)
        masterdaten_ermitteln(New DirectoryInfo(quellpfad))

        Dim exist As Boolean

        ' When ucb.img is present, CheckBox3, saved as the write flag in counter.dat, is turned
        ' off and locked.
        exist = System.IO.File.Exists(quellpfad + "ucb.img") And System.IO.File.Exists(quellpfad + "ucb.img")

        If exist = True Then
            Label47.Text = sprachdatei(69)
            CheckBox3.Enabled = False
            CheckBox3.Checked = False
        Else
            Label47.Text = sprachdatei(71)
            CheckBox3.Enabled = True
        End If

        Dim licence As String = contentpfad + "\mmp_licence\" + masterpfad
        ' For masterpfad "abc\" this yields contentpfad + "\mmp_licence\abc", tested below as
        ' abc.dat.
        licence = Microsoft.VisualBasic.Left(licence, Len(licence) - 1)

        exist = System.IO.File.Exists(licence & ".dat")

        If exist = True Then
            ' With a licence file present, MenuItem21, saved as the verify flag, is unchecked.
            MenuItem22.Checked = True
            mmp_ = "1"
            Label46.Text = "Licence Protector"
            Label46.Visible = True
            MenuItem21.Checked = False
        Else
            mmp_ = "0"
            MenuItem22.Checked = False
            Label46.Visible = False
            Label46.Text = ""
        End If
        TextBox12.Text = CStr(ordneranzahl)
        TextBox13.Text = CStr(dateianzahl)
        dateispeicher_ = Fix(dateispeicher)
        ' The unit follows Len(dateispeicher_) against 3, 6 and 9, and each later test overrides
        ' the earlier. Read as digits, 1500000 has 7, so MB applies: 1500000/1024/1024 gives
        ' "1.43".
        If Len(dateispeicher_) <= 3 Then
            Label18.Text = "Byte"
            textbox14.Text = Format(dateispeicher, "0.00")
        End If
        If Len(dateispeicher_) > 3 Then
            Label18.Text = "KB"
            textbox14.Text = Format(dateispeicher / 1024, "0.00")
        End If
        If Len(dateispeicher_) > 6 Then
            Label18.Text = "MB"
            textbox14.Text = Format(dateispeicher / 1024 / 1024, "0.00")
        End If
        If Len(dateispeicher_) > 9 Then
            Label18.Text = "GB"
            textbox14.Text = Format(dateispeicher / 1024 / 1024 / 1024, "0.00")
        End If
        ' Format follows the current culture's decimal mark; forcing a period lets Val in the
        ' completion handlers parse this text.
        textbox14.Text = Replace(textbox14.Text, ",", ".")

        TextBox12.Refresh()
        TextBox13.Refresh()
        textbox14.Refresh()

        ProgressBar1.Minimum = 0
        ProgressBar2.Minimum = 0
        ProgressBar3.Minimum = 0
        ProgressBar4.Minimum = 0
        ProgressBar6.Minimum = 0
        ProgressBar7.Minimum = 0
        ProgressBar8.Minimum = 0
        ProgressBar13.Minimum = 0
        ProgressBar12.Minimum = 0
        ProgressBar11.Minimum = 0

        ' Every listed bar counts up to the file total just shown, so each port's bar can run from
        ' 0 to that number of files.
        ProgressBar1.Maximum = Int(TextBox13.Text)
        ProgressBar2.Maximum = Int(TextBox13.Text)
        ProgressBar3.Maximum = Int(TextBox13.Text)
        ProgressBar4.Maximum = Int(TextBox13.Text)
        ProgressBar6.Maximum = Int(TextBox13.Text)
        ProgressBar7.Maximum = Int(TextBox13.Text)
        ProgressBar8.Maximum = Int(TextBox13.Text)
        ProgressBar13.Maximum = Int(TextBox13.Text)
        ProgressBar12.Maximum = Int(TextBox13.Text)
        ProgressBar11.Maximum = Int(TextBox13.Text)

        Label1.Text = VolumeName

    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Dim dialog3 As New info
        dialog3.ShowDialog()
        dialog3.Dispose()

    End Sub

    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click

        Dim sprachname As String
        Dim lang As String

        If System.IO.File.Exists(Application.StartupPath & "\language.dat") Then
            ' Only the part of the first line before its first "." is used as the language name.
            FileOpen(1, Application.StartupPath & "\language.dat", OpenMode.Input)
            sprachname = LineInput(1)
            FileClose(1)
            Dim spraci() As String = Split(sprachname, ".") 'Dateiname
            sprachname = spraci(0)
        Else
            sprachname = "english1"
        End If

        ' The last character is dropped, so the default "english1" becomes "manual_english.pdf".
        lang = Microsoft.VisualBasic.Left(sprachname, Len(sprachname) - 1)

        sprachname = "manual_" & lang & ".pdf"

        ' The manual name has no folder, so it is resolved against the current directory, not the
        ' startup path.
        If System.IO.File.Exists(sprachname) Then
            System.Diagnostics.Process.Start(sprachname)
        Else
            MsgBox(sprachdatei(66))
        End If
    End Sub

    ''' <summary>
    ''' Saves all counters and three option flags to counter.dat; errors are ignored, so a failed
    ''' write leaves no notice.
    ''' </summary>
    Private Sub counter_write()
        On Error Resume Next

        Dim ci As Integer = FreeFile()
        Dim reboot, write, verify As String


        If CheckBox1.Checked = True Then reboot = "true" Else reboot = "false"
        If CheckBox3.Checked = True Then write = "true" Else write = "false"
        If MenuItem21.Checked = True Then verify = "true" Else verify = "false"

        ' Output mode replaces the file, so it always holds exactly one line.
        FileOpen(ci, Application.StartupPath & "\counter.dat", OpenMode.Output)

        ' Fourteen fields: ports 1 to 10 with port 5 in TextBox33, 6 in TextBox30 and 7 in
        ' TextBox27, then the total, then reboot, write and verify as "true" or "false".
        PrintLine(ci, (TextBox1.Text & ";" & TextBox3.Text & ";" & TextBox6.Text & ";" & TextBox9.Text & ";" & TextBox33.Text & ";" & TextBox30.Text & ";" & TextBox27.Text & ";" & TextBox22.Text & ";" & TextBox19.Text & ";" & TextBox16.Text & ";" & textbox15.Text & ";" & reboot & ";" & write & ";" & verify))
        FileClose(ci)

    End Sub

    Private Sub Button35_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

End Class
