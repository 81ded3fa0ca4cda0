' Verifies that data written to a USB stick matches its source, either as a raw image compared
' block by block against the volume or as a directory tree compared file by file through an
' external compare routine. Callers fill the public fields dir1_, stick_, laufwerk_ and quellpfad_
' and then call p1, which picks the mode by whether ucb.img exists in the source folder. Both
' paths report failure only through the shared fehler_ string, where empty means success, and p1
' turns that into a done_very event. Progress goes out through done1, refresh_6 and
' img_verify_response1, and each step is appended to log.txt via LOGprint.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Public Class datavery6
    ''' <summary>
    ''' Win32 CreateFile access, share and disposition values used by img_verify; OPEN_EXISTING
    ''' makes the open fail rather than create a file, and that failure is detected by comparing the
    ''' handle with INVALID_HANDLE_VALUE.
    ''' </summary>
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ = &H1
    Private Const FILE_SHARE_WRITE = &H2
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const OPEN_EXISTING = 3
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)
    ''' <summary>
    ''' Native helpers used by prüfen_img_ref: SetFilePath receives the temp folder and
    ''' CreateStructure the ASCII code of the target drive letter; both are treated as succeeding
    ''' when they return 0.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function
    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal stick As Int32, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Int32, ByVal laufwerk As Int32, ByVal a As Integer, ByVal b As Integer, ByRef c As String) As Boolean
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByRef quelldatei As String, ByVal laufwerk As Int32, ByVal port As Int32) As Int32
    <DllImport("oem_usb_support.dll", EntryPoint:="Get_USB_Information2", CharSet:=CharSet.Ansi)>
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Int32, ByVal extra As Int32) As String
    End Function
    ''' <summary>
    ''' suche and prüfen_img_ref both count results 0 and 1 as a match and keep any other value as
    ''' error text, while DirectCompare counts as failed only when negative.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Int32, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Int32
    End Function
    ''' <summary>
    ''' Disk geometry read from the first 40 bytes of the image header in img_verify, ten bytes per
    ''' value; the product of the last three sizes each compare block.
    ''' </summary>
    Private geometry_zlinder As Long
    Private geometry_trackzylinder As Long
    Private geometry_sekttorencylinder As Long
    Private geometry_bytesektoren As Long

    Public WithEvents RAWimage1 As RAWmode_Port1
    ''' <summary>
    ''' Progress report during the image compare: ist is the bytes compared so far, soll is the
    ''' total expected from the header geometry, and rate receives zeit_start.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Long)
    Public Event refresh_6(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    Public dir1_ As DirectoryInfo
    ''' <summary>
    ''' Inputs that p1 reads, so they must be set before p1 runs; quellpfad_ is joined directly with
    ''' ucb.img and therefore needs a trailing backslash.
    ''' </summary>
    Public quellpfad_, laufwerk_, stick_ As String
    ''' <summary>
    ''' Running count of files checked by suche across all recursion levels; p1 resets it and suche
    ''' does not.
    ''' </summary>
    Public zähler As Long
    ''' <summary>
    ''' Result of the last check: empty means success, otherwise an error text or a short code such
    ''' as 04 or 033 from img_verify.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' Physical drive number passed to DirectCompare by prüfen_img; the caller sets it before that
    ''' call.
    ''' </summary>
    Public ph_drive As Integer
    ''' <summary>
    ''' File number used by LOGprint; it is held in a field so the error handler can close the same
    ''' file.
    ''' </summary>
    Public FileNR As Integer

    Public Event done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    Public Event done1(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String)

    ''' <summary>
    ''' Runs one manual verify for stick_ and reports through done_very with a language text: index
    ''' 26 on success, 33 when fehler_ is set, and 25 when a runtime error jumps to err2.
    ''' </summary>
    Public Sub p1()
        On Error GoTo err2

        Dim dir1 As DirectoryInfo
        dir1 = dir1_
        Dim ii As Integer
        ii = CInt(stick_)
        zähler = 0 ' Zählvariable wird zurückgesetzt
        Dim laufwerk As String = laufwerk_
        Dim quellpfad As String = quellpfad_
        LOGprint(" - Stick " & ii & " manuelle Überprüfung gestartet")
        ' A source folder holding ucb.img means the stick was written as a raw image, so the
        ' volume is compared byte for byte; otherwise each copied file is compared.
        If File.Exists(quellpfad & "ucb.img") = True And File.Exists(quellpfad & "ucb.img") = True Then
            img_verify(laufwerk, quellpfad & "ucb.img", ii)
        Else
            suche(dir1, ii, laufwerk, quellpfad)
        End If
        If fehler_ = "" Then
            LOGprint(" - Stick " & ii & " manuelle Überprüfung erfolgreich")
            RaiseEvent done_very(Me, Module1.sprachdatei(26), ii)
        Else
            LOGprint(" - Stick " & ii & " manuelle Überprüfung fehlerhaft : " & fehler_)
            RaiseEvent done_very(Me, Module1.sprachdatei(33), ii)
            ' Clearing fehler_ here keeps a failure from carrying into the next run on this
            ' object.
            fehler_ = ""
        End If

        Exit Sub
