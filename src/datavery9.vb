' Verifies that data copied to a USB stick matches its source, in one of two ways chosen by p1: a
' raw block-by-block comparison of the drive against an image file with a 100-byte geometry
' header, or a recursive file-by-file comparison of a source folder against the stick. Callers
' fill the public fields dir1_, stick_, laufwerk_ and quellpfad_ before calling p1, which reads
' them once. The checks report through the shared field fehler_, where an empty string means
' success, and through events that carry progress and the final outcome. prüfen_img and
' prüfen_img_ref compare through native helpers instead, and LOGprint appends each step to log.txt
' beside the executable.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices


Public Class datavery9

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)
    Public WithEvents RAWimage1 As USB_Copy.RAWmode_Port1
    ''' <summary>
    ''' Win32 access and share flags passed to CreateFile; INVALID_HANDLE_VALUE (-1) is the failure
    ''' result img_verify tests each opened handle against.
    ''' </summary>
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const OPEN_EXISTING As Integer = 3

    ''' <summary>
    ''' Four values read from the first 100 bytes of the image by img_verify; the last three
    ''' multiplied give the size of one read block, and geometry_zlinder gives how many such blocks
    ''' are read.
    ''' </summary>
    Private geometry_zlinder As Long
    Private geometry_trackzylinder As Long
    Private geometry_sekttorencylinder As Long
    Private geometry_bytesektoren As Long
    ''' <summary>
    ''' Progress of img_verify: ist is the number of bytes verified so far and soll is the total
    ''' expected from the header geometry.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Long)
    ''' <summary>
    ''' In most calls only the status text is filled and the other arguments are 0; the error
    ''' handler in img_verify also passes the bytes verified so far.
    ''' </summary>
    Public Event refresh_9(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)

    ''' <summary>
    ''' Inputs for p1, set by the caller beforehand: the source folder tree, its root path, the
    ''' target path and the stick number. quellpfad_ and laufwerk_ are joined to relative paths by
    ''' plain concatenation, so both need a trailing separator.
    ''' </summary>
    Public dir1_ As DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String
    ''' <summary>
    ''' Running count of files checked by suche across all folders; p1 resets it to 0 before each
    ''' run.
    ''' </summary>
    Public zähler As Long
    ''' <summary>
    ''' Drive number handed to DirectCompare by prüfen_img.
    ''' </summary>
    Public ph_drive As Integer
    ''' <summary>
    ''' Verdict of the last check: empty means success, anything else is an error text or a short
    ''' code from img_verify.
    ''' </summary>
    Public fehler_ As String
    Public FileNR As Integer

    ''' <summary>
    ''' Final outcome of p1, carrying a text from sprachdatei and the stick number.
    ''' </summary>
    Public Event done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    ''' <summary>
    ''' Raised by suche before each file is compared, with the running count and the file name.
    ''' </summary>
    Public Event done1(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String)

    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function

    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function

    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer

    <DllImport("oem_usb_support.dll", EntryPoint:="Get_USB_Information2", CharSet:=CharSet.Ansi)>
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    End Function

    ''' <summary>
    ''' Callers in this class treat a result of 0 or 1 as equal files and any other value as a
    ''' failure.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function

    Public Sub p1()

        ' Any runtime error jumps to done_sub, which raises a failure result without writing to
        ' the log.
        On Error GoTo done_sub
        Dim dir1 As DirectoryInfo = dir1_
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        zähler = 0
        Dim quellpfad As String

        quellpfad = quellpfad_

        LOGprint(" - Stick " & ii & " manuelle Überprüfung gestartet")

        ' An image file ucb.img in the source folder selects the raw drive comparison; otherwise
        ' the folder tree is compared file by file.
        If System.IO.File.Exists(quellpfad & "ucb.img") And System.IO.File.Exists(quellpfad & "ucb.img") Then

            img_verify(laufwerk, quellpfad & "ucb.img", ii)

        Else

            suche(dir1, ii, laufwerk, quellpfad)

        End If

        ' Both paths leave their verdict in fehler_; after a failure it is cleared so the next run
        ' starts empty.
        If fehler_ = "" Then
            LOGprint(" - Stick " & ii & " manuelle Überprüfung erfolgreich")
            RaiseEvent done_very(Me, sprachdatei(26), ii)

        Else
            LOGprint(" - Stick " & ii & " manuelle Überprüfung fehlerhaft : " & fehler_)
            RaiseEvent done_very(Me, sprachdatei(33), ii)
            fehler_ = ""
        End If

        Exit Sub
done_sub:

        RaiseEvent done_very(Me, sprachdatei(25), ii)
    End Sub



    ''' <summary>
    ''' Depth-first comparison: files of the current folder first, then each subfolder, stopping at
    ''' the first missing or unequal file.
    ''' </summary>
    Public Sub suche(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        Dim pff As String
        fehler_ = ""

        For Each files As FileInfo In dir.GetFiles
            zähler = zähler + 1
            RaiseEvent done1(Me, zähler, files.Name, ii)
            Dim hash As String = Nothing
            Dim neuhash As String = Nothing
            Dim pff_1 As String
            ' Relative path: strips as many leading characters as quellpfad_ has (the field, not
            ' the parameter). Example: quellpfad_ "C:\src\" (7 chars) and file "C:\src\a\b.txt"
            ' give "a\b.txt", which is then looked for at laufwerk & "a\b.txt", e.g. "E:\a\b.txt".
            pff_1 = Microsoft.VisualBasic.Right(files.FullName, Len(files.FullName) - Len(quellpfad_))

            ' A file absent on the stick ends the walk with an error naming the target path.
            If Not System.IO.File.Exists(laufwerk & pff_1) Then
                pff = Replace(sprachdatei(31), "&ii&", " " & ii, , , CompareMethod.Binary)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!  " & laufwerk & pff_1

                Exit Sub
            Else

                ' The native result code lands in fehler_ as text; 0 and 1 pass and clear it,
                ' other codes are kept with the source path appended.
                fehler_ = CheckFilesEqual(ii, files.FullName, laufwerk & pff_1, True)

                If fehler_ <> 0 And fehler_ <> 1 Then
                    fehler_ = fehler_ & "//  File : " & files.FullName
                    Exit Sub
                Else
                    fehler_ = ""
                End If

            End If


            hash = ""
            neuhash = ""


        Next

        ' Subfolders are visited only while no error is recorded; the first failure skips the
        ' remaining siblings and, through the same check in each caller, ends the whole walk.
        For Each dir1 As DirectoryInfo In dir.GetDirectories
            If fehler_ = "" Then
                suche(dir1, ii, laufwerk, quellpfad)
            Else
                Exit Sub
            End If
        Next

    End Sub


    ''' <summary>
    ''' Returns the SHA-512 of a file as uppercase hex, two characters per byte; a file that does
    ''' not exist returns a fixed German message instead.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo fehler
        If IO.File.Exists(input2) = False Then
            Return "Datei nicht gefunden"
        End If


        Dim Hardbytes() As Byte
        Dim Sumba = FileLen(input2)
        Dim hexWert As String = ""
        Dim Byteli As String = ""



        Dim mystream As New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
        Dim sha2 As New SHA512Managed()

        Hardbytes = sha2.ComputeHash(mystream)
        mystream.Close()

        ' Hex drops leading zeros, so single digits get a "0" prepended: byte 10 gives "A" and
        ' becomes "0A".
        For i = 0 To Hardbytes.Length - 1
            Byteli = Hex(Hardbytes(i))
            If Len(Byteli) = 1 Then
                Byteli = "0" & Byteli
            End If
            hexWert = hexWert + Byteli
        Next
        Return hexWert
