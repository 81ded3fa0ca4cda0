' Copies a master onto one removable drive, either as a raw sector image or as a folder tree, and
' reports progress and results through events. p1 drives the run: it checks that the drive is
' writable, can format it through löschen_1 and Formatieren, then picks img_schreiben and
' img_verify when ucb.img and ucb.info are in the source folder, and suche and prüfen otherwise.
' Every stage reports failure in the shared fehler_ string, where an empty value means success,
' and p1 checks it after each stage. The image methods read a 100-byte geometry header to size
' their blocks, then stream the rest of the image through a locked raw volume handle.
Imports System.IO
Imports System.Security.Cryptography
Imports USB_Copy.Module1
Imports System.Runtime.InteropServices

Public Class datacopy2
    Public WithEvents RAWimage1 As RAWmode_Port1
#Region "RAW"
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const INVALID_HANDLE_VALUE As Integer = -&H1I
    Private Const OPEN_EXISTING As Integer = 3
    ''' <summary>
    ''' Geometry decoded from the 100-byte image header; img_schreiben and img_verify overwrite
    ''' these on every run, so the values belong to the last image handled.
    ''' </summary>
    Dim geometry_zlinder As Long
    Dim geometry_trackzylinder As Long
    Dim geometry_sekttorencylinder As Long
    Dim geometry_bytesektoren As Long
    Dim geometry_zlinder2 As Long
    Dim geometry_trackzylinder2 As Long
    Dim geometry_sekttorencylinder2 As Long
    Dim geometry_bytesektoren2 As Long
    Private Const IOCTL_DISK_GET_DRIVE_GEOMETRY As Integer = &H70000
