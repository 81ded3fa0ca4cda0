' Copies a source folder tree onto up to seven target slots and keeps each slot's status display
' current. pd walks the tree below quellpfad recursively and copies each file to laufwerk(ii) at
' the same relative path. After each file it advances that slot's counter and progress bar and
' calls status_abfrage, so all seven panels repaint while the copy runs. status_abfrage colours
' each slot's status button from the shared status and Vstatus arrays and from whether the slot's
' path exists, and status_2 colours a separate drive button per slot blue or grey. A copy error in
' pd sets Vstatus(ii) = "1", which status_abfrage then shows as red.
Imports System.IO
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If CheckBox2.Checked = False Then
        Else
        End If
        ' Int converts each text to a number and rounds it down, so "3", "2.7", "0", "1", "0", "0"
        ' and "4" give 3 + 2 + 0 + 1 + 0 + 0 + 4 = 10. An empty or non-numeric box raises an
        ' exception here, and counter_write is then not reached.
        textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text)
        ' Runs on every tick, after the total has been written.
        Call counter_write()
    End Sub

    ''' <summary>
    ''' Copies every file below dir to target slot ii, which must be 1 to 7 to match a progress bar
    ''' and status panel. Files of the current folder are copied first. Then each subfolder is
    ''' created on the target and processed by a recursive call with the same ii.
    ''' </summary>
    Private Sub pd(ByVal dir As DirectoryInfo, ByVal ii As Integer)
        ' Each recursive call sets up its own handler. An error in a subfolder marks the slot as
        ' failed and returns normally to the caller, which carries on with the next sibling
        ' folder. Only the rest of the failing folder is skipped.
        On Error GoTo Fehler
        Dim ordner As DirectoryInfo
        Dim datei As FileInfo
        Dim temp As String
        For Each datei In dir.GetFiles
            ' Removes the quellpfad prefix by length, so the file must lie under quellpfad. With
            ' quellpfad "C:\src" (6 characters), "C:\src\a\b.txt" leaves "\a\b.txt", and the file
            ' is written to laufwerk(ii) & "\a\b.txt".
            temp = Microsoft.VisualBasic.Right(datei.FullName, Len(datei.FullName) - Len(quellpfad))
            If IO.File.Exists(laufwerk(ii) & temp) Then
                ' Setting the attributes to Archive alone clears flags such as ReadOnly on an
                ' existing target file, so the overwriting Copy below is not refused.
                File.SetAttributes(laufwerk(ii) & temp, System.IO.FileAttributes.Archive)
            End If
            System.IO.File.Copy(datei.FullName, laufwerk(ii) & temp, True)
            ' The counter is not reset here and keeps counting across all recursive calls. If it
            ' passes the progress bar's Maximum, setting Value throws and control goes to Fehler.
            zähler(ii) = zähler(ii) + 1
            ' Slots 1 to 4 use ProgressBar1 to ProgressBar4. Slots 5, 6 and 7 use ProgressBar8,
            ' ProgressBar7 and ProgressBar6, in reverse order.
            If ii = 1 Then
                ProgressBar1.Value = zähler(ii)
                ProgressBar1.Refresh()
            End If
            If ii = 2 Then
                ProgressBar2.Value = zähler(ii)
                ProgressBar2.Refresh()
            End If
            If ii = 3 Then
                ProgressBar3.Value = zähler(ii)
                ProgressBar3.Refresh()
            End If
            If ii = 4 Then
                ProgressBar4.Value = zähler(ii)
                ProgressBar4.Refresh()
            End If
            If ii = 5 Then
                ProgressBar8.Value = zähler(ii)
                ProgressBar8.Refresh()
            End If
            If ii = 6 Then
                ProgressBar7.Value = zähler(ii)
                ProgressBar7.Refresh()
            End If
            If ii = 7 Then
                ProgressBar6.Value = zähler(ii)
                ProgressBar6.Refresh()
            End If
            ' Repaints all seven slots after each file, not only slot ii, so other slots' states
            ' stay visible during a long copy.
            Call status_abfrage()
        Next
        For Each ordner In dir.GetDirectories
            temp = Microsoft.VisualBasic.Right(ordner.FullName, Len(ordner.FullName) - Len(quellpfad))
            ' The target folder must exist before the recursive call copies files into it.
            If IO.Directory.Exists(laufwerk(ii) & temp) = False Then
                IO.Directory.CreateDirectory(laufwerk(ii) & temp)
            End If
            pd(ordner, ii)
        Next
        ' Keeps a successful run from falling through into the error handler below.
        Exit Sub
Fehler:
        ' status_abfrage reads this flag to paint the slot's button red.
        Vstatus(ii) = "1"
        temp = sprachdatei(29)
        temp = Replace(temp, "&ii&", ii)
        ' Paints the failing slot's status button red and puts sprachdatei(25) into both its text
        ' box and status(ii). status_abfrage later shows status(ii) again, so the text persists.
        If ii = 1 Then
            Button2.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
            TextBox2.Text = sprachdatei(25)
            status(1) = sprachdatei(25)
        End If
        If ii = 2 Then
            Button5.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
            TextBox4.Text = sprachdatei(25)
            status(2) = sprachdatei(25)
        End If
        If ii = 3 Then
            Button7.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
            TextBox7.Text = sprachdatei(25)
            status(3) = sprachdatei(25)
        End If
        If ii = 4 Then
            Button9.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
            TextBox10.Text = sprachdatei(25)
            status(4) = sprachdatei(25)
        End If
        If ii = 5 Then
            Button31.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
            TextBox34.Text = sprachdatei(25)
            status(5) = sprachdatei(25)
        End If
        If ii = 6 Then
            Button29.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
            TextBox31.Text = sprachdatei(25)
            status(6) = sprachdatei(25)
        End If
        If ii = 7 Then
            Button27.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
            TextBox28.Text = sprachdatei(25)
            status(7) = sprachdatei(25)
        End If
    End Sub

    ''' <summary>
    ''' Repeats the same check for slots 1 to 7. For each slot, it tests whether the slot's path
    ''' text box names an existing folder, sets the button colour and status text to match, and
    ''' shows status(n) in that slot's text box.
    ''' </summary>
    Private Sub status_abfrage()
        Dim state As Boolean
        state = System.IO.Directory.Exists(laufwerk1.Text)
        If state = True Then
            ' The first = assigns and the second compares, so state is True only when the slot's
            ' status text equals sprachdatei(26), which turns the button green.
            state = status(1) = sprachdatei(26)
            If state = True Then
                Button2.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                Button2.Refresh()
            End If
            ' For slot 1 this test does not look at the status text. A set Vstatus(1) therefore
            ' turns the button red even right after it was made green.
            state = Vstatus(1) = "1"
            If state = True Then
                Button2.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
                Button2.Refresh()
            End If
        Else
            ' When the folder is missing, the status becomes sprachdatei(18), unless it already
            ' holds sprachdatei(53), which is kept as it is.
            state = status(1) <> sprachdatei(53)
            If state = True Then
                status(1) = sprachdatei(18)
            End If
            Button2.Refresh()
            ' Resets the bar for a slot whose folder has disappeared, so a later copy starts from
            ' zero on screen.
            ProgressBar1.Value = 0
        End If
        TextBox2.Text = status(1)
        TextBox2.Refresh()
        '2
        state = System.IO.Directory.Exists(TextBox5.Text)
        If state = True Then
            state = status(2) = sprachdatei(26)
            If state = True Then
                Button5.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                Button5.Refresh()
            End If
            ' For slots 2 to 7, red needs both the failure flag and a status other than
            ' sprachdatei(26). If the status equals sprachdatei(26), the green set just above
            ' stays.
            state = Vstatus(2) = "1" And status(2) <> sprachdatei(26)
            If state = True Then
                Button5.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
                Button5.Refresh()
            End If
        Else
            state = status(2) <> sprachdatei(53)
            If state = True Then
                status(2) = sprachdatei(18)
            End If
            Button5.Refresh()
            ProgressBar2.Value = 0
        End If
        TextBox4.Text = status(2)
        TextBox4.Refresh()
        '3
        state = System.IO.Directory.Exists(TextBox8.Text)
        If state = True Then
            state = status(3) = sprachdatei(26)
            If state = True Then
                Button7.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                Button7.Refresh()
            End If
            state = Vstatus(3) = "1" And status(3) <> sprachdatei(26)
            If state = True Then
                Button7.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
                Button7.Refresh()
            End If
        Else
            state = status(3) <> sprachdatei(53)
            If state = True Then
                status(3) = sprachdatei(18)
            End If
            Button7.Refresh()
            ProgressBar3.Value = 0
        End If
        TextBox7.Text = status(3)
        TextBox7.Refresh()
        '4
        state = System.IO.Directory.Exists(TextBox11.Text)
        If state = True Then
            state = status(4) = sprachdatei(26)
            If state = True Then
                Button9.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                Button9.Refresh()
            End If
            state = Vstatus(4) = "1" And status(4) <> sprachdatei(26)
            If state = True Then
                Button9.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
                Button9.Refresh()
            End If
        Else
            state = status(4) <> sprachdatei(53)
            If state = True Then
                status(4) = sprachdatei(18)
            End If
            Button9.Refresh()
            ProgressBar4.Value = 0
        End If
        TextBox10.Text = status(4)
        TextBox10.Refresh()
        '5
        state = System.IO.Directory.Exists(TextBox35.Text)
        If state = True Then
            state = status(5) = sprachdatei(26)
            If state = True Then
                Button31.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                Button31.Refresh()
            End If
            state = Vstatus(5) = "1" And status(5) <> sprachdatei(26)
            If state = True Then
                Button31.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
                Button31.Refresh()
            End If
        Else
            state = status(5) <> sprachdatei(53)
            If state = True Then
                status(5) = sprachdatei(18)
            End If
            Button31.Refresh()
            ProgressBar8.Value = 0
        End If
        TextBox34.Text = status(5)
        TextBox34.Refresh()
        '6
        state = System.IO.Directory.Exists(TextBox32.Text)
        If state = True Then
            state = status(6) = sprachdatei(26)
            If state = True Then
                Button29.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                Button29.Refresh()
            End If
            state = Vstatus(6) = "1" And status(6) <> sprachdatei(26)
            If state = True Then
                Button29.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
                Button29.Refresh()
            End If
        Else
            state = status(6) <> sprachdatei(53)
            If state = True Then
                status(6) = sprachdatei(18)
            End If
            Button29.Refresh()
            ProgressBar7.Value = 0
        End If
        TextBox31.Text = status(6)
        TextBox31.Refresh()
        '7
        state = System.IO.Directory.Exists(TextBox29.Text)
        If state = True Then
            state = status(7) = sprachdatei(26)
            If state = True Then
                Button27.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                Button27.Refresh()
            End If
            state = Vstatus(7) = "1" And status(7) <> sprachdatei(26)
            If state = True Then
                Button27.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
                Button27.Refresh()
            End If
        Else
            state = status(7) <> sprachdatei(53)
            If state = True Then
                status(7) = sprachdatei(18)
            End If
            Button27.Refresh()
            ProgressBar6.Value = 0
        End If
        TextBox28.Text = status(7)
        TextBox28.Refresh()
    End Sub

    ''' <summary>
    ''' Colours seven drive buttons, Button17 to Button20 followed by Button24, Button23 and
    ''' Button22, for slots 1 to 7. A button turns blue when its slot's folder exists and either
    ''' GetDriveType returns 2 or a matching entry is found in reg_kennung. Otherwise the drive
    ''' button and the slot's status button both turn grey.
    ''' </summary>
    Private Sub status_2()
        Dim state As Boolean
        ' laufwerke_vergeben runs before any slot path is tested.
        Call laufwerke_vergeben()
        state = System.IO.Directory.Exists(laufwerk1.Text)
        ' And evaluates both sides, so GetDriveType is called even when the folder does not exist.
        If state = True And GetDriveType(laufwerk1.Text) = 2 Then
            Button17.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Else
            ' Fallback check: compares the slot's F_kennung against the five reg_kennung entries.
            ' The first match with an existing folder turns the button blue.
            For i = 1 To 5
                state = reg_kennung(i) = F_kennung(1) And System.IO.Directory.Exists(laufwerk1.Text) = True
                If state = True Then
                    Button17.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    ' Jumps past the grey reset and the Refresh that follows, straight on to the
                    ' next slot.
                    GoTo weiter1
                End If
            Next
            ' Reached only when no entry matched. The grey also resets the status button that
            ' status_abfrage may have coloured green or red.
            Button17.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button17.Refresh()
            Button2.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button2.Refresh()
        End If
        Button17.Refresh()
