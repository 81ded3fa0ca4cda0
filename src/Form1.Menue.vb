' Menu handlers and helpers for the main form. They load master data and scale the progress bars,
' reset counters, read USB mass-storage serials from the registry, print a hardware report, and
' check or write a license file built from SHA-512 hashes of those serials. usb_startkonfiguration
' fills the shared USB_SN array. seriennummer_save, the hardware report and regdat then use it to
' skip or list serials already known. startstick finds the license text, either locally or copied
' from a removable drive, and compares it with hashes of each registered serial; regdat writes
' such a hash to a target drive. Several routines reuse file number 1 and the form-wide
' sprachdatei strings.
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "_Menu"

    ''' <summary>
    ''' Timer2 stays off while the modal master-data dialog is open. The folder, file and byte
    ''' counters are zeroed so that masterdaten_ermitteln can refill them from the chosen folder.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim filenumber As Integer
        Dim file_in As String

        Timer2.Enabled = False 'Timer anhalten
        Dim masterForm As New master_erfassen
        masterForm.ShowDialog() 'Masterdaten von der Festplatte dem Form zuordnen
        masterForm.Dispose()

        Timer2.Enabled = True
        dateianzahl = 0
        dateispeicher = 0
        ordneranzahl = 0

        quellpfad = contentpfad & "\masterdaten\" & masterpfad
        ' The label drops masterpfad's last character, and file names are appended to quellpfad
        ' directly, so masterpfad is used as ending in a separator.
        Label20.Text = Strings.Left(masterpfad, Len(masterpfad) - 1)
        masterdaten_ermitteln(New DirectoryInfo(quellpfad))

        'HD Datei suchen
        If File.Exists(quellpfad & "ucb.img") And File.Exists(quellpfad & "ucb.img") Then
            ' When an image file exists, the copy counts as one item: folder count 0, file count
            ' 1, and CheckBox3 is disabled.
            Label47.Text = sprachdatei(69)
            CheckBox3.Enabled = False
            Label1.Text = ""
            If File.Exists(contentpfad & "\Masterdaten\" & masterpfad & "\ucb.info") Then
                filenumber = FreeFile() 'Diesen Dateinamen verwenden ; Neuste FileNummer aktivieren
                FileOpen(filenumber, contentpfad & "\Masterdaten\" & masterpfad & "\ucb.info", OpenMode.Input)
                Try
                    ' The first three lines of ucb.info are skipped and the fourth is taken as the
                    ' volume name. A shorter file makes LineInput raise, but Finally still closes
                    ' the file number.
                    file_in = LineInput(filenumber)
                    file_in = LineInput(filenumber)
                    file_in = LineInput(filenumber)
                    VolumeName = LineInput(filenumber)
                    Label1.Text = VolumeName
                Finally
                    FileClose(filenumber)
                End Try
            End If
            TextBox12.Text = 0
            TextBox13.Text = 1
        Else
            ' Without an image, the folder and file counts gathered by masterdaten_ermitteln are
            ' shown.
            Label47.Text = sprachdatei(71)
            CheckBox3.Enabled = True
            TextBox12.Text = ordneranzahl
            TextBox13.Text = dateianzahl
        End If

        ' The unit is picked by the digit count of the truncated byte total. The checks run in
        ' order, so the last match wins. Example: 1500000 has 7 digits, so MB is chosen and
        ' 1500000/1024/1024 shows 1.43. Thresholds are decimal digits while division is by 1024,
        ' so 1000 bytes shows as 0.98 KB.
        dateispeicher_ = Fix(dateispeicher)
        If Len(dateispeicher_) <= 3 Then
            Label18.Text = "Byte"
            TextBox14.Text = Format(dateispeicher, "0.00")
        End If
        If Len(dateispeicher_) > 3 Then
            Label18.Text = "KB"
            TextBox14.Text = Format((dateispeicher / 1024), "0.00")
        End If
        If Len(dateispeicher_) > 6 Then
            Label18.Text = "MB"
            TextBox14.Text = Format((dateispeicher / 1024) / 1024, "0.00")
        End If
        If Len(dateispeicher_) > 9 Then
            Label18.Text = "GB"
            TextBox14.Text = Format((dateispeicher / 1024) / 1024 / 1024, "0.00")
        End If
        ' A decimal comma produced by the current culture is turned into a point.
        TextBox14.Text = Replace(TextBox14.Text, ",", ".")

        TextBox12.Refresh()
        TextBox13.Refresh()
        TextBox14.Refresh()
        ProgressBar1.Minimum = 0
        ProgressBar2.Minimum = 0
        ProgressBar3.Minimum = 0
        ProgressBar4.Minimum = 0
        ProgressBar6.Minimum = 0
        ProgressBar7.Minimum = 0
        ProgressBar8.Minimum = 0
        ' Every bar gets the file count as its maximum; with an image present that maximum is 1.
        ' Int raises if TextBox13 holds no number.
        ProgressBar1.Maximum = Int(TextBox13.Text)
        ProgressBar2.Maximum = Int(TextBox13.Text)
        ProgressBar3.Maximum = Int(TextBox13.Text)
        ProgressBar4.Maximum = Int(TextBox13.Text)
        ProgressBar6.Maximum = Int(TextBox13.Text)
        ProgressBar7.Maximum = Int(TextBox13.Text)
        ProgressBar8.Maximum = Int(TextBox13.Text)
        ' Label1 is set again from VolumeName, so without a readable ucb.info it shows whatever
        ' VolumeName held before, not the empty text set above.
        Label1.Text = VolumeName
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles textbox14.TextChanged

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        zähler_reset()
    End Sub

    ''' <summary>
    ''' Sets the eight counter boxes to zero and removes counter.dat from the program folder if
    ''' present.
    ''' </summary>
    Private Sub zähler_reset()

        textbox15.Text = 0
        TextBox9.Text = 0
        TextBox6.Text = 0
        TextBox3.Text = 0
        TextBox1.Text = 0
        TextBox27.Text = 0
        TextBox30.Text = 0
        TextBox33.Text = 0

        ' Deletes counter.dat only when it exists.
        If File.Exists(Application.StartupPath & "\counter.dat") Then
            File.Delete(Application.StartupPath & "\counter.dat")
        End If
    End Sub

    ''' <summary>
    ''' Takes a snapshot of the USB storage serials listed when it runs. The usbstor enum key holds
    ''' a Count value and values named 0 to Count-1, each a device path; splitting on backslashes
    ''' and taking the third segment gives the serial, so A\B\C yields C.
    ''' </summary>
    Private Sub usb_startkonfiguration()
        Dim tmp1() As String

        Dim reg_wert As Long
        Dim reg_clss As Long


        ' If the key is missing, OpenSubKey returns Nothing and the following calls fail silently.
        ' reg_wert then stays 0 and USB_SN keeps its single empty element.
        On Error Resume Next

        ReDim USB_SN(0)

        'SN aus Reg lesen

        Dim RegObj As RegistryKey = Registry.LocalMachine
        RegObj = RegObj.OpenSubKey("system\currentcontrolset\services\usbstor\enum")

        'Zählen der SN
        reg_wert = RegObj.GetValue("Count")

        If reg_wert > 0 Then
            ' USB_SN is sized to exactly Count entries; with Count 0 the one empty element from
            ' the ReDim above remains.
            ReDim USB_SN(reg_wert - 1)
        End If
        For reg_clss = 0 To reg_wert - 1
            tmp1 = Split(RegObj.GetValue(reg_clss), "\")
            USB_SN(reg_clss) = tmp1(2)
        Next
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Appends a line to copybox.SN0 for each currently listed serial that is not in USB_SN. Each
    ''' line holds the time, the serial and the second path segment, separated by " ; ".
    ''' </summary>
    Private Sub seriennummer_save()
        Dim tmp1() As String

        Dim reg_wert As Long
        Dim reg_clss As Long
        Dim rgwrt As Long
        Dim finde As Byte
        On Error Resume Next

        'SN aus Reg lesen

        Dim RegObj As RegistryKey = Registry.LocalMachine
        RegObj = RegObj.OpenSubKey("system\currentcontrolset\services\usbstor\enum")

        reg_wert = RegObj.GetValue("Count")
        'SN erkennen
        For reg_clss = 0 To reg_wert - 1
            tmp1 = Split(RegObj.GetValue(reg_clss), "\")

            ' finde is a found flag for a linear search through USB_SN; a match skips the serial.
            finde = 0
            For rgwrt = 0 To UBound(USB_SN)
                If USB_SN(rgwrt) = tmp1(2) Then
                    finde = 1
                    Exit For
                End If
            Next rgwrt

            If finde = 1 Then Continue For

            'SN in Datei Schreiben
            FileOpen(1, (Application.StartupPath & "\copybox.SN0"), OpenMode.Append)
            PrintLine(1, Now() & " ; " & tmp1(2) & " ; " & tmp1(1))
            FileClose(1)
        Next reg_clss
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click

    End Sub

    ''' <summary>
    ''' Builds a text report in ListBox1 in this order: usbstor entries, the excluded USB_SN list,
    ''' usbhub entries with a check for one hardware ID, logical drives with their type, and USB
    ''' media from sticks_ermitteln.
    ''' </summary>
    Private Sub MenuItem6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Dim tmp1(), tmp2() As String

        Dim reg_wert As Long
        Dim reg_clss As Long
        Dim rgwrt As Long
        Dim drvPath As String

        Dim lng_Type As Integer
        Dim lng_i As Integer
        Dim USB_Kind() As String
        Dim USB_Port_Kind As String
        Dim USB_Ports() As String
        Dim reg_usbhub As String
        Dim reg_usbhub_cnt As Integer
        ' With Resume Next a failing line is skipped and the report carries on with the next
        ' section.
        On Error Resume Next

        'SN aus Reg lesen
        ListBox1.Items.Clear()
        ListBox1.Visible = True

        ''''''''' USB STORE '''''''''''

        Dim RegObj As RegistryKey = Registry.LocalMachine
        RegObj = RegObj.OpenSubKey("system\currentcontrolset\services\usbstor\enum")

        'Zählen der SN
        reg_wert = RegObj.GetValue("Count")
        ListBox1.Items.Add("#### Erkannte USB-Store Hardware ####")
        ListBox1.Items.Add(" ")
        If reg_wert = 0 Then
            ListBox1.Items.Add("Es wurde keine USB-Store Hardware gefunden")
        End If

        For reg_clss = 0 To reg_wert - 1
            tmp1 = Split(RegObj.GetValue(reg_clss), "\")
            tmp2 = Split(tmp1(1), "&")
            ListBox1.Items.Add(Format(reg_clss + 1, "00") & ".  S/N= " & tmp1(2) & vbTab & " Hersteller= " & tmp1(1))
        Next
        ListBox1.Items.Add(" ")
        ListBox1.Items.Add("#### Ausgeschlossene Hardware zur Registrysäuberung ####")
        ListBox1.Items.Add(" ")

        ' The empty test also covers the state usb_startkonfiguration leaves when no serials were
        ' read: one element holding an empty string.
        If UBound(USB_SN) < 0 OrElse (UBound(USB_SN) = 0 AndAlso USB_SN(0) = "") Then
            ListBox1.Items.Add("Es wurde keine USB-Store Hardware zum Ausschluss registriert")
        Else
            For reg_clss = 0 To UBound(USB_SN)
                ListBox1.Items.Add(Format(reg_clss + 1, "00") & ".  S/N= " & USB_SN(reg_clss))
            Next
        End If


        '''''''''''''''''''''' USB HUB '''''''''''''''''''''
        ListBox1.Items.Add(" ")
        ListBox1.Items.Add("#### USB-HUB ####")
        ListBox1.Items.Add(" ")

        Dim RegHUB As RegistryKey = Registry.LocalMachine
        RegHUB = RegHUB.OpenSubKey("system\currentcontrolset\services\usbhub\enum")

        'Zählen der HUB-Einträge
        reg_wert = RegHUB.GetValue("Count")
        reg_usbhub_cnt = 0
        For reg_clss = 0 To reg_wert - 1
            reg_usbhub = RegHUB.GetValue(reg_clss)
            ListBox1.Items.Add(Format(reg_clss + 1, "00") & ".  " & reg_usbhub)
            ' The match ignores case through UCase. reg_usbhub_cnt only records whether any entry
            ' matched.
            If InStr(UCase(reg_usbhub), "VID_2001&PID_F103") > 0 Then reg_usbhub_cnt = 1
        Next

        If reg_usbhub_cnt = 0 Then
            ListBox1.Items.Add("*** valsaRex-HUB konnte nicht gefunden werden")
        Else
            ListBox1.Items.Add("**  valsaRex-HUB wurde erkannt")
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ListBox1.Items.Add(" ")
        ListBox1.Items.Add("#### Laufwerke ####")
        ListBox1.Items.Add(" ")

        For Each drvPath In System.Environment.GetLogicalDrives
            ' Only the drive letter is kept and rebuilt as letter, colon, backslash before asking
            ' GetDriveType for the type code.
            lng_Type = GetDriveType(Strings.Left(drvPath, 1) & ":\")
            If lng_Type = 0 Then ListBox1.Items.Add(drvPath & " - unbekannt")
            If lng_Type = 1 Then ListBox1.Items.Add(drvPath & " - kein Hauptverzeichnis")
            If lng_Type = 2 Then ListBox1.Items.Add(drvPath & " - Wechselmedium")
            If lng_Type = 3 Then ListBox1.Items.Add(drvPath & " - Festplatte")
            If lng_Type = 5 Then ListBox1.Items.Add(drvPath & " - CD/DVD Laufwerk")
            If lng_Type = 4 Then ListBox1.Items.Add(drvPath & " - Netzlaufwerk")
            If lng_Type = 6 Then ListBox1.Items.Add(drvPath & " - RAM-Disk")
        Next drvPath


        ListBox1.Items.Add(" ")
        ListBox1.Items.Add("USB Medien ")

        USB_Port_Kind = sticks_ermitteln()
        ' The sticks_ermitteln text is split on its separator and read in groups of four fields,
        ' printing the third as port and the first after it. With 8 fields (UBound 7) the loop
        ' visits 0 and 4.
        USB_Ports = Split(USB_Port_Kind, "|#X#|")

        lng_i = 0
        For lng_Type = 0 To UBound(USB_Ports) - 1 Step 4
            ListBox1.Items.Add("Port: " & USB_Ports(lng_Type + 2) & " - " & USB_Ports(lng_Type))
        Next lng_Type

        Exit Sub

        'Weiter im Text
        ListBox1.Items.Add("Es konnten nicht alle Daten ermittelt werden")
        ListBox1.Items.Add(Err.Description)

    End Sub

    ''' <summary>
    ''' Startup license check. It reads the registered serials into dat, then takes the last token
    ''' of copybox.dat in the program folder as the license. If that file is missing or holds "$$$",
    ''' it copies copybox.dat from the first removable drive that has one and reads again. Without a
    ''' match the program ends unless oem_ is 2.
    ''' </summary>
    Private Sub startstick()
        Dim lizenz As String
        Dim tmp1() As String
        Dim reg_wert As Long
        Dim reg_clss As Long

        Dim drvPath As String
        Dim lng_Type As Integer
        Dim tmp2() As Byte
        Dim tmp3() As Byte
        Dim pinhash1 As String
        Dim lc As Integer
        Dim pinhash As String
        Dim pinhash_neu As String
        Dim rgwrt As Integer


        Dim schlüssel As RegistryKey
        Dim dataleser() As Byte
        Dim sha As System.Security.Cryptography.SHA512Managed
        Dim uu, myi As Integer
        Dim dat() As String

        rgwrt = 0


        ' Any runtime error jumps to fehler2, which shows the message and ends the program unless
        ' oem_ is 2.
        On Error GoTo fehler2
        ReDim dat(0)

        'SN aus Reg lesen

        schlüssel = Registry.LocalMachine.OpenSubKey("system\currentcontrolset\services\usbstor\enum")

        'Zählen der SN
        reg_wert = schlüssel.GetValue("Count")
        If reg_wert > 0 Then
            ReDim dat(reg_wert - 1)
        End If

        'SN auslesen
        For reg_clss = 0 To reg_wert - 1
            tmp1 = Split(schlüssel.GetValue(reg_clss), "\")
            dat(reg_clss) = tmp1(2)
        Next


fehler:
        'Lizenzdatei suchen
        Do  'USB Sticks durchsuchen
            If File.Exists(Application.StartupPath & "\copybox.dat") Then
                FileOpen(1, (Application.StartupPath & "\copybox.dat"), OpenMode.Input)
                Do Until EOF(1)
                    Input(1, lizenz)
                Loop
                FileClose(1)
                cb_key = lizenz
                If lizenz = "$$$" Then GoTo pin_stick
                rgwrt = rgwrt + 1
                GoTo weiter2
            End If

pin_stick:
            'Sticklizenz auslesen
            For Each drvPath In System.Environment.GetLogicalDrives
                lng_Type = GetDriveType(Strings.Left(drvPath, 1) & ":\")
                If lng_Type = 2 Then
                    If File.Exists(Strings.Left(drvPath, 1) & ":\" & "\copybox.dat") Then
                        File.Copy(Strings.Left(drvPath, 1) & ":\" & "\copybox.dat", Application.StartupPath & "\copybox.dat", True)
                        ' After the copy, control goes back into the Do loop so the local file is
                        ' read again.
                        GoTo fehler
                    End If
                End If
            Next drvPath
            Exit Do
        Loop

        ' This point is reached through Exit Do, when no removable drive supplied a license file.
        If oem_ = 2 Then GoTo weiter2
        MsgBox(sprachdatei(43))
        End
weiter2:
        ' When the registry lists no serials, the routine returns here without comparing any hash.
        lizenz_pin = lizenz
        pinhash = ""

        If reg_wert = 0 Then
            Exit Sub
        End If

        'Lizenz suchen
        For reg_clss = 0 To UBound(dat)

            ' For a serial of length n, tmp2 holds n+3 bytes and tmp3 n+4. After the copy loop lc
            ' is n+1, so index n stays zero and the fixed bytes follow. Example: serial AB gives
            ' tmp2 = 65,66,0,86,50 and tmp3 = 65,66,0,86,50,43.
            ReDim tmp2(Len(dat(reg_clss)) + 2)
            ReDim tmp3(Len(dat(reg_clss)) + 3)
            pinhash1 = ""
            pinhash = ""

            For lc = 1 To Len(dat(reg_clss))
                tmp2(lc - 1) = Asc(Mid(dat(reg_clss), lc, 1))
                tmp3(lc - 1) = tmp2(lc - 1)
            Next lc

            tmp2(lc) = 86
            tmp2(lc + 1) = 50
            tmp3(lc) = 86
            tmp3(lc + 1) = 50
            tmp3(lc + 2) = 43
            sha = New System.Security.Cryptography.SHA512Managed()
            dataleser = sha.ComputeHash(tmp2)

            ' The hash becomes decimal text by joining each byte's value without separators, e.g.
            ' bytes 7, 200, 15 give 720015. The loop stops at UBound, so only the first 63 of the
            ' 64 bytes are used.
            For myi = 1 To UBound(dataleser)
                pinhash1 = pinhash1 & dataleser(myi - 1)
            Next myi


            dataleser = sha.ComputeHash(tmp3)

            For myi = 1 To UBound(dataleser)
                pinhash = pinhash & dataleser(myi - 1)
            Next myi

            ' A match with either variant accepts the license and stores that serial in lizenz_nr.
            ' If no serial matches, control falls through to fehler2.
            If pinhash1 = lizenz Or pinhash = lizenz Then
                lizenz_nr = dat(reg_clss)
                Exit Sub
            End If

        Next reg_clss
fehler2:
        If oem_ = 2 Then Exit Sub
        MsgBox(sprachdatei(43))
        End

    End Sub

    ''' <summary>
    ''' Writes copybox.dat to drv for each registered serial not in USB_SN, overwriting the same
    ''' file each time, so the last such serial wins. The result is that last hash text, or empty if
    ''' none qualified. drv is joined directly with the file name, so it must end with a separator.
    ''' </summary>
    Private Function regdat(ByVal drv As String, ByVal version As String) As String
        Dim schlüssel As RegistryKey

        Dim tmp1() As String
        Dim reg_wert As Long
        Dim reg_clss As Long
        Dim console As String
        Dim invalue As String
        Dim tmp2() As Byte
        Dim rgwrt As Integer
        Dim pinhash As String
        Dim lc As Integer
        Dim datafile As String
        Dim dateiname As String
        Dim dateif As String
        Dim dateiv As String
        Dim stream As FileStream
        Dim dat() As String
        Dim sha As System.Security.Cryptography.SHA512Managed
        Dim dataleser() As Byte
        Dim myi As Integer

        On Error GoTo endedrvlic
        If drv = "" Then
            MsgBox("Es wurde kein Ziellaufwerk angegeben. Copybox.dat kann nicht geschrieben werden")
            Exit Function
        End If

        ReDim dat(0)
        'SN aus Reg lesen

        schlüssel = Registry.LocalMachine.OpenSubKey("system\currentcontrolset\services\usbstor\enum")

        'Zählen der SN
        reg_wert = schlüssel.GetValue("Count")

        If reg_wert > 2 Then

        End If
        If reg_wert > 0 Then
            ReDim dat(reg_wert - 1)
        End If

        'SN auslesen
        For reg_clss = 0 To reg_wert - 1
            tmp1 = Split(schlüssel.GetValue(reg_clss), "\")
            dat(reg_clss) = tmp1(2)
        Next

        If reg_wert = 0 Then

        Else

            'Lizenz für jeden erkannten Stick ausgeben
            For reg_clss = 0 To UBound(dat)
                For rgwrt = 0 To UBound(USB_SN)

                    ' Serials excluded in USB_SN jump to verwerfen, which is the loop's Next, so
                    ' nothing is written for them.
                    If USB_SN(rgwrt) = dat(reg_clss) Then GoTo verwerfen
                Next rgwrt

                ' A serial containing & only triggers a warning; its hash is still written.
                If InStr(dat(reg_clss), "&") > 0 Then
                    MsgBox("Achtung der Stick hat keine feste S/N  : " & dat(reg_clss) & " Bitte tauschen !!")
                End If

                ' With version 2+ the buffer matches startstick's tmp3 layout: the characters, a
                ' zero byte, then three fixed bytes. Other versions hash the characters plus one
                ' zero byte.
                If version = "2+" Then
                    ReDim tmp2(Len(dat(reg_clss)) + 3)
                Else
                    ReDim tmp2(Len(dat(reg_clss)))
                End If

                pinhash = ""
                For lc = 1 To Len(dat(reg_clss))
                    tmp2(lc - 1) = Asc(Mid(dat(reg_clss), lc, 1))
                Next lc
                If version = "2+" Then
                    tmp2(lc) = 86
                    tmp2(lc + 1) = 50
                    If version = "2+" Then tmp2(lc + 2) = 43
                End If

                sha = New System.Security.Cryptography.SHA512Managed()
                dataleser = sha.ComputeHash(tmp2)

                For myi = 1 To UBound(dataleser)
                    pinhash = pinhash & dataleser(myi - 1)
                Next myi

                regdat = pinhash
                ' The attribute is reset to Archive before deleting, because File.Delete fails on
                ' a read-only file, and the file is left read-only after each write.
                If System.IO.File.Exists(drv & "copybox.dat") = True Then
                    System.IO.File.SetAttributes(drv & "copybox.dat", System.IO.FileAttributes.Archive)
                    System.IO.File.Delete(drv & "copybox.dat")
                End If
                'Datei .Dat schreiben
                FileOpen(1, (drv & "copybox.dat"), OpenMode.Output)
                PrintLine(1, pinhash)
                FileClose(1)
                System.IO.File.SetAttributes(drv & "copybox.dat", System.IO.FileAttributes.ReadOnly)
verwerfen:
            Next
        End If

        Exit Function
' On error a message is shown and the function returns whatever regdat held at that point.
endedrvlic:
        MsgBox("Copybox.dat konnte nicht geschrieben werden! " & Err.Description)

    End Function

    ''' <summary>
    ''' Switches the interface to German. It writes the language file name to language.dat, loads
    ''' each line into sprachdatei starting at index 1, so line n becomes sprachdatei(n), then calls
    ''' sprache_visualisieren. If the file is missing, only a message appears, but
    ''' sprache_visualisieren still runs.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        Dim line As String
        Dim i As Integer
        Dim sprachenname As String = "german1.dat"
        Dim sprachdateiVorhanden As Boolean = False

        On Error GoTo ende
        ' The copy format is read from Label47 before the strings are reloaded, while the label
        ' still matches entries 69 to 71 of the current language.
        If Label47.Text = sprachdatei(69) Then kopyformat = 69
        If Label47.Text = sprachdatei(70) Then kopyformat = 70
        If Label47.Text = sprachdatei(71) Then kopyformat = 71

        i = 1
        If File.Exists(Application.StartupPath & "\" & sprachenname) Then
            FileOpen(1, (Application.StartupPath & "\language.dat"), OpenMode.Output)
            PrintLine(1, sprachenname)
            FileClose(1)
            FileOpen(1, (Application.StartupPath & "\" & sprachenname), OpenMode.Input)
            Do Until EOF(1)
                line = LineInput(1)
                sprachdatei(i) = line
                i = i + 1
            Loop
            FileClose(1)
            MenuItem10.Checked = True
            MenuItem11.Checked = False
        Else
            MsgBox("error no languagedata")
        End If

        sprache_visualisieren()
        Exit Sub

        'Weiter im Text
ende:
        MsgBox(Err.Description)
    End Sub

#End Region
End Class
