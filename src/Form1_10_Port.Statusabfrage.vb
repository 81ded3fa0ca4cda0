' Copies a source folder tree to up to ten target ports and keeps the form's per-port status
' display current while it does so. masterdaten_ermitteln walks the source tree to total its
' files, folders and bytes in shared fields. pd mirrors that tree into laufwerk(ii), advancing
' zähler(ii) and that port's progress bar for each file and calling status_abfrage after every
' file, so all ten ports repaint during the copy. A failure in pd sets Vstatus(ii) to "1", which
' status_abfrage turns into a red button on later calls. status_2 colours a second button per port
' from folder, drive-type and identifier checks, and Timer1_Tick sums ten per-port text boxes
' before calling counter_write.
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.IO


Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recursive walk that adds each file in dir and its subfolders to dateianzahl and
    ''' dateispeicher, and each subfolder to ordneranzahl. These fields are only added to and never
    ''' reset here, so the caller must zero them before the top-level call, or totals from an
    ''' earlier walk carry over.
    ''' </summary>
    Private Sub masterdaten_ermitteln(ByVal dir As DirectoryInfo)

        Dim dic As DirectoryInfo
        Dim fi As FileInfo
        Dim dateiname As String


        ' GetFiles lists only this level; deeper files are reached through the recursion below.
        ' This method has no error handler, so an exception from an unreadable folder propagates
        ' to the caller.
        For Each fi In dir.GetFiles

            dateianzahl = dateianzahl + 1
            ' fi.Length is in bytes, so dateispeicher is a byte total; for example, files of 100
            ' and 250 bytes add 350.
            dateispeicher = dateispeicher + fi.Length

        Next

        For Each dic In dir.GetDirectories
            ordneranzahl = ordneranzahl + 1
            ' Each nested call also writes masterspeicher at its end, but the top-level call
            ' assigns last, so after the whole walk the field holds the full byte total.
            Call masterdaten_ermitteln(dic)
        Next

        masterspeicher = dateispeicher

        Return


    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick


        If CheckBox2.Checked = True Then

        Else

        End If
        ' Int converts each text to a number and rounds any fraction downward, so "2.7" counts as
        ' 2. An empty or non-numeric box raises InvalidCastException here, and counter_write is
        ' then not reached on that tick.
        textbox15.Text = Int(TextBox9.Text) + Int(TextBox6.Text) + Int(TextBox3.Text) + Int(TextBox1.Text) _
        + Int(TextBox27.Text) + Int(TextBox30.Text) + Int(TextBox33.Text) + Int(TextBox22.Text) + Int(TextBox19.Text) + Int(TextBox16.Text)


        ' Runs on every tick, after textbox15 already holds the new total.
        Call counter_write()

    End Sub
    ''' <summary>
    ''' Mirrors the tree under dir into the target root laufwerk(ii) for port ii (1 to 10). dir must
    ''' lie under quellpfad, because relative paths are made by cutting off Len(quellpfad)
    ''' characters. Any runtime error jumps to L0, and the rest of this folder's entries are
    ''' skipped. L0 ends the call normally, so a parent call goes on with its next subfolder.
    ''' </summary>
    Private Sub pd(ByVal dir As DirectoryInfo, ByVal ii As Integer)

        On Error GoTo L0

        Dim dic As DirectoryInfo
        Dim fi As FileInfo
        Dim dateiname As String

        'error gefahr

        For Each fi In dir.GetFiles

            ' Keeps the part of the path after quellpfad. With quellpfad "C:\src" (6 chars) and
            ' the file "C:\src\a\b.txt" (14 chars), Right takes the last 8 chars, "\a\b.txt",
            ' which is appended to laufwerk(ii).
            dateiname = Strings.Right(fi.FullName, Len(fi.FullName) - Len(quellpfad))


            'zu überschreibende datei entriegeln
            If (System.IO.File.Exists(laufwerk(ii) & dateiname)) Then
                ' Setting the attributes to Archive alone clears ReadOnly, Hidden and System,
                ' because File.Copy with overwrite fails on a read-only destination.
                System.IO.File.SetAttributes(laufwerk(ii) & dateiname, System.IO.FileAttributes.Archive)
            End If
            'datei kopieren
            System.IO.File.Copy(fi.FullName, laufwerk(ii) & dateiname, True)
            ' zähler(ii) counts files copied to port ii across all recursion levels and feeds the
            ' progress bar. If it passes that bar's Maximum, setting Value raises an error that
            ' lands in L0.
            zähler(ii) = zähler(ii) + 1

            ' Ports map to progress bars out of order: ports 1 to 4 use ProgressBar1 to 4, ports 5
            ' to 7 use ProgressBar8, 7 and 6, and ports 8 to 10 use ProgressBar13, 12 and 11.
            ' Refresh repaints at once instead of waiting for a later paint message.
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
            If ii = 8 Then
                ProgressBar13.Value = zähler(ii)
                ProgressBar13.Refresh()
            End If
            If ii = 9 Then
                ProgressBar12.Value = zähler(ii)
                ProgressBar12.Refresh()
            End If
            If ii = 10 Then
                ProgressBar11.Value = zähler(ii)
                ProgressBar11.Refresh()
            End If
            ' Repaints all ten ports after each file, not only port ii, so every target shows its
            ' current state during a long copy.
            status_abfrage()

        Next


        'folders kopieren
        For Each dic In dir.GetDirectories


            ' Uses the same relative-path trimming as for files. The target folder is created
            ' before recursing, so files copied into it have an existing parent.
            dateiname = Strings.Right(dic.FullName, Len(dic.FullName) - Len(quellpfad))
            If Not System.IO.Directory.Exists(laufwerk(ii) & dateiname) Then
                IO.Directory.CreateDirectory(laufwerk(ii) & dateiname)

            End If
            ' The recursive call shares zähler(ii) and the same target root, so the count and the
            ' bar keep running across folder levels.
            Call pd(dic, ii)
        Next

        Return

    ' Error path. Setting Vstatus(ii) to "1" is the flag that status_abfrage checks to paint this
    ' port red on later calls.
    L0:
        'letzter fehler abfangmechanismus



        Vstatus(ii) = "1"


        Dim errortext As String
        ' Takes message 29 from the language table and replaces its placeholder "&ii&" with the
        ' port number; for port 3 it fills in 3.
        errortext = sprachdatei(29)
        errortext = Replace(errortext, "&ii&", ii)
        ' Each port's button turns red, and its text box and status(ii) get message 25. Ports 5 to
        ' 10 use Button31, 29, 27, 21, 11 and 10 with TextBox34, 31, 28, 24, 20 and 17, the same
        ' pairs status_abfrage uses. An ii outside 1 to 10 changes no control.
        If ii = 1 Then
            Button2.BackColor = Color.FromArgb(255, 0, 0)
            TextBox2.Text = sprachdatei(25)
            status(1) = sprachdatei(25)


        End If
        If ii = 2 Then
            Button5.BackColor = Color.FromArgb(255, 0, 0)
            TextBox4.Text = sprachdatei(25)
            status(2) = sprachdatei(25)

        End If

        If ii = 3 Then
            Button7.BackColor = Color.FromArgb(255, 0, 0)
            TextBox7.Text = sprachdatei(25)
            status(3) = sprachdatei(25)

        End If

        If ii = 4 Then
            Button9.BackColor = Color.FromArgb(255, 0, 0)
            TextBox10.Text = sprachdatei(25)
            status(4) = sprachdatei(25)

        End If
        If ii = 5 Then
            Button31.BackColor = Color.FromArgb(255, 0, 0)
            TextBox34.Text = sprachdatei(25)
            status(5) = sprachdatei(25)


        End If
        If ii = 6 Then
            Button29.BackColor = Color.FromArgb(255, 0, 0)
            TextBox31.Text = sprachdatei(25)
            status(6) = sprachdatei(25)

        End If

        If ii = 7 Then
            Button27.BackColor = Color.FromArgb(255, 0, 0)
            TextBox28.Text = sprachdatei(25)
            status(7) = sprachdatei(25)

        End If

        If ii = 8 Then
            Button21.BackColor = Color.FromArgb(255, 0, 0)
            TextBox24.Text = sprachdatei(25)
            status(8) = sprachdatei(25)

        End If
        If ii = 9 Then
            Button11.BackColor = Color.FromArgb(255, 0, 0)
            TextBox20.Text = sprachdatei(25)
            status(9) = sprachdatei(25)


        End If
        If ii = 10 Then
            Button10.BackColor = Color.FromArgb(255, 0, 0)
            TextBox17.Text = sprachdatei(25)
            status(10) = sprachdatei(25)

        End If

    End Sub
    ''' <summary>
    ''' Updates all ten ports in a fixed order. For each port, whether the target folder exists
    ''' decides the path. If it exists, a status equal to message 26 paints the button green and a
    ''' failure flag Vstatus = "1" paints it red. If it is missing, the status becomes message 18
    ''' unless it is message 53, and the progress bar drops to 0.
    ''' </summary>
    Private Sub status_abfrage()
        Dim farbe As Color
        If Directory.Exists(laufwerk1.Text) = True Then

            If status(1) = sprachdatei(26) Then
                Button2.BackColor = Color.FromArgb(0, 255, 0)
                Button2.Refresh()

            End If

            ' Port 1 checks the failure flag after the green check and does not exclude message
            ' 26, so here red wins over green. Ports 2 to 10 add status <> message 26 to this
            ' test, so for them green wins.
            If Vstatus(1) = "1" Then
                Button2.BackColor = Color.FromArgb(255, 0, 0)
                Button2.Refresh()

            End If


        Else
            ' A status of message 53 is kept when the folder disappears. Any other status,
            ' including message 26, is replaced by message 18. The button keeps its last colour
            ' and is only repainted.
            If status(1) <> sprachdatei(53) Then
                status(1) = sprachdatei(18)
            End If
            Button2.Refresh()
            ProgressBar1.Value = 0
        End If
        ' Written on every call, whichever branch ran, so the text box always mirrors status(1)
        ' even when no colour changed.
        TextBox2.Text = status(1)

        TextBox2.Refresh()

        ' Ports 2 to 10 repeat this pattern, each with its own path box, button, text box and bar.
        ' For example, port 2 reads TextBox5 and uses Button5, TextBox4 and ProgressBar2.
        If Directory.Exists(TextBox5.Text) = True Then

            If status(2) = sprachdatei(26) Then
                Button5.BackColor = Color.FromArgb(0, 255, 0)
                Button5.Refresh()
            End If
            ' Because of the extra status test, a port whose status is message 26 stays green even
            ' when its failure flag is set.
            If Vstatus(2) = "1" And status(2) <> sprachdatei(26) Then
                Button5.BackColor = Color.FromArgb(255, 0, 0)
                Button5.Refresh()
            End If

        Else

            If status(2) <> sprachdatei(53) Then
                status(2) = sprachdatei(18)
            End If
            Button5.Refresh()
            ProgressBar2.Value = 0
        End If
        TextBox4.Text = status(2)

        TextBox4.Refresh()

        If Directory.Exists(TextBox8.Text) = True Then
            If status(3) = sprachdatei(26) Then
                Button7.BackColor = Color.FromArgb(0, 255, 0)
                Button7.Refresh()
            End If
            If Vstatus(3) = "1" And status(3) <> sprachdatei(26) Then
                Button7.BackColor = Color.FromArgb(255, 0, 0)
                Button7.Refresh()
            End If
        Else
            If status(3) <> sprachdatei(53) Then
                status(3) = sprachdatei(18)
            End If
            Button7.Refresh()
            ProgressBar3.Value = 0
        End If
        TextBox7.Text = status(3)

        TextBox7.Refresh()

        If Directory.Exists(TextBox11.Text) = True Then
            If status(4) = sprachdatei(26) Then
                Button9.BackColor = Color.FromArgb(0, 255, 0)
                Button9.Refresh()
            End If
            If Vstatus(4) = "1" And status(4) <> sprachdatei(26) Then
                Button9.BackColor = Color.FromArgb(255, 0, 0)
                Button9.Refresh()
            End If
        Else
            If status(4) <> sprachdatei(53) Then
                status(4) = sprachdatei(18)
            End If
            Button9.Refresh()
            ProgressBar4.Value = 0
        End If
        TextBox10.Text = status(4)

        TextBox10.Refresh()
        ' Port 5 reads TextBox35 and resets ProgressBar8, the same bar pd advances for port 5.
        If Directory.Exists(TextBox35.Text) = True Then

            If status(5) = sprachdatei(26) Then
                Button31.BackColor = Color.FromArgb(0, 255, 0)
                Button31.Refresh()
            End If
            If Vstatus(5) = "1" And status(5) <> sprachdatei(26) Then
                Button31.BackColor = Color.FromArgb(255, 0, 0)
                Button31.Refresh()
            End If

        Else
            If status(5) <> sprachdatei(53) Then
                status(5) = sprachdatei(18)
            End If
            Button31.Refresh()
            ProgressBar8.Value = 0

        End If
        TextBox34.Text = status(5)
        TextBox34.Refresh()

        If Directory.Exists(TextBox32.Text) = True Then
            If status(6) = sprachdatei(26) Then
                Button29.BackColor = Color.FromArgb(0, 255, 0)
                Button29.Refresh()
            End If
            If Vstatus(6) = "1" And status(6) <> sprachdatei(26) Then
                Button29.BackColor = Color.FromArgb(255, 0, 0)
                Button29.Refresh()
            End If
        Else
            If status(6) <> sprachdatei(53) Then
                status(6) = sprachdatei(18)
            End If
            Button29.Refresh()
            ProgressBar7.Value = 0
        End If
        TextBox31.Text = status(6)

        TextBox31.Refresh()
        If Directory.Exists(TextBox29.Text) = True Then
            If status(7) = sprachdatei(26) Then
                Button27.BackColor = Color.FromArgb(0, 255, 0)
                Button27.Refresh()
            End If
            If Vstatus(7) = "1" And status(7) <> sprachdatei(26) Then
                Button27.BackColor = Color.FromArgb(255, 0, 0)
                Button27.Refresh()
            End If
        Else
            If status(7) <> sprachdatei(53) Then
                status(7) = sprachdatei(18)
            End If
            Button27.Refresh()
            ProgressBar6.Value = 0
        End If
        TextBox28.Text = status(7)

        TextBox28.Refresh()
        If Directory.Exists(TextBox25.Text) = True Then
            If status(8) = sprachdatei(26) Then
                Button21.BackColor = Color.FromArgb(0, 255, 0)
                Button21.Refresh()
            End If
            If Vstatus(8) = "1" And status(8) <> sprachdatei(26) Then
                Button21.BackColor = Color.FromArgb(255, 0, 0)
                Button21.Refresh()
            End If
        Else
            If status(8) <> sprachdatei(53) Then
                status(8) = sprachdatei(18)
            End If
            Button21.Refresh()
            ProgressBar13.Value = 0
        End If
        TextBox24.Text = status(8)

        TextBox24.Refresh()
        If Directory.Exists(TextBox21.Text) = True Then
            If status(9) = sprachdatei(26) Then
                Button11.BackColor = Color.FromArgb(0, 255, 0)
                Button11.Refresh()
            End If
            If Vstatus(9) = "1" And status(9) <> sprachdatei(26) Then
                Button11.BackColor = Color.FromArgb(255, 0, 0)
                Button11.Refresh()
            End If
        Else
            If status(9) <> sprachdatei(53) Then
                status(9) = sprachdatei(18)
            End If
            Button11.Refresh()
            ProgressBar12.Value = 0
        End If
        TextBox20.Text = status(9)

        TextBox20.Refresh()
        If Directory.Exists(TextBox18.Text) = True Then
            If status(10) = sprachdatei(26) Then
                Button10.BackColor = Color.FromArgb(0, 255, 0)
                Button10.Refresh()
            End If
            If Vstatus(10) = "1" And status(10) <> sprachdatei(26) Then
                Button10.BackColor = Color.FromArgb(255, 0, 0)
                Button10.Refresh()
            End If
        Else
            If status(10) <> sprachdatei(53) Then
                status(10) = sprachdatei(18)
            End If
            Button10.Refresh()
            ProgressBar11.Value = 0
        End If
        TextBox17.Text = status(10)

        TextBox17.Refresh()


    End Sub
    ''' <summary>
    ''' Recomputes each port's second button after laufwerke_vergeben has run. The button turns blue
    ''' when the target folder exists and either GetDriveType returns 2 for the path or one of
    ''' reg_kennung(1..5) equals that port's F_kennung entry. Otherwise that button and the port's
    ''' status button both turn grey (224,224,224).
    ''' </summary>
    Private Sub status_2()

        laufwerke_vergeben()

        Dim xx As Integer

        ' And does not short-circuit, so GetDriveType is called even when the folder does not
        ' exist.
        If Directory.Exists(laufwerk1.Text) = True And Me.GetDriveType(laufwerk1.Text) = 2 Then
            Button17.BackColor = Color.FromArgb(0, 0, 255)

        Else

            'alle laufwerke abgrasen
            For xx = 1 To 5
                ' Only the first five reg_kennung entries are compared. The first match jumps to
                ' the next port's label, which skips the Button17.Refresh below, so the new blue
                ' may not show until the next repaint.
                If reg_kennung(xx) = F_kennung(1) And Directory.Exists(laufwerk1.Text) = True Then

                    Button17.BackColor = Color.FromArgb(0, 0, 255)

                    GoTo label7

                End If
            Next
            ' With no match, the status button Button2 is greyed as well, which overrides any
            ' green or red set by status_abfrage.
            Button17.BackColor = Color.FromArgb(224, 224, 224)
            Button17.Refresh()
            Button2.BackColor = Color.FromArgb(224, 224, 224)
            Button2.Refresh()

        End If
        Button17.Refresh()