weiter1:
        '2
        state = System.IO.Directory.Exists(TextBox5.Text)
        ' Slot 2 repeats the same pattern with Button18 and status button Button5.
        If state = True And GetDriveType(TextBox5.Text) = 2 Then
            Button18.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Else
            For i = 1 To 5
                state = reg_kennung(i) = F_kennung(2) And System.IO.Directory.Exists(TextBox5.Text) = True
                If state = True Then
                    Button18.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    GoTo weiter2
                End If
            Next
            Button18.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button18.Refresh()
            Button5.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button5.Refresh()
        End If
        Button18.Refresh()
weiter2:
        '3
        state = System.IO.Directory.Exists(TextBox8.Text)
        If state = True And GetDriveType(TextBox8.Text) = 2 Then
            Button19.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Else
            For i = 1 To 5
                state = reg_kennung(i) = F_kennung(3) And System.IO.Directory.Exists(TextBox8.Text) = True
                If state = True Then
                    Button19.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    GoTo weiter3
                End If
            Next
            Button19.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button19.Refresh()
            Button7.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button7.Refresh()
        End If
        Button19.Refresh()
weiter3:
        '4
        state = System.IO.Directory.Exists(TextBox11.Text)
        If state = True And GetDriveType(TextBox11.Text) = 2 Then
            Button20.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Else
            For i = 1 To 5
                state = reg_kennung(i) = F_kennung(4) And System.IO.Directory.Exists(TextBox11.Text) = True
                If state = True Then
                    Button20.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    GoTo weiter4
                End If
            Next
            Button20.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button20.Refresh()
            Button9.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button9.Refresh()
        End If
        Button20.Refresh()
