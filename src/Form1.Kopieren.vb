' Copies one source folder to up to seven target folders, each handled by its own numbered slot
' routine with its own path box, status box, counter box, colour button and progress bar. Each
' kopie_sN routine checks whether its target directory exists and, only when the slot is in the
' state sprachdatei(18), starts a copy through pd and, if CheckBox1 is ticked, a check through
' verifying. The shared arrays indexed by slot number carry the target path, counter and check
' result to those routines, and stick names the slot currently being worked on. Status text and
' button colour change across successive calls, so one call copies and the next one shows the
' final colour.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-slot status text, indexed 1 to 7 with element 0 unused here. Each value is one of the
    ''' sprachdatei strings, and the routines compare against them to decide what to do: 18 allows a
    ''' new copy, 24 means copying, 53 means checking, 26 means done and 25 means failed.
    ''' </summary>
    Dim status(7) As String
    ''' <summary>
    ''' Root of the folder tree that every slot copies from and checks against. It is read here but
    ''' never set here.
    ''' </summary>
    Public Shared quellpfad As String
    ''' <summary>
    ''' Slot number last handed to pd and verifying. It is set just before each pd call, so it
    ''' always names the slot whose copy started most recently.
    ''' </summary>
    Public Shared stick As Integer
    ''' <summary>
    ''' Per-slot result of verifying. A slot sets its entry to "0" before the check and reads "1"
    ''' afterwards as a failed check.
    ''' </summary>
    Public Shared Vstatus(7) As String
    ''' <summary>
    ''' Per-slot running counter, reset to 0 before the copy and again before the check, so pd and
    ''' verifying each start counting from zero.
    ''' </summary>
    Public Shared zähler(7) As Long
    ''' <summary>
    ''' Per-slot target folder, copied from the slot's path box just before pd runs.
    ''' </summary>
    Public Shared laufwerk(7) As String

    Public WithEvents calc1 As datacopy1
    Public WithEvents calc2 As datacopy2
    Public WithEvents calc3 As datacopy3
    Public WithEvents calc4 As datacopy4
    Public WithEvents calc5 As datacopy5
    Public WithEvents calc6 As datacopy6
    Public WithEvents calc7 As datacopy7
    Public WithEvents calcV1 As datavery1
    Public WithEvents calcV2 As datavery2
    Public WithEvents calcV3 As datavery3
    Public WithEvents calcV4 As datavery4
    Public WithEvents calcV5 As datavery5
    Public WithEvents calcV6 As datavery6
    Public WithEvents calcV7 As datavery7
    Public WithEvents hub2 As hub_ermitteln_2
    Dim USB_SN(0) As String
    Dim USB_SN_LOG As String
    Dim verify_marker2 As Long
    Dim menge As Long
    ''' <summary>
    ''' Declared with Ansi, so the returned String is marshalled as an ANSI string. It is not called
    ''' in this file.
    ''' </summary>
    Private Declare Ansi Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String

    ''' <summary>
    ''' Controls per slot (path box, status box, counter box, button, progress bar). Slot 1 uses
    ''' laufwerk1, TextBox2, TextBox1, Button2 and ProgressBar1. Slot 2 uses TextBox5/4/3, Button5
    ''' and ProgressBar2, and slot 3 uses TextBox8/7/6, Button7 and ProgressBar3. Slot 4 uses
    ''' TextBox11/10/9, Button9 and ProgressBar4, and slot 5 uses TextBox35/34/33, Button31 and
    ''' ProgressBar8. Slot 6 uses TextBox32/31/30, Button29 and ProgressBar7, and slot 7 uses
    ''' TextBox29/28/27, Button27 and ProgressBar6.
    ''' </summary>
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents laufwerk1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar3 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar4 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar6 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar7 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar8 As System.Windows.Forms.ProgressBar
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents TextBox31 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox32 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox33 As System.Windows.Forms.TextBox
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox35 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' Moves slot 1 one step through its cycle on each call. Example: the target appears while the
    ''' status is 18, so this call copies, optionally checks, adds 1 to the counter and ends with
    ''' status 26 while the button is still yellow. The next call finds 26 and turns the button
    ''' green. When the target vanishes, the status goes back to 18, so the next time it appears a
    ''' fresh copy starts.
    ''' </summary>
    Private Sub kopie_s1()
        ' Directory.Exists returns False for an empty or invalid path, so an empty path box takes
        ' the "absent" branch.
        If (Directory.Exists(laufwerk1.Text)) Then
            ' Status 18 is the only state that starts a copy, and in this file it is set only when
            ' the target is missing. As a result, each appearance of the target is copied at most
            ' once.
            If status(1) = sprachdatei(18) Then
                Button2.BackColor = Color.FromArgb(255, 255, 0)
                ' Refresh repaints at once, so the yellow colour and the text show before the pd
                ' call below blocks this method.
                Button2.Refresh()
                zähler(1) = 0
                TextBox2.Text = sprachdatei(24)
                TextBox2.Refresh()
                stick = 1
                status(1) = sprachdatei(24)
                laufwerk(1) = laufwerk1.Text
                ' pd may change status(1). The check below only runs if the status is still the
                ' copying value 24 afterwards.
                pd(New IO.DirectoryInfo(quellpfad), 1)
                ' And evaluates both operands here. The check is skipped when the box is unticked
                ' or when the copy left a status other than 24.
                If (CheckBox1.Checked And status(1) = sprachdatei(24)) Then
                    status(1) = sprachdatei(53)
                    TextBox2.Text = sprachdatei(53)
                    TextBox2.Refresh()
                    Vstatus(1) = "0"
                    zähler(1) = 0
                    verifying(New IO.DirectoryInfo(quellpfad), 1)
                    ' A "1" left by verifying marks the slot as failed (status 25). Exit Sub then
                    ' skips the counter increment, the promotion to 26 and status_abfrage, so
                    ' status 25 stays until the target disappears.
                    If Vstatus(1) = "1" Then
                        status(1) = sprachdatei(25)
                        TextBox2.Text = status(1)
                        TextBox2.Refresh()
                        Exit Sub
                    End If
                End If
                ' Int converts the box text to a number. "3" becomes 4 and is written back as "4",
                ' while non-numeric text raises a conversion error. The counter also grows when pd
                ' left a status other than 24, because only a failed check exits before this line.
                TextBox1.Text = Int(TextBox1.Text) + 1

            Else
                ' Here the target exists but the slot is not in status 18. Green means the
                ' previous call finished with 26. Blue covers every other state, including 25
                ' after a failed check or error.
                If status(1) = sprachdatei(26) Then
                    Button2.BackColor = Color.FromArgb(0, 255, 0)
                    Button2.Refresh()
                Else
                    Button2.BackColor = Color.FromArgb(0, 0, 255)
                    Button2.Refresh()
                End If
            End If
            ' Turns a finished copy (24) or a passed check (53) into the done status 26. The
            ' button stays yellow until the next call reaches the green branch.
            If status(1) = sprachdatei(24) Or status(1) = sprachdatei(53) Then
                status(1) = sprachdatei(26)
            End If
        Else
            ' Target missing: the slot is reset to 18 and its progress bar to 0, so the next
            ' appearance starts a new copy.
            TextBox2.Text = sprachdatei(54)
            status(1) = sprachdatei(18)
            Button2.BackColor = Color.FromArgb(244, 240, 225)
            Button2.Refresh()
            ProgressBar1.Value = 0
        End If

        ' Shows the final status. In the missing-target branch this replaces the sprachdatei(54)
        ' text just written with status(1).
        TextBox2.Text = status(1)
        TextBox2.Refresh()
        TextBox1.Refresh()
        ' Called on every normal exit, but not after a failed check, which returns early.
        status_abfrage()
    End Sub

    ''' <summary>
    ''' Same cycle as kopie_s1 for slot 2, except that runtime errors jump to Fehler2 instead of
    ''' leaving the method.
    ''' </summary>
    Private Sub kopie_s2()
        ' Any runtime error below, including an Int conversion failure or an error raised inside
        ' pd or verifying, continues at Fehler2.
        On Error GoTo Fehler2
        If (Directory.Exists(TextBox5.Text)) Then
            If status(2) = sprachdatei(18) Then
                Button5.BackColor = Color.FromArgb(255, 255, 0)
                Button5.Refresh()
                zähler(2) = 0
                TextBox4.Text = sprachdatei(24)
                TextBox4.Refresh()
                stick = 2
                status(2) = sprachdatei(24)
                laufwerk(2) = TextBox5.Text
                ' pd receives a new DirectoryInfo for quellpfad. If quellpfad is Nothing or
                ' invalid, the constructor throws, and the error goes to Fehler2.
                pd(New IO.DirectoryInfo(quellpfad), 2)

                If (CheckBox1.Checked And status(2) = sprachdatei(24)) Then
                    status(2) = sprachdatei(53)
                    TextBox4.Text = sprachdatei(53)
                    TextBox4.Refresh()
                    Vstatus(2) = "0"
                    zähler(2) = 0
                    verifying(New IO.DirectoryInfo(quellpfad), 2)
                    If Vstatus(2) = "1" Then
                        status(2) = sprachdatei(25)
                        TextBox4.Text = status(2)
                        TextBox4.Refresh()
                        Exit Sub
                    End If
                End If
                TextBox3.Text = Int(TextBox3.Text) + 1

            Else

                If status(2) = sprachdatei(26) Then
                    Button5.BackColor = Color.FromArgb(0, 255, 0)
                    Button5.Refresh()
                Else
                    Button5.BackColor = Color.FromArgb(0, 0, 255)
                    Button5.Refresh()
                End If

            End If

            If status(2) = sprachdatei(24) Or status(2) = sprachdatei(53) Then
                status(2) = sprachdatei(26)
            End If

        Else
            TextBox4.Text = sprachdatei(54)
            status(2) = sprachdatei(18)
            Button5.BackColor = Color.FromArgb(244, 240, 225)
            Button5.Refresh()
            ProgressBar2.Value = 0
        End If
        TextBox4.Text = status(2)
        TextBox4.Refresh()
        TextBox3.Refresh()
        status_abfrage()

        Exit Sub
' Error path: the status becomes 25 and the button turns red. The next call with the target
' present finds status 25, not 18 or 26, so the button turns blue and no new copy starts until the
' target goes missing.
Fehler2:
        Dim change, a As String
        change = sprachdatei(29)

        ' Puts -2 in place of the "&ii&" marker in the message text, so the dialog shows the
        ' negative slot number (-3, -4 and -6 in the other handlers).
        change = Replace(change, "&ii&", -2)
        ' The dialog is modal, so this method waits for the user before the button turns red.
        a = MsgBox(change, 0, sprachdatei(28))
        Button5.BackColor = Color.FromArgb(255, 0, 0)
        status(2) = sprachdatei(25)
        TextBox4.Text = status(2)
        TextBox4.Refresh()
    End Sub
    ''' <summary>
    ''' Slot 3 version of the cycle, with errors routed to Fehler3.
    ''' </summary>
    Private Sub kopie_s3()
        On Error GoTo Fehler3
        If (Directory.Exists(TextBox8.Text)) Then
            If status(3) = sprachdatei(18) Then
                Button7.BackColor = Color.FromArgb(255, 255, 0)
                Button7.Refresh()
                zähler(3) = 0
                TextBox7.Text = sprachdatei(24)
                TextBox7.Refresh()
                stick = 3
                status(3) = sprachdatei(24)
                laufwerk(3) = TextBox8.Text
                pd(New IO.DirectoryInfo(quellpfad), 3)
                If (CheckBox1.Checked And status(3) = sprachdatei(24)) Then
                    status(3) = sprachdatei(53)
                    TextBox7.Text = sprachdatei(53)
                    TextBox7.Refresh()
                    zähler(3) = 0
                    Vstatus(3) = "0"
                    verifying(New IO.DirectoryInfo(quellpfad), 3)
                    If Vstatus(3) = "1" Then
                        status(3) = sprachdatei(25)
                        TextBox7.Text = status(3)
                        TextBox7.Refresh()
                        Exit Sub
                    End If
                End If
                TextBox6.Text = Int(TextBox6.Text) + 1


            Else
                If status(3) = sprachdatei(26) Then
                    Button7.BackColor = Color.FromArgb(0, 255, 0)
                    Button7.Refresh()
                Else
                    Button7.BackColor = Color.FromArgb(0, 0, 255)
                    Button7.Refresh()
                End If
            End If
            If status(3) = sprachdatei(24) Or status(3) = sprachdatei(53) Then
                status(3) = sprachdatei(26)
            End If
        Else
            TextBox7.Text = sprachdatei(54)
            status(3) = sprachdatei(18)
            Button7.BackColor = Color.FromArgb(244, 240, 225)
            Button7.Refresh()
            ProgressBar3.Value = 0
        End If
        TextBox7.Text = status(3)
        TextBox7.Refresh()
        TextBox6.Refresh()
        status_abfrage()
        Exit Sub