label7:

        ' Ports 2 to 10 repeat the same test, each with its own path box, identifier button and
        ' status button; port 2 uses TextBox5, Button18 and Button5. On a match, each jumps to the
        ' following label.
        If Directory.Exists(TextBox5.Text) = True And Me.GetDriveType(TextBox5.Text) = 2 Then
            Button18.BackColor = Color.FromArgb(0, 0, 255)

        Else
            For xx = 1 To 5
                If reg_kennung(xx) = F_kennung(2) And Directory.Exists(TextBox5.Text) = True Then
                    Button18.BackColor = Color.FromArgb(0, 0, 255)

                    GoTo label9

                End If
            Next
            Button18.BackColor = Color.FromArgb(224, 224, 224)
            Button18.Refresh()
            Button5.BackColor = Color.FromArgb(224, 224, 224)
            Button5.Refresh()

        End If
        Button18.Refresh()
label9:
        If Directory.Exists(TextBox8.Text) = True And Me.GetDriveType(TextBox8.Text) = 2 Then
            Button19.BackColor = Color.FromArgb(0, 0, 255)

        Else

            For xx = 1 To 5
                If reg_kennung(xx) = F_kennung(3) And Directory.Exists(TextBox8.Text) = True Then
                    Button19.BackColor = Color.FromArgb(0, 0, 255)

                    GoTo label11

                End If
            Next
            Button19.BackColor = Color.FromArgb(224, 224, 224)
            Button19.Refresh()
            Button7.BackColor = Color.FromArgb(224, 224, 224)
            Button7.Refresh()

        End If
        Button19.Refresh()