weiter4:

        '5
        state = System.IO.Directory.Exists(TextBox35.Text)
        ' Slot 5 uses Button24 and status button Button31, following the same slot order as
        ' status_abfrage.
        If state = True And GetDriveType(TextBox35.Text) = 2 Then
            Button24.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Else
            For i = 1 To 5
                state = reg_kennung(i) = F_kennung(5) And System.IO.Directory.Exists(TextBox35.Text) = True
                If state = True Then
                    Button24.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    GoTo weiter5
                End If
            Next
            Button24.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button24.Refresh()
            Button31.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button31.Refresh()
        End If
        Button24.Refresh()
weiter5:

        '6
        state = System.IO.Directory.Exists(TextBox32.Text)
        If state = True And GetDriveType(TextBox32.Text) = 2 Then
            Button23.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Else
            For i = 1 To 5
                state = reg_kennung(i) = F_kennung(6) And System.IO.Directory.Exists(TextBox32.Text) = True
                If state = True Then
                    Button23.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    GoTo weiter6
                End If
            Next
            Button23.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button23.Refresh()
            Button29.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button29.Refresh()
        End If
        Button23.Refresh()
weiter6:
        '7
        state = System.IO.Directory.Exists(TextBox29.Text)
        If state = True And GetDriveType(TextBox29.Text) = 2 Then
            Button22.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
        Else
            For i = 1 To 5
                state = reg_kennung(i) = F_kennung(7) And System.IO.Directory.Exists(TextBox29.Text) = True
                If state = True Then
                    Button22.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    GoTo weiter7
                End If
            Next
            Button22.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button22.Refresh()
            Button27.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Button27.Refresh()
        End If
        Button22.Refresh()