' Same handling as Fehler2, but with -3 inserted and slot 3's controls set to the failed state.
Fehler3:
        Dim change, a As String
        change = sprachdatei(29)

        change = Replace(change, "&ii&", -3)
        a = MsgBox(change, 0, sprachdatei(28))
        Button7.BackColor = Color.FromArgb(255, 0, 0)

        status(3) = sprachdatei(25)
        TextBox7.Text = status(3)
        TextBox7.Refresh()
    End Sub
    ''' <summary>
    ''' Slot 4 version of the cycle, with errors routed to Fehler4. The target path is stored before
    ''' the status here, which makes no difference because pd runs after both.
    ''' </summary>
    Private Sub kopie_s4()
        On Error GoTo Fehler4
        If (Directory.Exists(TextBox11.Text)) Then
            If status(4) = sprachdatei(18) Then
                Button9.BackColor = Color.FromArgb(255, 255, 0)
                Button9.Refresh()
                zähler(4) = 0
                TextBox10.Text = sprachdatei(24)
                TextBox10.Refresh()
                stick = 4
                laufwerk(4) = TextBox11.Text
                status(4) = sprachdatei(24)
                pd(New IO.DirectoryInfo(quellpfad), 4)
                If (CheckBox1.Checked And status(4) = sprachdatei(24)) Then
                    status(4) = sprachdatei(53)
                    TextBox10.Text = sprachdatei(53)
                    TextBox10.Refresh()
                    zähler(4) = 0
                    Vstatus(4) = "0"
                    verifying(New IO.DirectoryInfo(quellpfad), 4)
                    If Vstatus(4) = "1" Then
                        status(4) = sprachdatei(25)
                        TextBox10.Text = status(4)
                        TextBox10.Refresh()
                        Exit Sub
                    End If
                End If
                TextBox9.Text = Int(TextBox9.Text) + 1
            Else
                If status(4) = sprachdatei(26) Then
                    Button9.BackColor = Color.FromArgb(0, 255, 0)
                    Button9.Refresh()
                Else
                    Button9.BackColor = Color.FromArgb(0, 0, 255)
                    Button9.Refresh()
                End If
            End If
            If status(4) = sprachdatei(24) Or status(4) = sprachdatei(53) Then
                status(4) = sprachdatei(26)
            End If
        Else
            TextBox10.Text = sprachdatei(54)
            status(4) = sprachdatei(18)
            Button9.BackColor = Color.FromArgb(244, 240, 225)
            Button9.Refresh()
            ProgressBar4.Value = 0
        End If
        TextBox10.Text = status(4)
        TextBox10.Refresh()
        TextBox9.Refresh()
        status_abfrage()
        Exit Sub
