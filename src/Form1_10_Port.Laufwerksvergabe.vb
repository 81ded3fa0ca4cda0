' Assigns the drive letters of USB sticks to ten on-screen port boxes, P1 to P10, either from a
' drive.ini file or by matching hub, stick and drive listings. Without the ini file,
' hub_ermitteln's records identify the hub type by vendor/product ID and give its location paths.
' sticks_ermitteln's records are matched against those paths to get each stick's serial and port
' code. laufwerk_ermitteln's records then link serials to drive letters, and Get_USB_Information2
' supplies the physical drive number. A final section writes each letter into the box for its port
' code, while the stage string iii tells the error handler at Fehler where a failure happened.
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Drawing.Color
Imports System.Resources
Imports System.management
Imports System.IO
Imports System.Math
Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments; its results are the text and visibility of the ten port boxes and
    ''' Label48, plus the fields HUB_Version, usb_version, hub_gefunden, physical_drive, stick_id_
    ''' and anylycer_drive.
    ''' </summary>
    Private Sub laufwerke_vergeben()

        ' Counts DL10 hub records; the second one ends the hub scan.
        Dim k3 As Integer = 0 ' Zähler Hub DL10
        ' Counts ORICO USB 2.0 hub records; only the first three change any port path.
        Dim k As Integer = 0 ' Zähler Hub ORICO USB 2.0
        ' Counts ORICO USB 3.0 hub records; only the first three change any port path.
        Dim k2 As Integer = 0 ' Zähler Hub ORICO USB 3.0
        Dim k1 As Long
        Dim StickAnz_ As Long
        ' Number of sticks matched so far, used as the 1-based index into start_drive_, stick_id_
        ' and Stick_Port100; it is still 0 during the clearing loop.
        Dim web As Integer

        ' SplitAdd_shell_ein_ is reused for each of the three "|#X#|"-delimited listings;
        ' Shell_Phys holds the physical drive number per stick index.
        Dim shell_ein, Shell_Phys(60), SplitAdd_shell_ein_() As String ' Shell mit allen Daten
        Dim start_drive_(60) As String
        Dim ii As Integer ' Temp und Zähler
        Dim i11 As Integer ' Temp
        ' Stage code written to the log by Fehler; the value "1" also tells Fehler that file 1 is
        ' open.
        Dim iii As String
        ' Location paths of the detected hub: Stick_Port22 and Stick_Port23 are prefixes for DL10
        ' sticks, Stick_Port24 is the first hub path found, and Stick_Port25 and Stick_Port28 are
        ' the ORICO parent paths.
        Dim Stick_Port21, Stick_Port22, Stick_Port23, Stick_Port24, Stick_Port26 As String
        Dim Stick_Port25 As String = ""
        Dim Stick_Port28 As String = ""
        Dim Stick_Port29, Stick_Port30, Stick_Port31 As String

        ' Stick_Port100 holds, per stick, the port code cut from its location path, such as "05"
        ' or "01-04", which decides the box it appears in.
        Dim Zeichen(), Long1_, Stick_Port100(60) As String

        iii = "0"
        ' Drive letter text per stick index, filled from the drive listing.
        Dim Dateien_Auf_CD_anz_1(60) As String

        ' Any runtime error, such as an index above 60 in Stick_Port100, jumps to Fehler and ends
        ' the method.
        On Error GoTo Fehler

        prot_2(" ")
        prot_2(" ")
        '---------------Laufwerke Ini ein------
        If System.IO.File.Exists("drive.ini") = True Then
            prot_2("Drive.ini = ON")
            ' The ini is loaded only while driveini is "0"; setting it to "ok" makes later calls
            ' skip the load, yet they still leave at the Exit Sub below without scanning hubs.
            If driveini = "0" Then
                iii = "1"

                driveini = "ok"


                ' Clearing and showing all ten boxes first leaves ports missing from the ini
                ' blank.
                laufwerk1.Text = ""
                TextBox5.Text = ""
                TextBox8.Text = ""
                TextBox11.Text = ""
                TextBox35.Text = ""
                TextBox32.Text = ""
                TextBox29.Text = ""
                TextBox25.Text = ""
                TextBox21.Text = ""
                TextBox18.Text = ""
                laufwerk1.Visible = True
                TextBox5.Visible = True
                TextBox8.Visible = True
                TextBox11.Visible = True
                TextBox35.Visible = True
                TextBox32.Visible = True
                TextBox29.Visible = True
                TextBox25.Visible = True
                TextBox21.Visible = True
                TextBox18.Visible = True


                '---------------------------------------
                '---------Laufwerk Alternativ über drive.ini-------------
                '---------------------------------------
                FileOpen(1, "drive.ini", OpenMode.Input)

                ' Input reads one comma-delimited field at a time, and each field is split as
                ' KEY=value; keys are trimmed and upper-cased, so "stick3 = E:" fills TextBox8,
                ' the P3 box.
                While Not EOF(1)
                    Input(1, shell_ein)
                    Dim datei As String()
                    datei = Strings.Split(shell_ein, "=")


                    If UCase(Trim(datei(0))) = "STICK1" Then
                        laufwerk1.Text = Trim(datei(1))
                    End If
                    If UCase(Trim(datei(0))) = "STICK2" Then
                        TextBox5.Text = Trim(datei(1))
                    End If
                    If UCase(Trim(datei(0))) = "STICK3" Then
                        TextBox8.Text = Trim(datei(1))
                    End If
                    If UCase(Trim(datei(0))) = "STICK4" Then
                        TextBox11.Text = Trim(datei(1))
                    End If
                    If UCase(Trim(datei(0))) = "STICK5" Then
                        TextBox35.Text = Trim(datei(1))
                    End If
                    If UCase(Trim(datei(0))) = "STICK6" Then
                        TextBox32.Text = Trim(datei(1))
                    End If
                    If UCase(Trim(datei(0))) = "STICK7" Then
                        TextBox29.Text = Trim(datei(1))
                    End If
                    If UCase(Trim(datei(0))) = "STICK8" Then
                        TextBox25.Text = Trim(datei(1))
                    End If
                    If UCase(Trim(datei(0))) = "STICK9" Then
                        TextBox21.Text = Trim(datei(1))
                    End If
                    If UCase(Trim(datei(0))) = "STICK10" Then
                        TextBox18.Text = Trim(datei(1))
                    End If

                End While
                FileClose(1)
            End If

            ' When drive.ini exists, it fully replaces the hardware scan.
            Exit Sub
        Else
            prot_2("Drive.ini = off")
            iii = "2"
            ' Without the ini, MenuItem27 decides whether the ten boxes are shown.
            If MenuItem27.Checked = False Then
                laufwerk1.Visible = False
                TextBox5.Visible = False
                TextBox8.Visible = False
                TextBox11.Visible = False
                TextBox35.Visible = False
                TextBox32.Visible = False
                TextBox29.Visible = False
                TextBox25.Visible = False
                TextBox21.Visible = False
                TextBox18.Visible = False
            Else
                laufwerk1.Visible = True
                TextBox5.Visible = True
                TextBox8.Visible = True
                TextBox11.Visible = True
                TextBox35.Visible = True
                TextBox32.Visible = True
                TextBox29.Visible = True
                TextBox25.Visible = True
                TextBox21.Visible = True
                TextBox18.Visible = True
            End If
        End If
        iii = "3"
        For ii = 0 To 60
            start_drive_(ii) = "" ' Laufwerksbuchstrabe
            Dateien_Auf_CD_anz_1(ii) = ""
            Stick_Port100(ii) = ""
            stick_id_(web) = ""
        Next

        iii = "4"
        ' Hub records have five fields: field 0 is the device ID holding VID/PID and field 2 is
        ' its location path.
        shell_ein = hub_ermitteln() ' Laufwerksabfrage

        SplitAdd_shell_ein_ = Strings.Split(shell_ein, "|#X#|") ' Adresst Array wird genommen
        prot_2("HUB Devices = " & UBound(SplitAdd_shell_ein_))
        If PROG_ID = "" Then
            PROG_ID = 1
        End If
        k1 = 0

        ' Each call starts from this text; the DL10 test and the ORICO 2.0 label both check for
        ' it.
        Label48.Text = "no Hub connected"

        iii = "5"
        ' Step 5 visits the first field of each record; ii + 2 must exist, so the listing has to
        ' hold whole records.
        For ii = 0 To UBound(SplitAdd_shell_ein_) - 1 Step 5
            ' Suche nach Port und Laufwerksbuchstabe

            prot_2(ii & " " & UCase(SplitAdd_shell_ein_(ii)))

            ' A DL10 record counts only while Label48 shows no hub or DL10, so after an earlier
            ' record labelled the hub ORI-2.0, DL10 records are ignored for the rest of the scan.
            If (InStr(UCase(SplitAdd_shell_ein_(ii)), "VID_1A40&PID_0101", CompareMethod.Text) > 0 Or InStr(UCase(SplitAdd_shell_ein_(ii)), "VID_1A40&PID_0201", CompareMethod.Text) > 0) And (Label48.Text = "no Hub connected" Or Label48.Text = "Hub DL10 USB 2.0") Then
                HUB_Version = "DL10"
                usb_version = 2
                hub_gefunden = "OK"
                Label48.Text = "Hub DL10 USB 2.0"

                ' The first PID_0101 path becomes Stick_Port23 and the next one Stick_Port22,
                ' while any PID_0201 path overwrites Stick_Port22; the stick matching later uses
                ' them as an 11- and an 8-character prefix.
                If InStr(UCase(SplitAdd_shell_ein_(ii)), "VID_1A40&PID_0101", CompareMethod.Text) > 0 Then
                    If Stick_Port23 = "" Then
                        Stick_Port23 = SplitAdd_shell_ein_(ii + 2)
                    Else
                        If Stick_Port22 = "" Then
                            Stick_Port22 = SplitAdd_shell_ein_(ii + 2)
                        End If
                    End If
                End If

                If InStr(UCase(SplitAdd_shell_ein_(ii)), "VID_1A40&PID_0201", CompareMethod.Text) > 0 Then
                    Stick_Port22 = SplitAdd_shell_ein_(ii + 2)
                Else
                End If


                Stick_Port21 = SplitAdd_shell_ein_(ii + 2)


                prot_2("  > Hub Version DL10 USB 2.0 ")
                prot_2("  > Port 1/2= " & Stick_Port21)
                k3 = k3 + 1

                ' The first DL10 path kept in Stick_Port24 marks a found hub for the check after
                ' the loop and gives the prefix length cut from DL10 codes on the second level.
                If k3 = 1 Then
                    Stick_Port24 = Stick_Port21
                End If

                If k3 > 1 Then
                    If Len(SplitAdd_shell_ein_(ii + 2)) > Len(Stick_Port24) Then
                        prot_2("  > Port 2/2= " & Stick_Port21)


                    End If
                End If
                ' The second DL10 record ends the scan and also skips the no-hub check.
                If k3 >= 2 Then GoTo hub_ok   ' Ende Erster Hub gefunden
            End If
            ' The first ORICO 2.0 record sets the parent path Stick_Port25 that stick paths are
            ' matched against; the second and third are accepted only when their path is three
            ' characters longer than the first, one level below it.
            If InStr(UCase(SplitAdd_shell_ein_(ii)), "VID_2109&PID_2813", CompareMethod.Text) > 0 Then
                HUB_Version = "ORI10"
                hub_gefunden = "OK"
                Stick_Port21 = SplitAdd_shell_ein_(ii + 2)
                k = k + 1
                If k = 1 Then
                    prot_2("  > Hub Version D ORICO USB2.0 1/3")
                    prot_2("  > Port = " & Stick_Port21)
                    Stick_Port24 = Stick_Port21
                    Stick_Port25 = Stick_Port24
                    Stick_Port22 = Stick_Port24
                End If

                If k = 2 Then
                    If Len(Stick_Port21) = Len(Stick_Port24) + 3 Then
                        prot_2("  > Hub Version D ORICO USB2.0 2/3")
                        prot_2("  > Port = " & Stick_Port21)
                        Stick_Port23 = Stick_Port25
                    End If
                End If

                If k = 3 Then
                    ' The last two characters are compared as text, which orders two-digit codes
                    ' such as "04" > "03"; Stick_Port23 here still holds the first hub path copied
                    ' from Stick_Port25.
                    If Len(Stick_Port21) = Len(Stick_Port24) + 3 And Strings.Right(Stick_Port21, 2) > Strings.Right(Stick_Port23, 2) Then
                        prot_2("  > Hub Version D ORICO USB2.0 3/3")
                        prot_2("  > Port = " & Stick_Port21)
                        Stick_Port26 = Stick_Port21
                        If Label48.Text = "" Or Label48.Text = "no Hub connected" Then
                            Label48.Text = "Hub ORI-2.0"
                        End If
                        usb_version = 2
                    End If
                End If
            End If
            ' Same scheme for the ORICO USB 3.0 hub, with Stick_Port28 as parent path and the
            ' third record compared against the second one in Stick_Port30; its label is set
            ' unconditionally, so it replaces an ORI-2.0 label.
            If InStr(UCase(SplitAdd_shell_ein_(ii)), "VID_2109&PID_0813", CompareMethod.Text) > 0 Then
                HUB_Version = "ORI10"
                hub_gefunden = "OK"
                Stick_Port21 = SplitAdd_shell_ein_(ii + 2)
                k2 = k2 + 1
                If k2 = 1 Then
                    prot_2("  > Hub Version D ORICO USB3.0 1/3")
                    prot_2("  > Port = " & Stick_Port21)
                    Stick_Port24 = Stick_Port21
                    Stick_Port28 = Stick_Port24
                    Stick_Port29 = Stick_Port21
                End If

                If k2 = 2 Then
                    If Len(Stick_Port21) = Len(Stick_Port24) + 3 Then
                        prot_2("  > Hub Version D ORICO USB3.0 2/3")
                        prot_2("  > Port = " & Stick_Port21)
                        Stick_Port30 = Stick_Port21
                    End If
                End If

                If k2 = 3 Then

                    If Len(Stick_Port21) = Len(Stick_Port24) + 3 And Strings.Right(Stick_Port21, 2) > Strings.Right(Stick_Port30, 2) Then
                        prot_2("  > Hub Version D ORICO USB3.0 3/3")
                        prot_2("  > Port = " & Stick_Port21)
                        Stick_Port31 = Stick_Port21
                        Label48.Text = "Hub ORI-3.0"
                        usb_version = 3
                    End If
                End If
            End If
        Next ii

        ' Stick_Port24 is set by the first record of any known hub; if it is still unset (Nothing
        ' compares equal to ""), the stick and drive stages are skipped and StickAnz_ stays 0.
        If Stick_Port24 = "" Then
            hub_gefunden = "error"
            prot_2(" > *** kein Hub gefunden *** ")
            Label48.Text = "no Hub connected"
            GoTo no_hub

        End If
hub_ok:
        iii = "6"
        ' Stick records have four fields: field 0 is the device ID and field 2 is the location
        ' path.
        shell_ein = sticks_ermitteln() 'Suchen nach Sticks
        SplitAdd_shell_ein_ = Strings.Split(shell_ein, "|#X#|")
        prot_2("")
        prot_2("USB Devices = " & UBound(SplitAdd_shell_ein_))

        ' Without Preserve, both arrays are cleared and sized to this listing's field count, which
        ' leaves room for one entry per four fields; Stick_Port100 and Dateien_Auf_CD_anz_1 keep
        ' their fixed 0 to 60 range.
        ReDim start_drive_(UBound(SplitAdd_shell_ein_))

        ReDim stick_id_(UBound(SplitAdd_shell_ein_))

        web = 0
        For ii = 0 To UBound(SplitAdd_shell_ein_) - 1 Step 4  ' Sticks an  USB-Port zuordnen
            prot_2(ii & " : " & SplitAdd_shell_ein_(ii + 0) & "  " & SplitAdd_shell_ein_(ii + 1) & "  " & SplitAdd_shell_ein_(ii + 2) & "  " & SplitAdd_shell_ein_(ii + 3))


            If HUB_Version = "DL10" Then
                ' A stick on the first DL10 level has an 11-character path starting with the
                ' 8-character Stick_Port22, and its port code is the last two characters, for
                ' example "05".
                If Strings.Left(SplitAdd_shell_ein_(ii + 2), 8) = Stick_Port22 And Len(SplitAdd_shell_ein_(ii + 2)) = 11 Then
                    web = web + 1
                    ' The overflow message is only logged; the later write to Stick_Port100 at an
                    ' index above 60 raises an error that ends in Fehler.
                    If web > 60 Then
                        prot_2("****** Counter owerflow>60 ****** Code: " & iii)
                    End If
                    start_drive_(web) = UCase(SplitAdd_shell_ein_(ii + 3))
                    start_drive_(web) = ""

                    If start_drive_(web) = "" Then
                        ' The serial is the third part of the backslash-split device ID; the log
                        ' line reads Zeichen(2) unchecked, so an ID with fewer than three parts
                        ' raises an error and jumps to Fehler.
                        Zeichen = Strings.Split(SplitAdd_shell_ein_(ii), "\")
                        stick_id_(web) = SplitAdd_shell_ein_(ii)
                        If UBound(Zeichen) = 2 Then
                            start_drive_(web) = Zeichen(2)
                        End If

                        prot_2(" > Stick HUB DL10 1/2 " & SplitAdd_shell_ein_(ii + 2))
                        prot_2(" > Stick S/N = " & Zeichen(2))
                    End If
                    If HUB_Version = "DL10" Then
                        Stick_Port100(web) = Strings.Right(SplitAdd_shell_ein_(ii + 2), 2)

                    End If
                End If

                ' ------- STick 2

                If Strings.Left(SplitAdd_shell_ein_(ii + 2), 11) = Stick_Port23 And Len(SplitAdd_shell_ein_(ii + 2)) = 14 Then
                    ' A 14-character path under the 11-character Stick_Port23 belongs to the
                    ' second DL10 level.
                    web = web + 1
                    If web > 60 Then
                        prot_2("****** Counter owerflow>60 ****** Code: " & iii)
                    End If
                    start_drive_(web) = UCase(SplitAdd_shell_ein_(ii + 3))
                    start_drive_(web) = ""

                    If start_drive_(web) = "" Then
                        Zeichen = Strings.Split(SplitAdd_shell_ein_(ii), "\")
                        stick_id_(web) = SplitAdd_shell_ein_(ii)
                        If UBound(Zeichen) = 2 Then
                            start_drive_(web) = Zeichen(2)
                        End If

                        prot_2(" > Stick HUB DL10 2/2 " & SplitAdd_shell_ein_(ii + 2))
                        prot_2(" > Stick S/N = " & Zeichen(2))
                    End If
                    If HUB_Version = "DL10" Then
                        ' The code is the text after Stick_Port24 and one separator: with an
                        ' 8-character Stick_Port24 and a 14-character path, 14 - 8 - 1 = 5
                        ' characters remain, such as "01-04".
                        Stick_Port100(web) = Strings.Right(SplitAdd_shell_ein_(ii + 2), Len(SplitAdd_shell_ein_(ii + 2)) - Len(Stick_Port24) - 1)
                    End If
                End If
            End If

            If HUB_Version = "ORI10" Then
                ' A path containing Stick_Port25 followed by "-" belongs to the ORICO 2.0 tree;
                ' the empty check keeps a bare "-" from matching every path.
                If InStr(SplitAdd_shell_ein_(ii + 2), Stick_Port25 & "-", CompareMethod.Text) > 0 And Stick_Port25 <> "" Then
                    web = web + 1
                    If web > 60 Then
                        prot_2("****** Counter owerflow>60 ****** Code: " & iii)
                    End If
                    start_drive_(web) = UCase(SplitAdd_shell_ein_(ii + 3))

                    start_drive_(web) = ""

                    If start_drive_(web) = "" Then
                        Zeichen = Strings.Split(SplitAdd_shell_ein_(ii), "\")
                        stick_id_(web) = SplitAdd_shell_ein_(ii)
                        If UBound(Zeichen) = 2 Then
                            start_drive_(web) = Zeichen(2)
                        End If

                        prot_2(" > Stick HUB ORI10 " & SplitAdd_shell_ein_(ii + 2))
                        prot_2(" > Stick S/N = " & Zeichen(2))
                    End If

                    ' The code is cut from the end of the path, so it is the text after "-" when
                    ' the path starts with Stick_Port25: a path six characters longer yields five,
                    ' such as "04-03".
                    Stick_Port100(web) = Strings.Right(SplitAdd_shell_ein_(ii + 2), Len(SplitAdd_shell_ein_(ii + 2)) - Len(Stick_Port25) - 1)

                End If
                ' Same matching for sticks under the ORICO USB 3.0 parent path Stick_Port28.
                If InStr(SplitAdd_shell_ein_(ii + 2), Stick_Port28 & "-", CompareMethod.Text) > 0 And Stick_Port28 <> "" Then
                    web = web + 1
                    If web > 60 Then
                        prot_2("****** Counter owerflow>60 ****** Code: " & iii)
                    End If
                    start_drive_(web) = UCase(SplitAdd_shell_ein_(ii + 3))
                    start_drive_(web) = ""

                    If start_drive_(web) = "" Then
                        Zeichen = Strings.Split(SplitAdd_shell_ein_(ii), "\")
                        stick_id_(web) = SplitAdd_shell_ein_(ii)
                        If UBound(Zeichen) = 2 Then
                            start_drive_(web) = Zeichen(2)
                        End If

                        prot_2(" > Stick HUB ORI10 " & SplitAdd_shell_ein_(ii + 2))
                        prot_2(" > Stick S/N = " & Zeichen(2))
                    End If

                    Stick_Port100(web) = Strings.Right(SplitAdd_shell_ein_(ii + 2), Len(SplitAdd_shell_ein_(ii + 2)) - Len(Stick_Port28) - 1)

                End If

            End If

        Next ii

        StickAnz_ = web 'StickAnz_


        prot_2("S/N Anzahl =" & StickAnz_)

        ' With no matched stick, the drive listing is not queried and the boxes are only cleared
        ' below.
        If web = 0 Then
        Else


            iii = "7"
            For ii = 1 To 10 'Maximale Anzahl der Laufwerke 10 Physikalishe Laufwerke = 10
                Shell_Phys(ii) = ""
                physical_drive(ii) = ""
            Next

            ' Neue Version mit den Angabe ob CD oder Festplatte
            shell_ein = laufwerk_ermitteln() ' Laufwerksabfrage
            ' Drive records have three fields: field 1 is the drive letter text and field 2 is a
            ' text searched for the stick serial.
            SplitAdd_shell_ein_ = Strings.Split(shell_ein, "|#X#|") ' Array

            web = 0
            prot_2(" ")
            prot_2("Laufwerksabfrage = " & UBound(SplitAdd_shell_ein_))
            iii = "8"
            For ii = 0 To UBound(SplitAdd_shell_ein_) - 1 Step 3 ' Stck. Laufwerke ohne Sticks
                prot_2(SplitAdd_shell_ein_(ii + 0) & "  " & SplitAdd_shell_ein_(ii + 1) & "  " & SplitAdd_shell_ein_(ii + 2))
            Next

            prot_2(" ")
            prot_2("Laufwerkszuweisung")

            iii = "9"
            ' This check only writes a log line; processing continues.
            If StickAnz_ + 1 > UBound(SplitAdd_shell_ein_) Then
                prot_2("****** Counter owerflow>60 ****** Code: " & iii)
            End If

            For ii = 0 To UBound(SplitAdd_shell_ein_) - 1 Step 3
                For i11 = 1 To StickAnz_
                    System.Diagnostics.Debug.WriteLine(UCase(SplitAdd_shell_ein_(ii + 2)) & "  --  " & start_drive_(i11))
                    ' Every drive record is tested against every stick; the serial must not be
                    ' empty, because InStr finds an empty search string at position 1 in any text.
                    If InStr(UCase(SplitAdd_shell_ein_(ii + 2)), start_drive_(i11), CompareMethod.Text) > 0 And start_drive_(i11) <> "" Then
                        If Trim(SplitAdd_shell_ein_(ii + 1)) <> "" Then
                            Dateien_Auf_CD_anz_1(i11) = SplitAdd_shell_ein_(ii + 1)
                            ' The drive index passed is the letter's offset from "A": "E" gives 69
                            ' - 65 = 4.
                            Long1_ = Get_USB_Information2(False, 6, Asc(Strings.Left(Dateien_Auf_CD_anz_1(i11), 1)) - 65)

                            ' A result longer than 15 characters is taken as a device path like
                            ' "\\.\PhysicalDrive2", and removing the prefix leaves "2"; shorter
                            ' results store an empty string.
                            If Len(Long1_) > 15 Then
                                Long1_ = Strings.Replace(Long1_, "\\.\PhysicalDrive", "")
                                Shell_Phys(i11) = Long1_
                            Else
                                Shell_Phys(i11) = ""
                            End If

                            prot_2(" > " & ii & " " & SplitAdd_shell_ein_(ii + 1) & " Physical = " & Long1_)

                        End If
                    End If
                Next i11

            Next ii
            iii = "10"
        End If


' HUB_Version is not reset in this method, so after a no-hub jump the boxes are cleared only if it
' still holds a value from before.
no_hub:
        ' For portzuweisung
        prot_2(" ")
        prot_2("Portzuweisung")

        ' Boxes are cleared first so ports without a stick stay empty; "05", "06", "07", "04",
        ' "03" and "02" fill P1 to P6, "01-04" to "01-01" fill P7 to P10, and other codes appear
        ' nowhere.
        If HUB_Version = "DL10" Then
            TextBox8.Text = ""
            TextBox11.Text = ""
            TextBox32.Text = ""
            TextBox29.Text = ""

            laufwerk1.Text = ""
            TextBox5.Text = ""
            TextBox35.Text = ""
            TextBox25.Text = ""
            TextBox21.Text = ""
            TextBox18.Text = ""
            For ii = 1 To StickAnz_
                If Stick_Port100(ii) = "05" Then
                    laufwerk1.Text = Dateien_Auf_CD_anz_1(ii)
                    ' physical_drive is filled at the stick's index ii, not at the box number.
                    physical_drive(ii) = Shell_Phys(ii)
                    prot_2("  >P1=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "06" Then
                    TextBox5.Text = Dateien_Auf_CD_anz_1(ii)

                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P2=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "07" Then
                    TextBox8.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)
                    prot_2("  >P3=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "04" Then
                    TextBox11.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)
                    prot_2("  >P4=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "03" Then
                    TextBox35.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)
                    prot_2("  >P5=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "02" Then
                    TextBox32.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)
                    prot_2("  >P6=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "01-04" Then
                    TextBox29.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)
                    prot_2("  >P7=" & Dateien_Auf_CD_anz_1(ii))


                End If
                If Stick_Port100(ii) = "01-03" Then
                    TextBox25.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)
                    prot_2("  >P8=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "01-02" Then
                    TextBox21.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)
                    prot_2("  >P9=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "01-01" Then
                    TextBox18.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)
                    prot_2("  >P10=" & Dateien_Auf_CD_anz_1(ii))

                End If
            Next
        End If

        ' For ORICO hubs "04-04" to "04-01" fill P1 to P4, "02" and "01" fill P5 and P6, and
        ' "03-04" to "03-01" fill P7 to P10.
        If HUB_Version = "ORI10" Then
            TextBox8.Text = ""
            TextBox11.Text = ""
            TextBox32.Text = ""
            TextBox29.Text = ""

            laufwerk1.Text = ""
            TextBox5.Text = ""
            TextBox35.Text = ""
            TextBox25.Text = ""
            TextBox21.Text = ""
            TextBox18.Text = ""
            For ii = 1 To StickAnz_
                If Stick_Port100(ii) = "04-04" Then
                    laufwerk1.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P1=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "04-03" Then
                    TextBox5.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P2=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "04-02" Then
                    TextBox8.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P3=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "04-01" Then
                    TextBox11.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P4=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "02" Then
                    TextBox35.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P5=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "01" Then
                    TextBox32.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P6=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "03-04" Then
                    TextBox29.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P7=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "03-03" Then
                    TextBox25.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P8=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "03-02" Then
                    TextBox21.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P9=" & Dateien_Auf_CD_anz_1(ii))

                End If
                If Stick_Port100(ii) = "03-01" Then
                    TextBox18.Text = Dateien_Auf_CD_anz_1(ii)
                    physical_drive(ii) = Shell_Phys(ii)

                    prot_2("  >P10=" & Dateien_Auf_CD_anz_1(ii))

                End If
            Next
        End If

        ' anylycer_drive takes the P1 letter, or an empty string when no stick sits on that port.
        anylycer_drive = laufwerk1.Text
        iii = "11"

        Exit Sub
' Logs the stage and error text and ends the method without Resume; file 1 is closed only at stage
' "1", the only stage during which it is open.
Fehler:


        prot_2(" ")
        prot_2("###################### PORT FEHLER ##########################")
        prot_2("Code: " & iii & " -> " & Err.Description)
        If iii = "1" Then FileClose(1)
    End Sub

End Class