weiter7:

        state = CheckBox2.Checked
        If state = True Then
        End If
    End Sub

    ''' <summary>
    ''' With no As clause, the function returns Object. It passes back the result of
    ''' Get_USB_Information2(True, 3, 0) whatever hub_gefunden holds.
    ''' </summary>
    Private Function hub_ermitteln()
        Dim response As Object
        Dim state As Boolean
        state = hub_gefunden = "OK"
        If state = True Then
            response = Get_USB_Information2(True, 3, 0) ' device
        Else
            response = Get_USB_Information2(True, 3, 0) ' hub
        End If

        ' The length test leaves response unchanged, so the caller always receives the raw value.
        state = Len(response) < 3
        If state = True Then
        Else
        End If
        hub_ermitteln = response
        Exit Function
    End Function

    ''' <summary>
    ''' Returns the result of Get_USB_Information2(False, 4, 0) unchanged, as an Object.
    ''' </summary>
    Private Function sticks_ermitteln()
        Dim response As Object
        response = Get_USB_Information2(False, 4, 0) ' sticks ermitteln
        sticks_ermitteln = response
    End Function


    ''' <summary>
    ''' Returns the result of Get_USB_Information2(False, 5, 0) unchanged, as an Object.
    ''' </summary>
    Private Function laufwerk_ermitteln()
        Dim response As Object
        response = Get_USB_Information2(False, 5, 0) ' laufwerk ermitteln
        laufwerk_ermitteln = response
    End Function

    ''' <summary>
    ''' Drive buttons for slots 1 to 4, coloured by status_2. Slots 5 to 7 use Button24, Button23
    ''' and Button22, declared below in the reverse order.
    ''' </summary>
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Despite its name this is a Label. Timer1_Tick writes the seven-box total into it.
    ''' </summary>
    Friend WithEvents textbox15 As System.Windows.Forms.Label

End Class
