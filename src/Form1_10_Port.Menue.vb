' Handles the copy form's menu and button actions. It reloads drive names from copybox.ini after
' the configuration dialog, loads a chosen master set and sizes its counters and progress bars,
' resets the copy counters, and lists USB storage, hub and drive details. Several routines read
' the USBSTOR enumeration key: each numbered value there is a device instance path, whose second
' and third backslash-separated parts are used as vendor text and serial. usb_startkonfiguration
' fills USB_SN with the serials present when it runs, and seriennummer_save and the diagnostic
' list compare against it. startstick reads a key from copybox.dat, which may first be copied from
' a removable drive, and accepts it only if it matches a SHA-512 string built from an attached
' device's serial; otherwise the program ends unless oem_ is 2.
Imports System.IO
Imports System.Threading
Imports System.Security
Imports Microsoft.Win32
Imports System.Security.Cryptography

Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

#Region " Windows-Formular-Designer generierter Code "

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents textbox14 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Shared totals of files, folders and bytes for the selected master set; they are zeroed
    ''' before masterdaten_ermitteln runs and read after it returns.
    ''' </summary>
    Public Shared dateianzahl, ordneranzahl, dateispeicher As Double
    Public Shared dateispeicher_ As String
    ''' <summary>
    ''' ANSI kernel32 call that takes a root path such as "E:\" and returns 0 for unknown, 1 for no
    ''' root, 2 for removable, 3 for fixed, 4 for network, 5 for CD/DVD and 6 for RAM disk.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal RootDir As String) As Integer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer

#End Region
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim zeile As String
        Dim teile() As String
        Dim konfig As New konfiguration
        Dim f As Boolean
        Dim nr As Integer()
        ' The drive names are reread from the ini only after the configuration dialog closes, so
        ' the ten fields show whatever that dialog saved.
        konfig.ShowDialog()
        konfig.Dispose()

        f = File.Exists(System.Windows.Forms.Application.StartupPath & "\copybox.ini")
        If f = True Then
            FileOpen(1, System.Windows.Forms.Application.StartupPath & "\copybox.ini", OpenMode.Input)
            Try
            Do While Not EOF(1)
                ' Input reads comma-delimited fields, so a value containing a comma is split
                ' across two reads.
                Input(1, zeile)
                ' A line without "=" leaves teile with one element, and teile(1) then throws; the
                ' Finally still closes file 1 before the error propagates.
                teile = Split(zeile, "=")

                ' Keys are trimmed and upper-cased, so "laufwerk 1 = X" matches as well. The whole
                ' key is compared, so "LAUFWERK 10" never also matches "LAUFWERK 1".
                f = (UCase(Trim(teile(0))) = "LAUFWERK 1")
                If f = True Then
                    laufwerk1.Text = Trim(teile(1))
                End If


                f = (UCase(Trim(teile(0))) = "LAUFWERK 2")
                If f = True Then
                    TextBox5.Text = Trim(teile(1))
                End If


                f = (UCase(Trim(teile(0))) = "LAUFWERK 3")
                If f = True Then
                    TextBox8.Text = Trim(teile(1))
                End If

                f = (UCase(Trim(teile(0))) = "LAUFWERK 4")
                If f = True Then
                    TextBox11.Text = Trim(teile(1))

                End If

                f = (UCase(Trim(teile(0))) = "LAUFWERK 5")
                If f = True Then
                    TextBox35.Text = Trim(teile(1))
                End If
                f = (UCase(Trim(teile(0))) = "LAUFWERK 6")
                If f = True Then

                    TextBox32.Text = Trim(teile(1))
                End If


                f = (UCase(Trim(teile(0))) = "LAUFWERK 7")
                If f = True Then
                    TextBox29.Text = Trim(teile(1))
                End If


                f = (UCase(Trim(teile(0))) = "LAUFWERK 8")
                If f = True Then
                    TextBox25.Text = Trim(teile(1))
                End If


                f = (UCase(Trim(teile(0))) = "LAUFWERK 9")
                If f = True Then
                    TextBox21.Text = Trim(teile(1))
                End If


                f = (UCase(Trim(teile(0))) = "LAUFWERK 10")
                If f = True Then
                    TextBox18.Text = Trim(teile(1))
                End If

            Loop
            Finally
            ReDim nr(0)
            nr(0) = 1
            FileClose(nr)
            End Try
        End If
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim masterz As String
        Dim dateinummer As Integer
        Dim f As Boolean
        ' The timer is stopped while the master dialog is open and restarted before the new set is
        ' evaluated.
        Timer2.Enabled = False

        Dim master As New master_erfassen
        master.ShowDialog()
        master.Dispose()

        Timer2.Enabled = True
        dateianzahl = 0
        dateispeicher = 0
        ordneranzahl = 0
        quellpfad = contentpfad + "\masterdaten\" + masterpfad
        ' Drops the last character of masterpfad, which acts as a trailing separator; the
        ' File.Exists checks below rely on that separator, because quellpfad & "ucb.img" adds none
        ' of its own.
        Label20.Text = Strings.Left(masterpfad, Len(masterpfad) - 1)
        masterdaten_ermitteln(New IO.DirectoryInfo(quellpfad))
        f = File.Exists(quellpfad & "ucb.img") And File.Exists(quellpfad & "ucb.img")
        ' An image master (ucb.img present) is shown as one item: 0 folders and 1 file, so every
        ' progress bar below gets a maximum of 1.
        If f = True Then



            Label47.Text = sprachdatei(69)
            CheckBox3.Enabled = False

            Label1.Text = ""

            f = File.Exists(contentpfad & "\Masterdaten\" & masterpfad & "\ucb.info")
            If f = True Then
                dateinummer = FreeFile()
                FileOpen(dateinummer, contentpfad & "\Masterdaten\" & masterpfad & "\ucb.info", OpenMode.Input)
                Try
                    ' The first three lines of ucb.info are skipped; the fourth holds the volume
                    ' name.
                    masterz = LineInput(dateinummer)
                    masterz = LineInput(dateinummer)
                    masterz = LineInput(dateinummer)
                    VolumeName = LineInput(dateinummer)
                    Label1.Text = VolumeName
                Finally
                    Dim nr(0) As Integer
                    nr(0) = dateinummer
                    FileClose(nr)
                End Try

            End If

            TextBox12.Text = 0
            TextBox13.Text = 1


        Else
            ' A folder master shows the folder and file counts gathered by masterdaten_ermitteln.
            Label47.Text = sprachdatei(71)
            CheckBox3.Enabled = True
            TextBox12.Text = ordneranzahl
            TextBox13.Text = dateianzahl
        End If


        ' Fix truncates the byte total, and its string length counts its digits, which selects the
        ' unit below.
        dateispeicher_ = Fix(dateispeicher)

        ' The checks run in order, and each later one overwrites the earlier result. For 1,500,000
        ' bytes there are 7 digits, so KB is set first and then replaced by MB, giving
        ' 1500000/1048576 = 1.43. 999 bytes stays in Byte, while 1000 bytes gives 0.98 KB.
        f = (Len(dateispeicher_) <= 3)
        If f = True Then
            Label18.Text = "Byte"
            textbox14.Text = Format(dateispeicher, "0.00")

        End If


        f = (Len(dateispeicher_) > 3)
        If f = True Then
            Label18.Text = "KB"
            textbox14.Text = Format(dateispeicher / 1024, "0.00")

        End If


        f = (Len(dateispeicher_) > 6)
        If f = True Then
            Label18.Text = "MB"
            textbox14.Text = Format(dateispeicher / 1024 / 1024, "0.00")

        End If


        f = (Len(dateispeicher_) > 9)
        If f = True Then
            Label18.Text = "GB"
            textbox14.Text = Format(dateispeicher / 1024 / 1024 / 1024, "0.00")

        End If

        ' Format follows the current culture, so a comma decimal separator is turned into a dot
        ' for display.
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
        ' Each bar's maximum is the file count (or 1 for an image), so the bars advance one step
        ' per copied file.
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

        ' In the folder case this shows whatever VolumeName last held, because only the image
        ' branch reads it.
        Label1.Text = VolumeName

    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles textbox14.TextChanged

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        zähler_reset()
    End Sub
    Private Sub zähler_reset()
        textbox15.Text = 0

        TextBox9.Text = 0

        TextBox6.Text = 0
        TextBox3.Text = 0
        TextBox1.Text = 0

        TextBox27.Text = 0
        TextBox30.Text = 0
        TextBox33.Text = 0

        TextBox22.Text = 0
        TextBox19.Text = 0
        TextBox16.Text = 0
        ' Deleting counter.dat keeps the reset from being undone by the saved counts.
        If File.Exists(System.Windows.Forms.Application.StartupPath & "\counter.dat") Then File.Delete(System.Windows.Forms.Application.StartupPath & "\counter.dat")

    End Sub
    Private Sub usb_startkonfiguration()
        ' Any failing statement is skipped. If the key is missing, seriennummer stays 0 and USB_SN
        ' keeps its single empty element.
        On Error Resume Next
        Dim temp() As String
        Dim reg As RegistryKey
        ' USB_SN holds the serials seen at this point, and the later routines treat them as the
        ' excluded list.
        ReDim USB_SN(0)

        Dim seriennummer As Long
        Dim zahl As Integer


        reg = Registry.LocalMachine.OpenSubKey("system\currentcontrolset\services\usbstor\enum")
        seriennummer = reg.GetValue("Count")
        If seriennummer > 0 Then ReDim USB_SN(seriennummer - 1)

        For zahl = 0 To seriennummer - 1 ' count of USB Mass_Storage found
            temp = Split(reg.GetValue(zahl), "\")
            ' Each value looks like "USB\vendor-product\serial", so part 2 is the serial.
            USB_SN(zahl) = temp(2)

        Next

    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub seriennummer_save()
        On Error Resume Next
        Dim temp() As String
        Dim reg As RegistryKey


        Dim seriennummer As Int64, zahl As Integer, zahl1 As Int64


        reg = Registry.LocalMachine.OpenSubKey("system\currentcontrolset\services\usbstor\enum")
        seriennummer = reg.GetValue("Count")
        For zahl = 0 To seriennummer - 1 ' count of USB Mass_Storage found
            temp = Split(reg.GetValue(zahl), "\")
            For zahl1 = 0 To UBound(USB_SN)
                ' A serial already in USB_SN jumps past the append, so only devices not seen at
                ' startup are logged.
                If USB_SN(zahl1) = temp(2) Then GoTo ein
            Next
            FileOpen(1, System.Windows.Forms.Application.StartupPath & "\copybox.SN0", OpenMode.Append)
            ' Appends one line per new device: timestamp, serial and the vendor/product part.
            PrintLine(1, Now & " ; " & temp(2) & " ; " & temp(1))
            FileClose(1)
ein:
        Next




    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click

    End Sub

    Private Sub MenuItem6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ' Errors are skipped here too, so a missing key or malformed value only leaves its section
        ' incomplete.
        On Error Resume Next
        ListBox1.Items.Clear()
        ListBox1.Visible = True
        Dim temp() As String, temp2() As String
        Dim reg As RegistryKey
        Dim seriennummer As Int64
        Dim weiter, zahl As Integer
        Dim buchstabe As String
        Dim laufwerktyp As Integer
        Dim ausgabe() As String
        Dim i As Integer
        ' First USB Registry
        reg = Registry.LocalMachine.OpenSubKey("system\currentcontrolset\services\usbstor\enum")
        seriennummer = reg.GetValue("Count")



        ListBox1.Items.Add("#### Erkannte USB-Store Hardware ####")
        ListBox1.Items.Add(" ")
        If seriennummer = 0 Then ListBox1.Items.Add("Es wurde keine USB-Store Hardware gefunden")

        For zahl = 0 To seriennummer - 1 ' count of USB Mass_Storage found
            temp = Split(reg.GetValue(zahl), "\")
            temp2 = Split(temp(1), "&")
            ListBox1.Items.Add(Format(zahl + 1, "00") & ".  S/N= " & temp(2) & vbTab & " Hersteller= " & temp(1))
        Next

        ListBox1.Items.Add(" ")
        ListBox1.Items.Add("#### Ausgeschlossene Hardware zur Registrysäuberung ####")
        ListBox1.Items.Add(" ")
        ' The single empty element left by usb_startkonfiguration counts as no exclusions.
        If UBound(USB_SN) < 0 OrElse (UBound(USB_SN) = 0 AndAlso USB_SN(0) = "") Then
            ListBox1.Items.Add("Es wurde keine USB-Store Hardware zum Ausschluss registriert")
        Else
            For zahl = 0 To UBound(USB_SN)
                ListBox1.Items.Add(Format(zahl + 1, "00") & ".  S/N= " & USB_SN(zahl))
            Next
        End If

        ' 2 Registry
        ListBox1.Items.Add(" ")
        ListBox1.Items.Add("#### USB-HUB ####")
        ListBox1.Items.Add(" ")

        reg = Registry.LocalMachine.OpenSubKey("system\currentcontrolset\services\usbhub\enum")
        seriennummer = reg.GetValue("Count")
        weiter = 0
        For zahl = 0 To seriennummer - 1 ' count of USB HUB's found
            buchstabe = reg.GetValue(zahl)
            ListBox1.Items.Add(Format(zahl + 1, "00") & ".  " & buchstabe)
            ' weiter becomes 1 if any hub entry contains this ID, case-insensitively, which
            ' selects the message below.
            If InStr(UCase(buchstabe), "VID_2001&PID_F103") > 0 Then weiter = 1

        Next
        If weiter = 0 Then
            ListBox1.Items.Add("*** valsaRex-HUB konnte nicht gefunden werden")
        Else
            ListBox1.Items.Add("**  valsaRex-HUB wurde erkannt")
        End If


        ' 3. Laufwerke
        Dim vbLaufwerke As String
        ListBox1.Items.Add(" ")
        ListBox1.Items.Add("#### Laufwerke ####")
        ListBox1.Items.Add(" ")
        For Each vbLaufwerke In Environment.GetLogicalDrives
            buchstabe = Strings.Left(vbLaufwerke, 1) & ":\"
            ' Only the first letter of each logical drive is used to build the root path passed to
            ' GetDriveType.
            laufwerktyp = GetDriveType(buchstabe)
            If laufwerktyp = 0 Then ListBox1.Items.Add(vbLaufwerke & " - unbekannt")
            If laufwerktyp = 1 Then ListBox1.Items.Add(vbLaufwerke & " - kein Hauptverzeichnis")
            If laufwerktyp = 2 Then ListBox1.Items.Add(vbLaufwerke & " - Wechselmedium")
            If laufwerktyp = 3 Then ListBox1.Items.Add(vbLaufwerke & " - Festplatte")
            If laufwerktyp = 5 Then ListBox1.Items.Add(vbLaufwerke & " - CD/DVD Laufwerk")
            If laufwerktyp = 4 Then ListBox1.Items.Add(vbLaufwerke & " - Netzlaufwerk")
            If laufwerktyp = 6 Then ListBox1.Items.Add(vbLaufwerke & " - RAM-Disk")
        Next
        ' 4 Sticks ermitteln
        Dim stick As String
        ListBox1.Items.Add(" ")
        ListBox1.Items.Add("USB Medien ")
        stick = sticks_ermitteln()
        ' sticks_ermitteln returns fields separated by "|#X#|" in groups of four, with field 0 as
        ' the medium and field 2 as the port. For "A|#X#|b|#X#|3|#X#|d|#X#|" the split gives 5
        ' elements, and the loop prints "Port: 3 - A" once.
        ausgabe = Split(stick, "|#X#|")
        i = 0
        For zahl = 0 To UBound(ausgabe) - 1 Step 4
            ListBox1.Items.Add("Port: " & ausgabe(zahl + 2) & " - " & ausgabe(zahl))

        Next
        Exit Sub
    End Sub
    Private Sub startstick()
        ' Any runtime error jumps to fehler, which ends the program unless oem_ is 2.
        On Error GoTo fehler
        Dim temp() As String
        Dim reg As RegistryKey
        Dim seriennummer As Int64
        Dim zahl, zahl1 As Integer
        ' Serials of all enumerated USB storage devices are collected as candidates for the key
        ' check below.
        Dim seriennummern(0) As String

        reg = Registry.LocalMachine.OpenSubKey("system\currentcontrolset\services\usbstor\enum")
        seriennummer = reg.GetValue("Count")
        If seriennummer > 0 Then ReDim seriennummern(seriennummer - 1)

        For zahl = 0 To seriennummer - 1 ' count of USB Mass_Storage found
            temp = Split(reg.GetValue(zahl), "\")
            seriennummern(zahl) = temp(2)

        Next

        Dim pfad As String
        Dim fstyp As Integer
        Dim kdatei As String

        ' The loop reruns after copying copybox.dat from a removable drive, so the copied file is
        ' read on the next pass.
        Do


            If File.Exists(System.Windows.Forms.Application.StartupPath & "\copybox.dat") Then
                FileOpen(1, System.Windows.Forms.Application.StartupPath & "\copybox.dat", OpenMode.Input)
                ' Only the last field read from copybox.dat stays in kdatei.
                Do While Not EOF(1)
                    Input(1, kdatei)

                Loop
                Dim dat(0) As Integer

                dat(0) = 1
                FileClose(dat)
                cb_key = kdatei
                ' "$$$" in the local file triggers the search of removable drives; any other value
                ' is taken as the key and goes straight to the check.
                If kdatei = "$$$" Then
                    GoTo weiter1
                Else
                    GoTo ende
                End If
            End If

weiter1:

            For Each pfad In Environment.GetLogicalDrives
                fstyp = GetDriveType(Strings.Left(pfad, 1) & ":\")
                If fstyp = 2 Then
                    If File.Exists(Strings.Left(pfad, 1) & ":\\copybox.dat") = True Then
                        File.Copy(Strings.Left(pfad, 1) & ":\\copybox.dat", System.Windows.Forms.Application.StartupPath & "\copybox.dat", True)
                        GoTo neu
                    End If
                End If
            Next
            ' Reached when no removable drive has copybox.dat in its root; unless oem_ is 2, a
            ' message is shown and the program terminates.
            Exit Do

neu:

        Loop

        If oem_ = 2 Then GoTo ein2


        MsgBox(sprachdatei(43))
        End
ende:
ein2:

        lizenz_pin = kdatei
        If seriennummer = 0 Then
        Else
            ' Verschlüsselungsprüfung des Dongles

            For zahl = 0 To UBound(seriennummern)
                Dim sha1 As SHA512Managed
                Dim wort As String
                ' The array holds the serial's characters followed by the three suffix bytes.
                ' After the copy loop, zahl1 equals length+1; for serial "AB" the letters fill 0
                ' and 1, the suffix fills 3 to 5, and index 2 stays 0.
                Dim Bytecrypt(Len(seriennummern(zahl)) + 3) As Byte
                wort = ""
                For zahl1 = 1 To Len(seriennummern(zahl))
                    Bytecrypt(zahl1 - 1) = Asc(Mid(seriennummern(zahl), zahl1, 1))
                Next
                Bytecrypt(zahl1) = Asc("V")
                Bytecrypt(zahl1 + 1) = Asc("2")
                Bytecrypt(zahl1 + 2) = Asc("+")
                sha1 = New SHA512Managed()
                Dim db() As Byte
                db = sha1.ComputeHash(Bytecrypt)
                ' Each hash byte is appended as an unpadded decimal number, so bytes 7 and 200
                ' become "7200". The loop covers indexes 0 to UBound-1, which is the first 63 of
                ' the 64 SHA-512 bytes.
                For zahl1 = 1 To UBound(db)
                    wort = wort & db(zahl1 - 1)
                Next
                ' A match records the serial of the device that produced the key and returns, and
                ' that return is the only way to leave normally when a key is checked.
                If wort = kdatei Then
                    lizenz_nr = seriennummern(zahl)

                    Exit Sub

                End If
            Next

        End If


' Reached after any error, when no serial matches, or when no USB storage device is enumerated.
fehler:
        If oem_ = 2 Then Exit Sub
        MsgBox(sprachdatei(43))
        End

    End Sub


End Class
