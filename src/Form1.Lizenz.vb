' Checks up to seven drive paths entered on the form, shows a pass or fail state for each one, and
' builds a USB information report. The check runs in two passes. First, every slot whose path
' exists and reports drive type 2 is marked yellow. Then LicProtector is called on each marked
' slot, which turns it green or red. On failure the counters are lowered and a line is appended to
' log.txt through LOGprint. The report is built in TextBox23 from helper functions that return
' records joined by "|#X#|". Sticks are matched to one particular hub, and manufacturers are
' looked up in usb.inf with HexToDec.
Option Strict Off
Option Explicit On

Imports System.Management
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "alle unbenutzt raus - Neu 7-xbox360"
    ''' <summary>
    ''' File handle number taken from FreeFile. It is kept at form level so that LOGprint's error
    ''' handler can close the same handle its normal path opened.
    ''' </summary>
    Public FileNR As Long
#End Region

#Region "Stickcheck  - Neu 7-xbox360"

    ''' <summary>
    ''' Each stick slot uses a fixed set of controls: a path box, a button used as a colour lamp, a
    ''' status box and a per-stick counter. Examples are laufwerk1/Button2/TextBox2/TextBox1 for
    ''' stick 1 and TextBox5/Button5/TextBox4/TextBox3 for stick 2. The function's own return value
    ''' is never set.
    ''' </summary>
    Function licprotector1_manuell()
        Dim Licprotect As String
        Console.Beep()
        'Licprotect Stick 1
        If System.IO.Directory.Exists(laufwerk1.Text) = True And GetDriveType(laufwerk1.Text) = 2 Then
            ' First pass. Yellow and the marker text "LicProtector" are set on every qualifying
            ' slot before any LicProtector call runs. Refresh repaints at once, so the marks are
            ' visible during the checks that follow.
            Button2.BackColor = Color.FromArgb(255, 255, 0)
            Button2.Refresh()
            TextBox2.Text = "LicProtector"
            TextBox2.Refresh()
        End If
        'Licprotect Stick 2
        If System.IO.Directory.Exists(TextBox5.Text) = True And GetDriveType(TextBox5.Text) = 2 Then
            Button5.BackColor = Color.FromArgb(255, 255, 0)
            Button5.Refresh()
            TextBox4.Text = "LicProtector"
            TextBox4.Refresh()
        End If
        'Licprotect Stick 3
        If System.IO.Directory.Exists(TextBox8.Text) = True And GetDriveType(TextBox8.Text) = 2 Then
            Button7.BackColor = Color.FromArgb(255, 255, 0)
            Button7.Refresh()
            TextBox7.Text = "LicProtector"
            TextBox7.Refresh()
        End If
        'Licprotect Stick 4
        If System.IO.Directory.Exists(TextBox11.Text) = True And GetDriveType(TextBox11.Text) = 2 Then
            Button9.BackColor = Color.FromArgb(255, 255, 0)
            Button9.Refresh()
            TextBox10.Text = "LicProtector"
            TextBox10.Refresh()
        End If
        'Licprotect Stick 5
        If System.IO.Directory.Exists(TextBox35.Text) = True And GetDriveType(TextBox35.Text) = 2 Then
            Button31.BackColor = Color.FromArgb(255, 255, 0)
            Button31.Refresh()
            TextBox34.Text = "LicProtector"
            TextBox34.Refresh()
        End If
        'Licprotect Stick 6
        If System.IO.Directory.Exists(TextBox32.Text) = True And GetDriveType(TextBox32.Text) = 2 Then
            Button29.BackColor = Color.FromArgb(255, 255, 0)
            Button29.Refresh()
            TextBox31.Text = "LicProtector"
            TextBox31.Refresh()
        End If
        'Licprotect Stick 7
        If System.IO.Directory.Exists(TextBox29.Text) = True And GetDriveType(TextBox29.Text) = 2 Then
            Button27.BackColor = Color.FromArgb(255, 255, 0)
            Button27.Refresh()
            TextBox28.Text = "LicProtector"
            TextBox28.Refresh()
        End If
        'Licprotect Stick 1
        If System.IO.Directory.Exists(laufwerk1.Text) = True And GetDriveType(laufwerk1.Text) = 2 And TextBox2.Text = "LicProtector" Then
            ' Second pass. The added marker condition limits it to the slots the first pass marked
            ' yellow, because that pass always writes the marker.
            TextBox2.Text = "LicProtector"
            TextBox2.Refresh()
            ' The stick number goes in as text ("1" to "7") together with the drive path. This
            ' lets LicProtector know which slot it is checking.
            Licprotect = LicProtector("1", laufwerk1.Text)
            ' Only the exact string "ok" counts as passed. Any other result, including an empty
            ' one, goes to the red failure branch.
            If Licprotect = "ok" Then
                Button2.BackColor = Color.FromArgb(0, 255, 0)
                Button2.Refresh()
                TextBox2.Text = sprachdatei(26)
            Else
                Button2.BackColor = Color.FromArgb(255, 0, 0)
                Button2.Refresh()
                TextBox2.Text = sprachdatei(25)
                ' On failure, both the total in textbox15 and this stick's own counter drop by
                ' one. Val reads non-numeric text as 0, so "12" becomes "11" and an empty box
                ' becomes "-1".
                textbox15.Text = CStr(Val(textbox15.Text) - 1)
                TextBox1.Text = CStr(Val(TextBox1.Text) - 1)
                LOGprint(" Stick 1 LicProtect fehlerhaft")
            End If
            TextBox2.Refresh()
        End If

        'Licprotect Stick 2
        If System.IO.Directory.Exists(TextBox5.Text) = True And GetDriveType(TextBox5.Text) = 2 And TextBox4.Text = "LicProtector" Then
            TextBox4.Text = "LicProtector"
            TextBox4.Refresh()
            Licprotect = LicProtector("2", TextBox5.Text)
            If Licprotect = "ok" Then
                Button5.BackColor = Color.FromArgb(0, 255, 0)
                Button5.Refresh()
                TextBox4.Text = sprachdatei(26)
            Else
                Button5.BackColor = Color.FromArgb(255, 0, 0)
                Button5.Refresh()
                TextBox4.Text = sprachdatei(25)
                textbox15.Text = CStr(Val(textbox15.Text) - 1)
                ' Stick 2 keeps its own counter in TextBox3. The total in textbox15 is shared by
                ' all seven slots.
                TextBox3.Text = CStr(Val(TextBox3.Text) - 1)
                LOGprint(" Stick 2 LicProtect fehlerhaft")
            End If
            TextBox4.Refresh()
        End If

        'Licprotect Stick 3
        If System.IO.Directory.Exists(TextBox8.Text) = True And GetDriveType(TextBox8.Text) = 2 And TextBox7.Text = "LicProtector" Then
            TextBox7.Text = "LicProtector"
            TextBox7.Refresh()
            Licprotect = LicProtector("3", TextBox8.Text)
            If Licprotect = "ok" Then
                Button7.BackColor = Color.FromArgb(0, 255, 0)
                Button7.Refresh()
                TextBox7.Text = sprachdatei(26)
            Else
                Button7.BackColor = Color.FromArgb(255, 0, 0)
                Button7.Refresh()
                TextBox7.Text = sprachdatei(25)
                textbox15.Text = CStr(Val(textbox15.Text) - 1)
                TextBox6.Text = CStr(Val(TextBox6.Text) - 1)
                LOGprint(" Stick 3 LicProtect fehlerhaft")
            End If
            TextBox7.Refresh()
        End If

        'Licprotect Stick 4
        If System.IO.Directory.Exists(TextBox11.Text) = True And GetDriveType(TextBox11.Text) = 2 And TextBox10.Text = "LicProtector" Then
            TextBox10.Text = "LicProtector"
            TextBox10.Refresh()
            Licprotect = LicProtector("4", TextBox11.Text)
            If Licprotect = "ok" Then
                Button9.BackColor = Color.FromArgb(0, 255, 0)
                Button9.Refresh()
                TextBox10.Text = sprachdatei(26)
            Else
                Button9.BackColor = Color.FromArgb(255, 0, 0)
                Button9.Refresh()
                TextBox10.Text = sprachdatei(25)
                textbox15.Text = CStr(Val(textbox15.Text) - 1)
                ' Stick 4's counter is TextBox9. Sticks 5, 6 and 7 below use TextBox33, TextBox30
                ' and TextBox27.
                TextBox9.Text = CStr(Val(TextBox9.Text) - 1)
                LOGprint(" Stick 4 LicProtect fehlerhaft")
            End If
            TextBox10.Refresh()
        End If

        'Licprotect Stick 5
        If System.IO.Directory.Exists(TextBox35.Text) = True And GetDriveType(TextBox35.Text) = 2 And TextBox34.Text = "LicProtector" Then
            TextBox34.Text = "LicProtector"
            TextBox34.Refresh()
            Licprotect = LicProtector("5", TextBox35.Text)
            If Licprotect = "ok" Then
                Button31.BackColor = Color.FromArgb(0, 255, 0)
                Button31.Refresh()
                TextBox34.Text = sprachdatei(26)
            Else
                Button31.BackColor = Color.FromArgb(255, 0, 0)
                Button31.Refresh()
                TextBox34.Text = sprachdatei(25)
                textbox15.Text = CStr(Val(textbox15.Text) - 1)
                TextBox33.Text = CStr(Val(TextBox33.Text) - 1)
                LOGprint(" Stick 5 LicProtect fehlerhaft")
            End If
            TextBox34.Refresh()
        End If

        'Licprotect Stick 6
        If System.IO.Directory.Exists(TextBox32.Text) = True And GetDriveType(TextBox32.Text) = 2 And TextBox31.Text = "LicProtector" Then
            TextBox31.Text = "LicProtector"
            TextBox31.Refresh()
            Licprotect = LicProtector("6", TextBox32.Text)
            If Licprotect = "ok" Then
                Button29.BackColor = Color.FromArgb(0, 255, 0)
                Button29.Refresh()
                TextBox31.Text = sprachdatei(26)
            Else
                Button29.BackColor = Color.FromArgb(255, 0, 0)
                Button29.Refresh()
                TextBox31.Text = sprachdatei(25)
                textbox15.Text = CStr(Val(textbox15.Text) - 1)
                TextBox30.Text = CStr(Val(TextBox30.Text) - 1)
                LOGprint(" Stick 6 LicProtect fehlerhaft")
            End If
            TextBox31.Refresh()
        End If

        'Licprotect Stick 7
        If System.IO.Directory.Exists(TextBox29.Text) = True And GetDriveType(TextBox29.Text) = 2 And TextBox28.Text = "LicProtector" Then
            TextBox28.Text = "LicProtector"
            TextBox28.Refresh()
            Licprotect = LicProtector("7", TextBox29.Text)
            If Licprotect = "ok" Then
                Button27.BackColor = Color.FromArgb(0, 255, 0)
                Button27.Refresh()
                TextBox28.Text = sprachdatei(26)
            Else
                Button27.BackColor = Color.FromArgb(255, 0, 0)
                Button27.Refresh()
                TextBox28.Text = sprachdatei(25)
                textbox15.Text = CStr(Val(textbox15.Text) - 1)
                TextBox27.Text = CStr(Val(TextBox27.Text) - 1)
                LOGprint(" Stick 7 LicProtect fehlerhaft")
            End If
            TextBox28.Refresh()
        End If


    End Function

    ''' <summary>
    ''' licprotector1_manuell treats a result of "ok" as a passed stick and any other result as a
    ''' failure.
    ''' </summary>
    Function LicProtector(ByVal ii As String, ByVal laufwerk_ As String)

    End Function
    ''' <summary>
    ''' Appends one line, the current time followed by message, to log.txt in the application's
    ''' startup folder. The file is opened in shared append mode and closed right after each line.
    ''' </summary>
    Function LOGprint(ByVal message As String)
        Dim errcount As Long
        Dim ziel As String
        errcount = 0L
        On Error GoTo errhandling400
