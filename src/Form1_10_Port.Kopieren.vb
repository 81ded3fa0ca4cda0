' Drives a per-slot copy cycle for slots 4 to 10, with one kopie_s method per slot, all sharing
' the status, zähler, Vstatus and laufwerk arrays indexed by slot number. When the slot's path
' text box names an existing directory and the slot is in the sprachdatei(18) state, the method
' sets the shared stick index, calls pd on quellpfad and, if CheckBox1 is ticked, verifying, then
' counts the run. The slot's button colour mirrors its state, and normal passes end by calling
' status_abfrage. Closing the form removes the Temp folder and ends the process, and key presses
' call starten.
Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ProgressBar6 is zeroed by kopie_s7 through kopie_s10 when their path is absent, ProgressBar7
    ''' by kopie_s6 and ProgressBar8 by kopie_s5.
    ''' </summary>
    Friend WithEvents ProgressBar6 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar7 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar8 As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' Slot 7 uses TextBox29 as its path, TextBox28 for the status text, TextBox27 as its run
    ''' counter and Button27 as its colour indicator.
    ''' </summary>
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Slot 6 uses TextBox32 as its path, TextBox31 for status, TextBox30 as its counter and
    ''' Button29 as its indicator.
    ''' </summary>
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents TextBox31 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox32 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox33 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Slot 5 uses TextBox35 as its path, TextBox34 for status, TextBox33 as its counter and
    ''' Button31 as its indicator.
    ''' </summary>
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents TextBox34 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox35 As System.Windows.Forms.TextBox
    Friend WithEvents ProgressBar4 As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' Slot 4 uses TextBox11 as its path, TextBox10 for status, TextBox9 as its counter, Button9 as
    ''' its indicator and ProgressBar4.
    ''' </summary>
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Slot 10 uses TextBox18 as its path, TextBox17 for status, TextBox16 as its counter and
    ''' Button10 as its indicator.
    ''' </summary>
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Slot 9 uses TextBox21 as its path, TextBox20 for status, TextBox19 as its counter and
    ''' Button11 as its indicator.
    ''' </summary>
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Slot 8 uses TextBox25 as its path, TextBox24 for status, TextBox22 as its counter and
    ''' Button21 as its indicator.
    ''' </summary>
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox

    ' Sticknummer

    ' überprüfung momentan kopiert

    Private Sub kopie_s4()
        ' Any exception raised in this method jumps to the fehler label, which marks slot 4 as
        ' failed. That includes a failing Int conversion of the counter text and any error that
        ' comes back out of pd or verifying.
        On Error GoTo fehler
        ' The slot is only worked on while TextBox11 names an existing directory. Otherwise the
        ' Else branch returns it to the sprachdatei(18) state, so a path that reappears starts a
        ' fresh copy.
        If System.IO.Directory.Exists(TextBox11.Text) = True Then
            ' Only the sprachdatei(18) state starts a copy, so each appearance of the path is
            ' copied once. On the first call with status 18 the button turns yellow, the copy
            ' runs, and the status ends as sprachdatei(26). A second call with status 26 only
            ' turns the button green. If the path disappears, the status goes back to 18 and the
            ' button to beige. When the path returns, the slot copies again.
            If status(4) = sprachdatei(18) Then
                Me.Button9.BackColor = System.Drawing.Color.FromArgb(255, 255, 0)
                Me.Button9.Refresh()
                ' The slot's zähler entry is zeroed before pd, and zeroed again before verifying,
                ' so each of the two passes starts from zero.
                zähler(4) = 0
                Me.TextBox10.Text = sprachdatei(24)  ' kopiere dateien
                Me.TextBox10.Refresh()
                ' stick is one shared index, set to this slot before pd runs. laufwerk(4) keeps
                ' the target path. status(4) is switched to the copying text before the call,
                ' because that text is what the CheckBox1 test checks for afterwards.
                stick = 4
                laufwerk(4) = TextBox11.Text
                status(4) = sprachdatei(24)
                pd(New System.IO.DirectoryInfo(quellpfad), 4)
                ' Verification runs only if CheckBox1 is ticked and status(4) still holds the
                ' copying text after pd. If pd changed the status, verifying is skipped.
                If CheckBox1.Checked = True And status(4) = sprachdatei(24) Then
                    status(4) = sprachdatei(53)
                    Me.TextBox10.Text = sprachdatei(53)  ' verifying
                    Me.TextBox10.Refresh()
                    zähler(4) = 0
                    ' Vstatus(4) is cleared to "0" before verifying. A value of "1" after the call
                    ' is taken as a failed verify.
                    Vstatus(4) = "0"
                    verifying(New System.IO.DirectoryInfo(quellpfad), 4)

                    ' On "1" the slot moves to the sprachdatei(25) state and returns early. The
                    ' TextBox9 increment and status_abfrage are both skipped. On later calls the
                    ' button is blue, because 25 is neither 18 nor 26.
                    If Vstatus(4) = "1" Then
                        status(4) = sprachdatei(25)
                        Me.TextBox10.Text = status(4)
                        Me.TextBox10.Refresh()
                        Exit Sub
                    End If

                End If
                ' Counts one finished run, so "3" becomes 4. Text that is not numeric raises an
                ' error, and the fehler handler takes over.
                Me.TextBox9.Text = Int(Me.TextBox9.Text) + 1
            Else
                ' This branch is reached on later calls while the path stays present. The button
                ' is green for the finished sprachdatei(26) state and blue for anything else, such
                ' as the sprachdatei(25) failure state.
                If status(4) = sprachdatei(26) Then
                    Me.Button9.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                    Me.Button9.Refresh()
                Else
                    Me.Button9.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    Me.Button9.Refresh()
                End If
            End If
            ' A completed copy or verify becomes the finished sprachdatei(26) state, and that is
            ' what makes the button green on the next call.
            If status(4) = sprachdatei(24) Or status(4) = sprachdatei(53) Then status(4) = sprachdatei(26)
        Else
            Me.TextBox10.Text = sprachdatei(54)
            status(4) = sprachdatei(18)
            ' Beige marks an absent path. ProgressBar4 is zeroed so the bar starts empty when the
            ' path comes back.
            Me.Button9.BackColor = System.Drawing.Color.FromArgb(244, 240, 225)
            Me.Button9.Refresh()
            Me.ProgressBar4.Value = 0
        End If

        Me.TextBox10.Text = status(4)
        Me.TextBox10.Refresh()
        Me.TextBox9.Refresh()
        ' status_abfrage runs only after a normal pass, and by then status(4) already holds its
        ' new value.
        status_abfrage()
        Exit Sub