fehler:
        If mystream IsNot Nothing Then mystream.Close()
        Return getHash

    End Function


    ''' <summary>
    ''' Compares the stick's ucb.img under ziel with the drive numbered ph_drive through
    ''' DirectCompare for port ii; a negative result is stored as "verify Fehler : " plus the code,
    ''' and runtime errors store their description. The outcome is read from fehler_.
    ''' </summary>
    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo Fehler1
        Dim ergebnis As Integer
        fehler_ = ""

        ergebnis = DirectCompare(ziel & "ucb.img", ph_drive, ii)


        If ergebnis < 0 Then
            fehler_ = "verify Fehler : " & ergebnis
            Exit Function
        Else
            fehler_ = ""
        End If
        Exit Function
Fehler1:
        fehler_ = "Systemfehler : " & Err.Description
        Exit Function
    End Function

    ''' <summary>
    ''' Rebuilds reference files for the stick in Temp\stick&lt;ii&gt; beside the executable through
    ''' ref01.dll, then compares Result.Txt and SD_REF.2 there with the copies under quelle.
    ''' </summary>
    Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo Fehler1
        Dim ergebnis As Boolean
        fehler_ = ""


        ' Struktur temp neu erzeugen
        If System.IO.Directory.Exists(Application.StartupPath & "\temp") = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If

        ' An existing stick folder is deleted and recreated, so no files from an earlier run
        ' remain in it.
        If System.IO.Directory.Exists(Application.StartupPath & "\temp\stick" & ii) = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            System.IO.Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If


        ' Struktur returns -1 or 0, and the Boolean conversion turns -1 into True: SetFilePath
        ' returning 0 gives -1, True, and the run continues; any other return gives 0, False, and
        ' the REF1 error.
        ergebnis = Struktur(Application.StartupPath & "\temp\stick" & ii)
        If ergebnis Then
            ' Passes the ASCII code of the target's drive letter, e.g. "E:\" gives 69.
            ergebnis = struktur2(Asc(Left(ziel, 1)))
            If ergebnis = False Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & ergebnis
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & ergebnis
            Exit Function
        End If


        ' Each file is accepted when the native compare returns 0 or 1; anything else stops with
        ' an error naming which reference file failed.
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
Fehler1:
        fehler_ = "Systemfehler : " & Err.Description
        Exit Function
    End Function

 
    ''' <summary>
    ''' Maps a zero from SetFilePath to -1 and any other result to 0.
    ''' </summary>
    Public Function Struktur(ByVal f As String) As Integer
        Dim ret = SetFilePath(f)
        If ret = 0 Then
            Return -1
        End If

        Return 0

    End Function

    ''' <summary>
    ''' True only when CreateStructure returns 0.
    ''' </summary>
    Public Function struktur2(ByVal f As Byte) As Boolean
        Dim ret = CreateStructure(f)
        If ret = 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Appends one line, the current date and time followed directly by the message, to log.txt
    ''' beside the executable, opened in shared mode so other writers can append as well.
    ''' </summary>
    Public Function LOGprint(ByVal message As String)

        Dim i As Long

        i = 0

        On Error GoTo fehler
retry:

        FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)
        Exit Function

' On any failure the file is closed and the write retried from retry; i counts failures and the
' sixth one gives up silently, so at most six attempts are made.
fehler:
        FileClose(FileNR)
        i = i + 1

        If i > 5 Then
            Exit Function
        End If

        Resume retry

    End Function

    ''' <summary>
    ''' Compares a raw drive against an image file whose first 100 bytes hold the geometry. The
    ''' target is opened as a volume device and locked, then read in blocks of the same size as the
    ''' image; each block pair must match in length and content. Errors leave a short code in
    ''' fehler_ and a log line; a complete run dismounts and unlocks the volume.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)

        On Error GoTo cpy_abschluss   '  jegliche Events bei sub raus
        Dim weiter As Boolean

        Dim ziellw As String
        Dim sollnumbytes As Long
        Dim istnumbytes As Long

        Dim sollnumbytes_high As Long
        Dim file_source As String
        Dim zielhandle As Long
        Dim quellhandle As Long

        Dim track_size As Long
        Dim zylinder_size As Long

        Dim start_time_verify As Single
        Dim end_time_verify As Single

        Dim ausgeschriebene_bytes As Long
        Dim block00() As Byte
        Dim block01() As Byte

        ausgeschriebene_bytes = 0
        fehler_ = ""


        '**************************************
        ' Open source file
        '**************************************
        file_source = quelle
        ' Builds the device path from the first two characters of ziel: "E:\" becomes "\\.\E:".
        ziellw = "\\.\" & Microsoft.VisualBasic.Left(ziel, 2)
        Dim zielimg As String = file_source
        Dim zieldrv As String = file_source


        zielhandle = CreateFile(ziellw, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If zielhandle = INVALID_HANDLE_VALUE Then


            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")

            CloseHandle(zielhandle)
            Exit Sub

        End If

        ' If LockVolume2 fails, the run ends with code 01 before the source is opened.
        If LockVolume2(zielhandle) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")

            fehler_ = "01"

            CloseHandle(zielhandle)

            Exit Sub

        End If

        quellhandle = CreateFile(file_source, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If quellhandle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")

            fehler_ = "02"
            CloseHandle(zielhandle)

            Exit Sub
        End If

        ' Reading the 100-byte header first leaves the source positioned at the first data byte
        ' for the block loop.
        ReDim block00(99)
        '_______________________________________________________
        weiter = ReadFile(quellhandle, block00, 100, sollnumbytes, IntPtr.Zero)

        '_______________________________________________________


        Dim indexak As Long

        '_______________________________________________________

        '*VERY *************************************************************
        indexak = 0
        ' Each 10-byte field becomes a number by joining the decimal text of every byte and
        ' converting the result: bytes 0,0,0,0,0,0,0,1,0,0 give "0000000100", which is 100. A
        ' result too large for an Integer raises an error handled at cpy_abschluss.
        geometry_zlinder = CInt(block00(indexak + 0) & block00(indexak + 1) & block00(indexak + 2) & block00(indexak + 3) & _
        block00(indexak + 4) & block00(indexak + 5) & block00(indexak + 6) & block00(indexak + 7) & block00(indexak + 8) & block00(indexak + 9))

        indexak = 10
        geometry_trackzylinder = CInt(block00(indexak + 0) & block00(indexak + 1) & block00(indexak + 2) & block00(indexak + 3) & _
        block00(indexak + 4) & block00(indexak + 5) & block00(indexak + 6) & block00(indexak + 7) & block00(indexak + 8) & block00(indexak + 9))

        indexak = 20
        geometry_sekttorencylinder = CInt(block00(indexak + 0) & block00(indexak + 1) & block00(indexak + 2) & block00(indexak + 3) & _
        block00(indexak + 4) & block00(indexak + 5) & block00(indexak + 6) & block00(indexak + 7) & block00(indexak + 8) & block00(indexak + 9))

        indexak = 30
        geometry_bytesektoren = CInt(block00(indexak + 0) & block00(indexak + 1) & block00(indexak + 2) & block00(indexak + 3) & _
        block00(indexak + 4) & block00(indexak + 5) & block00(indexak + 6) & block00(indexak + 7) & block00(indexak + 8) & block00(indexak + 9))


        '******************************************
        ' Block Information einlesen

        sollnumbytes_high = geometry_zlinder


        ' Example: values 2, 4 and 512 at offsets 10, 20 and 30 give a block of 4096 bytes; with 3
        ' at offset 0, three blocks and a zylinder_size of 12288 bytes are expected.
        track_size = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        zylinder_size = geometry_zlinder * track_size

        ' Both buffers get the same size, so the length check in vergleichen passes and only
        ' content decides.
        ReDim block00(track_size)
        ReDim block01(track_size)

        RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(16))


        ' Timestamps come from timer, in milliseconds since midnight.
        start_time_verify = timer

        ' One iteration per block, counted down from geometry_zlinder; the block index in log
        ' messages is geometry_zlinder minus the remaining count.
        While (sollnumbytes_high >= 1)

            Debug.WriteLine(sollnumbytes_high)

            ' copystop is checked once per block; a value of 1 cancels with code 08.
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")

                fehler_ = "08"

                CloseHandle(zielhandle)
                CloseHandle(quellhandle)

                RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(23))
                Exit Sub

            End If
            ' Kopieren

            '_______________________________________________________
            weiter = ReadFile(quellhandle, block00, track_size, sollnumbytes, IntPtr.Zero)
            '_______________________________________________________

            If weiter = True And sollnumbytes <> 0 Then


                '_______________________________________________________
                weiter = ReadFile(zielhandle, block01, sollnumbytes, istnumbytes, IntPtr.Zero)
                '_______________________________________________________
                end_time_verify = Timer

                If weiter = False Or sollnumbytes <> istnumbytes Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - sollnumbytes_high & "/" & geometry_sekttorencylinder)

                    fehler_ = "032"
                    CloseHandle(zielhandle)
                    CloseHandle(quellhandle)

                    RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(25))
                    Exit Sub

                End If


                ' A content mismatch anywhere in the block ends with code 033.
                If vergleichen(block00, block01) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - sollnumbytes_high & "/" & geometry_sekttorencylinder)

                    fehler_ = "033"
                    CloseHandle(zielhandle)
                    CloseHandle(quellhandle)

                    RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(25))
                    Exit Sub
                End If

                ausgeschriebene_bytes = ausgeschriebene_bytes + sollnumbytes

                ' Progress is raised only once the two timer readings differ, so a block finishing
                ' within the same millisecond as the start reports nothing.
                If end_time_verify - start_time_verify <> 0 Then
                    RaiseEvent img_verify_response1(Me, port, ausgeschriebene_bytes, zylinder_size, sprachdatei(53), start_time_verify)

                End If

            Else

                ' A failed or empty source read before all blocks are done ends with code 04.
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - sollnumbytes_high & "/" & geometry_sekttorencylinder)


                fehler_ = "04"
                CloseHandle(zielhandle)
                CloseHandle(quellhandle)

                RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(25))

                Exit Sub
            End If

            sollnumbytes_high = sollnumbytes_high - 1
        End While
        'kopieren der restbytes wenn vorhanden


        If ausgeschriebene_bytes < FileLen(quelle) - 100 Then
            ' Bytes of the image beyond the 100-byte header and the full blocks are verified in
            ' one more read. Example: a 12688-byte file with 12288 bytes verified leaves 12688 -
            ' 12288 - 100 = 300 bytes.
            track_size = FileLen(quelle) - ausgeschriebene_bytes - 100
            Debug.WriteLine("Restblock: " & track_size)
            ReDim block00(track_size)
            ReDim block01(track_size)

            start_time_verify = (end_time_verify = timer)

            '_______________________________________________________
            weiter = ReadFile(quellhandle, block00, track_size, sollnumbytes, IntPtr.Zero)
            '_______________________________________________________

            If weiter = True And sollnumbytes <> 0 Then

                start_time_verify = timer

                '_______________________________________________________
                weiter = ReadFile(zielhandle, block01, sollnumbytes, istnumbytes, IntPtr.Zero)
                '_______________________________________________________

                end_time_verify = timer

                ' Same checks as in the loop, with code 05 for a short drive read, 055 for a
                ' mismatch and 06 for a failed source read.
                If weiter = False Or sollnumbytes <> istnumbytes Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")

                    fehler_ = "05"
                    CloseHandle(zielhandle)
                    CloseHandle(quellhandle)

                    Exit Sub
                End If

                If vergleichen(block00, block01) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")

                    fehler_ = "055"
                    CloseHandle(zielhandle)
                    CloseHandle(quellhandle)

                    Exit Sub
                End If


                ausgeschriebene_bytes = ausgeschriebene_bytes + sollnumbytes

                If end_time_verify - start_time_verify <> 0 Then
                    RaiseEvent img_verify_response1(Me, port, ausgeschriebene_bytes, zylinder_size, sprachdatei(53), start_time_verify)

                End If
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")

                fehler_ = "06"
                CloseHandle(zielhandle)
                CloseHandle(quellhandle)
                Exit Sub
            End If

        End If
        ' Success path: the volume is dismounted and unlocked before both handles are closed.
        DismountVolume(zielhandle)
        UnlockVolume(zielhandle)
        CloseHandle(zielhandle)
        CloseHandle(quellhandle)
        RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(26)) 'finished

        Exit Sub