label11:
        If Directory.Exists(TextBox11.Text) = True And Me.GetDriveType(TextBox11.Text) = 2 Then
            Button20.BackColor = Color.FromArgb(0, 0, 255)

        Else

            For xx = 1 To 5
                If reg_kennung(xx) = F_kennung(4) And Directory.Exists(TextBox11.Text) = True Then
                    Button20.BackColor = Color.FromArgb(0, 0, 255)

                    GoTo label13

                End If
            Next
            Button20.BackColor = Color.FromArgb(224, 224, 224)
            Button20.Refresh()
            Button9.BackColor = Color.FromArgb(224, 224, 224)
            Button9.Refresh()

        End If
        Button20.Refresh()
label13:
        If Directory.Exists(TextBox35.Text) = True And Me.GetDriveType(TextBox35.Text) = 2 Then
            Button24.BackColor = Color.FromArgb(0, 0, 255)

        Else

            For xx = 1 To 5
                If reg_kennung(xx) = F_kennung(5) And Directory.Exists(TextBox35.Text) = True Then
                    Button24.BackColor = Color.FromArgb(0, 0, 255)

                    GoTo label15

                End If
            Next
            Button24.BackColor = Color.FromArgb(224, 224, 224)
            Button24.Refresh()
            Button31.BackColor = Color.FromArgb(224, 224, 224)
            Button31.Refresh()

        End If
        Button24.Refresh()
