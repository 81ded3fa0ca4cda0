' Assigns the drive letters of USB sticks plugged into a hub to seven form textboxes, either from
' a drive.ini file or by probing the hardware. The probe runs in three stages that share one
' "|#X#|"-separated string format: hub_ermitteln records (five fields each) set the hub type in
' HUB_Version and the hub's port path, sticks_ermitteln records (four fields) give each stick's
' serial and port suffix below that path, and laufwerk_ermitteln records (three fields) link
' serials to drive letters. A table for each hub type then maps port suffixes to textboxes and
' physical_drive. The index variable names the current stage for the error log.
Imports System.IO
Imports System.Drawing.Drawing2D 'Farbverlauf
Imports Microsoft.Win32 'für die Manipulation der Registry

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Takes no arguments; its results are the seven textboxes, physical_drive, stick_id_,
    ''' HUB_Version, hub_gefunden, usb_version, Label48 and anylycer_drive. Several early exits
    ''' (drive.ini, the ten-port hub types) leave part of that state untouched.
    ''' </summary>
    Private Sub laufwerke_vergeben()

        'Find out what HUB setup we have (Hub V, P3 und P4) and then define the Stick locations (drive letters)
        '----------------------------------------------------------------------------------------------------
        Dim temp As String
        ' The x arrays and hub_setup_stick are 1-based and indexed by the stick counter, so slot i
        ' in each array describes the same stick.
        Dim hub_setup_stick(60) As String
        Dim ch As Integer
        Dim zeile_str() As String
        Dim hub_str() As String
        Dim hub_str2() As String
        Dim index As String
        Dim hub_count As Long
        Dim hub_counter As Integer
        Dim stick_count As Integer
        Dim stick_nr, port_nr As Integer
        Dim stick_count_ As Long, i As Integer
        ' port4 and port5 hold the two hub port paths used by the D and D2 types; the port4_x_*
        ' values are only intermediates used while those two are sorted.
        Dim port5, port4, port4_x_1, port4_x_2, port4_x_3 As String
        ' hub_aa is the chosen main hub port path; hub_aa_2 is the port path of the hub record
        ' being looked at.
        Dim hub_aa, hub_aa_2 As String
        Dim port3, port3_tmp As String
        Dim PhysicalList As String
        Dim xPortValue(60) As String
        Dim xDriveletter(60) As String
        Dim xPhysicalDrive(60) As String

        stick_nr = 0
        hub_counter = 0
        port_nr = 0

        port4 = ""
        port3_tmp = ""
        index = "0"

        ' Every runtime error jumps to fehler, which logs the current index so the failing stage
        ' can be told from the log.
        On Error GoTo fehler
        prot_2(" ")
        prot_2(" ")

        'drive.ini auswerten wenn vorhanden
        'Manuell Laufwerke zuweisen
        'schemagesteuert einschaltbar und immer benutzen...
        '--------------------------------------------------

        If System.IO.File.Exists("drive.ini") = True Then
            prot_2("Drive.ini = ON")


            ' driveini acts as a run-once flag: the first call reads the file and sets it to "ok",
            ' and later calls return at once, leaving the textboxes as they were.
            If driveini = "0" Then

                index = "1"
                driveini = "ok"
                laufwerk1.Text = ""
                TextBox5.Text = ""
                TextBox8.Text = ""
                TextBox11.Text = ""
                TextBox35.Text = ""
                TextBox32.Text = ""
                TextBox29.Text = ""

                laufwerk1.Visible = True
                TextBox5.Visible = True
                TextBox8.Visible = True
                TextBox11.Visible = True
                TextBox35.Visible = True
                TextBox32.Visible = True
                TextBox29.Visible = True

                ' File number 1 is also closed by the error handler when index is "1", so a failed
                ' read does not leave it open.
                FileOpen(1, "drive.ini", OpenMode.Input)
                Do While Not EOF(1)
                    ' Input reads one comma- or line-delimited field at a time, and each field is
                    ' treated as a KEY=value pair; keys are compared trimmed and in upper case, so
                    ' "stick1 = E:" fills laufwerk1 with "E:".
                    Input(1, temp)
                    ' A field whose key matches but has no "=" has no element 1 and raises an
                    ' error that goes to fehler.
                    zeile_str = Split(temp, "=")

                    If UCase(Trim(zeile_str(0))) = "STICK1" Then laufwerk1.Text = Trim(zeile_str(1))
                    If UCase(Trim(zeile_str(0))) = "STICK2" Then TextBox5.Text = Trim(zeile_str(1))
                    If UCase(Trim(zeile_str(0))) = "STICK3" Then TextBox8.Text = Trim(zeile_str(1))
                    If UCase(Trim(zeile_str(0))) = "STICK4" Then TextBox11.Text = Trim(zeile_str(1))
                    If UCase(Trim(zeile_str(0))) = "STICK5" Then TextBox35.Text = Trim(zeile_str(1))
                    If UCase(Trim(zeile_str(0))) = "STICK6" Then TextBox32.Text = Trim(zeile_str(1))
                    If UCase(Trim(zeile_str(0))) = "STICK7" Then TextBox29.Text = Trim(zeile_str(1))

                Loop
                FileClose(1)
                Exit Sub
            Else
                Exit Sub
            End If

        End If

        prot_2("Drive.ini = off")
        index = "2"
        ' Without drive.ini, the textboxes are shown only while MenuItem27 is checked; their
        ' contents are still filled below.
        If MenuItem27.Checked = False Then
            laufwerk1.Visible = False
            TextBox5.Visible = False
            TextBox8.Visible = False
            TextBox11.Visible = False
            TextBox35.Visible = False
            TextBox32.Visible = False
            TextBox29.Visible = False
        Else
            laufwerk1.Visible = True
            TextBox5.Visible = True
            TextBox8.Visible = True
            TextBox11.Visible = True
            TextBox35.Visible = True
            TextBox32.Visible = True
            TextBox29.Visible = True
        End If

        index = "3"

        ' Clears all 61 slots so values from a previous call cannot be matched again.
        For ch = 0 To 60
            hub_setup_stick(ch) = ""
            xDriveletter(ch) = ""
            xPortValue(ch) = ""
            stick_id_(stick_count) = ""
        Next

        index = "4"

        'Set port 5 to the higher lvl or lower
        '-------------------------------------
        temp = hub_ermitteln()
        ' Each hub record spans five fields: field 0 is the device ID that is searched for
        ' vendor/product IDs, and field 2 is the hub's port path.
        hub_str2 = Split(temp, "|#X#|")
        prot_2("HUB Devices = " & UBound(hub_str2))
        ' An empty PROG_ID selects the first type-A hub found below.
        If PROG_ID = "" Then PROG_ID = 1
        hub_count = 0
        Label48.Text = "no Hub connected"
        index = "5"

        ' The loop steps over whole records and stops before the last element of the split.
        For ch = 0 To UBound(hub_str2) - 1 Step 5

            prot_2("" & ch & " " & UCase(hub_str2(ch)))


            'IF ULTRON (5E3&PID_0617) or D-LINK USB 2.0 (5E3&PID_0610)
            If InStr(UCase(hub_str2(ch)), "VID_05E3&PID_0617", CompareMethod.Text) > 0 Or InStr(UCase(hub_str2(ch)), "VID_05E3&PID_0610", CompareMethod.Text) > 0 Then
                ' Type D hubs can be listed as up to four hub entries. The first sets hub_aa and
                ' port4; the second keeps whichever port path is shorter in hub_aa/port4 and
                ' copies it into port5; the third becomes port5; the fourth is swapped with port5
                ' when its path is shorter.
                HUB_Version = "D"
                hub_gefunden = "OK"
                hub_aa_2 = hub_str2(ch + 2)
                prot_2("  > Hub Version D ULTRON")
                prot_2("  > Port = " & hub_aa_2)
                hub_counter = hub_counter + 1
                ' In a single-line If, both colon-separated statements depend on the condition, so
                ' port4 is only set for the first hub.
                If hub_counter = 1 Then hub_aa = hub_aa_2 : port4 = hub_aa
                If hub_counter = 2 Then

                    ' Example: hub 1 at "1-2-3" and hub 2 at "1-2": the shorter "1-2" replaces
                    ' hub_aa and port4, and port5 gets the same value.
                    If Len(hub_str2(ch + 2)) < Len(hub_aa) Then
                        hub_aa = hub_aa_2
                        port4 = hub_aa_2
                    End If
                    port4_x_1 = hub_aa
                    port4_x_2 = port4
                    port5 = port4_x_1
                    port4_x_3 = port4_x_2

                    Label48.Text = "Hub UHN-2.0"
                    usb_version = 2
                End If
                If hub_counter = 3 Then port5 = hub_aa_2
                If hub_counter = 4 Then
                    port4_x_3 = hub_aa_2
                    If Len(hub_str2(ch + 2)) < Len(port5) Then
                        port4_x_3 = port5
                        port5 = hub_str2(ch + 2)
                    End If
                    Label48.Text = "Hub UHN-3.0"
                    usb_version = 3
                End If

            End If

            ' Type D2 uses the same counting and shortest-path rule as type D, but only changes
            ' the label and leaves usb_version as it is.
            If InStr(UCase(hub_str2(ch)), "VID_2109&PID_2812", CompareMethod.Text) > 0 Or InStr(UCase(hub_str2(ch)), "VID_2109&PID_0811", CompareMethod.Text) > 0 Or InStr(UCase(hub_str2(ch)), "VID_2109&PID_0812", CompareMethod.Text) > 0 Or InStr(UCase(hub_str2(ch)), "VID_0BDA&PID_5411", CompareMethod.Text) > 0 Or InStr(UCase(hub_str2(ch)), "VID_0BDA&PID_0411", CompareMethod.Text) > 0 Then
                HUB_Version = "D2"
                Debug.WriteLine("HUB: " & hub_str2(ch))
                hub_gefunden = "OK"
                hub_aa_2 = hub_str2(ch + 2)
                prot_2("  > Hub Version  DLINK700")
                prot_2("  > Port = " & hub_aa_2)
                hub_counter = hub_counter + 1
                If hub_counter = 1 Then hub_aa = hub_aa_2 : port4 = hub_aa
                If hub_counter = 2 Then

                    If Len(hub_str2(ch + 2)) < Len(hub_aa) Then
                        hub_aa = hub_aa_2
                        port4 = hub_aa
                    End If
                    port4_x_1 = hub_aa
                    port4_x_2 = port4
                    port5 = port4_x_1
                    port4_x_3 = port4_x_2
                    Label48.Text = "Hub Version D V3-1"
                End If
                If hub_counter = 3 Then port5 = hub_aa_2
                If hub_counter = 4 Then
                    port4_x_3 = hub_aa_2
                    If Len(hub_str2(ch + 2)) < Len(port5) Then
                        port4_x_3 = port5
                        port5 = hub_str2(ch + 2)
                    End If
                    Label48.Text = "Hub Version D V3-2"

                End If

            End If

            'IF VID_2109&PID_0813
            If InStr(UCase(hub_str2(ch)), "VID_2109&PID_2813", CompareMethod.Text) > 0 Or InStr(UCase(hub_str2(ch)), "VID_2109&PID_0813", CompareMethod.Text) > 0 And Label48.Text = "no Hub connected" Then
                Debug.WriteLine("V2+")
                copybox_10port()
                Exit Sub

            End If

            ' The further hub types are only recognised when oem_ is greater than zero.
            If oem_ > 0 Then
                'IF VID_1A40&PID_0101
                If (InStr(UCase(hub_str2(ch)), "VID_1A40&PID_0101", CompareMethod.Text) > 0 Or InStr(UCase(hub_str2(ch)), "VID_1A40&PID_0201", CompareMethod.Text) > 0) And Label48.Text = "no Hub connected" Then
                    Debug.WriteLine("V2+")
                    copybox_10port()
                    Exit Sub

                End If

                'oem-20111007
                '-----------------------------------------------------------
                If InStr(UCase(hub_str2(ch)), "VID_2001&PID_F103", CompareMethod.Text) > 0 Then
                    HUB_Version = "A"
                    ' hub_count counts type-A hubs in list order; only the PROG_ID-th one is used,
                    ' so PROG_ID 2 skips the first such hub.
                    hub_count = hub_count + 1

                    If hub_count = PROG_ID Then
                        hub_gefunden = "OK"
                        Label48.Text = "Hub Version A USB 2.0"

                        ' get the hub port 
                        hub_aa_2 = hub_str2(ch + 2)

                        prot_2("  > Hub Version A USB 2.0 / D-Link USB2")
                        prot_2("  > Port= " & hub_aa_2)


                        ' Jumping straight to port_check bypasses the hub_aa check below, because
                        ' the type-A path keeps its port path in hub_aa_2 only.
                        GoTo port_check

                    Else

                    End If

                End If


            End If
        Next

        ' With no hub path, the stick and drive scans are skipped; stick_count_ is still 0 at
        ' err_free, so the assignment loops there do not run and a matching HUB_Version branch
        ' only clears the textboxes.
        If hub_aa = "" Then



            hub_gefunden = "error"
            prot_2(" > *** kein Hub gefunden *** ")
            GoTo err_free

        Else

        End If
port_check:

        '-----------------------------start at here----------------------------------
        index = "6"
        ' Stick records span four fields: field 0 is the device ID holding the serial, field 2 is
        ' the stick's port path, and field 3 is also read but overwritten below.
        temp = sticks_ermitteln()
        hub_str2 = Split(temp, "|#X#|")

        prot_2("")
        prot_2("USB Devices = " & UBound(hub_str2))

        ' ReDim without Preserve discards the old contents; one slot per field is enough because
        ' every stick uses four fields.
        ReDim hub_setup_stick(UBound(hub_str2))
        ReDim stick_id_(UBound(hub_str2))
        stick_count = 0

        For ch = 0 To UBound(hub_str2) - 1 Step 4
            prot_2("" & ch & " : " & hub_str2(ch + 0) & "  " & hub_str2(ch + 1) & "  " & hub_str2(ch + 2) & "  " & hub_str2(ch + 3))
            'Hub A Sticks in hub_setup_stick() aufarbeiten inkl. Aufbereitung der PORT Information bis 10 Ports
            '---------------------------------------------------------------------------------------------------
            If HUB_Version = "A" Then
                ' Adding "-" to the hub path means only ports below that hub match: hub "4-2"
                ' matches "4-2-05" but not "4-20-05".
                If InStr(hub_str2(ch + 2), hub_aa_2 & "-", CompareMethod.Text) > 0 Then
                    stick_count = stick_count + 1
                    ' The overflow message is only logged; processing goes on with the same
                    ' counter.
                    If stick_count > 60 Then prot_2("****** Counter owerflow>60 ****** Code: " & index)
                    hub_setup_stick(stick_count) = UCase(hub_str2(ch + 3))

                    hub_setup_stick(stick_count) = ""
                    If hub_setup_stick(stick_count) = "" Then
                        ' The serial is the third part of the backslash-separated device ID; if
                        ' the ID does not have exactly three parts the slot stays empty, and the
                        ' drive match below ignores empty serials.
                        hub_str = Split(hub_str2(ch), "\")
                        stick_id_(stick_count) = hub_str2(ch)
                        If UBound(hub_str) = 2 Then hub_setup_stick(stick_count) = hub_str(2)
                        prot_2(" > Stick HUB A " & hub_str2(ch + 2))
                        prot_2(" > Stick S/N = " & hub_str(2))
                    End If

                    ' Type A keeps only the last two characters of the port path as the port
                    ' number, e.g. "4-2-05" gives "05".
                    If HUB_Version = "A" Then xPortValue(stick_count) = Microsoft.VisualBasic.Right(hub_str2(ch + 2), 2)
                    If HUB_Version = "B" Then xPortValue(stick_count) = Microsoft.VisualBasic.Right(hub_str2(ch + 2), Len(hub_str2(ch + 2)) - Len(hub_aa) - 1)

                End If

            End If

            'Hub B and UHN 3 Sticks im hub_setup_stick[] aufarbeiten (Doppelports 2-2-1-1-1 am Stück oder so)
            '------------------------------------------------------------------------------------------------
            If HUB_Version = "B" Or HUB_Version = "UHN3" Then
                ' Here the hub path comes from hub_aa, which must be set for any stick to be
                ' counted.
                If InStr(hub_str2(ch + 2), hub_aa & "-", CompareMethod.Text) > 0 Then
                    stick_count = stick_count + 1
                    If stick_count > 60 Then prot_2("****** Counter owerflow>60 ****** Code: " & index)
                    hub_setup_stick(stick_count) = UCase(hub_str2(ch + 3))

                    hub_setup_stick(stick_count) = ""
                    If hub_setup_stick(stick_count) = "" Then
                        hub_str = Split(hub_str2(ch), "\")
                        stick_id_(stick_count) = hub_str2(ch)
                        If UBound(hub_str) = 2 Then hub_setup_stick(stick_count) = hub_str(2)
                        prot_2(" > Stick HUB UHN3 " & hub_str2(ch + 2))
                        prot_2(" > Stick S/N = " & hub_str(2))
                    End If

                    If HUB_Version = "A" Then xPortValue(stick_count) = Microsoft.VisualBasic.Right(hub_str2(ch + 2), 2)
                    ' The suffix is what follows the hub path and its dash: hub "4-2" (3
                    ' characters) and port "4-2-01-03" (9 characters) keep the right 9-3-1 = 5
                    ' characters, "01-03".
                    If HUB_Version = "B" Or HUB_Version = "UHN3" Then xPortValue(stick_count) = Microsoft.VisualBasic.Right(hub_str2(ch + 2), Len(hub_str2(ch + 2)) - Len(hub_aa) - 1)

                End If

            End If


            'Hub C Sticks
            If HUB_Version = "C" Then
                ' Sticks under hub_aa take their suffix relative to hub_aa; other records are
                ' tried against port3 with the same rule, provided port3 is not empty.
                If InStr(hub_str2(ch + 2), hub_aa & "-", CompareMethod.Text) > 0 Then
                    stick_count = stick_count + 1
                    If stick_count > 60 Then prot_2("****** Counter owerflow>60 ****** Code: " & index)
                    hub_setup_stick(stick_count) = UCase(hub_str2(ch + 3))

                    hub_setup_stick(stick_count) = ""

                    If hub_setup_stick(stick_count) = "" Then
                        hub_str = Split(hub_str2(ch), "\")
                        stick_id_(stick_count) = hub_str2(ch)
                        If UBound(hub_str) = 2 Then hub_setup_stick(stick_count) = hub_str(2)
                        prot_2(" > Stick HUB C 3.0 " & hub_str2(ch + 2))
                        prot_2(" > Stick S/N = " & hub_str(2))
                    End If

                    xPortValue(stick_count) = Microsoft.VisualBasic.Right(hub_str2(ch + 2), Len(hub_str2(ch + 2)) - Len(hub_aa) - 1)
                Else
                    If port3 <> "" Then
                        If InStr(hub_str2(ch + 2), port3 & "-", CompareMethod.Text) > 0 Then
                            stick_count = stick_count + 1
                            If stick_count > 60 Then prot_2("****** Counter owerflow>60 ****** Code: " & index)
                            hub_setup_stick(stick_count) = UCase(hub_str2(ch + 3))

                            hub_setup_stick(stick_count) = ""
                            If hub_setup_stick(stick_count) = "" Then
                                hub_str = Split(hub_str2(ch), "\")
                                stick_id_(stick_count) = hub_str2(ch)
                                If UBound(hub_str) = 2 Then hub_setup_stick(stick_count) = hub_str(2)
                                prot_2(" > Stick HUB C 2.0 " & hub_str2(ch + 2))
                                prot_2(" > Stick S/N = " & hub_str(2))
                            End If

                            xPortValue(stick_count) = Microsoft.VisualBasic.Right(hub_str2(ch + 2), Len(hub_str2(ch + 2)) - Len(port3) - 1)
                        End If
                    End If

                End If

            End If

            'Hub E and D v1 Sticks
            If HUB_Version = "E" Or HUB_Version = "D" Or HUB_Version = "D2" Then

                ' A stick is counted when its port path lies under either port4 or port5, but its
                ' suffix is always cut using the length of port4: port4 "1-3" and port "1-3-01-02"
                ' give "01-02".
                If InStr(hub_str2(ch + 2), port4 & "-", CompareMethod.Text) > 0 _
                Or InStr(hub_str2(ch + 2), port5 & "-", CompareMethod.Text) > 0 Then
                    stick_count = stick_count + 1
                    If stick_count > 60 Then prot_2("****** Counter owerflow>60 ****** Code: " & index)
                    hub_setup_stick(stick_count) = UCase(hub_str2(ch + 3))
                    hub_setup_stick(stick_count) = ""
                    If hub_setup_stick(stick_count) = "" Then
                        hub_str = Split(hub_str2(ch), "\")
                        stick_id_(stick_count) = hub_str2(ch)
                        If UBound(hub_str) = 2 Then hub_setup_stick(stick_count) = hub_str(2)
                        prot_2(" > Stick HUB E/D v1 " & hub_str2(ch + 2))
                        prot_2(" > Stick S/N = " & hub_str(2))
                    End If

                    xPortValue(stick_count) = Microsoft.VisualBasic.Right(hub_str2(ch + 2), Len(hub_str2(ch + 2)) - Len(port4) - 1)

                    ' Both the matching and the non-matching path continue at p_suche, the end of
                    ' this iteration.
                    GoTo p_suche
                End If
                GoTo p_suche
p_suche:

            End If


        Next

        '------------------------------------------------------------------------------------
        '-----------------------Laufwerkszustand prüfen--------------------------------------
        '------------------------------------------------------------------------------------

        stick_count_ = stick_count
        prot_2("S/N Anzahl =" & stick_count_)
        ' With no sticks found, drive lookup is skipped and the assignment stage clears the boxes
        ' without filling them.
        If stick_count = 0 Then GoTo err_free

        index = "7"
        ' Only slots 1 to 7 of physical_drive are cleared, matching the seven textboxes.
        For ch = 1 To 7
            xPhysicalDrive(ch) = ""
            physical_drive(ch) = ""
        Next
        ' Drive records span three fields: field 1 is the drive letter and field 2 is text that
        ' contains the stick's serial.
        temp = laufwerk_ermitteln()
        hub_str2 = Split(temp, "|#X#|")
        stick_count = 0

        prot_2(" ")
        prot_2("Laufwerksabfrage = " & UBound(hub_str2))
        index = "8"
        ' This pass only logs the drive records; the matching is done in the next loop.
        For ch = 0 To UBound(hub_str2) - 1 Step 3
            prot_2(hub_str2(ch + 0) & "  " & hub_str2(ch + 1) & "  " & hub_str2(ch + 2))
        Next
        prot_2(" ")
        prot_2("Laufwerkszuweisung")
        index = "9"
        ' The check only logs; the loop below runs either way.
        If (stick_count_ + 1) > UBound(hub_str2) Then prot_2("****** Counter owerflow>60 ****** Code: " & index)
        For ch = 0 To UBound(hub_str2) - 1 Step 3

            ' Each drive record is compared with each stick's serial. If several records contain
            ' the same serial, the last record with a non-blank letter wins.
            For i = 1 To stick_count_
                Debug.WriteLine(UCase(hub_str2(ch + 2)) & "  --  " & hub_setup_stick(i))
                If InStr(UCase(hub_str2(ch + 2)), hub_setup_stick(i), CompareMethod.Text) > 0 And hub_setup_stick(i) <> "" Then
                    If Trim(hub_str2(ch + 1)) <> "" Then

                        xDriveletter(i) = hub_str2(ch + 1)
                        ' The first letter of the drive is turned into a zero-based index, e.g.
                        ' "E" gives 69-65 = 4, and the result is the physical device path.
                        PhysicalList = Get_USB_Information2(False, 6, Asc(Microsoft.VisualBasic.Left(xDriveletter(i), 1)) - 65)
                        '\\.\PhysicalDrive1

                        If Len(PhysicalList) > 15 Then
                            PhysicalList = Replace(PhysicalList, "\\.\PhysicalDrive", "")
                            xPhysicalDrive(i) = PhysicalList
                        Else
                            xPhysicalDrive(i) = ""
                        End If

                        prot_2(" > " & ch & " " & hub_str2(ch + 1) & " Physical = " & PhysicalList)
                    End If
                End If
            Next

        Next
        index = "10"

        '-----------------
        '--Portzuweisung--
        '-----------------

err_free:
        ' The tables below all clear the seven boxes first, then place each stick's drive letter
        ' in the box that matches its port suffix. A suffix not listed leaves that stick out, and
        ' when two sticks share a suffix the later one wins.
        prot_2(" ")
        prot_2("Portzuweisung")
        If HUB_Version = "A" Then
            TextBox8.Text = ""
            TextBox11.Text = ""
            TextBox32.Text = ""
            TextBox29.Text = ""
            laufwerk1.Text = ""
            TextBox5.Text = ""
            TextBox35.Text = ""
            For i = 1 To stick_count_
                ' physical_drive is filled at the stick's own index i, not at a slot tied to the
                ' textbox; the P number in the log gives the box's position.
                If xPortValue(i) = "01" Then TextBox8.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P5=" & xDriveletter(i))
                If xPortValue(i) = "02" Then TextBox11.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P6=" & xDriveletter(i))
                If xPortValue(i) = "03" Then TextBox32.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P1=" & xDriveletter(i))
                If xPortValue(i) = "04" Then TextBox29.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P2=" & xDriveletter(i))
                ' Example for type A: a stick on port "05" with letter "G:" puts "G:" in
                ' laufwerk1.
                If xPortValue(i) = "05" Then laufwerk1.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P7=" & xDriveletter(i))
                If xPortValue(i) = "06" Then TextBox5.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P3=" & xDriveletter(i))
                If xPortValue(i) = "07" Then TextBox35.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P4=" & xDriveletter(i))
            Next
        End If
        ' Type B mixes two-part suffixes (sticks on a downstream hub, "01-01" to "01-04") with
        ' single ports "02" to "04".
        If HUB_Version = "B" Then
            TextBox8.Text = ""
            TextBox11.Text = ""
            TextBox32.Text = ""
            TextBox29.Text = ""
            laufwerk1.Text = ""
            TextBox5.Text = ""
            TextBox35.Text = ""
            For i = 1 To stick_count_
                If xPortValue(i) = "01-02" Then TextBox8.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P3=" & xDriveletter(i))
                If xPortValue(i) = "03" Then TextBox11.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P4=" & xDriveletter(i))
                If xPortValue(i) = "04" Then TextBox32.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P6=" & xDriveletter(i))
                If xPortValue(i) = "01-04" Then TextBox29.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P7=" & xDriveletter(i))
                If xPortValue(i) = "01-01" Then laufwerk1.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P1=" & xDriveletter(i))
                If xPortValue(i) = "02" Then TextBox5.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P2=" & xDriveletter(i))
                If xPortValue(i) = "01-03" Then TextBox35.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P5=" & xDriveletter(i))
            Next
        End If
        'hub_version D
        If HUB_Version = "D" Then
            TextBox8.Text = ""
            TextBox11.Text = ""
            TextBox32.Text = ""
            TextBox29.Text = ""
            laufwerk1.Text = ""
            TextBox5.Text = ""
            TextBox35.Text = ""
            For i = 1 To stick_count_
                If xPortValue(i) = "01-02" Then laufwerk1.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P1=" & xDriveletter(i))
                If xPortValue(i) = "01-01" Then TextBox5.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P2=" & xDriveletter(i))
                If xPortValue(i) = "01-04" Then TextBox8.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P3=" & xDriveletter(i))

                If xPortValue(i) = "01-03" Then TextBox11.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P4=" & xDriveletter(i))
                If xPortValue(i) = "02" Then TextBox35.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P5=" & xDriveletter(i))
                If xPortValue(i) = "04" Then TextBox32.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P6=" & xDriveletter(i))
                If xPortValue(i) = "03" Then TextBox29.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P7=" & xDriveletter(i))
            Next
        End If
        'hub_version C
        If HUB_Version = "C" Then
            TextBox8.Text = ""
            TextBox11.Text = ""
            TextBox32.Text = ""
            TextBox29.Text = ""
            laufwerk1.Text = ""
            TextBox5.Text = ""
            TextBox35.Text = ""
            For i = 1 To stick_count_
                If xPortValue(i) = "03" Then TextBox8.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P3=" & xDriveletter(i))

                If xPortValue(i) = "04-01" Then TextBox11.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P4=" & xDriveletter(i))
                If xPortValue(i) = "04-03" Then TextBox32.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P6=" & xDriveletter(i))
                If xPortValue(i) = "04-04" Then TextBox29.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P7=" & xDriveletter(i))

                If xPortValue(i) = "01" Then laufwerk1.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P1=" & xDriveletter(i))
                If xPortValue(i) = "02" Then TextBox5.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P2=" & xDriveletter(i))
                If xPortValue(i) = "04-02" Then TextBox35.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P5=" & xDriveletter(i))
            Next
        End If
        'hub_version D2
        If HUB_Version = "D2" Then
            TextBox8.Text = ""
            TextBox11.Text = ""
            TextBox32.Text = ""
            TextBox29.Text = ""
            laufwerk1.Text = ""
            TextBox5.Text = ""
            TextBox35.Text = ""
            For i = 1 To stick_count_
                If xPortValue(i) = "01-03" Then TextBox8.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P3=" & xDriveletter(i))
                If xPortValue(i) = "01-04" Then TextBox11.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P4=" & xDriveletter(i))
                If xPortValue(i) = "03" Then TextBox32.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P6=" & xDriveletter(i))
                If xPortValue(i) = "04" Then TextBox29.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P7=" & xDriveletter(i))

                If xPortValue(i) = "01-01" Then laufwerk1.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P1=" & xDriveletter(i))
                If xPortValue(i) = "01-02" Then TextBox5.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P2=" & xDriveletter(i))
                If xPortValue(i) = "02" Then TextBox35.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P5=" & xDriveletter(i))
            Next
        End If

        'hub_version E
        If HUB_Version = "E" Then
            TextBox8.Text = ""
            TextBox11.Text = ""
            TextBox32.Text = ""
            TextBox29.Text = ""
            laufwerk1.Text = ""
            TextBox5.Text = ""
            TextBox35.Text = ""
            For i = 1 To stick_count_
                If xPortValue(i) = "01-03" Then TextBox8.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P3=" & xDriveletter(i))
                If xPortValue(i) = "01-04" Then TextBox11.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P4=" & xDriveletter(i))
                If xPortValue(i) = "03" Then TextBox32.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P6=" & xDriveletter(i))
                If xPortValue(i) = "04" Then TextBox29.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P7=" & xDriveletter(i))

                If xPortValue(i) = "01-01" Then laufwerk1.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P1=" & xDriveletter(i))
                If xPortValue(i) = "01-02" Then TextBox5.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P2=" & xDriveletter(i))
                If xPortValue(i) = "02" Then TextBox35.Text = xDriveletter(i) : physical_drive(i) = xPhysicalDrive(i) : prot_2("  >P5=" & xDriveletter(i))
            Next

        End If

        ' anylycer_drive follows the first box, so it is empty when no stick was placed on the
        ' port mapped to laufwerk1.
        anylycer_drive = laufwerk1.Text
        index = "11"

        ' Returning here keeps the normal path out of the error handler below.
        Exit Sub

' The error handler logs the stage code and error text; the drive.ini file is closed only when the
' error happened while reading it (index "1").
fehler:
        prot_2(" ")
        prot_2("###################### PORT FEHLER ##########################")
        prot_2("Code: " & index & " -> " & Err.Description)
        If index = "1" Then FileClose(1)
    End Sub

End Class