again231:
        FileNR = FreeFile()
        ziel = Application.StartupPath & "\log.txt"
        ' OpenShare.Shared lets other readers keep log.txt open while a line is written.
        FileOpen(FileNR, ziel, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        ' Now is turned into text using the current culture. The messages start with a space,
        ' which keeps the time apart from the text.
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)
        Exit Function
' On any error, the handle is closed and the whole open/write/close sequence is retried from
' again231.
errhandling400:
        FileClose(FileNR)
        errcount = errcount + 1
        ' errcount starts at 0, so errors 1 to 5 are retried and the sixth gives up silently. That
        ' makes at most six attempts in total.
        If errcount > 5 Then Exit Function
        Resume again231
    End Function

#End Region

#Region "Info"

    ''' <summary>
    ''' Builds a text report with three sections: the stick drives, an overview of hubs and sticks
    ''' with serial numbers, and the drive assignments. TextBox23 is refreshed between steps, so the
    ''' report grows on screen while each helper runs.
    ''' </summary>
    Private Sub MenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem25.Click
        Dim text1, text2 As String
        Dim i, k As Integer
        Dim ha As String
        Dim ha_sp() As String
        Dim usbinfread As String
        Dim vid_hex As String
        Dim hersteller() As String
        Dim teil() As String
        Dim tex1() As String
        text1 = "USB-Info" & vbNewLine
        text1 = text1 & "###############" & vbNewLine & vbNewLine
        TextBox23.Visible = True
        TextBox23.Text = "Daten werden ermittelt" & vbNewLine & "###################################"
        TextBox23.Refresh()

        ' Physikal_Laufwerke is called before the per-drive lines are collected.
        Physikal_Laufwerke()
        ' A line from ld is added only for slots whose path currently exists. Empty or missing
        ' slots leave no line at all.
        If System.IO.Directory.Exists(laufwerk1.Text) = True Then text1 = text1 & ld("1", laufwerk1.Text)
        If System.IO.Directory.Exists(TextBox5.Text) = True Then text1 = text1 & ld("2", TextBox5.Text)
        If System.IO.Directory.Exists(TextBox8.Text) = True Then text1 = text1 & ld("3", TextBox8.Text)
        If System.IO.Directory.Exists(TextBox11.Text) = True Then text1 = text1 & ld("4", TextBox11.Text)
        If System.IO.Directory.Exists(TextBox35.Text) = True Then text1 = text1 & ld("5", TextBox35.Text)
        If System.IO.Directory.Exists(TextBox32.Text) = True Then text1 = text1 & ld("6", TextBox32.Text)
        If System.IO.Directory.Exists(TextBox29.Text) = True Then text1 = text1 & ld("7", TextBox29.Text)

        text1 = text1 & vbNewLine & "HUB Übersicht" & vbNewLine & "#################" & vbNewLine & vbNewLine
        TextBox23.Text = text1
        TextBox23.Refresh()
        ha = hub_ermitteln()
        ' The hub records come as one string. Each hub has five fields, and the fields are
        ' separated by "|#X#|".
        ha_sp = Split(ha, "|#X#|")
        ' The loop stops at UBound minus 1, which skips one trailing element left by a final
        ' separator. For example, two hubs give 11 elements, UBound is 10, and i takes the values
        ' 0 and 5. Only fields 0 to 2 of each record are shown.
        For i = 0 To UBound(ha_sp) - 1 Step 5
            ' The hub whose first field contains this ID is marked with "* ", and its third field
            ' goes into text2. If several hubs match, the last one wins.
            If InStr(UCase(ha_sp(i)), "VID_2001&PID_F103", CompareMethod.Text) > 0 Then
                text1 = text1 & "* " & ha_sp(i + 0) & " \ " & ha_sp(i + 1) & " \ " & ha_sp(i + 2) & vbNewLine
                text2 = ha_sp(i + 2)
            Else
                text1 = text1 & ha_sp(i + 0) & " \ " & ha_sp(i + 1) & " \ " & ha_sp(i + 2) & vbNewLine
            End If
        Next
        TextBox23.Text = text1
        TextBox23.Refresh()
        text1 = text1 & vbNewLine & vbNewLine & "Stick Übersicht S/N" & vbNewLine & "#################" & vbNewLine & vbNewLine
        ha = sticks_ermitteln()

        ha_sp = Split(ha, "|#X#|")
        k = 0
        For i = 0 To UBound(ha_sp) - 1 Step 4
            ' Stick records have four fields. A stick is listed only if its third field contains
            ' text2 followed by "-". If no hub matched above, text2 is Nothing and the test
            ' becomes simply a search for "-".
            If InStr(ha_sp(i + 2), text2 & "-", CompareMethod.Text) > 0 Then
                ' An empty fourth field means no serial number, so the "keine S/N" line is written
                ' instead of the SN# line.
                If UCase(ha_sp(i + 3)) = "" Then
                    ' The last character of field 2 maps to a fixed stick label: 1→3, 2→4, 3→6,
                    ' 4→7, 5→1, 6→2 and 7→5. For example, a field ending in "-5" is reported as
                    ' "Stick 1". Any other last character adds no label line.
                    If Strings.Right(ha_sp(i + 2), 1) = "1" Then text1 = text1 & "Stick 3  \ " & ha_sp(i + 1) & " \  SN#  keine S/N !! " & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "2" Then text1 = text1 & "Stick 4  \ " & ha_sp(i + 1) & " \  SN#  keine S/N !! " & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "3" Then text1 = text1 & "Stick 6  \ " & ha_sp(i + 1) & " \  SN#  keine S/N !! " & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "4" Then text1 = text1 & "Stick 7  \ " & ha_sp(i + 1) & " \  SN#  keine S/N !! " & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "5" Then text1 = text1 & "Stick 1  \ " & ha_sp(i + 1) & " \  SN#  keine S/N !! " & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "6" Then text1 = text1 & "Stick 2  \ " & ha_sp(i + 1) & " \  SN#  keine S/N !! " & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "7" Then text1 = text1 & "Stick 5  \ " & ha_sp(i + 1) & " \  SN#  keine S/N !! " & vbNewLine
                Else
                    If Strings.Right(ha_sp(i + 2), 1) = "1" Then text1 = text1 & "Stick 3  \ " & ha_sp(i + 1) & " \  SN# " & ha_sp(i + 3) & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "2" Then text1 = text1 & "Stick 4  \ " & ha_sp(i + 1) & " \  SN# " & ha_sp(i + 3) & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "3" Then text1 = text1 & "Stick 6  \ " & ha_sp(i + 1) & " \  SN# " & ha_sp(i + 3) & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "4" Then text1 = text1 & "Stick 7  \ " & ha_sp(i + 1) & " \  SN# " & ha_sp(i + 3) & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "5" Then text1 = text1 & "Stick 1  \ " & ha_sp(i + 1) & " \  SN# " & ha_sp(i + 3) & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "6" Then text1 = text1 & "Stick 2  \ " & ha_sp(i + 1) & " \  SN# " & ha_sp(i + 3) & vbNewLine
                    If Strings.Right(ha_sp(i + 2), 1) = "7" Then text1 = text1 & "Stick 5  \ " & ha_sp(i + 1) & " \  SN# " & ha_sp(i + 3) & vbNewLine
                End If
                ' The full first field of the record is printed indented below the label line.
                ' This field is also where the vendor ID is read from.
                text1 = text1 & "          " & ha_sp(i + 0) & vbNewLine
                ' The manufacturer lookup is only done when usb.inf sits next to the program. Its
                ' last-write time is shown so the reader can judge how current the table is.
                If System.IO.File.Exists(Application.StartupPath & "\usb.inf") = True Then
                    text1 = text1 & vbNewLine & " USB_INF Datei Stand : " & System.IO.File.GetLastWriteTime(Application.StartupPath & "\usb.inf") & vbNewLine & " (http://www.usb.org/developers/tools/comp_dump) " & vbNewLine & vbNewLine
                    ' The text between "VID_" and "&PID" is taken as the hex vendor ID. For
                    ' example, "VID_00FF&PID_1234" gives "00FF", which becomes 255 and is compared
                    ' as the string "255".
                    hersteller = Split(ha_sp(i), "VID_")
                    teil = Split(hersteller(1), "&PID")
                    vid_hex = HexToDec(teil(0))
                    ' usb.inf is read line by line through fixed handle 1. Each line holds a
                    ' decimal vendor ID, then "|", then the manufacturer name.
                    FileOpen(1, Application.StartupPath & "\usb.inf", OpenMode.Input)
                    While Not EOF(1)
                        usbinfread = LineInput(1)
                        tex1 = Split(usbinfread, "|")
                        If tex1(0) = vid_hex Then
                            text1 = text1 & "          Hersteller :" & tex1(1) & vbNewLine
                            ' On the first matching line, the jump skips the "unbekannt" fallback.
                            ' It still reaches FileClose, so handle 1 is released on both paths.
                            GoTo hersteller_gefunden
                        End If
                    End While
                    text1 = text1 & "          Hersteller : * unbekannt * " & vbNewLine
hersteller_gefunden:
                    FileClose(1)
                End If
            End If
        Next
        text1 = text1 & vbNewLine & "### Laufwerkszuordnung :"
        ' The drive assignment records are joined by the same separator. Here every element up to
        ' UBound is printed, including any empty one after a trailing separator.
        ha = laufwerk_ermitteln()
        ha_sp = Split(ha, "|#X#|")
        For i = 0 To UBound(ha_sp)
            text1 = text1 & vbNewLine & ha_sp(i)
        Next
        TextBox23.Text = text1
        TextBox23.Refresh()
    End Sub
    ''' <summary>
    ''' Converts a hex string to a number. It accepts a "0x" prefix, a "&amp;H" prefix or bare
    ''' digits, and turns all three into the "&amp;H" form that Val understands. For example,
    ''' "0x1F", "&amp;H1F" and "1F" all give 31.
    ''' </summary>
    Function HexToDec(ByVal HexValue As String) As Long
        ' With Resume Next, any conversion error leaves retval at its default of 0, so bad input
        ' returns 0 instead of raising an error.
        On Error Resume Next
        Dim retval As Long
        If UCase(Strings.Left(HexValue, 2)) = "0X" Then
            ' Mid from position 3 drops the two-character "0x" prefix before "&H" is added in
            ' front.
            retval = Val("&H" & Mid(HexValue, 3))
        ElseIf UCase(Strings.Left(HexValue, 2)) = "&H" Then
            retval = Val(HexValue)
        Else
            retval = Val("&H" & HexValue)
        End If
        HexToDec = retval
    End Function
#End Region

#Region " xxxxxBOILERPLATE-STUFFxxxxx"

#End Region

End Class
