' Verifies that data written to a removable drive matches its source. It does this either by
' comparing a raw disk image byte for byte with the physical volume, or by walking a source
' directory tree and comparing each file with its copy on the target drive. p1 is the entry point:
' it reads the public fields the caller must set first (dir1_, stick_, laufwerk_, quellpfad_),
' picks the image path when quellpfad_ holds ucb.img and the tree walk otherwise, and reports the
' outcome through done_very. Every verification routine signals failure by leaving non-empty text
' in the shared field fehler_, which p1 reads afterwards. Progress goes out through done1,
' refresh_3 and img_verify_response1, and LOGprint appends timestamped lines to log.txt in the
' startup folder.
Imports System.IO
Imports System.Security
Imports System.Math
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Runtime.InteropServices

Public Class datavery3
    Public WithEvents RAWimage1 As RAWmode_Port1
    ''' <summary>
    ''' Win32 access, share and creation flags passed to Modul_anabmeldung.CreateFile in img_verify;
    ''' INVALID_HANDLE_VALUE is the -1 that CreateFile returns when a handle cannot be opened.
    ''' </summary>
    Const GENERIC_READ As Int32 = &H80000000
    Const GENERIC_WRITE As Int32 = &H40000000
    Const FILE_SHARE_READ As Int32 = &H1
    Const FILE_SHARE_WRITE As Int32 = &H2
    Const INVALID_HANDLE_VALUE As Int32 = -1
    Const OPEN_EXISTING As Int32 = &H3
    ''' <summary>
    ''' Raised during image verification with ist as bytes compared so far and soll as the expected
    ''' total from the image header; the rate argument receives CLng(stime2), the start timestamp
    ''' from timer().
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Long)
    Public Event refresh_3(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    ''' <summary>
    ''' Geometry read from the first 100 bytes of the image in img_verify, as cylinders, tracks per
    ''' cylinder, sectors per track and bytes per sector; their product gives the expected image
    ''' size.
    ''' </summary>
    Private geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren As Long
    Public dir1_ As DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String
    ''' <summary>
    ''' Number of files visited by suche, reset to 0 by p1 and sent with each done1 event.
    ''' </summary>
    Public zähler As Long
    Public ph_drive As Integer
    ''' <summary>
    ''' Shared result slot: empty means success, any other text is an error code or message that p1
    ''' logs and then clears.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' Unit number taken from FreeFile by LOGprint for each write to log.txt.
    ''' </summary>
    Public FileNR As Integer
    Public Event done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    Public Event done1(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String)

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function
    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean

    Public Sub p1()
        ' Any runtime error in the chosen path jumps to err01, which reports message 25 through
        ' done_very without writing a log line.
        On Error GoTo err01

        zähler = 0

        Dim dir1 As DirectoryInfo
        Dim stick As Integer
        Dim laufwerk, quellpfad As String

        dir1 = dir1_
        stick = stick_
        laufwerk = laufwerk_
        quellpfad = quellpfad_
        LOGprint(" - Stick " & stick & " manuelle Überprüfung gestartet")

        ' quellpfad is joined directly to the file name, so it must end with a path separator for
        ' ucb.img to be found.
        If System.IO.File.Exists(quellpfad & "ucb.img") And System.IO.File.Exists(quellpfad & "ucb.img") Then
            img_verify(laufwerk, quellpfad & "ucb.img", stick)
        Else
            suche(dir1, stick, laufwerk, quellpfad)
        End If

        ' After success fehler_ is already empty; after failure it is logged and then cleared so
        ' the next run starts clean.
        If fehler_ = "" Then
            LOGprint(" - Stick " & stick & " manuelle Überprüfung erfolgreich")
            RaiseEvent done_very(Me, Module1.sprachdatei(26), stick)
        Else
            LOGprint(" - Stick " & stick & " manuelle Überprüfung fehlerhaft : " & fehler_)
            RaiseEvent done_very(Me, Module1.sprachdatei(33), stick)
            fehler_ = ""

        End If
        Exit Sub
err01:
        RaiseEvent done_very(Me, Module1.sprachdatei(25), stick)
    End Sub
    ''' <summary>
    ''' Depth-first recursive comparison that checks all files of a folder before descending into
    ''' its subfolders, and stops at the first missing or differing file.
    ''' </summary>
    Sub suche(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        Dim fehler As String
        fehler_ = ""
        Dim file01 As FileInfo
        Dim dir01 As DirectoryInfo
        For Each file01 In dir.GetFiles()

            zähler = zähler + 1

            RaiseEvent done1(Me, zähler, file01.Name, ii)
            Dim a As String
            ' Relative path found by stripping the length of quellpfad_: with quellpfad_ "C:\src\"
            ' (7 chars) and file "C:\src\a\b.txt" (14 chars), Right keeps "a\b.txt", so laufwerk
            ' must end with a separator.
            a = Right(file01.FullName, Len(file01.FullName) - Len(quellpfad_))
            ' A file absent on the target ends the walk at once, with a message naming the stick
            ' and the missing path.
            If File.Exists(laufwerk & a) = False Then
                fehler = Replace(sprachdatei(31), "&ii&", " " & ii)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!  " & laufwerk & a
                Exit Sub
            End If
            ' The native comparer returns a numeric code; 0 and 1 count as equal, and any other
            ' code becomes the error text with the source path appended.
            fehler_ = CheckFilesEqual(ii, file01.FullName, laufwerk & a, True)
            If Not fehler_ = 0 And Not fehler_ = 1 Then
                fehler_ = fehler_ & "//  File : " & file01.FullName
                Exit Sub
            End If
            fehler_ = ""
        Next
        ' Recursion continues only while fehler_ is empty; this check is how a failure deep in the
        ' tree stops the walk at every level above it.
        For Each dir01 In dir.GetDirectories()
            If fehler_ = "" Then
                suche(dir01, ii, laufwerk, quellpfad)
            Else
                Exit Sub
            End If

        Next
        Exit Sub
ErrorHandler:

        fehler = Replace(sprachdatei(32), "&ii&", " " & ii)
        MsgBox(fehler)
        fehler_ = fehler
        FileClose(8)
        FileClose(9)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Computes a SHA-512 digest of the file and returns it as uppercase hex, each byte padded to
    ''' two digits (byte 10 gives "0A"), so the result is 128 characters.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo ErrorHandler
        Dim hashBuffer As String = ""
        If File.Exists(input2) = False Then
            ' A missing file returns this message text instead of a digest, so callers comparing
            ' hashes see a mismatch rather than an exception.
            Return "Datei nicht gefunden"

        End If

        ' Read Message
        Dim size As Long = FileLen(input2)
        Dim s As FileStream = New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
        Dim hash() As Byte
        ' Hash Message using SHA512
        Dim SHA512Hash As New SHA512Managed()
        hash = SHA512Hash.ComputeHash(s)
        s.Close()


        Dim i As Integer
        Dim Buffer As String = ""
        For i = 0 To hash.Length - 1
            Buffer = Hex(hash(i))
            If Len(Buffer) = 1 Then
                Buffer = "0" & Buffer
            End If
            hashBuffer &= Buffer
        Next
        Return hashBuffer
ErrorHandler:
        ' On an error the stream is closed and the function falls through, returning Nothing.
        If s IsNot Nothing Then s.Close()
    End Function
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer

    ''' <summary>
    ''' Asks the native library to compare the image ziel &amp; "ucb.img" with physical drive
    ''' ph_drive for port ii; a negative result is a failure, and the outcome is carried only in
    ''' fehler_, not in the return value.
    ''' </summary>
    Public Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        Dim res As Integer
        On Error GoTo ErrorHandler
        fehler_ = ""
        res = DirectCompare(ziel & "ucb.img", ph_drive, ii)
        If res < 0 Then
            fehler_ = "verify Fehler : " & res
            Exit Function
        End If
        fehler_ = ""
        Exit Function

ErrorHandler:
        fehler_ = "Systemfehler : " & Err.Description
    End Function
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
    <DllImport("oem_usb_support.dll", EntryPoint:="Get_USB_Information2", CharSet:=CharSet.Ansi)>
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    End Function
    ''' <summary>
    ''' Rebuilds an empty temp\stick&lt;ii&gt; folder under the startup path, has the native library
    ''' write reference files there for the target drive, then requires Result.Txt and SD_REF.2 to
    ''' match their counterparts in quelle.
    ''' </summary>
    Public Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        Dim res As Boolean
        On Error GoTo ErrorHandler
        fehler_ = ""
        If Not System.IO.Directory.Exists(Application.StartupPath & "\temp") Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If
        If Not System.IO.Directory.Exists(Application.StartupPath & "\temp\stick" & ii) Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            ' Deleting and recreating the folder makes sure no files from an earlier run are
            ' compared.
            System.IO.Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)

        End If
        ' Struktur returns -1 (True) when SetFilePath returns 0, so only that return value lets
        ' the check continue.
        If Struktur(Application.StartupPath & "\temp\stick" & ii) Then
            ' The drive is passed as the character code of ziel's first letter, for example "E:\"
            ' gives 69.
            If struktur2(Asc(Left(ziel, 1))) Then
            Else
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & res
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & res
            Exit Function

        End If
        ' As in suche, comparison codes 0 and 1 mean equal; any other code is reported with the
        ' name of the failing file.
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\Result.Txt", quelle & "Result.Txt", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If
        fehler_ = CheckFilesEqual(ii, (Application.StartupPath & "\temp\stick" & ii & "\SD_REF.2"), (quelle & "SD_REF.2"), True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler " & fehler_
            Exit Function
        End If
        Exit Function

ErrorHandler:

        fehler_ = "Systemfehler : " & Err.Description

    End Function
    ''' <summary>
    ''' Maps SetFilePath's 0 to -1, which VB treats as True, and every other value to 0 (False).
    ''' </summary>
    Function Struktur(ByVal f As String) As Integer
        Dim res As Integer
        res = SetFilePath(f)
        If res = 0 Then
            Return -1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' CreateStructure returning 0 is taken as success.
    ''' </summary>
    Public Function struktur2(ByVal f As Byte) As Boolean
        Dim res As Integer
        res = CreateStructure(f)

        If res = 0 Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Appends Now followed directly by message; callers start their messages with " - " to
    ''' separate the two.
    ''' </summary>
    Public Function LOGprint(ByVal message As String)
        Dim anzahl_log As Long
        anzahl_log = 0
        On Error GoTo err1
schreiben:
        FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)
        Exit Function
' Each failure closes the unit and retries from schreiben; after the sixth failure the message is
' dropped silently.
err1:
        FileClose(FileNR)
        anzahl_log = anzahl_log + 1
        If anzahl_log > 5 Then
            Exit Function
        End If
        Resume schreiben
    End Function
    ''' <summary>
    ''' Compares an image file with the raw volume: the image holds a 100-byte geometry header
    ''' followed by the volume data, which is read cylinder by cylinder, then a shorter remaining
    ''' block.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        'überprüfen, ob geometry oder große des laufwerkes stimmt.
        On Error GoTo error1
        Const chunkLength As Integer = 100
        Dim data() As Byte
        Dim data1() As Byte
        Dim numblock As Long
        Dim ok As Boolean
        Dim br As Long
        Dim br_ziel As Long
        Dim ziel_file As String
        Dim hDestination As Long
        Dim hSource As Long
        Dim stime2 As Single
        Dim aktueller_file As String
        Dim img_file_length As Long
        Dim wert As Single
        Dim kb2 As Long
        Dim datenabgleich As Long
        datenabgleich = 0
        fehler_ = ""
        aktueller_file = quelle

        ' Builds the raw volume path from the drive letter and colon, for example "E:\" gives
        ' "\\.\E:".
        ziel_file = "\\.\" & Left(ziel, 2)


        hDestination = Modul_anabmeldung.CreateFile(ziel_file, GENERIC_WRITE Or GENERIC_READ, FILE_SHARE_READ Or FILE_SHARE_WRITE, System.IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If hDestination = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            Modul_anabmeldung.CloseHandle(hDestination)

            Exit Sub
        Else
        End If
        ' The volume is locked before raw reads; if the lock fails, the result is code "01".
        If Modul_anabmeldung.LockVolume2(hDestination) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            Modul_anabmeldung.CloseHandle(hDestination)
            Exit Sub
        End If


        ' Share mode 1 is FILE_SHARE_READ, so other readers may keep the image open.
        hSource = Modul_anabmeldung.CreateFile(aktueller_file, GENERIC_READ, 1, System.IntPtr.Zero, OPEN_EXISTING, 0, System.IntPtr.Zero)

        If hSource = INVALID_HANDLE_VALUE Then

            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")

            fehler_ = "02"
            Modul_anabmeldung.CloseHandle(hDestination)

            Exit Sub
        End If


        ReDim data(chunkLength - 1)
        Dim offset_geometry As Long
        ' This read consumes the 100-byte header, so later source reads start at the data while
        ' the destination starts at offset 0.
        ok = Modul_anabmeldung.ReadFile(hSource, data, chunkLength, br, System.IntPtr.Zero)
        offset_geometry = 0
        ' Each of ten bytes is written as its decimal value and the text is parsed, so header
        ' bytes 0,0,0,0,0,0,0,1,2,8 yield "0000000128" and 128.
        geometry_zlinder = CInt(String.Concat(data(offset_geometry + 0), data(offset_geometry + 1), data(offset_geometry + 2), data(offset_geometry + 3), data(offset_geometry + 4), data(offset_geometry + 5), data(offset_geometry + 6), data(offset_geometry + 7), data(offset_geometry + 8), data(offset_geometry + 9)))
        offset_geometry = 10
        geometry_trackzylinder = CInt(String.Concat(data(offset_geometry + 0), data(offset_geometry + 1), data(offset_geometry + 2), data(offset_geometry + 3), data(offset_geometry + 4), data(offset_geometry + 5), data(offset_geometry + 6), data(offset_geometry + 7), data(offset_geometry + 8), data(offset_geometry + 9)))
        offset_geometry = 20
        geometry_sekttorencylinder = CInt(String.Concat(data(offset_geometry + 0), data(offset_geometry + 1), data(offset_geometry + 2), data(offset_geometry + 3), data(offset_geometry + 4), data(offset_geometry + 5), data(offset_geometry + 6), data(offset_geometry + 7), data(offset_geometry + 8), data(offset_geometry + 9)))
        offset_geometry = 30
        geometry_bytesektoren = CInt(String.Concat(data(offset_geometry + 0), data(offset_geometry + 1), data(offset_geometry + 2), data(offset_geometry + 3), data(offset_geometry + 4), data(offset_geometry + 5), data(offset_geometry + 6), data(offset_geometry + 7), data(offset_geometry + 8), data(offset_geometry + 9)))

        numblock = geometry_zlinder
        ' kb2 is the byte size of one cylinder, for example 255 tracks * 63 sectors * 512 bytes =
        ' 8,225,280; img_file_length multiplies it by the cylinder count.
        kb2 = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        img_file_length = geometry_zlinder * kb2

        ReDim data(kb2)
        ReDim data1(kb2)
        RaiseEvent refresh_3(Me, 0, 0, 0, Module1.sprachdatei(16))
        stime2 = timer()
        ' Counts down once per cylinder; numblock only limits the iterations, since both handles
        ' advance sequentially.
        For numblock = numblock To 1 Step -1
            Debug.WriteLine(numblock)
            ' copystop set to 1 elsewhere cancels the run with code "08".
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                Modul_anabmeldung.CloseHandle(hDestination)
                Modul_anabmeldung.CloseHandle(hSource)

                RaiseEvent refresh_3(Me, 0, 0, 0, Module1.sprachdatei(23))
                Exit Sub
            End If
            ok = Modul_anabmeldung.ReadFile(hSource, data, kb2, br, System.IntPtr.Zero)

            If ok And br <> 0 Then
                ' The destination read asks for exactly br bytes, so a short source read is
                ' matched by an equal-length destination read.
                ok = Modul_anabmeldung.ReadFile(hDestination, data1, br, br_ziel, System.IntPtr.Zero)
                wert = timer()
                If ok = False Or br <> br_ziel Then
                    ' The logged position geometry_zlinder - numblock is the zero-based cylinder,
                    ' for example 0 on the first pass.
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - numblock & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    Modul_anabmeldung.CloseHandle(hDestination)
                    Modul_anabmeldung.CloseHandle(hSource)
                    RaiseEvent refresh_3(Me, 0, 0, 0, Module1.sprachdatei(25))
                    Exit Sub

                End If
                If vergleichen(data, data1) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - numblock & "/" & geometry_sekttorencylinder)
                    fehler_ = "033"
                    Modul_anabmeldung.CloseHandle(hDestination)
                    Modul_anabmeldung.CloseHandle(hSource)

                    RaiseEvent refresh_3(Me, 0, 0, 0, Module1.sprachdatei(25))
                    Exit Sub


                End If

                datenabgleich = datenabgleich + br
                ' Progress is raised only once timer() differs from the start time.
                If (wert - stime2) <> 0 Then
                    RaiseEvent img_verify_response1(Me, port, datenabgleich, img_file_length, Module1.sprachdatei(53), CLng(stime2))
                End If

            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - numblock & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                Modul_anabmeldung.CloseHandle(hDestination)
                Modul_anabmeldung.CloseHandle(hSource)

                RaiseEvent refresh_3(Me, 0, 0, 0, Module1.sprachdatei(25))
                Exit Sub
            End If
        Next
        ' Compares any data left after the header and the whole cylinders: a 9,292-byte image with
        ' 8,192 bytes compared leaves 9,292 - 8,192 - 100 = 1,000 bytes.
        If datenabgleich < FileLen(quelle) - 100 Then
            kb2 = FileLen(quelle) - datenabgleich - 100
            Debug.WriteLine("Restblock: " & kb2)
            ReDim data(kb2)
            ReDim data1(kb2)
            stime2 = -(wert = timer)
            ok = Modul_anabmeldung.ReadFile(hSource, data, kb2, br, System.IntPtr.Zero)
            If ok And br <> 0 Then
                stime2 = timer()
                ok = Modul_anabmeldung.ReadFile(hDestination, data1, br, br_ziel, System.IntPtr.Zero)
                wert = timer()

                If ok = False Or br <> br_ziel Then

                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"

                    Modul_anabmeldung.CloseHandle(hDestination)
                    Modul_anabmeldung.CloseHandle(hSource)

                    Exit Sub

                End If

                If vergleichen(data, data1) = False Then

                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    Modul_anabmeldung.CloseHandle(hDestination)
                    Modul_anabmeldung.CloseHandle(hSource)

                    Exit Sub

                End If
                datenabgleich = datenabgleich + br


                If (wert - stime2) <> 0 Then
                    RaiseEvent img_verify_response1(Me, port, datenabgleich, img_file_length, Module1.sprachdatei(53), CLng(stime2))

                End If
            Else

                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")

                fehler_ = "06"

                Modul_anabmeldung.CloseHandle(hDestination)
                Modul_anabmeldung.CloseHandle(hSource)

                Exit Sub

            End If
        End If

        ' Only the successful path dismounts and unlocks the volume; the error exits just close
        ' the handles.
        Modul_anabmeldung.DismountVolume(hDestination)
        Modul_anabmeldung.UnlockVolume(hDestination)


        Modul_anabmeldung.CloseHandle(hDestination)


        Modul_anabmeldung.CloseHandle(hSource)

        RaiseEvent refresh_3(Me, 0, 0, 0, Module1.sprachdatei(26))
        Exit Sub
error1:
        ' Closes only the handles that were actually opened, then reports code "07" with the error
        ' text.
        If hDestination <> 0 And hDestination <> INVALID_HANDLE_VALUE Then Modul_anabmeldung.CloseHandle(hDestination)
        If hSource <> 0 And hSource <> INVALID_HANDLE_VALUE Then Modul_anabmeldung.CloseHandle(hSource)
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        RaiseEvent refresh_3(Me, 0, CStr(datenabgleich), 0, "err=" & Err.Description)

        Exit Sub
    End Sub

    ''' <summary>
    ''' Byte-wise equality: arrays of different length are never equal, and the first differing byte
    ''' ends the scan.
    ''' </summary>
    Public Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean

        If Not array01.Length = array02.Length Then Return False
        For a = 0 To array01.Length - 1
            If array01(a) <> array02(a) Then Return False
        Next

        'Der Verlgeich ist beendet
        'Die beiden sind also Identisch
        Return True
    End Function
    ''' <summary>
    ''' Milliseconds since midnight from the wall clock, for example 01:02:03.004 gives (3600 + 120
    ''' + 3) * 1000 + 4 = 3,723,004; the value restarts at midnight.
    ''' </summary>
    Private Function timer() As Long
        Dim lNow As Date
        lNow = Now
        timer = (lNow.Hour * 3600 + lNow.Minute * 60 + lNow.Second) * 1000 + lNow.Millisecond

    End Function
End Class