label15:
        If Directory.Exists(TextBox32.Text) = True And Me.GetDriveType(TextBox32.Text) = 2 Then
            Button23.BackColor = Color.FromArgb(0, 0, 255)

        Else

            For xx = 1 To 5
                If reg_kennung(xx) = F_kennung(6) And Directory.Exists(TextBox32.Text) = True Then
                    Button23.BackColor = Color.FromArgb(0, 0, 255)

                    GoTo label17

                End If
            Next
            Button23.BackColor = Color.FromArgb(224, 224, 224)
            Button23.Refresh()
            Button29.BackColor = Color.FromArgb(224, 224, 224)
            Button29.Refresh()

        End If
        Button23.Refresh()
label17:
        If Directory.Exists(TextBox29.Text) = True And Me.GetDriveType(TextBox29.Text) = 2 Then
            Button22.BackColor = Color.FromArgb(0, 0, 255)

        Else

            For xx = 1 To 5
                If reg_kennung(xx) = F_kennung(7) And Directory.Exists(TextBox29.Text) = True Then
                    Button22.BackColor = Color.FromArgb(0, 0, 255)

                    GoTo label19

                End If
            Next
            Button22.BackColor = Color.FromArgb(224, 224, 224)
            Button22.Refresh()
            Button27.BackColor = Color.FromArgb(224, 224, 224)
            Button27.Refresh()

        End If
        Button22.Refresh()
