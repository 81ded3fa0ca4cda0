' Handles several Form1 jobs: switching master data after the delete dialog, polling hotkeys,
' matching USB sticks on one hub to seven on-screen slots, running the LicProtector step per slot,
' and removing the Temp folder on close. hub2_hubermitteln chains three text queries (hub, sticks,
' drive letters), each split on "|#X#|" into fixed-width records, and its results feed the drive
' text boxes that licprotector1 later reads. Both routines share state through form-level fields
' and controls: the slot text boxes, physical_drive, hub_abfrage, masterpfad and the counters.
Imports System.IO
Imports System.Management
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The ANSI entry point takes a root path; licprotector1 only acts on a slot when this returns
    ''' 2, the Win32 code for a removable drive.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal RootDir As String) As Integer
    Private Declare Function GetAsyncKeyState Lib "user32" _
       (ByVal vKey As Integer) As Integer

#Region "Masterdatenoption-Teil 3 auch oberfläche:"

    ''' <summary>
    ''' After the delete dialog the current master folder may be gone, so the master data, counters,
    ''' licence flag and progress bar ranges are all rebuilt from whatever folder is current
    ''' afterwards.
    ''' </summary>
    Private Sub MenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        Dim f As New master_loeschen
        f.ShowDialog()
        f.Dispose()

        ' Falls back to the Temp\ master so the steps below always scan an existing folder,
        ' creating it if needed.
        If Not Directory.Exists(contentpfad & "\masterdaten\" & masterpfad) Then
            masterpfad = "Temp\"
            VolumeName = ""
            Label1.Text = ""
            If Not Directory.Exists(contentpfad & "\masterdaten\" & masterpfad) Then
                Directory.CreateDirectory(contentpfad & "\masterdaten\" & masterpfad)
            End If
        End If
        '*** masterdaten:

        Call zähler_reset()
        ' Reset before masterdaten_ermitteln so its totals are not added to those of the previous
        ' master.
        dateianzahl = 0
        dateispeicher = 0
        ordneranzahl = 0

        quellpfad = contentpfad & "\masterdaten\" & masterpfad

        ' masterpfad must be non-empty and end with a backslash such as "Temp\", because the last
        ' character is cut off; an empty value would give Left a length of -1.
        Label20.Text = Strings.Left(masterpfad, Len(masterpfad) - 1)
        Call masterdaten_ermitteln(New DirectoryInfo(quellpfad))



        If File.Exists(quellpfad & "ucb.img") And File.Exists(quellpfad & "ucb.img") Then
            Label47.Text = sprachdatei(69) ' "Kein Bin-File  benötigt da [ucb.img] nur noch als Buttonwechsel dient"
            CheckBox3.Enabled = False
            CheckBox3.Checked = False

        Else
            Label47.Text = sprachdatei(71)
            CheckBox3.Enabled = True
        End If

        Dim mmp_pfad_test As String
        ' The licence marker file is contentpfad\mmp_licence\<master name>.dat, with the master's
        ' trailing backslash removed before ".dat" is appended.
        mmp_pfad_test = contentpfad & "\mmp_licence\" & masterpfad
        mmp_pfad_test = Strings.Left(mmp_pfad_test, Len(mmp_pfad_test) - 1)

        If File.Exists(mmp_pfad_test & ".dat") Then
            MenuItem22.Checked = True
            ' mmp_ holds the flag as the text "1" or "0"; when it is set, MenuItem21 and
            ' MenuItem29 are unchecked so those options are not active together with it.
            mmp_ = "1"
            Label46.Text = "Licence Protector"
            Label46.Visible = True
            MenuItem21.Checked = False
            MenuItem29.Checked = False
        Else
            mmp_ = "0"
            MenuItem22.Checked = False
            Label46.Visible = False
            Label46.Text = ""
        End If

        '*** die formatierung der Masterdatenmenge, werden auf der Form1 anzeigt

        TextBox12.Text = ordneranzahl
        TextBox13.Text = dateianzahl
        dateispeicher_ = Fix(dateispeicher)
        ' The unit follows the length of the truncated byte total (its digit count when held as
        ' text), but each step divides by 1024. For example, 2,500,000 bytes has 7 digits, so MB
        ' is chosen and 2500000/1024/1024 shows "2.38"; 1000 bytes has 4 digits and shows 0.98 KB.
        If Len(dateispeicher_) <= 3 Then
            Label18.Text = "Byte"
            textbox14.Text = Format(dateispeicher, "0.00")
        End If

        ' The checks run in rising order without Else, so the last one that matches sets the final
        ' unit and value.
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
        ' Format follows the current culture, so a decimal comma is turned into a point to keep
        ' the display the same everywhere.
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

        ' Each bar counts files, so its maximum is the master's file count; Int would fail if
        ' TextBox13 held something that is not a number.
        ProgressBar1.Maximum = Int(TextBox13.Text)
        ProgressBar2.Maximum = Int(TextBox13.Text)
        ProgressBar3.Maximum = Int(TextBox13.Text)
        ProgressBar4.Maximum = Int(TextBox13.Text)
        ProgressBar6.Maximum = Int(TextBox13.Text)
        ProgressBar7.Maximum = Int(TextBox13.Text)
        ProgressBar8.Maximum = Int(TextBox13.Text)
    End Sub
#End Region

    Private Sub MenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem27.Click
        If MenuItem27.Checked = False Then
            MenuItem27.Checked = True
        Else
            MenuItem27.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' A result of -32767 (&amp;H8001) means the key is down and was pressed since the previous
    ''' poll, so a held key is reported once and not on every poll.
    ''' </summary>
    Private Function CompKey(ByVal KCode As Long, _
                             ByVal KText As String) As Boolean
        Dim resultat As Integer
        resultat = GetAsyncKeyState(KCode)
        If resultat = -32767 Then
            ' A trigger is ignored unless timer() has moved on by more than 5000 since the last
            ' accepted one or has gone back past midnight. True is still returned when the trigger
            ' is ignored.
            If tasten_zeit + 5000 < timer() Or timer() < tasten_zeit Then
                tasten_zeit = timer()

                If KCode = 119 And oemversion = "true" Then  ' F8
                    Call manuelles_prüfen()
                End If
                If KCode = 116 Then '    "F5"
                    Call copy_start()
                End If
            End If
            Return True ' Taste wurde seit dem letzen Abfrage gedrückt
        Else
            Return False
        End If
    End Function


#Region "Sticks Laufwerksbuchstaben ermitteln und Zuordnung M5, M6,"
    ''' <summary>
    ''' Handles the hub query result and fills the seven drive slots. It finds the hub whose record
    ''' contains the ID text, counting matches until the PROG_ID-th one, then keeps the sticks whose
    ''' hub field starts with that hub's ID and finds the drive letter for each. Any failure jumps
    ''' to lproblem, which still clears the slots and sets hub_abfrage.
    ''' </summary>
    Public Sub hub2_hubermitteln(ByVal obj As Object, ByVal ergebnis As String) Handles hub2.done_hubermitteln
        Dim o As Integer
        Dim i As Integer
        Dim f As Integer
        Dim n As Integer, hub(7) As String
        Dim hub_status(7) As String
        Dim lw_hub(7) As String
        Dim laufwerk_usb(7) As String
        Dim segment() As String
        Dim pfadteile() As String
        Dim hub_id As String
        System.Diagnostics.Debug.WriteLine("hub2_hubermitteln")
        Dim anzahl_drby As Long
        segment = Split(ergebnis, "|#X#|")
        ' An empty PROG_ID defaults to the first matching hub; the comparison with the Long
        ' counter below converts the text implicitly.
        If PROG_ID = "" Then PROG_ID = "1"
        anzahl_drby = 0
        ' The explicit f + 4 plus the loop's own step gives a stride of 5 fields per hub record,
        ' with the hub ID in the third field.
        For f = 0 To UBound(segment) - 1
            If InStr(UCase(segment(f)), "VID_2001&PID_F103", CompareMethod.Text) > 0 Then
                anzahl_drby = anzahl_drby + 1
                If anzahl_drby = PROG_ID Then
                    hub_gefunden = "OK"
                    hub_id = segment(f + 2)
                    GoTo weiter
                End If
            End If
            f = f + 4
        Next
        ' Reached only when fewer matching hubs exist than PROG_ID asks for.
        hub_gefunden = "error"
        GoTo lproblem
weiter:

        ergebnis = sticks_ermitteln()

        segment = Split(ergebnis, "|#X#|")
        n = 0
        ' Stick records are 4 fields wide (f + 3 plus the loop step); a record belongs to the hub
        ' when its third field contains the hub ID followed by "-".
        For f = 0 To UBound(segment) - 1
            If InStr(segment(f + 2), hub_id & "-", CompareMethod.Text) > 0 Then
                ' n starts at 1 for the first stick, and the arrays take indexes up to 7, one per
                ' slot.
                n = n + 1

                lw_hub(n) = UCase(segment(f + 3))

                lw_hub(n) = ""
                If lw_hub(n) = "" Then
                    ' The lookup key is the third part of the device path, and only when the path
                    ' splits into exactly three parts on "\"; any other shape leaves the slot
                    ' without a key, so it gets no drive letter.
                    pfadteile = Split(segment(f), "\")
                    stick_id_(n) = segment(f)
                    If UBound(pfadteile) = 2 Then
                        lw_hub(n) = pfadteile(2)
                    End If
                End If

                F_kennung(n) = segment(f + 0)


                ' The last two characters of the hub field are the slot code "01" to "07" read at
                ' lproblem; for example a field ending "-05" puts that stick in the laufwerk1
                ' slot.
                hub_status(n) = Strings.Right(segment(f + 2), 2)

            End If
            f = f + 3
        Next

        ' Without a matching stick the drive query is skipped.
        If n = 0 Then GoTo lproblem
        ergebnis = laufwerk_ermitteln()
        segment = Split(ergebnis, "|#X#|")
        n = 0
        ' Drive records are 3 fields wide; a record whose third field contains a stick's key gives
        ' that stick its drive from the second field, provided it is not blank.
        For f = 0 To UBound(segment) - 1
            For o = 1 To 7
                ' The empty-key test is needed because InStr returns a match position for an empty
                ' search string, which would give keyless slots a drive.
                If InStr(UCase(segment(f + 2)), lw_hub(o), CompareMethod.Text) > 0 And lw_hub(o) <> "" Then
                    If Trim(segment(f + 1)) <> "" Then

                        laufwerk_usb(o) = segment(f + 1)

                    End If
                End If
            Next
            f = f + 2
        Next
' Runs on success and on every failure path, so the slots are always cleared first and stay empty
' when nothing was found.
lproblem:
        TextBox8.Text = ""
        TextBox11.Text = ""
        TextBox32.Text = ""
        TextBox29.Text = ""
        laufwerk1.Text = ""
        TextBox5.Text = ""
        TextBox35.Text = ""
        ' Each slot code has a fixed text box and physical_drive index: 01→TextBox8/3,
        ' 02→TextBox11/4, 03→TextBox32/6, 04→TextBox29/7, 05→laufwerk1/1, 06→TextBox5/2,
        ' 07→TextBox35/5. An unknown code, or an unused index, changes nothing.
        For f = 1 To 7
            If hub_status(f) = "01" Then
                TextBox8.Text = laufwerk_usb(f)
                physical_drive(3) = hub(f)

            End If

            If hub_status(f) = "02" Then

                TextBox11.Text = laufwerk_usb(f)
                physical_drive(4) = hub(f)

            End If

            If hub_status(f) = "03" Then

                TextBox32.Text = laufwerk_usb(f)
                physical_drive(6) = hub(f)
            End If
            If hub_status(f) = "04" Then
                TextBox29.Text = laufwerk_usb(f)
                physical_drive(7) = hub(f)

            End If
            If hub_status(f) = "05" Then
                laufwerk1.Text = laufwerk_usb(f)
                physical_drive(1) = hub(f)

            End If
            If hub_status(f) = "06" Then
                TextBox5.Text = laufwerk_usb(f)
                physical_drive(2) = hub(f)

            End If
            If hub_status(f) = "07" Then

                TextBox35.Text = laufwerk_usb(f)
                physical_drive(5) = hub(f)


            End If
        Next
        ' Set on every path, including failures, to mark that this query has finished.
        hub_abfrage = 1

    End Sub
#End Region


    Private Sub Timer4_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer4.Elapsed

    End Sub

    Private Sub textbox15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles textbox15.Click

    End Sub

    ''' <summary>
    ''' Removes the Temp folder under the start-up path, with all its contents, before End stops the
    ''' whole process.
    ''' </summary>
    Private Sub Form1_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed

        If Directory.Exists(Application.StartupPath & "\Temp") Then
            Directory.Delete(Application.StartupPath & "\Temp", True)
        End If
        End
    End Sub

    ''' <summary>
    ''' Works in two passes over the seven slots. The first pass marks yellow every slot whose drive
    ''' exists, is removable and shows status sprachdatei(26), so all pending sticks are visible
    ''' before any slow call. The second pass runs LicProtector for each marked slot in turn.
    ''' </summary>
    Public Function licprotector1() As Object
        Console.Beep()
        Dim rueckgabe As String

        ' Slot order and controls: 1 laufwerk1/TextBox2, 2 TextBox5/TextBox4, 3 TextBox8/TextBox7,
        ' 4 TextBox11/TextBox10, 5 TextBox35/TextBox34, 6 TextBox32/TextBox31, 7
        ' TextBox29/TextBox28. The status box is compared with the exact text of sprachdatei(26).
        If Directory.Exists(laufwerk1.Text) And GetDriveType(laufwerk1.Text) = 2 And TextBox2.Text = sprachdatei(26) Then
            Button2.BackColor = Color.FromArgb(255, 255, 0)
            Button2.Refresh()
            TextBox2.Text = "LicProtector"
            TextBox2.Refresh()
        End If
        If Directory.Exists(TextBox5.Text) And GetDriveType(TextBox5.Text) = 2 And TextBox4.Text = sprachdatei(26) Then
            Button5.BackColor = Color.FromArgb(255, 255, 0)
            Button5.Refresh()
            TextBox4.Text = "LicProtector"
            TextBox4.Refresh()
        End If
        If Directory.Exists(TextBox8.Text) And GetDriveType(TextBox8.Text) = 2 And TextBox7.Text = sprachdatei(26) Then
            Button7.BackColor = Color.FromArgb(255, 255, 0)
            Button7.Refresh()
            TextBox7.Text = "LicProtector"
            TextBox7.Refresh()
        End If
        If Directory.Exists(TextBox11.Text) And GetDriveType(TextBox11.Text) = 2 And TextBox10.Text = sprachdatei(26) Then
            Button9.BackColor = Color.FromArgb(255, 255, 0)
            Button9.Refresh()
            TextBox10.Text = "LicProtector"
            TextBox10.Refresh()
        End If
        If Directory.Exists(TextBox35.Text) And GetDriveType(TextBox35.Text) = 2 And TextBox34.Text = sprachdatei(26) Then
            Button31.BackColor = Color.FromArgb(255, 255, 0)
            Button31.Refresh()
            TextBox34.Text = "LicProtector"
            TextBox34.Refresh()
        End If
        If Directory.Exists(TextBox32.Text) And GetDriveType(TextBox32.Text) = 2 And TextBox31.Text = sprachdatei(26) Then
            Button29.BackColor = Color.FromArgb(255, 255, 0)
            Button29.Refresh()
            TextBox31.Text = "LicProtector"
            TextBox31.Refresh()
        End If
        If Directory.Exists(TextBox29.Text) And GetDriveType(TextBox29.Text) = 2 And TextBox28.Text = sprachdatei(26) Then
            Button27.BackColor = Color.FromArgb(255, 255, 0)
            Button27.Refresh()
            TextBox28.Text = "LicProtector"
            TextBox28.Refresh()
        End If

        ' Only slots marked in the first pass and still shown as "LicProtector" get this step; the
        ' drive is checked again because a stick may have been removed in between.
        If Directory.Exists(laufwerk1.Text) And GetDriveType(laufwerk1.Text) = 2 And TextBox2.Text = "LicProtector" Then
            TextBox2.Text = "LicProtector"
            TextBox2.Refresh()
            ' The slot number is passed as text and only the exact result "ok" counts as success.
            rueckgabe = LicProtector("1", laufwerk1.Text)
            If rueckgabe = "ok" Then
                Button2.BackColor = Color.FromArgb(0, 255, 0)
                Button2.Refresh()
                ' On success the status goes back to sprachdatei(26), so the slot again passes the
                ' first-pass test on a later call.
                TextBox2.Text = sprachdatei(26)
            Else
                Button2.BackColor = Color.FromArgb(255, 0, 0)
                Button2.Refresh()
                TextBox2.Text = sprachdatei(25)
                ' A failure takes one off the total in textbox15 and one off this slot's own count
                ' box (TextBox1 for slot 1), and logs the slot number.
                textbox15.Text = Val(textbox15.Text) - 1
                TextBox1.Text = Val(TextBox1.Text) - 1
                LOGprint(" Stick 1 LicProtect fehlerhaft")
            End If
            TextBox2.Refresh()
        End If
        If Directory.Exists(TextBox5.Text) And GetDriveType(TextBox5.Text) = 2 And TextBox4.Text = "LicProtector" Then
            TextBox4.Text = "LicProtector"
            TextBox4.Refresh()
            rueckgabe = LicProtector("2", TextBox5.Text)
            If rueckgabe = "ok" Then
                Button5.BackColor = Color.FromArgb(0, 255, 0)
                Button5.Refresh()
                TextBox4.Text = sprachdatei(26)
            Else
                Button5.BackColor = Color.FromArgb(255, 0, 0)
                Button5.Refresh()
                TextBox4.Text = sprachdatei(25)
                textbox15.Text = Val(textbox15.Text) - 1
                TextBox3.Text = Val(TextBox3.Text) - 1
                LOGprint(" Stick 2 LicProtect fehlerhaft")
            End If
            TextBox4.Refresh()
        End If
        If Directory.Exists(TextBox8.Text) And GetDriveType(TextBox8.Text) = 2 And TextBox7.Text = "LicProtector" Then
            TextBox7.Text = "LicProtector"
            TextBox7.Refresh()
            rueckgabe = LicProtector("3", TextBox8.Text)
            If rueckgabe = "ok" Then
                Button7.BackColor = Color.FromArgb(0, 255, 0)
                Button7.Refresh()
                TextBox7.Text = sprachdatei(26)
            Else
                Button7.BackColor = Color.FromArgb(255, 0, 0)
                Button7.Refresh()
                TextBox7.Text = sprachdatei(25)
                textbox15.Text = Val(textbox15.Text) - 1
                TextBox6.Text = Val(TextBox6.Text) - 1
                LOGprint(" Stick 3 LicProtect fehlerhaft")
            End If
            TextBox7.Refresh()
        End If
        If Directory.Exists(TextBox11.Text) And GetDriveType(TextBox11.Text) = 2 And TextBox10.Text = "LicProtector" Then
            TextBox10.Text = "LicProtector"
            TextBox10.Refresh()
            rueckgabe = LicProtector("4", TextBox11.Text)
            If rueckgabe = "ok" Then
                Button9.BackColor = Color.FromArgb(0, 255, 0)
                Button9.Refresh()
                TextBox10.Text = sprachdatei(26)
            Else
                Button9.BackColor = Color.FromArgb(255, 0, 0)
                Button9.Refresh()
                TextBox10.Text = sprachdatei(25)
                textbox15.Text = Val(textbox15.Text) - 1
                TextBox9.Text = Val(TextBox9.Text) - 1
                LOGprint(" Stick 4 LicProtect fehlerhaft")
            End If
            TextBox10.Refresh()
        End If
        If Directory.Exists(TextBox35.Text) And GetDriveType(TextBox35.Text) = 2 And TextBox34.Text = "LicProtector" Then
            TextBox34.Text = "LicProtector"
            TextBox34.Refresh()
            rueckgabe = LicProtector("5", TextBox35.Text)
            If rueckgabe = "ok" Then
                Button31.BackColor = Color.FromArgb(0, 255, 0)
                Button31.Refresh()
                TextBox34.Text = sprachdatei(26)
            Else
                Button31.BackColor = Color.FromArgb(255, 0, 0)
                Button31.Refresh()
                TextBox34.Text = sprachdatei(25)
                textbox15.Text = Val(textbox15.Text) - 1
                TextBox33.Text = Val(TextBox33.Text) - 1
                LOGprint(" Stick 5 LicProtect fehlerhaft")
            End If
            TextBox34.Refresh()
        End If
        If Directory.Exists(TextBox32.Text) And GetDriveType(TextBox32.Text) = 2 And TextBox31.Text = "LicProtector" Then
            TextBox31.Text = "LicProtector"
            TextBox31.Refresh()
            rueckgabe = LicProtector("6", TextBox32.Text)
            If rueckgabe = "ok" Then
                Button29.BackColor = Color.FromArgb(0, 255, 0)
                Button29.Refresh()
                TextBox31.Text = sprachdatei(26)
            Else
                Button29.BackColor = Color.FromArgb(255, 0, 0)
                Button29.Refresh()
                TextBox31.Text = sprachdatei(25)
                textbox15.Text = Val(textbox15.Text) - 1
                TextBox30.Text = Val(TextBox30.Text) - 1
                LOGprint(" Stick 6 LicProtect fehlerhaft")
            End If
            TextBox31.Refresh()
        End If
        If Directory.Exists(TextBox29.Text) And GetDriveType(TextBox29.Text) = 2 And TextBox28.Text = "LicProtector" Then
            TextBox28.Text = "LicProtector"
            TextBox28.Refresh()
            rueckgabe = LicProtector("7", TextBox29.Text)
            If rueckgabe = "ok" Then
                Button27.BackColor = Color.FromArgb(0, 255, 0)
                Button27.Refresh()
                TextBox28.Text = sprachdatei(26)
            Else
                Button27.BackColor = Color.FromArgb(255, 0, 0)
                Button27.Refresh()
                TextBox28.Text = sprachdatei(25)
                textbox15.Text = Val(textbox15.Text) - 1
                TextBox27.Text = Val(TextBox27.Text) - 1
                LOGprint(" Stick 7 LicProtect fehlerhaft")
            End If
            TextBox28.Refresh()
        End If
    End Function


End Class