' The sprachdatei(29) message has its &ii& placeholder replaced by "-4" to name the slot, and is
' shown with sprachdatei(28) as its title. The button then turns red and the slot moves to the
' sprachdatei(25) state. This handler does not call status_abfrage.
fehler:
        Dim a As String

        Dim b As String = sprachdatei(29)
        b = Replace(b, "&ii&", "-4")
        a = MsgBox(b, , sprachdatei(28))

        Me.Button9.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
        status(4) = sprachdatei(25)
        Me.TextBox10.Text = status(4)
        Me.TextBox10.Refresh()
    End Sub

    ''' <summary>
    ''' Runs the same cycle as kopie_s4 for slot 5, but has no On Error handler. An exception from
    ''' pd, verifying or the Int conversion therefore leaves this method and goes to its caller.
    ''' </summary>
    Private Sub kopie_s5()

        If System.IO.Directory.Exists(TextBox35.Text) = True Then
            If status(5) = sprachdatei(18) Then
                Me.Button31.BackColor = System.Drawing.Color.FromArgb(255, 255, 0)
                Me.Button31.Refresh()

                zähler(5) = 0

                Me.TextBox34.Text = sprachdatei(24)  ' kopiere dateien
                Me.TextBox34.Refresh()
                stick = 5
                laufwerk(5) = TextBox35.Text
                status(5) = sprachdatei(24)
                pd(New System.IO.DirectoryInfo(quellpfad), 5)

                ' Here TextBox34 gets the verifying text before status(5) changes, but the test
                ' above has already seen the copying text, so the order does not affect the
                ' outcome.
                If CheckBox1.Checked = True And status(5) = sprachdatei(24) Then
                    Me.TextBox34.Text = sprachdatei(53)   ' verifying
                    Me.TextBox34.Refresh()
                    status(5) = sprachdatei(53)

                    zähler(5) = 0
                    Vstatus(5) = "0"

                    verifying(New System.IO.DirectoryInfo(quellpfad), 5)


                    ' A "1" in Vstatus(5) ends the method in the sprachdatei(25) state without
                    ' counting the run or calling status_abfrage.
                    If Vstatus(5) = "1" Then
                        status(5) = sprachdatei(25)
                        Me.TextBox34.Text = status(5)
                        Me.TextBox34.Refresh()
                        Exit Sub
                    End If
                End If
                ' Counts one finished run on TextBox33, so "0" becomes "1".
                Me.TextBox33.Text = Int(Me.TextBox33.Text) + 1
            Else
                If status(5) = sprachdatei(26) Then
                    Me.Button31.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                    Me.Button31.Refresh()
                Else
                    Me.Button31.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    Me.Button31.Refresh()
                End If
            End If
            ' A completed copy or verify becomes sprachdatei(26), which the next call shows as
            ' green.
            If status(5) = sprachdatei(24) Or status(5) = sprachdatei(53) Then status(5) = sprachdatei(26)
        Else
            Me.TextBox34.Text = sprachdatei(54)
            status(5) = sprachdatei(18)
            Me.Button31.BackColor = System.Drawing.Color.FromArgb(244, 240, 225)
            Me.Button31.Refresh()
            ' ProgressBar8 is the bar this method resets for slot 5.
            Me.ProgressBar8.Value = 0
        End If
        Me.TextBox34.Text = status(5)
        Me.TextBox34.Refresh()
        Me.TextBox33.Refresh()
        status_abfrage()
    End Sub

    ''' <summary>
    ''' Runs the slot 6 cycle with its own error handler, so failures here turn Button29 red instead
    ''' of going to the caller.
    ''' </summary>
    Private Sub kopie_s6()
        On Error GoTo fehler
        If System.IO.Directory.Exists(TextBox32.Text) = True Then
            If status(6) = sprachdatei(18) Then
                Me.Button29.BackColor = System.Drawing.Color.FromArgb(255, 255, 0)
                Me.Button29.Refresh()
                zähler(6) = 0
                Me.TextBox31.Text = sprachdatei(24)  ' kopiere dateien
                Me.TextBox31.Refresh()
                stick = 6
                laufwerk(6) = TextBox32.Text
                status(6) = sprachdatei(24)
                pd(New System.IO.DirectoryInfo(quellpfad), 6)
                If CheckBox1.Checked = True And status(6) = sprachdatei(24) Then
                    status(6) = sprachdatei(53)
                    Me.TextBox31.Text = sprachdatei(53)  ' verifying
                    Me.TextBox31.Refresh()
                    zähler(6) = 0
                    Vstatus(6) = "0"
                    ' verifying is reached only when the copying text survived pd and CheckBox1 is
                    ' ticked. Vstatus(6) was set to "0" just before.
                    verifying(New System.IO.DirectoryInfo(quellpfad), 6)

                    If Vstatus(6) = "1" Then
                        status(6) = sprachdatei(25)
                        Me.TextBox31.Text = status(6)
                        Me.TextBox31.Refresh()
                        Exit Sub
                    End If

                End If
                ' Counts one finished run on TextBox30. This line is reached only when there was
                ' no failed verify.
                Me.TextBox30.Text = Int(Me.TextBox30.Text) + 1
            Else
                If status(6) = sprachdatei(26) Then
                    Me.Button29.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                    Me.Button29.Refresh()
                Else
                    Me.Button29.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    Me.Button29.Refresh()
                End If
            End If
            If status(6) = sprachdatei(24) Or status(6) = sprachdatei(53) Then status(6) = sprachdatei(26)
        Else
            Me.TextBox31.Text = sprachdatei(54)
            status(6) = sprachdatei(18)
            Me.Button29.BackColor = System.Drawing.Color.FromArgb(244, 240, 225)
            Me.Button29.Refresh()
            ' ProgressBar7 is the bar this method resets for slot 6.
            Me.ProgressBar7.Value = 0
        End If
        Me.TextBox31.Text = status(6)
        Me.TextBox31.Refresh()
        Me.TextBox30.Refresh()
        status_abfrage()
        Exit Sub