label19:
        If Directory.Exists(TextBox25.Text) = True And Me.GetDriveType(TextBox25.Text) = 2 Then
            Button8.BackColor = Color.FromArgb(0, 0, 255)

        Else

            For xx = 1 To 5
                If reg_kennung(xx) = F_kennung(8) And Directory.Exists(TextBox25.Text) = True Then
                    Button8.BackColor = Color.FromArgb(0, 0, 255)

                    GoTo label21

                End If
            Next
            Button8.BackColor = Color.FromArgb(224, 224, 224)
            Button8.Refresh()
            Button21.BackColor = Color.FromArgb(224, 224, 224)
            Button21.Refresh()

        End If
        Button8.Refresh()
label21:
        If Directory.Exists(TextBox21.Text) = True And Me.GetDriveType(TextBox21.Text) = 2 Then
            Button6.BackColor = Color.FromArgb(0, 0, 255)

        Else

            For xx = 1 To 5
                If reg_kennung(xx) = F_kennung(9) And Directory.Exists(TextBox21.Text) = True Then
                    Button6.BackColor = Color.FromArgb(0, 0, 255)

                    GoTo label23

                End If
            Next
            Button6.BackColor = Color.FromArgb(224, 224, 224)
            Button6.Refresh()
            Button11.BackColor = Color.FromArgb(224, 224, 224)
            Button11.Refresh()

        End If
        Button6.Refresh()