err2:
        RaiseEvent done_very(Me, Module1.sprachdatei(25), ii)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Walks the source tree depth first, files before subdirectories, and stops at the first
    ''' missing or differing file, leaving its description in fehler_.
    ''' </summary>
    Public Sub suche(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        Dim dir1 As DirectoryInfo

        Dim help As String

        Dim dir_name1, dir_name2 As String
        For Each Datei1 As FileInfo In dir.GetFiles
            zähler += 1
            RaiseEvent done1(Me, zähler, Datei1.Name, ii)
            ' Strips the source root to get the relative path, using the field quellpfad_ rather
            ' than the parameter. Example: quellpfad_ C:\Daten\ and file C:\Daten\sub\a.txt give
            ' sub\a.txt, which is checked as E:\sub\a.txt when laufwerk is E:\.
            dir_name2 = Right(Datei1.FullName, Len(Datei1.FullName) - Len(quellpfad_))
            If File.Exists(laufwerk & dir_name2) = False Then
                help = Replace(Module1.sprachdatei(31), "&ii&", " " & ii)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!  " & laufwerk & dir_name2
                Exit Sub
            End If
            ' The Int32 result is stored as text in fehler_; 0 and 1 count as equal and reset it
            ' to empty, while any other value is kept with the file path appended.
            fehler_ = CheckFilesEqual(ii, Datei1.FullName, laufwerk & dir_name2, True)
            If fehler_ <> 0 And fehler_ <> 1 Then
                fehler_ = fehler_ & "//  File : " & Datei1.FullName
                Exit Sub
            Else
                fehler_ = ""
            End If

            help = ""
            dir_name1 = ""
            dir_name2 = ""

        Next
        For Each dir1 In dir.GetDirectories
            ' A failure in a deeper call leaves fehler_ set, so the remaining sibling folders are
            ' skipped and each level unwinds in turn.
            If fehler_ <> "" Then Exit Sub
            suche(dir1, ii, laufwerk, quellpfad)
        Next
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the SHA-512 of a file as 128 uppercase hex characters, or the text Datei nicht
    ''' gefunden if the file is absent; on an I/O error the stream is closed and the function
    ''' returns Nothing.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo err1
        If File.Exists(input2) = False Then Return "Datei nicht gefunden"
        Dim hash As Byte()
        Dim fsize As Long
        Dim i As Integer
        Dim datei As FileStream
        Dim isohash, hash01 As String

        isohash = ""
        hash01 = ""
        fsize = FileLen(input2)
        datei = New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, &H2000)
        Dim sha As New SHA512Managed
        hash = sha.ComputeHash(datei)
        datei.Close()
        For i = 0 To hash.Length - 1
            hash01 = Hex(hash(i))
            ' Hex drops leading zeros, so single digits are padded: byte 10 gives A, which is
            ' stored as 0A, keeping two characters per byte.
            If Len(hash01) = 1 Then hash01 = "0" & hash01
            isohash = isohash & hash01
        Next
        Return isohash