' Same handling as Fehler2, but with -4 and slot 4's controls.
Fehler4:
        Dim change, a As String
        change = sprachdatei(29)

        change = Replace(change, "&ii&", -4)
        a = MsgBox(change, 0, sprachdatei(28))
        Button9.BackColor = Color.FromArgb(255, 0, 0)
        status(4) = sprachdatei(25)
        TextBox10.Text = status(4)
        TextBox10.Refresh()
    End Sub
    ''' <summary>
    ''' Slot 5 version of the cycle. It has no error handler, so a runtime error here leaves the
    ''' method and goes to the caller.
    ''' </summary>
    Private Sub kopie_s5()
        If (Directory.Exists(TextBox35.Text)) Then
            If status(5) = sprachdatei(18) Then
                Button31.BackColor = Color.FromArgb(255, 255, 0)
                Button31.Refresh()
                zähler(5) = 0
                TextBox34.Text = sprachdatei(24)
                TextBox34.Refresh()
                stick = 5
                laufwerk(5) = TextBox35.Text
                status(5) = sprachdatei(24)
                pd(New IO.DirectoryInfo(quellpfad), 5)
                If (CheckBox1.Checked And status(5) = sprachdatei(24)) Then
                    TextBox34.Text = sprachdatei(53)
                    TextBox34.Refresh()
                    status(5) = sprachdatei(53)
                    zähler(5) = 0
                    Vstatus(5) = "0"
                    verifying(New IO.DirectoryInfo(quellpfad), 5)
                    If Vstatus(5) = "1" Then
                        status(5) = sprachdatei(25)
                        TextBox34.Text = status(5)
                        TextBox34.Refresh()
                        Exit Sub
                    End If
                End If
                TextBox33.Text = Int(TextBox33.Text) + 1


            Else
                If status(5) = sprachdatei(26) Then
                    Button31.BackColor = Color.FromArgb(0, 255, 0)
                    Button31.Refresh()
                Else
                    Button31.BackColor = Color.FromArgb(0, 0, 255)
                    Button31.Refresh()
                End If
            End If
            If status(5) = sprachdatei(24) Or status(5) = sprachdatei(53) Then
                status(5) = sprachdatei(26)
            End If
        Else
            TextBox34.Text = sprachdatei(54)
            status(5) = sprachdatei(18)
            Button31.BackColor = Color.FromArgb(244, 240, 225)
            Button31.Refresh()
            ' Slot 5 uses ProgressBar8, not ProgressBar5.
            ProgressBar8.Value = 0
        End If
        TextBox34.Text = status(5)
        TextBox34.Refresh()
        TextBox33.Refresh()
        status_abfrage()
    End Sub
    ''' <summary>
    ''' Slot 6 version of the cycle, with errors routed to Fehler6.
    ''' </summary>
    Private Sub kopie_s6()
        On Error GoTo Fehler6
        If (Directory.Exists(TextBox32.Text)) Then
            If status(6) = sprachdatei(18) Then
                Button29.BackColor = Color.FromArgb(255, 255, 0)
                Button29.Refresh()
                zähler(6) = 0
                TextBox31.Text = sprachdatei(24)
                TextBox31.Refresh()
                stick = 6
                laufwerk(6) = TextBox32.Text
                status(6) = sprachdatei(24)
                pd(New IO.DirectoryInfo(quellpfad), 6)
                If (CheckBox1.Checked And status(6) = sprachdatei(24)) Then
                    status(6) = sprachdatei(53)
                    TextBox31.Text = sprachdatei(53)
                    TextBox31.Refresh()
                    zähler(6) = 0
                    Vstatus(6) = "0"
                    verifying(New IO.DirectoryInfo(quellpfad), 6)
                    If Vstatus(6) = "1" Then
                        status(6) = sprachdatei(25)
                        TextBox31.Text = status(6)
                        TextBox31.Refresh()
                        Exit Sub
                    End If

                End If
                TextBox30.Text = Int(TextBox30.Text) + 1
            Else
                If status(6) = sprachdatei(26) Then
                    Button29.BackColor = Color.FromArgb(0, 255, 0)
                    Button29.Refresh()
                Else
                    Button29.BackColor = Color.FromArgb(0, 0, 255)
                    Button29.Refresh()
                End If
            End If
            If status(6) = sprachdatei(24) Or status(6) = sprachdatei(53) Then
                status(6) = sprachdatei(26)
            End If
        Else
            TextBox31.Text = sprachdatei(54)
            status(6) = sprachdatei(18)
            Button29.BackColor = Color.FromArgb(244, 240, 225)
            Button29.Refresh()
            ' Slot 6 uses ProgressBar7.
            ProgressBar7.Value = 0
        End If
        TextBox31.Text = status(6)
        TextBox31.Refresh()
        TextBox30.Refresh()
        status_abfrage()
        Exit Sub
' Same handling as Fehler2, but with -6 and slot 6's controls.
Fehler6:

        Dim change, a As String
        change = sprachdatei(29)

        change = Replace(change, "&ii&", -6)
        a = MsgBox(change, 0, sprachdatei(28))
        Button29.BackColor = Color.FromArgb(255, 0, 0)
        status(6) = sprachdatei(25)
        TextBox31.Text = status(6)
        TextBox31.Refresh()
    End Sub
    ''' <summary>
    ''' Slot 7 version of the cycle. Like slots 1 and 5, it has no error handler, so errors go to
    ''' the caller.
    ''' </summary>
    Private Sub kopie_s7()
        If (Directory.Exists(TextBox29.Text)) Then
            If status(7) = sprachdatei(18) Then
                Button27.BackColor = Color.FromArgb(255, 255, 0)
                Button27.Refresh()
                zähler(7) = 0
                TextBox28.Text = sprachdatei(24)
                TextBox28.Refresh()
                stick = 7
                laufwerk(7) = TextBox29.Text
                status(7) = sprachdatei(24)
                pd(New IO.DirectoryInfo(quellpfad), 7)
                If (CheckBox1.Checked And status(7) = sprachdatei(24)) Then
                    status(7) = sprachdatei(53)
                    TextBox28.Text = sprachdatei(53)
                    TextBox28.Refresh()
                    zähler(7) = 0
                    Vstatus(7) = "0"
                    verifying(New IO.DirectoryInfo(quellpfad), 7)
                    If Vstatus(7) = "1" Then
                        status(7) = sprachdatei(25)
                        TextBox28.Text = status(7)
                        TextBox28.Refresh()
                        Exit Sub
                    End If

                End If
                TextBox27.Text = Int(TextBox27.Text) + 1

            Else
                If status(7) = sprachdatei(26) Then
                    Button27.BackColor = Color.FromArgb(0, 255, 0)
                    Button27.Refresh()
                Else
                    Button27.BackColor = Color.FromArgb(0, 0, 255)
                    Button27.Refresh()
                End If
            End If
            If status(7) = sprachdatei(24) Or status(7) = sprachdatei(53) Then
                status(7) = sprachdatei(26)
            End If
        Else
            TextBox28.Text = sprachdatei(54)
            status(7) = sprachdatei(18)
            Button27.BackColor = Color.FromArgb(244, 240, 225)
            Button27.Refresh()
            ' Slot 7 uses ProgressBar6.
            ProgressBar6.Value = 0
        End If
        TextBox28.Text = status(7)
        TextBox28.Refresh()
        TextBox27.Refresh()
        status_abfrage()
    End Sub

    ''' <summary>
    ''' Calls starten on every KeyDown the form receives, whichever key was pressed. Holding a key
    ''' down can repeat KeyDown and call starten again.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        starten()
    End Sub
End Class