' This is the same handler as in kopie_s4, except the placeholder becomes "-6" so the message
' names slot 6.
fehler:
        Dim a As String

        Dim b As String = sprachdatei(29)
        b = Replace(b, "&ii&", "-6")
        a = MsgBox(b, , sprachdatei(28))

        Me.Button29.BackColor = System.Drawing.Color.FromArgb(255, 0, 0)
        status(6) = sprachdatei(25)
        Me.TextBox31.Text = status(6)
        Me.TextBox31.Refresh()
    End Sub

    ''' <summary>
    ''' Runs the slot 7 cycle without an error handler, so an exception from pd, verifying or the
    ''' counter conversion goes to the caller.
    ''' </summary>
    Private Sub kopie_s7()

        If System.IO.Directory.Exists(TextBox29.Text) = True Then
            If status(7) = sprachdatei(18) Then
                Me.Button27.BackColor = System.Drawing.Color.FromArgb(255, 255, 0)
                Me.Button27.Refresh()

                zähler(7) = 0

                Me.TextBox28.Text = sprachdatei(24)  ' kopiere dateien
                Me.TextBox28.Refresh()
                stick = 7
                laufwerk(7) = TextBox29.Text
                status(7) = sprachdatei(24)
                pd(New System.IO.DirectoryInfo(quellpfad), 7)

                If CheckBox1.Checked = True And status(7) = sprachdatei(24) Then
                    status(7) = sprachdatei(53)
                    Me.TextBox28.Text = sprachdatei(53)   ' verifying
                    Me.TextBox28.Refresh()


                    zähler(7) = 0
                    Vstatus(7) = "0"

                    ' Vstatus(7) was cleared to "0" just before this call, so only a "1" written
                    ' during verifying counts as failure.
                    verifying(New System.IO.DirectoryInfo(quellpfad), 7)


                    If Vstatus(7) = "1" Then
                        status(7) = sprachdatei(25)
                        Me.TextBox28.Text = status(7)
                        Me.TextBox28.Refresh()
                        Exit Sub
                    End If
                End If
                ' Counts one finished run on TextBox27.
                Me.TextBox27.Text = Int(Me.TextBox27.Text) + 1
            Else
                If status(7) = sprachdatei(26) Then
                    Me.Button27.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                    Me.Button27.Refresh()
                Else
                    Me.Button27.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    Me.Button27.Refresh()
                End If
            End If
            If status(7) = sprachdatei(24) Or status(7) = sprachdatei(53) Then status(7) = sprachdatei(26)
        Else
            Me.TextBox28.Text = sprachdatei(54)
            status(7) = sprachdatei(18)
            Me.Button27.BackColor = System.Drawing.Color.FromArgb(244, 240, 225)
            Me.Button27.Refresh()
            ' Slot 7 resets ProgressBar6 here.
            Me.ProgressBar6.Value = 0
        End If
        Me.TextBox28.Text = status(7)
        Me.TextBox28.Refresh()
        Me.TextBox27.Refresh()
        status_abfrage()
    End Sub

    ''' <summary>
    ''' Runs the slot 8 cycle without an error handler. It follows the same state steps as kopie_s7,
    ''' on its own controls.
    ''' </summary>
    Private Sub kopie_s8()

        If System.IO.Directory.Exists(TextBox25.Text) = True Then
            If status(8) = sprachdatei(18) Then
                Me.Button21.BackColor = System.Drawing.Color.FromArgb(255, 255, 0)
                Me.Button21.Refresh()

                zähler(8) = 0

                Me.TextBox24.Text = sprachdatei(24)  ' kopiere dateien
                Me.TextBox24.Refresh()
                ' stick and laufwerk(8) are set before pd reads quellpfad for this slot.
                stick = 8
                laufwerk(8) = TextBox25.Text
                status(8) = sprachdatei(24)
                pd(New System.IO.DirectoryInfo(quellpfad), 8)

                If CheckBox1.Checked = True And status(8) = sprachdatei(24) Then
                    status(8) = sprachdatei(53)
                    Me.TextBox24.Text = sprachdatei(53)   ' verifying
                    Me.TextBox24.Refresh()


                    zähler(8) = 0
                    Vstatus(8) = "0"

                    verifying(New System.IO.DirectoryInfo(quellpfad), 8)


                    If Vstatus(8) = "1" Then
                        status(8) = sprachdatei(25)
                        Me.TextBox24.Text = status(8)
                        Me.TextBox24.Refresh()
                        Exit Sub
                    End If
                End If
                ' Counts one finished run on TextBox22.
                Me.TextBox22.Text = Int(Me.TextBox22.Text) + 1
            Else
                If status(8) = sprachdatei(26) Then
                    Me.Button21.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                    Me.Button21.Refresh()
                Else
                    Me.Button21.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    Me.Button21.Refresh()
                End If
            End If
            If status(8) = sprachdatei(24) Or status(8) = sprachdatei(53) Then status(8) = sprachdatei(26)
        Else
            Me.TextBox24.Text = sprachdatei(54)
            status(8) = sprachdatei(18)
            Me.Button21.BackColor = System.Drawing.Color.FromArgb(244, 240, 225)
            Me.Button21.Refresh()
            ' Slot 8 also resets ProgressBar6 when its path is absent.
            Me.ProgressBar6.Value = 0
        End If
        Me.TextBox24.Text = status(8)
        Me.TextBox24.Refresh()
        Me.TextBox22.Refresh()
        status_abfrage()
    End Sub

    ''' <summary>
    ''' Runs the slot 9 cycle without an error handler, following the same state steps as the other
    ''' kopie methods.
    ''' </summary>
    Private Sub kopie_s9()

        If System.IO.Directory.Exists(TextBox21.Text) = True Then
            If status(9) = sprachdatei(18) Then
                Me.Button11.BackColor = System.Drawing.Color.FromArgb(255, 255, 0)
                Me.Button11.Refresh()

                zähler(9) = 0

                Me.TextBox20.Text = sprachdatei(24)  ' kopiere dateien
                Me.TextBox20.Refresh()
                stick = 9
                laufwerk(9) = TextBox21.Text
                status(9) = sprachdatei(24)
                pd(New System.IO.DirectoryInfo(quellpfad), 9)

                If CheckBox1.Checked = True And status(9) = sprachdatei(24) Then
                    status(9) = sprachdatei(53)
                    Me.TextBox20.Text = sprachdatei(53)   ' verifying
                    Me.TextBox20.Refresh()


                    zähler(9) = 0
                    Vstatus(9) = "0"

                    verifying(New System.IO.DirectoryInfo(quellpfad), 9)


                    ' A failed verify leaves status(9) at sprachdatei(25). Later calls then show
                    ' Button11 blue until the path disappears and the state returns to 18.
                    If Vstatus(9) = "1" Then
                        status(9) = sprachdatei(25)
                        Me.TextBox20.Text = status(9)
                        Me.TextBox20.Refresh()
                        Exit Sub
                    End If
                End If
                ' Counts one finished run on TextBox19.
                Me.TextBox19.Text = Int(Me.TextBox19.Text) + 1
            Else
                If status(9) = sprachdatei(26) Then
                    Me.Button11.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                    Me.Button11.Refresh()
                Else
                    Me.Button11.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    Me.Button11.Refresh()
                End If
            End If
            If status(9) = sprachdatei(24) Or status(9) = sprachdatei(53) Then status(9) = sprachdatei(26)
        Else
            Me.TextBox20.Text = sprachdatei(54)
            status(9) = sprachdatei(18)
            Me.Button11.BackColor = System.Drawing.Color.FromArgb(244, 240, 225)
            Me.Button11.Refresh()
            Me.ProgressBar6.Value = 0
        End If
        Me.TextBox20.Text = status(9)
        Me.TextBox20.Refresh()
        Me.TextBox19.Refresh()
        status_abfrage()
    End Sub

    ''' <summary>
    ''' Runs the slot 10 cycle without an error handler, following the same state steps as the other
    ''' kopie methods.
    ''' </summary>
    Private Sub kopie_s10()

        If System.IO.Directory.Exists(TextBox18.Text) = True Then
            If status(10) = sprachdatei(18) Then
                Me.Button10.BackColor = System.Drawing.Color.FromArgb(255, 255, 0)
                Me.Button10.Refresh()

                zähler(10) = 0

                Me.TextBox17.Text = sprachdatei(24)  ' kopiere dateien
                Me.TextBox17.Refresh()
                ' stick now names slot 10, replacing whichever slot set it last.
                stick = 10
                laufwerk(10) = TextBox18.Text
                status(10) = sprachdatei(24)
                pd(New System.IO.DirectoryInfo(quellpfad), 10)

                If CheckBox1.Checked = True And status(10) = sprachdatei(24) Then
                    status(10) = sprachdatei(53)
                    Me.TextBox17.Text = sprachdatei(53)   ' verifying
                    Me.TextBox17.Refresh()


                    zähler(10) = 0
                    Vstatus(10) = "0"

                    verifying(New System.IO.DirectoryInfo(quellpfad), 10)


                    If Vstatus(10) = "1" Then
                        status(10) = sprachdatei(25)
                        Me.TextBox17.Text = status(10)
                        Me.TextBox17.Refresh()
                        Exit Sub
                    End If
                End If
                ' Counts one finished run on TextBox16.
                Me.TextBox16.Text = Int(Me.TextBox16.Text) + 1
            Else
                If status(10) = sprachdatei(26) Then
                    Me.Button10.BackColor = System.Drawing.Color.FromArgb(0, 255, 0)
                    Me.Button10.Refresh()
                Else
                    Me.Button10.BackColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    Me.Button10.Refresh()
                End If
            End If
            If status(10) = sprachdatei(24) Or status(10) = sprachdatei(53) Then status(10) = sprachdatei(26)
        Else
            Me.TextBox17.Text = sprachdatei(54)
            status(10) = sprachdatei(18)
            Me.Button10.BackColor = System.Drawing.Color.FromArgb(244, 240, 225)
            Me.Button10.Refresh()
            Me.ProgressBar6.Value = 0
        End If
        Me.TextBox17.Text = status(10)
        Me.TextBox17.Refresh()
        Me.TextBox16.Refresh()
        status_abfrage()
    End Sub


    ''' <summary>
    ''' Deletes the Temp folder under the startup path together with all its contents. The End
    ''' statement then stops the whole process, rather than only closing this form.
    ''' </summary>
    Private Sub Form1_10_Port_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The Exists check keeps Directory.Delete from throwing when the folder is not there.
        If System.IO.Directory.Exists(Application.StartupPath & "\Temp") = True Then
            System.IO.Directory.Delete(Application.StartupPath & "\Temp", True)
        End If
        End
    End Sub

    Private Sub Form1_10_Port_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Every key press that raises the form's KeyDown event calls starten, whatever the key.
        starten()
    End Sub

End Class