cpy_abschluss:

        ' Only handles that were opened are unlocked and closed; the log line and code 09 then
        ' record the runtime error.
        If zielhandle <> 0 And zielhandle <> INVALID_HANDLE_VALUE Then
            UnlockVolume(zielhandle)
            CloseHandle(zielhandle)
        End If
        If quellhandle <> 0 And quellhandle <> INVALID_HANDLE_VALUE Then CloseHandle(quellhandle)

        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)

        fehler_ = "09"
        RaiseEvent refresh_9(Me, 0, ausgeschriebene_bytes, 0, "err=" & Err.Description)

    End Sub

    ''' <summary>
    ''' Arrays of different length never match; otherwise the first differing byte returns False, so
    ''' equal arrays are scanned in full.
    ''' </summary>
    Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean

        Dim i As Integer
        If array01.Length <> array02.Length Then

            Return False
        End If

        For i = 0 To array01.Length - 1

            If array01(i) <> array02(i) Then

                Return False
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Milliseconds since midnight from the system clock: 01:02:03.004 gives (3600 + 120 + 3) *
    ''' 1000 + 4 = 3723004. The value starts again at 0 after midnight.
    ''' </summary>
    Private Function timer() As Long
        Dim zwi As DateTime

        zwi = New DateTime

        zwi = Now

        Return ((zwi.Hour * 3600) + (zwi.Minute * 60) + zwi.Second) * 1000 + zwi.Millisecond

    End Function

End Class
