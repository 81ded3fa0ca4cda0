' Checks up to seven drive slots on the form and logs each failure to a text file. Each slot is a
' group of controls: a path box, a status box, a colored button and a per-slot counter, plus
' textbox15, which all slots share. licprotector1 and licprotector1_manuell each work in two
' passes. The first pass marks qualifying slots yellow and writes the status text "LicProtector".
' The second pass calls LicProtector for every slot still showing that text and turns its button
' green or red from the result. A failure decrements the slot counter and textbox15 and writes a
' line through LOGprint, which appends to log.txt and keeps the open file number in FileNR.
Imports System.Security.Cryptography
Imports System.IO

Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This is a class-level field so that the error handler in LOGprint can close the same file
    ''' number the failed attempt took from FreeFile. It is overwritten on each attempt.
    ''' </summary>
    Public FileNR As Long

    ''' <summary>
    ''' In this automatic variant, a slot is queued only if its status box shows sprachdatei entry
    ''' 26, the same text a passing check writes back. Slots that passed before are therefore
    ''' checked again, while slots showing entry 25 from an earlier failure are left alone. A slot
    ''' whose status already reads "LicProtector" before the call is also picked up by the second
    ''' pass.
    ''' </summary>
    Function licprotector1()
        ' The beep sounds at the start. Everything after it runs synchronously on the UI thread.
        Console.Beep()
        ' Slot 1 uses laufwerk1 for the path, TextBox2 for status, Button2 as the indicator and
        ' TextBox1 as its counter. And does not short-circuit, so Directory.Exists, GetDriveType
        ' and the text comparison all run each time. Only drive-type code 2 qualifies.
        If System.IO.Directory.Exists(laufwerk1.Text) = True And GetDriveType(laufwerk1.Text) = 2 And TextBox2.Text = sprachdatei(26) Then
            ' Yellow marks the slot as queued. Refresh repaints at once, because the message loop
            ' does not run again until this method returns.
            Button2.BackColor = Color.FromArgb(255, 255, 0)
            Button2.Refresh()
            ' This literal is the marker the second pass matches exactly. Changing it means
            ' changing every comparison against it below.
            TextBox2.Text = "LicProtector"
            TextBox2.Refresh()
        End If
        ' Slot 2 uses path TextBox5, status TextBox4, indicator Button5 and counter TextBox3.
        If System.IO.Directory.Exists(TextBox5.Text) = True And GetDriveType(TextBox5.Text) = 2 And TextBox4.Text = sprachdatei(26) Then
            Button5.BackColor = Color.FromArgb(255, 255, 0)
            Button5.Refresh()
            TextBox4.Text = "LicProtector"
            TextBox4.Refresh()
        End If
        ' Slot 3 uses path TextBox8, status TextBox7, indicator Button7 and counter TextBox6.
        If System.IO.Directory.Exists(TextBox8.Text) = True And GetDriveType(TextBox8.Text) = 2 And TextBox7.Text = sprachdatei(26) Then
            Button7.BackColor = Color.FromArgb(255, 255, 0)
            Button7.Refresh()
            TextBox7.Text = "LicProtector"
            TextBox7.Refresh()
        End If
        ' Slot 4 uses path TextBox11, status TextBox10, indicator Button9 and counter TextBox9.
        If System.IO.Directory.Exists(TextBox11.Text) = True And GetDriveType(TextBox11.Text) = 2 And TextBox10.Text = sprachdatei(26) Then
            Button9.BackColor = Color.FromArgb(255, 255, 0)
            Button9.Refresh()
            TextBox10.Text = "LicProtector"
            TextBox10.Refresh()
        End If
        ' Slot 5 uses path TextBox35, status TextBox34, indicator Button31 and counter TextBox33.
        ' From here on, control numbers fall as slot numbers rise.
        If System.IO.Directory.Exists(TextBox35.Text) = True And GetDriveType(TextBox35.Text) = 2 And TextBox34.Text = sprachdatei(26) Then
            Button31.BackColor = Color.FromArgb(255, 255, 0)
            Button31.Refresh()
            TextBox34.Text = "LicProtector"
            TextBox34.Refresh()
        End If
        ' Slot 6 uses path TextBox32, status TextBox31, indicator Button29 and counter TextBox30.
        If System.IO.Directory.Exists(TextBox32.Text) = True And GetDriveType(TextBox32.Text) = 2 And TextBox31.Text = sprachdatei(26) Then
            Button29.BackColor = Color.FromArgb(255, 255, 0)
            Button29.Refresh()
            TextBox31.Text = "LicProtector"
            TextBox31.Refresh()
        End If
        ' Slot 7 uses path TextBox29, status TextBox28, indicator Button27 and counter TextBox27.
        If System.IO.Directory.Exists(TextBox29.Text) = True And GetDriveType(TextBox29.Text) = 2 And TextBox28.Text = sprachdatei(26) Then
            Button27.BackColor = Color.FromArgb(255, 255, 0)
            Button27.Refresh()
            TextBox28.Text = "LicProtector"
            TextBox28.Refresh()
        End If

        ' The second pass starts only after every slot has been marked, so all queued slots show
        ' yellow before any check runs. Path and drive type are tested again in case the drive was
        ' removed in between.
        If System.IO.Directory.Exists(laufwerk1.Text) = True And GetDriveType(laufwerk1.Text) = 2 And TextBox2.Text = "LicProtector" Then
            Dim test As String
            TextBox2.Text = "LicProtector"
            TextBox2.Refresh()
            ' The first argument is the slot number as a string, "1" to "7". The second is the
            ' path from that slot's path box.
            test = LicProtector("1", laufwerk1.Text)
            ' Only the exact string "ok" counts as a pass. Any other value takes the failure
            ' branch.
            If test = "ok" Then
                Button2.BackColor = Color.FromArgb(0, 255, 0)
                Button2.Refresh()
                TextBox2.Text = sprachdatei(26)
            Else
                Button2.BackColor = Color.FromArgb(255, 0, 0)
                Button2.Refresh()
                TextBox2.Text = sprachdatei(25)
                ' Val reads the leading number of the text, and the result is turned back into
                ' text, so "10" becomes "9". An empty or non-numeric box reads as 0 and becomes
                ' "-1". Every failing slot decrements textbox15, so three failures in one run
                ' lower it by 3.
                textbox15.Text = Val(textbox15.Text) - 1
                TextBox1.Text = Val(TextBox1.Text) - 1
                ' The message starts with a space because LOGprint joins it directly onto the
                ' timestamp.
                LOGprint(" Stick 1 LicProtect fehlerhaft")
            End If
            ' This repaint shows the final status text, either entry 26 or entry 25.
            TextBox2.Refresh()
        End If
        If System.IO.Directory.Exists(TextBox5.Text) = True And GetDriveType(TextBox5.Text) = 2 And TextBox4.Text = "LicProtector" Then
            Dim test As String
            TextBox4.Text = "LicProtector"
            TextBox4.Refresh()
            test = LicProtector("2", TextBox5.Text)
            If test = "ok" Then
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
        If System.IO.Directory.Exists(TextBox8.Text) = True And GetDriveType(TextBox8.Text) = 2 And TextBox7.Text = "LicProtector" Then
            Dim test As String
            TextBox7.Text = "LicProtector"
            TextBox7.Refresh()
            test = LicProtector("3", TextBox8.Text)
            If test = "ok" Then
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
        If System.IO.Directory.Exists(TextBox11.Text) = True And GetDriveType(TextBox11.Text) = 2 And TextBox10.Text = "LicProtector" Then
            Dim test As String
            TextBox10.Text = "LicProtector"
            TextBox10.Refresh()
            test = LicProtector("4", TextBox11.Text)
            If test = "ok" Then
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
        If System.IO.Directory.Exists(TextBox35.Text) = True And GetDriveType(TextBox35.Text) = 2 And TextBox34.Text = "LicProtector" Then
            Dim test As String
            TextBox34.Text = "LicProtector"
            TextBox34.Refresh()
            test = LicProtector("5", TextBox35.Text)
            If test = "ok" Then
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
        If System.IO.Directory.Exists(TextBox32.Text) = True And GetDriveType(TextBox32.Text) = 2 And TextBox31.Text = "LicProtector" Then
            Dim test As String
            TextBox31.Text = "LicProtector"
            TextBox31.Refresh()
            test = LicProtector("6", TextBox32.Text)
            If test = "ok" Then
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
        If System.IO.Directory.Exists(TextBox29.Text) = True And GetDriveType(TextBox29.Text) = 2 And TextBox28.Text = "LicProtector" Then
            Dim test As String
            TextBox28.Text = "LicProtector"
            TextBox28.Refresh()
            test = LicProtector("7", TextBox29.Text)
            If test = "ok" Then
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
    ''' <summary>
    ''' In this manual variant, every slot whose path exists with drive-type code 2 is queued,
    ''' whatever its status box shows. Slots left at entry 25 after a failure are therefore retried,
    ''' and a slot that fails again is decremented and logged again.
    ''' </summary>
    Function licprotector1_manuell()
        Console.Beep()
        ' Slot 1 uses the same controls as in licprotector1, but no status condition applies here.
        If System.IO.Directory.Exists(laufwerk1.Text) = True And GetDriveType(laufwerk1.Text) = 2 Then
            Button2.BackColor = Color.FromArgb(255, 255, 0)
            Button2.Refresh()
            TextBox2.Text = "LicProtector"
            TextBox2.Refresh()
        End If
        If System.IO.Directory.Exists(TextBox5.Text) = True And GetDriveType(TextBox5.Text) = 2 Then
            Button5.BackColor = Color.FromArgb(255, 255, 0)
            Button5.Refresh()
            TextBox4.Text = "LicProtector"
            TextBox4.Refresh()
        End If
        If System.IO.Directory.Exists(TextBox8.Text) = True And GetDriveType(TextBox8.Text) = 2 Then
            Button7.BackColor = Color.FromArgb(255, 255, 0)
            Button7.Refresh()
            TextBox7.Text = "LicProtector"
            TextBox7.Refresh()
        End If
        If System.IO.Directory.Exists(TextBox11.Text) = True And GetDriveType(TextBox11.Text) = 2 Then
            Button9.BackColor = Color.FromArgb(255, 255, 0)
            Button9.Refresh()
            TextBox10.Text = "LicProtector"
            TextBox10.Refresh()
        End If
        If System.IO.Directory.Exists(TextBox35.Text) = True And GetDriveType(TextBox35.Text) = 2 Then
            Button31.BackColor = Color.FromArgb(255, 255, 0)
            Button31.Refresh()
            TextBox34.Text = "LicProtector"
            TextBox34.Refresh()
        End If
        If System.IO.Directory.Exists(TextBox32.Text) = True And GetDriveType(TextBox32.Text) = 2 Then
            Button29.BackColor = Color.FromArgb(255, 255, 0)
            Button29.Refresh()
            TextBox31.Text = "LicProtector"
            TextBox31.Refresh()
        End If
        If System.IO.Directory.Exists(TextBox29.Text) = True And GetDriveType(TextBox29.Text) = 2 Then
            Button27.BackColor = Color.FromArgb(255, 255, 0)
            Button27.Refresh()
            TextBox28.Text = "LicProtector"
            TextBox28.Refresh()
        End If

        ' The first pass has just written "LicProtector" into every qualifying slot, so this test
        ' mainly confirms that the drive is still present. A slot that did not qualify earlier
        ' keeps its old status unless it already read "LicProtector".
        If System.IO.Directory.Exists(laufwerk1.Text) = True And GetDriveType(laufwerk1.Text) = 2 And TextBox2.Text = "LicProtector" Then
            Dim test As String
            TextBox2.Text = "LicProtector"
            TextBox2.Refresh()
            test = LicProtector("1", laufwerk1.Text)
            If test = "ok" Then
                Button2.BackColor = Color.FromArgb(0, 255, 0)
                Button2.Refresh()
                TextBox2.Text = sprachdatei(26)
            Else
                Button2.BackColor = Color.FromArgb(255, 0, 0)
                Button2.Refresh()
                TextBox2.Text = sprachdatei(25)
                textbox15.Text = Val(textbox15.Text) - 1
                TextBox1.Text = Val(TextBox1.Text) - 1
                LOGprint(" Stick 1 LicProtect fehlerhaft")
            End If
            TextBox2.Refresh()
        End If
        If System.IO.Directory.Exists(TextBox5.Text) = True And GetDriveType(TextBox5.Text) = 2 And TextBox4.Text = "LicProtector" Then
            Dim test As String
            TextBox4.Text = "LicProtector"
            TextBox4.Refresh()
            test = LicProtector("2", TextBox5.Text)
            If test = "ok" Then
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
        If System.IO.Directory.Exists(TextBox8.Text) = True And GetDriveType(TextBox8.Text) = 2 And TextBox7.Text = "LicProtector" Then
            Dim test As String
            TextBox7.Text = "LicProtector"
            TextBox7.Refresh()
            test = LicProtector("3", TextBox8.Text)
            If test = "ok" Then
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
        If System.IO.Directory.Exists(TextBox11.Text) = True And GetDriveType(TextBox11.Text) = 2 And TextBox10.Text = "LicProtector" Then
            Dim test As String
            TextBox10.Text = "LicProtector"
            TextBox10.Refresh()
            test = LicProtector("4", TextBox11.Text)
            If test = "ok" Then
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
        If System.IO.Directory.Exists(TextBox35.Text) = True And GetDriveType(TextBox35.Text) = 2 And TextBox34.Text = "LicProtector" Then
            Dim test As String
            TextBox34.Text = "LicProtector"
            TextBox34.Refresh()
            test = LicProtector("5", TextBox35.Text)
            If test = "ok" Then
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
        If System.IO.Directory.Exists(TextBox32.Text) = True And GetDriveType(TextBox32.Text) = 2 And TextBox31.Text = "LicProtector" Then
            Dim test As String
            TextBox31.Text = "LicProtector"
            TextBox31.Refresh()
            test = LicProtector("6", TextBox32.Text)
            If test = "ok" Then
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
        If System.IO.Directory.Exists(TextBox29.Text) = True And GetDriveType(TextBox29.Text) = 2 And TextBox28.Text = "LicProtector" Then
            Dim test As String
            TextBox28.Text = "LicProtector"
            TextBox28.Refresh()
            test = LicProtector("7", TextBox29.Text)
            If test = "ok" Then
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

    Function LicProtector(ii As String, laufwerk_ As String)


    End Function


    ''' <summary>
    ''' Appends one timestamped line to log.txt in the application's startup directory. On a runtime
    ''' error it retries, and it gives up silently after the sixth failure. Nothing is returned to
    ''' the caller.
    ''' </summary>
    Function LOGprint(ByVal message As String)
        ' This is declared before the label, so Resume ANFANGLP does not reset it. The count lasts
        ' for one call and starts again at 0 on the next call.
        Dim nur_start_einmal As Long = 0
        ' Any error from FreeFile, FileOpen or PrintLine sends control to FEHLERLP.
        On Error GoTo FEHLERLP
ANFANGLP:
        ' FreeFile returns a file number not currently in use, so the log can be opened while
        ' other VB file handles are open.
        FileNR = FreeFile()
        ' Append mode creates log.txt if it is missing and otherwise adds to its end.
        ' OpenShare.Shared lets other processes open the file meanwhile, and -1 leaves the record
        ' length at its default.
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared, -1)
        ' Now is converted to text in the current culture's date and time format, and the message
        ' follows with no separator.
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)
        Exit Function
FEHLERLP:
        ' Closing first releases the number when FileOpen succeeded but PrintLine failed, so the
        ' retry does not leave that handle open.
        FileClose(FileNR)
        nur_start_einmal += 1
        ' Trace: the first failure sets the counter to 1 and retries. The sixth failure sets it to
        ' 6 and exits, so at most six attempts run before the line is dropped.
        If nur_start_einmal = 6 Then Exit Function
        ' Resume clears the error and re-enters at ANFANGLP with the handler still active. The
        ' retry then takes a fresh number from FreeFile.
        Resume ANFANGLP
    End Function
End Class