label23:
        ' Port 10 uses TextBox18, Button1 and Button10. Its match jumps to label25, at the end of
        ' the method.
        If Directory.Exists(TextBox18.Text) = True And Me.GetDriveType(TextBox18.Text) = 2 Then
            Button1.BackColor = Color.FromArgb(0, 0, 255)

        Else

            For xx = 1 To 5
                If reg_kennung(xx) = F_kennung(10) And Directory.Exists(TextBox18.Text) = True Then
                    Button1.BackColor = Color.FromArgb(0, 0, 255)

                    GoTo label25

                End If
            Next
            Button1.BackColor = Color.FromArgb(224, 224, 224)
            Button1.Refresh()
            Button10.BackColor = Color.FromArgb(224, 224, 224)
            Button10.Refresh()

        End If
        Button1.Refresh()
label25:


        If CheckBox2.Checked = True Then
        End If

    End Sub
    ''' <summary>
    ''' Returns whatever Get_USB_Information2 yields for the arguments True, 3, 0. Both branches of
    ''' the hub_gefunden test pass the same arguments, so the result does not depend on that field.
    ''' </summary>
    Private Function hub_ermitteln()
        Dim info As Object
        If hub_gefunden = "OK" Then
            info = Get_USB_Information2(True, 3, 0)


        Else
            info = Get_USB_Information2(True, 3, 0)

        End If
        If Len(info) < 3 Then
        Else

        End If
        Return info

    End Function
    ''' <summary>
    ''' Calls the same helper with False, 4, 0 and returns its result unchanged as Object.
    ''' </summary>
    Private Function sticks_ermitteln()
        Dim info As Object
        info = Get_USB_Information2(False, 4, 0)
        Return info
    End Function
    ''' <summary>
    ''' Calls the same helper with False, 5, 0 and returns its result unchanged as Object.
    ''' </summary>
    Private Function laufwerk_ermitteln()
        Dim info As Object
        info = Get_USB_Information2(False, 5, 0)
        Return info
    End Function
End Class