err1:
        If datei IsNot Nothing Then datei.Close()
        Exit Function
    End Function

    ''' <summary>
    ''' Compares ucb.img under ziel with the physical drive ph_drive through DirectCompare; a
    ''' negative result is stored as verify Fehler plus the code, and zero or positive leaves
    ''' fehler_ empty.
    ''' </summary>
    Public Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo err1

        fehler_ = ""
        Dim a As Integer
        a = DirectCompare(ziel & "ucb.img", ph_drive, ii)
        If a < 0 Then
            fehler_ = "verify Fehler : " & CStr(a)
            Exit Function
        Else
            fehler_ = ""
        End If
        Exit Function
err1:

        fehler_ = "Systemfehler : " & Err.Description
    End Function

    ''' <summary>
    ''' Rebuilds the reference files for the stick in temp\stick&lt;ii&gt; under the program folder,
    ''' then compares Result.Txt and SD_REF.2 with the copies in quelle; the first failed step or
    ''' mismatch stops the run and sets fehler_.
    ''' </summary>
    Public Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo err2
        fehler_ = ""


        If Directory.Exists(Application.StartupPath & "\temp") = False Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If
        ' An existing per-stick folder is deleted with its contents and recreated, so no files
        ' from an earlier run take part in the comparison.
        If Directory.Exists(Application.StartupPath & "\temp\stick" & ii) = False Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If
        Dim ergebnis As Boolean
        ergebnis = Struktur(Application.StartupPath & "\temp\stick" & ii)
        If ergebnis Then
            ' The native call takes the drive letter as its ASCII code, so a ziel of E:\ passes
            ' 69.
            ergebnis = struktur2(Asc(Left(ziel, 1)))
            If Not ergebnis Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & CStr(ergebnis)
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & CStr(ergebnis)
            Exit Function
        End If

        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\Result.Txt", quelle & "Result.Txt", True)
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
            fehler_ = "REF2 error - verify Fehler " & fehler_
            Exit Function
        End If
        Exit Function