#End Region
    ''' <summary>
    ''' Inputs that the caller sets before calling p1: source tree, source root (its length is cut
    ''' from every full path), target drive root, stick number, format flag (lösch = 1) and verify
    ''' flag.
    ''' </summary>
    Public dir1_ As DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String
    Public zähler As Long
    Public lösch As Long
    Public ph_drive_2 As Integer
    Public verivy As Boolean
    ''' <summary>
    ''' Shared status between all stages: empty means success, anything else is an error text or a
    ''' short error code from the image methods.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' Holds the start time from timer() and later the elapsed milliseconds; it is passed along
    ''' with the done and progress events.
    ''' </summary>
    Public rate As Long
    Public FileNR As Integer
    Public mmp_s As Long
    Public master_ As String
    Public lic_meldung As String
    Public Declare Ansi Function GetLastError Lib "kernel32" () As Integer
    Private Declare Ansi Function SetFilePointerEx Lib "kernel32" (ByVal hDevice As IntPtr, ByVal ToMove As Long, ByRef lpnewBuffer As IntPtr, ByVal MoveMethode As Long) As Boolean
    Private Declare Ansi Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function
    Private Declare Ansi Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    Private Declare Ansi Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    Private Declare Ansi Function Write_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal sektorgrösse As Integer, ByVal sektoranzahl As Integer, ByVal quelle As String) As Boolean
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
    Private Declare Ansi Function Get_PDI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Ansi Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    ''' <summary>
    ''' CopyFileExA with a managed progress callback; the Fortschritt delegate below must match the
    ''' Win32 progress routine layout.
    ''' </summary>
    Private Declare Function CopyFileEx Lib "kernel32.dll" Alias "CopyFileExA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As Fortschritt, ByVal lpData As Integer, ByRef pbcancel As Long, ByVal dwCopyFlags As Integer) As Integer
    Public Declare Function SetVolumeLabel Lib "kernel32.dll" Alias "SetVolumeLabelA" (ByVal lpRootPathName As String, ByVal lpVolumeName As String) As Long
    Private Delegate Function Fortschritt(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
    ''' <summary>
    ''' Per-file status event: running counter, file name, stick number and a localized status text
    ''' from sprachdatei.
    ''' </summary>
    Public Event refresh_2(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    Public Event refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer)
    Public Event verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String)
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Integer)
    Public Event done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    ''' <summary>
    ''' Final result event; p1 raises it with the result text, stick number, elapsed time, error
    ''' text and licence message.
    ''' </summary>
    Public Event done_2(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer, ByVal f_meldung As String, ByVal lc_meldung1 As String)
    Public Event done_3(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_4(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_5(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_6(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_7(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_8(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_9(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_10(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event verify_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    Public Event done(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    Private pbcancel As Long
    Private nresult As Long
    Private Const COPY_FILE_RESTARTABLE As Integer = 2

    ''' <summary>
    ''' Runs the whole copy for one stick and ends by raising done_2 on every path that returns. The
    ''' error path and the early exits raise done_2 whatever the stick number, while the normal end
    ''' raises it only when ii is 2.
    ''' </summary>
    Public Sub p1()

        ' Any runtime error below jumps to fehler, which stores the description in fehler_ and
        ' reports it through done_2.
        On Error GoTo fehler
        Dim dir1 As DirectoryInfo = dir1_
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        zähler = 0
        Dim quellpfad As String = quellpfad_
        Dim lösch As Long = Me.lösch
        fehler_ = ""

        'zugriff auf Datenträger prüfen
        If schreibtest(laufwerk) = False Then
            ' schreibtest failing stops the run before anything is formatted or written.
            LOGprint(" - Stick " & ii & " Kopie fehlerhaft : " & "Der Zugriff auf den Datenträger ist nicht möglich - write protect")
            RaiseEvent done_2(Me, sprachdatei(25), ii, rate, "write protection", "")
            Exit Sub
        End If

        'Stick Formatieren
        If lösch = 1 Then Call löschen_1()
        If fehler_ <> "" Then
            LOGprint(" - Stick " & ii & " Kopie fehlerhaft : " & fehler_)
            RaiseEvent done_2(Me, sprachdatei(25), ii, rate, fehler_, lic_meldung)
            Exit Sub
        End If

        'Kopiervorgang starten
        rate = timer()
        Debug.WriteLine("2. " & ph_drive_2)
        ' The image path is taken only when both ucb.img and ucb.info exist in the source root;
        ' otherwise the folder tree is copied file by file.
        If File.Exists(quellpfad & "ucb.img") = True And File.Exists(quellpfad & "ucb.info") = True Then
            LOGprint(" - Stick " & ii & " Imagekopie " & quellpfad)
            Call img_schreiben(laufwerk, quellpfad & "ucb.img", ii)
            rate = timer() - rate
            ' A negative difference happens when the copy runs past midnight, because timer()
            ' restarts at zero; the value is clamped to 0 rather than wrapped.
            If rate < 0 Then rate = 0
            If verivy = True Then
                ' zähler is reset so that the verify pass counts its files from 1 again.
                zähler = 0
                Call img_verify(laufwerk, quellpfad & "ucb.img", ii)
            End If
        Else
            ' The file copy is refused when the free space on the target is not larger than
            ' masterspeicher.
            If freier_speicher(laufwerk) <= masterspeicher Then
                fehler_ = " " & "Memory error"
                RaiseEvent done_2(Me, sprachdatei(25), ii, rate, "", "")
                LOGprint(" - Fehler beim Kopieren :  Zielspeicher zu gering!")
                Exit Sub
            End If
            LOGprint(" - Stick 2 Dateikopie " & quellpfad)
            suche(dir1, ii, laufwerk, quellpfad)
            ' copystop is checked again after suche returns, so a cancel during the copy turns
            ' into "cancel" and skips labelling and verify.
            If copystop = 1 Then
                fehler_ = "cancel"
            Else
                Dim a As String = SetVolumeLabel(laufwerk, VolumeName)
                rate = timer() - rate
                If rate < 0 Then rate = 0
                ' Verification runs only when the copy left fehler_ empty.
                If verivy = True And fehler_ = "" Then
                    zähler = 0
                    prüfen(dir1, ii, laufwerk, quellpfad)
                End If
            End If
        End If

        'status senden
        If fehler_ = "" Then
            LOGprint(" - Stick 2 Kopie fehlerfrei abgeschlossen")
            If ii = 2 Then RaiseEvent done_2(Me, sprachdatei(26), ii, rate, fehler_, lic_meldung)
        Else
            LOGprint(" - Stick 2 Kopie fehlerhaft : " & fehler_)
            If ii = 2 Then RaiseEvent done_2(Me, sprachdatei(25), ii, rate, fehler_, lic_meldung)
        End If


        Exit Sub
fehler:
        fehler_ = "Systemfehler : " & Err.Description
        LOGprint(" - Fehler beim Kopieren : " & Err.Description)
        RaiseEvent done_2(Me, sprachdatei(25), ii, rate, fehler_, lic_meldung)
    End Sub
    ''' <summary>
    ''' Recursively copies one source folder onto the target: files first, then subfolders,
    ''' mirroring the tree below quellpfad_. It clears fehler_ on entry and stops at the first error
    ''' or cancel, leaving the reason in fehler_.
    ''' </summary>
    Public Sub suche(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        Dim d As DirectoryInfo
        For Each f As FileInfo In dir.GetFiles()
            If copystop = 1 Then
                fehler_ = "cancel"
                GoTo ausfahrt
            End If
            ' The relative path comes from cutting the length of quellpfad_ off the full name.
            ' With quellpfad_ "D:\master\" and file "D:\master\a\b.txt" it gives "a\b.txt", which
            ' is appended to the target root.
            Dim pfad As String = Right(f.FullName, Len(f.FullName) - Len(quellpfad_))

            ' An existing target file is reset to Archive only, which drops ReadOnly and Hidden so
            ' it can be overwritten.
            If File.Exists(laufwerk & pfad) = True Then
                File.SetAttributes(laufwerk & pfad, FileAttributes.Archive)
            End If


            Dim copy_versuch As Integer = 0
' Retry loop for CopyFileEx: copy_versuch counts attempts. With copy_anzahl_vorgabe = 3, attempts
' 1 to 3 jump back to more after a failure, and a failed fourth attempt sets "Copy error" and
' leaves.
more:       copy_versuch += 1
            If copyformat = 1 Then
                ' COPY_FILE_RESTARTABLE lets a retried copy resume, and Fortschrittsanzeige raises
                ' refresh_22 with the byte progress of the current file.
                nresult = CopyFileEx(f.FullName, laufwerk & pfad, AddressOf Fortschrittsanzeige, 0, pbcancel, COPY_FILE_RESTARTABLE)
                If nresult = 0 Then
                    If copy_versuch > copy_anzahl_vorgabe Then
                        fehler_ = "Copy error"
                        GoTo ausfahrt
                    Else
                        GoTo more
                    End If
                End If
            Else
                ' Copies with the plain VB FileCopy when copyformat is not 1; here no retry or
                ' progress callback takes place.
                FileCopy(f.FullName, laufwerk & pfad)
            End If


            Dim fileDetail As FileInfo = New FileInfo(f.FullName)
            Dim childDetail As FileInfo = New FileInfo(laufwerk & pfad)

            ' Hidden and ReadOnly are copied onto the target only after the copy, so that the file
            ' is still writable while its content is written.
            If (fileDetail.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                childDetail.Attributes = childDetail.Attributes Or FileAttributes.Hidden
            End If

            If (fileDetail.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                childDetail.Attributes = childDetail.Attributes Or FileAttributes.ReadOnly
            End If

            zähler = zähler + 1
            If ii = 2 Then RaiseEvent refresh_2(Me, zähler, f.Name, ii, sprachdatei(24))
        Next
        ' Subfolders are created only when missing, and their attributes are copied only at
        ' creation; existing target folders keep theirs.
        For Each d_ As DirectoryInfo In dir.GetDirectories()
            d = d_
            Dim pfad As String = Right(d_.FullName, Len(d_.FullName) - Len(quellpfad_))
            If Not Directory.Exists(laufwerk & pfad) Then
                Directory.CreateDirectory(laufwerk & pfad)

                Dim dirDetail As DirectoryInfo = New DirectoryInfo(d_.FullName)
                Dim childDetail As DirectoryInfo = New DirectoryInfo(laufwerk & pfad)

                If (dirDetail.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                    childDetail.Attributes = childDetail.Attributes Or FileAttributes.Hidden
                End If

                If (dirDetail.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    childDetail.Attributes = childDetail.Attributes Or FileAttributes.ReadOnly
                End If

            End If
            ' The check sits before the recursive call, so an error or cancel left by the previous
            ' subfolder's call stops the loop over the remaining subfolders.
            If fehler_ <> "" Then GoTo ausfahrt
            suche(d_, ii, laufwerk, quellpfad)
        Next

ausfahrt:
    End Sub
    ''' <summary>
    ''' Formats the stick given in laufwerk_; a runtime error in Formatieren ends in fehler_ =
    ''' "format error".
    ''' </summary>
    Public Sub löschen_1()
        On Error GoTo ausfahrt
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        Call Formatieren(laufwerk)
        Exit Sub
ausfahrt:
        fehler_ = "format error"
    End Sub
    ''' <summary>
    ''' Recursively checks the copied tree against the source with the same relative-path mapping as
    ''' suche, stopping at the first missing or differing file. It raises refresh_2 for every file
    ''' before checking it, so the counter also shows progress.
    ''' </summary>
    Public Sub prüfen(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        Dim d As DirectoryInfo
        For Each f As FileInfo In dir.GetFiles()

            If copystop = 1 Then
                fehler_ = "cancel"
                GoTo ausfahrt
            End If
            zähler = zähler + 1
            RaiseEvent refresh_2(Me, zähler, f.Name, ii, sprachdatei(53))
            Dim pfad As String = Right(f.FullName, Len(f.FullName) - Len(quellpfad_))
            If Not File.Exists(laufwerk & pfad) Then
                Dim Meldung As String = Replace(sprachdatei(31), "&ii&", " " & ii, 1, , vbBinaryCompare)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!"
                GoTo ausfahrt
            End If

            If copyformat = 1 Then
                ' CheckFilesEqual returns an Integer that lands in the String fehler_; only "0"
                ' and "1" are accepted, and any other code stays in fehler_ as the error.
                fehler_ = CheckFilesEqual(ii, f.FullName, laufwerk & pfad, True)
                If fehler_ <> "0" And fehler_ <> "1" Then GoTo ausfahrt
                fehler_ = ""
            Else
                If Not File.Exists(laufwerk & pfad) Then
                    fehler_ = "-1"
                    GoTo ausfahrt
                End If
            End If
        Next
        'verzeichnis prüfen
        For Each d_ As DirectoryInfo In dir.GetDirectories()
            d = d_
            Dim pfad As String = Right(d_.FullName, Len(d_.FullName) - Len(quellpfad_))
            ' As in suche, an error from the previous subfolder ends the loop before the next
            ' recursion.
            If fehler_ <> "" Then GoTo ausfahrt
            prüfen(d_, ii, laufwerk, quellpfad)
        Next
ausfahrt:
    End Sub
    ''' <summary>
    ''' Returns the SHA-512 of a file as 128 uppercase hex characters, two per byte, or "Datei nicht
    ''' gefunden" when the file is missing.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo EXIT_ERROR
        Dim result As String = ""
        Dim fs As FileStream = Nothing
        If (IO.File.Exists(input2) = False) Then

            Return "Datei nicht gefunden"
        Else
            Dim datei As Long = FileLen(input2)
            fs = New FileStream(input2, FileMode.Open, FileAccess.Read,
            FileShare.Read, 8192)
            Dim sha As New SHA512Managed()
            Dim hash() As Byte = sha.ComputeHash(fs)
            fs.Close()

            Dim i As Integer
            Dim c As String = ""
            For i = 0 To hash.Length - 1
                c = Hex(hash(i))
                ' Hex drops leading zeros, so a byte of 0x0A gives "A", which is padded to "0A" to
                ' keep every byte two characters wide.
                If Len(c) = 1 Then c = "0" & c
                result += c
            Next
            Return result
        End If

EXIT_ERROR:
        ' On error the stream is closed and the function returns its own result value, which has
        ' not been assigned at that point.
        If fs IsNot Nothing Then fs.Close()
        Return getHash
    End Function
    ''' <summary>
    ''' Progress callback for CopyFileEx: it forwards the transferred and total bytes of the current
    ''' file with the start time in rate. No value is assigned, so it returns 0, which Win32 reads
    ''' as "continue copying".
    ''' </summary>
    Public Function Fortschrittsanzeige(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
        RaiseEvent refresh_22(Me, Fix(TotalBytesTransferred), TotalFileSize, rate)
    End Function
    ''' <summary>
    ''' Milliseconds since midnight; 01:02:03.004 gives (3600 + 120 + 3) * 1000 + 4 = 3,723,004.
    ''' </summary>
    Public Function timer() As Long
        Dim t As New DateTime
        t = Now
        timer = (t.Hour * 3600 + t.Minute * 60 + t.Second) * 1000 + t.Millisecond
    End Function
    ''' <summary>
    ''' Writes an image sector by sector through Write_DI on physical drive ph_drive_2, after
    ''' reading its sector size and sector count from ucb.dat and checking the sector size against
    ''' the target.
    ''' </summary>
    Public Function img_kopie(ByVal laufwerk As String, ByVal quelle As String, ByVal ii As String)
        On Error GoTo fehler
        Dim pspeed As Long = 0

        ' File number 11 is fixed; the error handler closes it as well, so an early failure does
        ' not leave it open.
        FileOpen(11, quelle & "ucb.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

        Dim l1 As String = LineInput(11)
        Dim l2 As String = LineInput(11)
        Dim l3 As String = LineInput(11)
        Dim l4 As String = LineInput(11)
        Dim l5 As String = LineInput(11)
        Dim l6 As String = LineInput(11)
        Dim l7 As String = LineInput(11)
        Dim l8 As String = LineInput(11)
        Dim l9 As String = LineInput(11)
        Dim l10 As String = LineInput(11)
        Dim l11 As String = LineInput(11)

        FileClose(11)
        Dim a() As String
        Dim sektoranzahl, sektorgrösse As Long
        ' The fourth and tenth lines of ucb.dat are key=value pairs holding the sector size and
        ' the sector count. A file with fewer than 11 lines makes LineInput fail into fehler.
        a = Split(l4, "=")
        sektorgrösse = CLng(a(1))
        a = Split(l10, "=")
        sektoranzahl = CLng(a(1))
        Dim a1, a2, a3, a4 As String
        Dim erg As Boolean
        ' Turns the drive letter into a zero-based index for Get_PDI: "E:\" gives 69 - 65 = 4.
        Dim laufwerk_nr As Integer = Asc(laufwerk) - 65
        erg = Get_PDI(laufwerk_nr, a1, a2, a3, a4)


        'start schraiben Blockweise
        If Val(a2) <> sektorgrösse Then
            fehler_ = "Falsches Zielformat  / Stick 1 : " & sektorgrösse & " -> " & a2
            LOGprint(" - Stick 2 : " & fehler_)
            Exit Function
        End If


        ' Physical drive 0 is refused, so this method never writes to it.
        If ph_drive_2 = 0 Then
            fehler_ = "Schreibversuch auf Laufwerk 0 - Abbruch "
            Exit Function
        End If

16:     pspeed = pspeed + 1
        erg = Write_DI(ii, ph_drive_2, sektorgrösse, sektoranzahl, quelle & "ucb.img")
        If erg = False Then
            If pspeed < 1 Then
                GoTo 16
            Else
                fehler_ = "Schreibfehler"
            End If
        End If
        Exit Function
fehler:
        fehler_ = Err.Description
        FileClose(11)
        LOGprint(" - Stick 2 IMG Schreibfehler : " & fehler_)
    End Function
    ''' <summary>
    ''' Checks a written stick through ref01.dll: it prepares an empty temp\stickN folder, has the
    ''' library build a structure there for the target drive, and then compares the produced
    ''' Result.Txt and SD_REF.2 with the copies in the source folder.
    ''' </summary>
    Public Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo fehler
        fehler_ = ""
        ' The folder for this stick is deleted and recreated, so no files from an earlier run can
        ' be part of the comparison.
        If System.IO.Directory.Exists(Application.StartupPath & "\temp") = False Then System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")
        If System.IO.Directory.Exists(Application.StartupPath & "\temp\stick" & ii) = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            System.IO.Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If

        ' Struktur returns 0 when SetFilePath returned a nonzero value and -1 when it returned 0;
        ' erg is therefore True only for the -1 case.
        Dim erg As Boolean = Struktur(Application.StartupPath & "\temp\stick" & ii) <> 0
        If erg Then
            ' The drive letter's character code is passed as the byte for CreateStructure, for
            ' example 69 for "E".
            erg = struktur2(Asc(Left(ziel, 1)))
            If erg = False Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & erg
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & erg
            Exit Function
        End If

        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\Result.Txt", quelle & "Result.Txt", True)
        ' As in prüfen, only the codes "0" and "1" count as equal; any other code is kept in the
        ' message.
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\SD_REF.2", quelle & "SD_REF.2", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler  " & fehler_
            Exit Function
        End If


        Exit Function
fehler:
        fehler_ = "Systemfehler : " & Err.Description
    End Function
    Public Function Struktur(ByVal f As String) As Integer
        If SetFilePath(f) = 0 Then
            Return -1
        Else
            Return 0
        End If
    End Function
    Public Function struktur2(ByVal f As Byte) As Boolean
        If CreateStructure(f) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Appends a time-stamped line to log.txt in the program folder. A failed open or write closes
    ''' the handle and retries, up to six attempts in all, after which the message is dropped
    ''' without an error.
    ''' </summary>
    Public Function LOGprint(ByVal message As String)
        Dim zähler As Long = 0
        On Error GoTo fehler
more:   FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)
        Exit Function
fehler:
        FileClose(FileNR)
        zähler = zähler + 1
        If zähler > 5 Then Exit Function
        Resume more
    End Function
    Public Function LicProtector(ByVal ii As String)
    End Function
    ''' <summary>
    ''' Verifies an image against physical drive ph_drive_2 through DirectCompare; only a negative
    ''' return counts as a failure, and its value goes into fehler_.
    ''' </summary>
    Public Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo fehler
        fehler_ = ""

        Dim erg As Integer

        RaiseEvent verify_done_1(Me, sprachdatei(53), ii)


        erg = DirectCompare(ziel & "ucb.img", ph_drive_2, ii)

        If erg < 0 Then
            fehler_ = "verify Fehler : " & erg
            Exit Function
        End If

        fehler_ = ""
        Exit Function
fehler:
        fehler_ = "Systemfehler : " & Err.Description
    End Function
    ''' <summary>
    ''' Formats the target with format.com and then checks the resulting file system. With laufwerk_
    ''' "E:\", FAT32, quick on, cluster "4096" and VolumeName "USB", the argument becomes "E:
    ''' /FS:FAT32 /Q /A:4096 /V:USB /Y".
    ''' </summary>
    Public Sub Formatieren(ByVal laufwerk_ As String)
        RaiseEvent refresh_2(Me, 1, "", 2, sprachdatei(79))
        Dim argument As String
        argument = ""
        argument = Left(laufwerk_, 2)
        argument = argument & " /FS:" & DriveFormat_system
        If DriveFormat_Quick = True Then argument = argument & " /Q"
        If DriveFormat_Cluster <> "standard" Then
            argument = argument & " /A:" & DriveFormat_Cluster
        End If
        ' With Volumename_flag "0" an empty label is passed, so format.com does not stop to ask
        ' for one, and /Y answers its confirmation.
        If Volumename_flag = "0" Then
            argument = argument & " /V: "
        Else
            argument = argument & " /V:" & VolumeName
        End If

        argument = argument & " /Y"

        Dim startinfo1 As New ProcessStartInfo("format.com", argument)
        ' The console window is hidden only when formatfenster is False; UseShellExecute has to be
        ' False for CreateNoWindow to take effect.
        If formatfenster = False Then
            startinfo1.UseShellExecute = False
            startinfo1.CreateNoWindow = True

        End If

        Dim myprozess As New Process()
        myprozess.StartInfo = startinfo1
        myprozess.Start()
        ' The call blocks until format.com exits, so the file system check below sees the finished
        ' result.
        myprozess.WaitForExit()

        If format_check(Left(laufwerk_, 2)) = False Then fehler_ = "format error"

    End Sub
    ''' <summary>
    ''' Compares the drive's file system name with DriveFormat_system, ignoring case; a drive that
    ''' cannot be read, for example one not yet ready after formatting, returns False through the
    ''' handler.
    ''' </summary>
    Private Function format_check(ByVal drv As String) As Boolean
        On Error GoTo fehler
        Dim RM_Drive As New System.IO.DriveInfo(drv)
        Dim neuesformat As String = RM_Drive.DriveFormat
        Dim inf As String = RM_Drive.DriveType

        If UCase(DriveFormat_system) = UCase(neuesformat) Then
            Return True
        Else
            Return False
        End If
fehler:
        Return False
    End Function
    ''' <summary>
    ''' Writes an image file onto the raw volume of the target drive. The image starts with a
    ''' 100-byte header of four 10-byte decimal fields (cylinders, tracks per cylinder, sectors per
    ''' track, bytes per sector), followed by the data, which is copied one cylinder per read and
    ''' write and then as one remainder block. Errors leave short codes in fehler_: "001" and "01"
    ''' for the target, "02" for the source, "03" to "06" for reads and writes, "07" for runtime
    ''' errors and "08" for a cancel.
    ''' </summary>
    Public Sub img_schreiben(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo fehler2
        Dim schreib_zähler As Long = 0
        Dim ergebniss As Boolean
        Dim anzahl_gelesen, anzahl_geschrieben As Long
        Dim z, s As Long
        Dim t_start, t As Single
        Dim array_() As Byte
        Dim gesamtgröße As Long
        Dim blockgröße As Long

        Dim pspeed As Long = 0
        fehler_ = ""
        Dim ms As String = quelle
        ' "\\.\E:" opens the volume itself rather than a file on it, so writes go straight to its
        ' sectors.
        Dim g1 As String = "\\.\" & Left(ziel, 2)
        Dim img As String = ms
        Dim str_ As String = ms
        'Stick 2 zieldatei

        Dim hDevice As New IntPtr
        hDevice = 0
        Dim hFile_ziel As Long = CreateFile(g1, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If hFile_ziel = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG Write Error : can not read destination handle")
            CloseHandle(hFile_ziel)
            Exit Sub
        End If

        Dim lock_zähler As Long = 0
lock_we:
        ' Locks the volume so no other handle writes to it during the raw copy; the lock is tried
        ' up to 10 times before "01" is set.
        If LockVolume2(hFile_ziel) = False Then
            LOGprint("Port " & port & " - IMG Write Error : can not protect destination drive")
            lock_zähler = lock_zähler + 1
            If lock_zähler < 10 Then
                GoTo lock_we
            Else
                fehler_ = "01"
                CloseHandle(hFile_ziel)
                Exit Sub
            End If
        End If

        'Stick Zuq
        Dim hFile_quelle As Long = CreateFile(ms, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If hFile_quelle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG Write Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(hFile_ziel)
            Exit Sub
        End If

        Dim buffer(99) As Byte
        ' The first 100 bytes of the image are the header; this read also moves the file position,
        ' so the block reads below start at the image data.
        ergebniss = ReadFile(hFile_quelle, buffer, 100, anzahl_gelesen, IntPtr.Zero)
        s = 0
        ' Each header byte is appended as decimal text and the string is parsed; bytes
        ' 0,0,0,0,0,0,0,5,1,2 give "0000000512", that is 512. A byte of 12 would add the two
        ' digits "12".
        geometry_zlinder = CInt(buffer(s + 0) & buffer(s + 1) & buffer(s + 2) & buffer(s + 3) & buffer(s + 4) & buffer(s + 5) & buffer(s + 6) & buffer(s + 7) & buffer(s + 8) & buffer(s + 9))
        s = 10
        geometry_trackzylinder = CInt(buffer(s + 0) & buffer(s + 1) & buffer(s + 2) & buffer(s + 3) & buffer(s + 4) & buffer(s + 5) & buffer(s + 6) & buffer(s + 7) & buffer(s + 8) & buffer(s + 9))
        s = 20
        geometry_sekttorencylinder = CInt(buffer(s + 0) & buffer(s + 1) & buffer(s + 2) & buffer(s + 3) & buffer(s + 4) & buffer(s + 5) & buffer(s + 6) & buffer(s + 7) & buffer(s + 8) & buffer(s + 9))
        s = 30
        geometry_bytesektoren = CInt(buffer(s + 0) & buffer(s + 1) & buffer(s + 2) & buffer(s + 3) & buffer(s + 4) & buffer(s + 5) & buffer(s + 6) & buffer(s + 7) & buffer(s + 8) & buffer(s + 9))

        z = geometry_zlinder
        ' One block is one cylinder: with 255 tracks, 63 sectors and 512 bytes that is 8,225,280
        ' bytes, and gesamtgröße is that times the cylinder count.
        blockgröße = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        gesamtgröße = geometry_zlinder * blockgröße
        ' ReDim with blockgröße makes blockgröße + 1 elements; ReadFile is asked for exactly
        ' blockgröße bytes.
        ReDim array_(blockgröße)
        RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(24))
        t_start = timer()
        ' Counts cylinders down from the header's count, so geometry_zlinder - z is the index of
        ' the current block in the log messages.
        While z >= 1

            Debug.WriteLine(z)

            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG Write canceled")
                fehler_ = "08"
                CloseHandle(hFile_ziel)
                CloseHandle(hFile_quelle)
                Exit Sub
            End If

            'Source lesen 
            ergebniss = ReadFile(hFile_quelle, array_, blockgröße, anzahl_gelesen, IntPtr.Zero)

            ' A successful read of 0 bytes means the end of the source, which counts as a read
            ' error here.
            If ergebniss = True And anzahl_gelesen <> 0 Then

                ergebniss = WriteFile(hFile_ziel, array_, anzahl_gelesen, anzahl_geschrieben, IntPtr.Zero)

                t = timer()
                If ergebniss = False And anzahl_gelesen <> anzahl_geschrieben Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write all data from numblock: " & geometry_zlinder - z & "/" & geometry_sekttorencylinder)
                    fehler_ = "03"
                    CloseHandle(hFile_ziel)
                    CloseHandle(hFile_quelle)
                    Exit Sub
                Else
                    pspeed = pspeed + anzahl_gelesen
                    If t - t_start <> 0 Then
                        ' Sent with Form1 as sender, the bytes written so far and the total; the
                        ' third argument is the start time t_start.
                        RaiseEvent refresh_22(Form1, pspeed, gesamtgröße, t_start)
                    End If
                    RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(24))
                End If
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read all Data : numblck: " & geometry_zlinder - z & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(hFile_ziel)
                CloseHandle(hFile_quelle)
                Exit Sub
            End If
            z = z - 1
        End While
        ' Whatever lies beyond the whole cylinders is written as one last block. With 1,000,100
        ' bytes in the file, 100 of header and 900,000 written, the remainder is 1,000,100 -
        ' 900,000 - 100 = 100,000 bytes.
        If pspeed < FileLen(quelle) - 100 Then
            'Restblock
            blockgröße = FileLen(quelle) - pspeed - 100
            ReDim array_(blockgröße)
            Debug.WriteLine("Restblock: " & blockgröße)
            t_start = timer()
            ergebniss = ReadFile(hFile_quelle, array_, blockgröße, anzahl_gelesen, IntPtr.Zero)
            t = timer()
            If ergebniss = True And anzahl_gelesen <> 0 Then
                t_start = timer()
                ergebniss = WriteFile(hFile_ziel, array_, anzahl_gelesen, anzahl_geschrieben, IntPtr.Zero)
                t = timer()
                If ergebniss = False And anzahl_gelesen <> anzahl_geschrieben Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write last sector")
                    fehler_ = "05"
                    CloseHandle(hFile_ziel)
                    CloseHandle(hFile_quelle)
                    Exit Sub
                Else
                    pspeed = pspeed + anzahl_gelesen
                    If t - t_start <> 0 Then
                        ' Here the rate argument is MB per second for the remainder block: bytes /
                        ' 1024 / 1024 divided by its duration in seconds.
                        RaiseEvent refresh_22(Form1, pspeed, gesamtgröße, (anzahl_gelesen / 1024 / 1024) / ((t - t_start) / 1000))
                    End If
                End If
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(hFile_ziel)
                CloseHandle(hFile_quelle)
                Exit Sub
            End If
        End If

        ' Data is flushed before the volume is dismounted and unlocked, so it reaches the device
        ' before Windows mounts the new file system.
        ergebniss = FlushFileBuffers(hFile_ziel)
        DismountVolume(hFile_ziel)
        UnlockVolume(hFile_ziel)
        CloseHandle(hFile_ziel)
        CloseHandle(hFile_quelle)

        RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(20))
        Exit Sub
fehler2:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)

        fehler_ = "07"
        RaiseEvent refresh_2(Me, 0, pspeed, 0, "err=" & Err.Description)
        CloseHandle(hFile_ziel)
        CloseHandle(hFile_quelle)
    End Sub
    ''' <summary>
    ''' Reads the target volume back block by block in the same cylinder layout as img_schreiben and
    ''' compares it byte for byte with the image data. It uses the same error codes plus "032",
    ''' "033" and "055" for read-back and data mismatches, and it tries the volume lock only once.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)

        On Error GoTo fehler2
        Dim schreib_zähler As Long = 0
        Dim ergebniss As Boolean
        Dim anzahl_gelesen, anzahl_geprüft As Long
        Dim z, s As Long
        Dim t_start, t As Single
        Dim array1(), array_() As Byte
        Dim gesamtgröße As Long
        Dim blockgröße As Long
        Dim kz As Long = 0
        fehler_ = ""
        Dim ms As String = quelle
        Dim g1 As String = "\\.\" & Left(ziel, 2)
        Dim img As String = ms
        Dim str_ As String = ms
        'Stick 2 zieldatei
        Dim hDevice As New IntPtr
        hDevice = 0
        ' A new handle starts at the volume's first byte, so the read-back lines up with the data
        ' that img_schreiben wrote from offset 0.
        Dim hFile_ziel As Long = CreateFile(g1, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If hFile_ziel = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(hFile_ziel)
            Exit Sub
        End If

        If LockVolume2(hFile_ziel) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(hFile_ziel)
            Exit Sub
        End If


        'Stick Zuq
        Dim hFile_quelle As Long = CreateFile(ms, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If hFile_quelle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(hFile_ziel)
            Exit Sub
        End If

        Dim buffer(99) As Byte
        ergebniss = ReadFile(hFile_quelle, buffer, 100, anzahl_gelesen, IntPtr.Zero)
        s = 0
        geometry_zlinder = CInt(buffer(s + 0) & buffer(s + 1) & buffer(s + 2) & buffer(s + 3) & buffer(s + 4) & buffer(s + 5) & buffer(s + 6) & buffer(s + 7) & buffer(s + 8) & buffer(s + 9))
        s = 10
        geometry_trackzylinder = CInt(buffer(s + 0) & buffer(s + 1) & buffer(s + 2) & buffer(s + 3) & buffer(s + 4) & buffer(s + 5) & buffer(s + 6) & buffer(s + 7) & buffer(s + 8) & buffer(s + 9))
        s = 20
        geometry_sekttorencylinder = CInt(buffer(s + 0) & buffer(s + 1) & buffer(s + 2) & buffer(s + 3) & buffer(s + 4) & buffer(s + 5) & buffer(s + 6) & buffer(s + 7) & buffer(s + 8) & buffer(s + 9))
        s = 30
        geometry_bytesektoren = CInt(buffer(s + 0) & buffer(s + 1) & buffer(s + 2) & buffer(s + 3) & buffer(s + 4) & buffer(s + 5) & buffer(s + 6) & buffer(s + 7) & buffer(s + 8) & buffer(s + 9))

        z = geometry_zlinder
        blockgröße = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        gesamtgröße = geometry_zlinder * blockgröße
        ReDim array_(blockgröße)
        ReDim array1(blockgröße)
        RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(16))
        t_start = timer()
        While z >= 1

            Debug.WriteLine(z)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(hFile_ziel)
                CloseHandle(hFile_quelle)
                Exit Sub
            End If

            'Source lesen 
            ergebniss = ReadFile(hFile_quelle, array_, blockgröße, anzahl_gelesen, IntPtr.Zero)

            If ergebniss = True And anzahl_gelesen <> 0 Then


                ' Exactly as many bytes are read from the target as came from the source, so a
                ' short image block is compared with a target block of the same length.
                ergebniss = ReadFile(hFile_ziel, array1, anzahl_gelesen, anzahl_geprüft, IntPtr.Zero)

                t = timer()
                If ergebniss = False Or anzahl_gelesen <> anzahl_geprüft Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - z & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    CloseHandle(hFile_ziel)
                    CloseHandle(hFile_quelle)
                    Exit Sub
                Else
                    'verivy aus
                    If vergleichen(array_, array1) = False Then
                        LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - z & "/" & geometry_sekttorencylinder)
                        fehler_ = "033"
                        CloseHandle(hFile_ziel)
                        CloseHandle(hFile_quelle)
                        Exit Sub
                    End If
                    'ende verivy
                    kz = kz + anzahl_gelesen
                    If t - t_start <> 0 Then
                        ' Reports bytes verified so far against the total with t_start in the rate
                        ' position, like refresh_22 during writing.
                        RaiseEvent img_verify_response1(Form1, port, kz, gesamtgröße, sprachdatei(53), t_start)
                    End If
                End If
            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - z & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(hFile_ziel)
                CloseHandle(hFile_quelle)
                Exit Sub
            End If
            z = z - 1
        End While

        'rest
        If kz < FileLen(quelle) - 100 Then
            'Restblock
            blockgröße = FileLen(quelle) - kz - 100
            Debug.WriteLine("Restblock: " & blockgröße)
            ReDim array_(blockgröße)
            ReDim array1(blockgröße)
            t_start = timer()
            ergebniss = ReadFile(hFile_quelle, array_, blockgröße, anzahl_gelesen, IntPtr.Zero)
            t = timer()
            If ergebniss = True And anzahl_gelesen <> 0 Then

                t_start = timer()
                ergebniss = ReadFile(hFile_ziel, array1, anzahl_gelesen, anzahl_geprüft, IntPtr.Zero)
                t = timer()
                If ergebniss = False Or anzahl_gelesen <> anzahl_geprüft Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(hFile_ziel)
                    CloseHandle(hFile_quelle)
                    Exit Sub
                Else
                    'verivy aus
                    If vergleichen(array_, array1) = False Then
                        LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                        fehler_ = "055"
                        CloseHandle(hFile_ziel)
                        CloseHandle(hFile_quelle)
                        Exit Sub
                    End If
                    'ende verivy

                    kz = kz + anzahl_gelesen
                    If t - t_start <> 0 Then
                        RaiseEvent img_verify_response1(Form1, port, kz, gesamtgröße, sprachdatei(53), t_start)
                    End If
                End If
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(hFile_ziel)
                CloseHandle(hFile_quelle)
                Exit Sub

            End If

        End If

        ' No flush here since only reads were done; dismount and unlock release the volume for
        ' normal use.
        DismountVolume(hFile_ziel)
        UnlockVolume(hFile_ziel)
        CloseHandle(hFile_ziel)
        CloseHandle(hFile_quelle)
        RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(20))
        Exit Sub
fehler2:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)

        fehler_ = "07"
        RaiseEvent refresh_2(Me, 0, kz, 0, "err=" & Err.Description)
        CloseHandle(hFile_ziel)
        CloseHandle(hFile_quelle)
    End Sub
    ''' <summary>
    ''' True only when both arrays have the same length and every byte at the same index matches; a
    ''' difference returns False at the first differing byte.
    ''' </summary>
    Public Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean
        If array01.Length <> array02.Length Then Return False
        Dim z As Integer = 0
        For z = 0 To array01.Length - 1
            If array01(z) <> array02(z) Then Return False
        Next
        Return True
    End Function

End Class