err2:

        fehler_ = "Systemfehler : " & Err.Description
    End Function
    ''' <summary>
    ''' Passes the output folder to SetFilePath and returns -1 when the native call returns 0, or 0
    ''' for any other result; a caller that stores this in a Boolean therefore sees True only for 0.
    ''' </summary>
    Public Function Struktur(ByVal f As String) As Integer
        Dim a As Integer
        a = SetFilePath(f)
        If a = 0 Then
            Return -1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' True only when CreateStructure returns 0 for the given drive letter code.
    ''' </summary>
    Public Function struktur2(ByVal f As Byte) As Boolean
        Dim a As Integer
        a = CreateStructure(f)
        If a = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    'Schreibt einen Eintrag in das LogFile
    Public Function LOGprint(ByVal message As String)
        ' This local zähler shadows the file counter field, so retries here leave the count from
        ' suche untouched. Each failure closes the file and resumes at label 10, and after the
        ' sixth failure the entry is dropped.
        Dim zähler As Long
        zähler = 0
        On Error GoTo err1
10:
        FileNR = FreeFile()

        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        ' The timestamp from Now is joined to the message without a separator, so callers begin
        ' messages with a space or dash.
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)

        Exit Function
err1:
        FileClose(FileNR)
        zähler += 1
        If zähler > 5 Then Exit Function
        Resume 10
    End Function
    ''' <summary>
    ''' Opens the target as a raw volume and the image as a file, skips the image's 100-byte header,
    ''' then reads both in equal blocks sized from that header and compares them; any failure closes
    ''' both handles, logs it and leaves a code in fehler_.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String) 'Vergleicht ob IMG wirklich genau gleich ist
        On Error GoTo err1
        Dim quell_sektor, ziel_sektor, i As Long
        Dim tatsächlich, gelesen_quelle, gelesen_ziel As Long
        Dim start As Long = 0
        Dim puffer1(), puffer2() As Byte
        Dim zyter As Single
        Dim cve As Boolean
        Dim quelle_sektor3, quelle2 As String
        Dim handle_quelle, handle_ziel, adre3, block2, restblock As Long
        Dim zeit_jetzt, zeit_start As Single
        Dim progress As Long

        progress = 0 ' Startwert fuer Fortschrittsanzeige
        fehler_ = ""
        quelle2 = quelle ' file to burn = Quellverzeichnis+Datei z.B = Daten\OEM.raw
        ' Left(ziel, 2) keeps the drive letter and colon, so E:\ becomes the raw volume path
        ' \\.\E:, which is read from offset 0 of the volume.
        quelle_sektor3 = "\\.\" & Left(ziel, 2) ' Laufwerksbuchstabe + ":"
        Dim p1 As String
        Dim p2 As String
        p1 = quelle2
        p2 = quelle2
        handle_ziel = CreateFile(quelle_sektor3, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If handle_ziel = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(handle_ziel)
            Exit Sub
        End If
        ' The volume is locked before reading and is dismounted and unlocked at the end on
        ' success; the error paths only close the handle.
        If LockVolume2(handle_ziel) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(handle_ziel)
            Exit Sub
        End If
        handle_quelle = CreateFile(quelle2, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If handle_quelle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(handle_ziel)
            Exit Sub
        End If
        ReDim puffer1(99)
        ' The first 100 bytes of the image are a header and are not compared; reading them
        ' advances the source position so later reads line up with offset 0 of the volume.
        cve = ReadFile(handle_quelle, puffer1, 100, gelesen_quelle, IntPtr.Zero)
        tatsächlich = 0
        ' Each value is built by joining the decimal text of ten bytes and converting the result:
        ' bytes 0,0,0,0,0,0,0,5,1,2 give 0000000512, which is 512. A byte of 10 or more adds
        ' several digits.
        geometry_zlinder = CInt(puffer1(tatsächlich + 0) & puffer1(tatsächlich + 1) & puffer1(tatsächlich + 2) & puffer1(tatsächlich + 3) & puffer1(tatsächlich + 4) & puffer1(tatsächlich + 5) & puffer1(tatsächlich + 6) & puffer1(tatsächlich + 7) & puffer1(tatsächlich + 8) & puffer1(tatsächlich + 9))
        tatsächlich = 10
        geometry_trackzylinder = CInt(puffer1(tatsächlich + 0) & puffer1(tatsächlich + 1) & puffer1(tatsächlich + 2) & puffer1(tatsächlich + 3) & puffer1(tatsächlich + 4) & puffer1(tatsächlich + 5) & puffer1(tatsächlich + 6) & puffer1(tatsächlich + 7) & puffer1(tatsächlich + 8) & puffer1(tatsächlich + 9))
        tatsächlich = 20
        geometry_sekttorencylinder = CInt(puffer1(tatsächlich + 0) & puffer1(tatsächlich + 1) & puffer1(tatsächlich + 2) & puffer1(tatsächlich + 3) & puffer1(tatsächlich + 4) & puffer1(tatsächlich + 5) & puffer1(tatsächlich + 6) & puffer1(tatsächlich + 7) & puffer1(tatsächlich + 8) & puffer1(tatsächlich + 9))
        tatsächlich = 30
        geometry_bytesektoren = CInt(puffer1(tatsächlich + 0) & puffer1(tatsächlich + 1) & puffer1(tatsächlich + 2) & puffer1(tatsächlich + 3) & puffer1(tatsächlich + 4) & puffer1(tatsächlich + 5) & puffer1(tatsächlich + 6) & puffer1(tatsächlich + 7) & puffer1(tatsächlich + 8) & puffer1(tatsächlich + 9))

        Dim quellsektor2 As Long = geometry_zlinder
        Dim ziel_sektor2 As Long
        ' A block is one cylinder in bytes, and the loop runs once per cylinder. Example: 16
        ' tracks, 63 sectors and 512 bytes give 516096 bytes per block; with 1000 cylinders the
        ' expected total ziel_sektor2 is 516,096,000.
        block2 = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        ziel_sektor2 = geometry_zlinder * block2
        ' ReDim with upper bound block2 makes block2+1 bytes; only block2 are read, and the extra
        ' byte stays zero in both buffers, so it does not change the result of vergleichen.
        ReDim puffer1(block2)
        ReDim puffer2(block2)
        RaiseEvent refresh_6(Me, 0, 0, 0, Module1.sprachdatei(16))
        zeit_start = timer()
        ' Counts down from the cylinder count to 1, so the logged block number geometry_zlinder -
        ' quellsektor2 runs 0, 1, 2 upward.
        For quellsektor2 = quellsektor2 To 1 Step -1
            Debug.WriteLine(quellsektor2)
            ' copystop is checked before every block, so a cancel takes effect within one cylinder
            ' read.
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(handle_ziel)
                CloseHandle(handle_quelle)
                RaiseEvent refresh_6(Me, 0, 0, 0, Module1.sprachdatei(23))
                Exit Sub
            End If
            cve = ReadFile(handle_quelle, puffer1, block2, gelesen_quelle, IntPtr.Zero)
            ' A failed read or zero bytes from the source before all cylinders are done is
            ' reported as code 04.
            If cve = True And gelesen_quelle <> 0 Then
                ' The target is read for exactly as many bytes as the source returned, so a short
                ' source read still compares like with like.
                cve = ReadFile(handle_ziel, puffer2, gelesen_quelle, gelesen_ziel, IntPtr.Zero)
                zeit_jetzt = timer()
                If cve = False Or gelesen_quelle <> gelesen_ziel Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - quellsektor2 & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    CloseHandle(handle_ziel)
                    CloseHandle(handle_quelle)
                    RaiseEvent refresh_6(Me, 0, 0, 0, Module1.sprachdatei(25))
                    Exit Sub
                Else
                    If vergleichen(puffer1, puffer2) = False Then
                        LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - quellsektor2 & "/" & geometry_sekttorencylinder)
                        fehler_ = "033"
                        CloseHandle(handle_ziel)
                        CloseHandle(handle_quelle)
                        RaiseEvent refresh_6(Me, 0, 0, 0, Module1.sprachdatei(25))
                        Exit Sub
                    Else 'ok
                        progress += gelesen_quelle
                        ' timer has millisecond resolution, so progress events are skipped when no
                        ' time has passed since zeit_start.
                        If zeit_jetzt - zeit_start <> 0 Then
                            RaiseEvent img_verify_response1(Me, port, progress, ziel_sektor2, Module1.sprachdatei(53), (zeit_start))
                        End If
                    End If
                End If
            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - quellsektor2 & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(handle_ziel)
                CloseHandle(handle_quelle)
                RaiseEvent refresh_6(Me, 0, 0, 0, Module1.sprachdatei(25))
                Exit Sub
            End If
        Next
        ' These are image bytes not covered by whole cylinders: file length minus the header minus
        ' what was already compared. Example: a 516,097,100-byte file after 516,096,000 compared
        ' bytes leaves 1000.
        If progress < FileLen(quelle) - &H64 Then
            block2 = FileLen(quelle) - progress - &H64
            Debug.WriteLine("Restblock: " & block2)
            ReDim puffer1(block2)
            ReDim puffer2(block2)
            zeit_start = -(zeit_jetzt = timer()) 'Faustformer ;-)
            cve = ReadFile(handle_quelle, puffer1, block2, gelesen_quelle, IntPtr.Zero)
            If cve = True And gelesen_quelle <> 0 Then
                zeit_start = timer()
                cve = ReadFile(handle_ziel, puffer2, gelesen_quelle, gelesen_ziel, IntPtr.Zero)
                zeit_jetzt = timer()
                If cve = False Or gelesen_quelle <> gelesen_ziel Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(handle_ziel)
                    CloseHandle(handle_quelle)
                    Exit Sub
                Else
                    If vergleichen(puffer1, puffer2) = False Then
                        LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                        fehler_ = "055"
                        CloseHandle(handle_ziel)
                        CloseHandle(handle_quelle)
                        Exit Sub
                    Else 'ok
                        progress += gelesen_quelle
                        If zeit_jetzt - zeit_start <> 0 Then
                            RaiseEvent img_verify_response1(Me, port, progress, ziel_sektor2, Module1.sprachdatei(53), (zeit_start))
                        End If
                    End If
                End If
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(handle_ziel)
                CloseHandle(handle_quelle)
                Exit Sub
            End If
        End If

        DismountVolume(handle_ziel)
        UnlockVolume(handle_ziel)
        CloseHandle(handle_ziel)
        CloseHandle(handle_quelle)
        ' Reports the same success text, index 26, that p1 uses; the caller still reads fehler_ to
        ' decide the outcome.
        RaiseEvent refresh_6(Me, 0, 0, 0, Module1.sprachdatei(26))
        Exit Sub
err1:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        ' Handles are closed only if they hold a positive value, because the error may occur
        ' before either CreateFile call ran.
        If handle_ziel > 0 Then CloseHandle(handle_ziel)
        If handle_quelle > 0 Then CloseHandle(handle_quelle)
        RaiseEvent refresh_6(Me, 0, progress, 0, "err=" & Err.Description)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Compares byte by byte: arrays of different length are unequal, and two empty arrays compare
    ''' equal because the loop runs zero times.
    ''' </summary>
    Public Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean
        Dim u1, ende As Integer
        If array01.Length <> array02.Length Then Return False
        ende = array01.Length - 1

        For u1 = 0 To ende
            If array01(u1) <> array02(u1) Then Return False
        Next
        Return True

    End Function
    ''' <summary>
    ''' Returns milliseconds since local midnight, from 0 to 86,399,999; for example 13:05:07.250
    ''' gives (46800 + 300 + 7) * 1000 + 250 = 47,107,250. The value starts again at 0 after
    ''' midnight.
    ''' </summary>
    Private Function timer() As Long
        Dim meineZeitAlsDatum As DateTime = Nothing ' Variable für die vollständige Zeit
        meineZeitAlsDatum = Now()  ' Jetzige Zeit laden
        ' Jetzige Zeit in Millisekunden umrechnen: Stunden, Minuten, Sekunden
        timer = (meineZeitAlsDatum.Hour * 3600 + meineZeitAlsDatum.Minute * 60 + meineZeitAlsDatum.Second) * 1000 + meineZeitAlsDatum.Millisecond
    End Function

End Class
