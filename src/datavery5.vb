' Verifies that data copied to a drive matches its source, either byte by byte against a raw image
' file or file by file through a native comparison library. A caller fills the public fields
' dir1_, quellpfad_, laufwerk_ and stick_ and then calls p1. p1 picks image verification when the
' source folder holds ucb.img and otherwise walks the source tree with suche. The checks leave
' their outcome in the shared field fehler_, where an empty string means success, and p1 turns
' that into a done_very event. Progress goes out through done1, refresh_5 and
' img_verify_response1, and steps are appended to log.txt by LOGprint.
Imports System.IO
Imports System.Management
Imports System.IO.Ports
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Public Class datavery5

    'src
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)
    ''' <summary>
    ''' Used by Struktur, which treats a return of 0 as failure.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    ''' <summary>
    ''' Used by struktur2, which passes the ASCII code of the target drive letter and treats a
    ''' return of 0 as success, the opposite convention to SetFilePath.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function

    'OEM USB Lib
    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByRef c As String) As Boolean

    ''' <summary>
    ''' Called by prüfen_img, where a negative result is recorded as a verify error.
    ''' </summary>
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByRef quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    <DllImport("oem_usb_support.dll", EntryPoint:="Get_USB_Information2", CharSet:=CharSet.Ansi)>
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    End Function
    ''' <summary>
    ''' Returns an integer status; suche and prüfen_img_ref accept only 0 or 1 as a match and treat
    ''' any other value as a failure.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function

    'Instanzvariablen

    Public WithEvents RAWimage1 As RAWmode_Port1
    ''' <summary>
    ''' img_verify fills these from the first 40 bytes of the image file, ten bytes per value, and
    ''' multiplies them to get the block size and the total size to compare.
    ''' </summary>
    Dim geometry_zlinder As Long

    Dim geometry_trackzylinder As Long
    Dim geometry_sekttorencylinder As Long
    Dim geometry_bytesektoren As Long


    ''' <summary>
    ''' Access, share and creation values passed when img_verify opens the raw drive and the image
    ''' file.
    ''' </summary>
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const OPEN_EXISTING As Integer = 3


    ''' <summary>
    ''' ist is the number of bytes compared so far and soll is the expected total; rate receives
    ''' timer_alt, a start time in milliseconds since midnight.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Long)
    ''' <summary>
    ''' Raised by img_verify with a status text at the start, on cancel, on failure and on success.
    ''' </summary>
    Public Event refresh_5(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)

    ''' <summary>
    ''' These inputs must be set before p1 runs; quellpfad_ must end with a path separator, because
    ''' file names are appended to it directly.
    ''' </summary>
    Public dir1_ As IO.DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String

    Public Event done1(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String)
    Public Event done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String)

    ''' <summary>
    ''' Running count of files visited by suche, reset by p1 and shared across the recursive calls.
    ''' </summary>
    Public zähler As Long

    ''' <summary>
    ''' Empty means no error; otherwise it holds a message, a native status or a short error code.
    ''' </summary>
    Public fehler_ As String

    ''' <summary>
    ''' prüfen_img passes this field to DirectCompare as the drive; p1 declares a local of the same
    ''' name, so p1 does not change it.
    ''' </summary>
    Public ph_drive As Integer

    Public Sub p1()
        On Error GoTo fehler
        Dim d1 As IO.DirectoryInfo = dir1_
        ' stick_ is a String converted to Integer here; non-numeric text raises an error that
        ' jumps to fehler.
        Dim i As Integer = stick_
        zähler = 0
        Dim ph_drive As String
        ph_drive = laufwerk_
        Dim quellpfad As String = quellpfad_
        LOGprint(" - Stick " & i & " manuelle Überprüfung gestartet")

        If System.IO.File.Exists(String.Concat(quellpfad, "ucb.img")) And System.IO.File.Exists(String.Concat(quellpfad, "ucb.img")) Then
            img_verify(ph_drive, String.Concat(quellpfad, "ucb.img"), i)
        Else
            suche(d1, i, ph_drive, quellpfad)
        End If
        ' Both branches leave their result only in fehler_, so it is read here right after the
        ' call.
        If fehler_ = "" Then
            LOGprint(" - Stick " & i & " manuelle Überprüfung erfolgreich")

            RaiseEvent done_very(Me, sprachdatei(26), i)
        Else
            LOGprint(" - Stick " & i & " manuelle Überprüfung fehlerhaft : " & fehler_)

            RaiseEvent done_very(Me, sprachdatei(33), i)
            ' Cleared after reporting so that later readers see no stale error.
            fehler_ = ""
        End If
        Exit Sub
' Reached on a runtime error; it raises done_very with a separate language text and writes no log
' line.
fehler:
        RaiseEvent done_very(Me, sprachdatei(25), i)
        Exit Sub

    End Sub


    ''' <summary>
    ''' Walks one directory recursively: each file first, then each subdirectory, and it stops at
    ''' the first failure. The target path is the file's full name minus the length of quellpfad_
    ''' (the field, not the parameter), appended to laufwerk. For example, quellpfad_ "C:\src\" and
    ''' file "C:\src\a\b.txt" give "a\b.txt", which is checked as "E:\a\b.txt" when laufwerk is
    ''' "E:\".
    ''' </summary>
    Public Sub suche(ByVal dir As IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        Dim strg As String
        Dim dir1 As IO.DirectoryInfo
        Dim fil As IO.FileInfo
        ' Reset on every call, including recursive ones; recursion only continues while fehler_ is
        ' empty, so no earlier error is lost.
        fehler_ = ""
        Dim hash_stick As String
        Dim hash_quelle As String
        Dim temp1 As String


        Dim fil1() As IO.FileInfo = dir.GetFiles
        For Each fil In fil1
            zähler += 1
            RaiseEvent done1(Me, zähler, fil.Name, ii)
            temp1 = Right(fil.FullName, Len(fil.FullName) - Len(quellpfad_))

            ' A file missing on the target stores a message naming the stick and path and ends the
            ' walk.
            If Not IO.File.Exists(laufwerk & temp1) Then
                strg = Replace(sprachdatei(31), "&ii&", " " & ii)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!  " & laufwerk & temp1
                Exit Sub
            End If

            ' The integer status is stored as text in fehler_ and compared numerically on the next
            ' line, so 0 or 1 passes; any other value gets the source path appended and stops the
            ' walk.
            fehler_ = CheckFilesEqual(ii, fil.FullName, String.Concat(laufwerk, temp1), True)
            If fehler_ <> 0 And fehler_ <> 1 Then
                fehler_ = fehler_ & "//  File : " & fil.FullName
                Exit Sub
            End If


            fehler_ = ""
            hash_quelle = ""
            hash_stick = ""
        Next
        Dim dir2() As IO.DirectoryInfo = dir.GetDirectories
        For Each dir1 In dir2
            ' fehler_ is shared, so a failure inside a deeper call also stops the loop over the
            ' remaining sibling directories.
            If fehler_ <> "" Then Exit Sub
            suche(dir1, ii, laufwerk, quellpfad)
        Next
        Exit Sub
    End Sub


    ''' <summary>
    ''' Returns the SHA-512 of a file as 128 uppercase hex characters, or a fixed text when the file
    ''' does not exist. On a runtime error it closes the stream and returns Nothing.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo fehler
        ' open file from stream
        If Not System.IO.File.Exists(input2) Then Return "Datei nicht gefunden"
        Dim hash() As Byte 'checksum
        Dim Fs As FileStream
        Dim lenFile As Long = FileLen(input2)
        Dim Ergebnis As String = ""
        Dim i As Integer
        Dim H_string As String = ""
        Fs = New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)

        ' this is one of the SHA hashing functions.  there are several.
        Dim hasher As New SHA512Managed
        ' this is where the magic happens
        hash = hasher.ComputeHash(Fs)
        Fs.Close()

        ' convert the hash bytes to a string
        ' not the most efficient way
        ' but it works.
        For i = 0 To hash.Length - 1
            ' Hex drops leading zeros, so a byte of 10 gives "A", which is padded to "0A" to keep
            ' two characters per byte.
            H_string = Hex(hash(i))
            If Len(H_string) = 1 Then
                H_string = "0" & H_string
            End If
            Ergebnis = Ergebnis & H_string
        Next


        Return Ergebnis
fehler:
        If Fs IsNot Nothing Then Fs.Close()
    End Function

    ''' <summary>
    ''' Compares the image at ziel &amp; "ucb.img" with drive ph_drive on port ii inside the native
    ''' library. The outcome is reported only through fehler_, and a negative status becomes "verify
    ''' Fehler : " plus the code.
    ''' </summary>
    Public Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer

        On Error GoTo fehler
        fehler_ = ""
        Dim ergeb1 As Integer
        ergeb1 = DirectCompare(String.Concat(ziel, "ucb.img"), ph_drive, ii)
        If ergeb1 < 0 Then
            fehler_ = "verify Fehler : " & ergeb1
            Exit Function
        End If
        fehler_ = ""
        Exit Function
fehler:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    ''' <summary>
    ''' Rebuilds an empty temp\stickN folder and has the native library write its structure there,
    ''' using the target drive letter. It then compares Result.Txt and SD_REF.2 from that folder
    ''' with the copies in quelle, and stops at the first step that fails.
    ''' </summary>
    Public Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo fehler
        fehler_ = ""

        ' Windows paths ignore case, so "temp" and "Temp" refer to the same folder.
        If Not System.IO.Directory.Exists(Application.StartupPath & "\temp") Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If

        If Not System.IO.Directory.Exists(Application.StartupPath & "\temp\stick" & ii) Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            ' An existing folder is deleted and recreated, so files left from an earlier run
            ' cannot take part in the comparison.
            System.IO.Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If

        'Struktur Laufwerk01 anpassen
        Dim struktur_ok As Boolean = Struktur(Application.StartupPath & "\temp\stick" & ii)
        ' Struktur's Integer result converts to Boolean, so -1 gives True and 0 gives False.
        If struktur_ok Then
            ' Asc of the first character of ziel gives the drive letter's code, for example 69 for
            ' "E:\".
            struktur_ok = struktur2(Asc(Left(ziel, 1)))
            If struktur_ok = False Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & struktur_ok
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & struktur_ok
            Exit Function
        End If


        'Prüfung
        fehler_ = CheckFilesEqual(ii, String.Concat(Application.StartupPath, "\temp\stick", ii, "\Result.Txt"), quelle & "Result.Txt", True)
        ' The status arrives as text, so the match values are compared as the strings "0" and "1".
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If


        ' Runs only after Result.Txt has matched.
        fehler_ = CheckFilesEqual(ii, String.Concat(Application.StartupPath, "\temp\stick", ii, "\SD_REF.2"), quelle & "SD_REF.2", True)
        If fehler_ = "0" Or fehler_ = "1" Then

            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler " & fehler_
            Exit Function
        End If

        Exit Function
fehler:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

#Region " struktur"

    ''' <summary>
    ''' Maps SetFilePath's result: 0 gives -1 and any other value gives 0.
    ''' </summary>
    Public Function Struktur(ByVal f As String) As Integer

        Dim ergebnis1 As Integer


        ergebnis1 = SetFilePath(f)
        If ergebnis1 = 0 Then
            Struktur = -1
            Exit Function
        Else
            Struktur = 0
        End If

    End Function
    ''' <summary>
    ''' Returns True only when CreateStructure returns 0.
    ''' </summary>
    Public Function struktur2(ByVal f As Byte) As Boolean
        Dim ergebnis2 As Integer
        ergebnis2 = CreateStructure(f)
        If ergebnis2 = 0 Then
            struktur2 = True
        Else : struktur2 = False
        End If

    End Function

#End Region

    'private logging Sub bzw func

    Public FileNR As Integer

    ''' <summary>
    ''' Appends the current time followed by the message to log.txt. On an error it closes the file
    ''' number and retries, giving up after six failed attempts, so logging never raises to the
    ''' caller.
    ''' </summary>
    Public Function LOGprint(ByVal message As String)
        Dim count As Long = 0
        On Error GoTo handleLock
RetryWrite:
        ' A fresh file number on each attempt, with shared access so that other writers can append
        ' to the same log.
        FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)
        Exit Function
handleLock:
        ' Releases the number before the retry takes a new one.
        FileClose(FileNR)
        count = count + 1
        If count > 5 Then Exit Function
        Resume RetryWrite

    End Function

    ''' <summary>
    ''' ziel is the drive path and quelle is the image file. A 100-byte header gives the geometry,
    ''' then equal-sized blocks from the image and the raw drive are compared, followed by any
    ''' remaining tail. Each failure stores its own short code in fehler_, closes the handles and
    ''' returns.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo fehler
        Dim ctr As Long = 0
        Dim ret1 As Boolean
        Dim rate As Long
        Dim rdTo As Long
        Dim wrTo As Long
        Dim datasource1 As String
        Dim wrDev As String
        Dim rdDev As String
        Dim wrHandle As Long
        Dim foo As String
        Dim rdHandle As Long
        Dim rdDataSize As Long
        Dim rdData() As Byte
        Dim rdData2() As Byte
        Dim wrDataSize As Long
        Dim shift As Long
        Dim buflen As Long
        Dim verifysize As Long
        Dim timer_alt As Single
        Dim timer_neu As Single
        Dim count As Long = 0
        fehler_ = ""

        datasource1 = quelle

        ' Only the drive letter and colon are kept, so "E:\" becomes the raw volume path "\\.\E:".
        wrDev = "\\.\" & Left(ziel, 2)

        rdDev = datasource1
        foo = datasource1

        wrHandle = CreateFile(wrDev, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If wrHandle = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            Call CloseHandle(wrHandle)
            Exit Sub
        End If
        ' If the lock fails, the drive handle is closed and verification stops with code "01".
        If Not LockVolume2(wrHandle) Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            Call CloseHandle(wrHandle)
            Exit Sub
        End If


        ' The image file is opened read-only.
        rdHandle = CreateFile(datasource1, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If rdHandle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            Call CloseHandle(wrHandle)
            Exit Sub
        End If

        ' Reading the header advances the image position to byte 100, so image data from offset
        ' 100 is compared with the drive from offset 0.
        ReDim rdData(99)
        ret1 = ReadFile(rdHandle, rdData, 100, rdDataSize, IntPtr.Zero)

        shift = 0
        ' Each of the ten header bytes becomes its decimal text and the texts are joined before
        ' CInt, so bytes 0,0,0,0,0,0,0,2,5,6 give 256. A value beyond Int32 raises an error and
        ' ends at fehler.
        geometry_zlinder = CInt(rdData(shift + 0) & rdData(shift + 1) & rdData(shift + 2) & rdData(shift + 3) & rdData(shift + 4) & rdData(shift + 5) & rdData(shift + 6) & rdData(shift + 7) & rdData(shift + 8) & rdData(shift + 9))
        shift = 10
        geometry_trackzylinder = CInt(rdData(shift + 0) & rdData(shift + 1) & rdData(shift + 2) & rdData(shift + 3) & rdData(shift + 4) & rdData(shift + 5) & rdData(shift + 6) & rdData(shift + 7) & rdData(shift + 8) & rdData(shift + 9))
        shift = 20
        geometry_sekttorencylinder = CInt(rdData(shift + 0) & rdData(shift + 1) & rdData(shift + 2) & rdData(shift + 3) & rdData(shift + 4) & rdData(shift + 5) & rdData(shift + 6) & rdData(shift + 7) & rdData(shift + 8) & rdData(shift + 9))
        shift = 30
        geometry_bytesektoren = CInt(rdData(shift + 0) & rdData(shift + 1) & rdData(shift + 2) & rdData(shift + 3) & rdData(shift + 4) & rdData(shift + 5) & rdData(shift + 6) & rdData(shift + 7) & rdData(shift + 8) & rdData(shift + 9))


        ' One block is compared per cylinder.
        ctr = geometry_zlinder

        ' For example, 16 tracks × 63 sectors × 512 bytes give a block of 516096 bytes; ReDim
        ' takes an upper bound, so each buffer holds buflen+1 elements.
        buflen = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        verifysize = geometry_zlinder * buflen
        ReDim rdData(buflen)
        ReDim rdData2(buflen)
        RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(16))

        timer_alt = timer()
        While ctr > 0
            Debug.WriteLine(ctr)
            ' copystop is checked before each block, so a cancel takes effect between reads.
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                Call CloseHandle(wrHandle)
                Call CloseHandle(rdHandle)
                wrHandle = 0 : rdHandle = 0
                RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(23))

                Exit Sub
            End If
            ret1 = ReadFile(rdHandle, rdData, buflen, rdDataSize, IntPtr.Zero)
            ' The drive is read for exactly as many bytes as the image returned, so both buffers
            ' cover the same range.
            If ret1 And rdDataSize <> 0 Then
                ret1 = ReadFile(wrHandle, rdData2, rdDataSize, wrDataSize, IntPtr.Zero)
                timer_neu = timer()
                'compare
                If ret1 = False Or rdDataSize <> wrDataSize Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & (geometry_zlinder - ctr) & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    Call CloseHandle(wrHandle)
                    Call CloseHandle(rdHandle)
                    wrHandle = 0 : rdHandle = 0
                    RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(25))
                    Exit Sub
                End If


                ' vergleichen compares the whole buffers, and the first differing byte fails the
                ' block.
                If vergleichen(rdData, rdData2) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & (geometry_zlinder - ctr) & "/" & geometry_sekttorencylinder)
                    fehler_ = "033"
                    Call CloseHandle(wrHandle)
                    Call CloseHandle(rdHandle)
                    wrHandle = 0 : rdHandle = 0
                    RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(25))
                    Exit Sub
                End If



                count = count + rdDataSize

                ' Progress is raised only when the clock has moved since the loop started.
                If timer_neu - timer_alt <> 0 Then RaiseEvent img_verify_response1(Me, port, count, verifysize, sprachdatei(53), timer_alt)
            Else
                ' A failed or empty read from the image means the file is shorter than its
                ' geometry claims.
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & (geometry_zlinder - ctr) & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                Call CloseHandle(wrHandle)
                Call CloseHandle(rdHandle)
                wrHandle = 0 : rdHandle = 0
                RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(25))
                Exit Sub
            End If
            ' ctr counts down the blocks left.
            ctr -= 1
        End While

        ' Tail beyond the whole blocks: a 1000100-byte file with 999000 bytes already compared
        ' leaves 1000 bytes.
        If count < FileLen(quelle) - 100 Then

            buflen = FileLen(quelle) - count - 100
            Debug.WriteLine("Restblock: " & buflen)
            ReDim rdData(buflen)
            ReDim rdData2(buflen)
            timer_alt = CSng(timer_neu = timer())
            ret1 = ReadFile(rdHandle, rdData, buflen, rdDataSize, IntPtr.Zero)
            If ret1 And rdDataSize <> 0 Then
                timer_alt = timer()
                ' The drive is read for the same length as the image tail.
                ret1 = ReadFile(wrHandle, rdData2, rdDataSize, wrDataSize, IntPtr.Zero)
                timer_neu = timer()

                'compare
                If ret1 = False Or rdDataSize <> wrDataSize Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    Call CloseHandle(wrHandle)
                    Call CloseHandle(rdHandle)
                    Exit Sub
                End If


                ' The tail uses the same byte comparison as the full blocks.
                If vergleichen(rdData, rdData2) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    Call CloseHandle(wrHandle)
                    Call CloseHandle(rdHandle)
                    Exit Sub
                End If

                'Verify
                count = count + rdDataSize
                If timer_neu - timer_alt <> 0 Then RaiseEvent img_verify_response1(Me, port, count, verifysize, sprachdatei(53), timer_alt)

            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                Call CloseHandle(wrHandle)
                Call CloseHandle(rdHandle)
                Exit Sub
            End If
        End If
        ' The drive is dismounted, unlocked and closed only on the success path; the handles are
        ' then zeroed so that no later close repeats.
        DismountVolume(wrHandle)
        UnlockVolume(wrHandle)
        Call CloseHandle(wrHandle)
        Call CloseHandle(rdHandle)
        wrHandle = 0 : rdHandle = 0

        RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(26))
        Exit Sub
' The handlers close only handles that are nonzero, log the error, store "07" and report the byte
' count reached.
fehler:
        If wrHandle <> 0 Then Call CloseHandle(wrHandle)
        If rdHandle <> 0 Then Call CloseHandle(rdHandle)
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        RaiseEvent refresh_5(Me, 0, count, 0, "err=" & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Arrays of different length never match; otherwise it returns False at the first differing
    ''' byte.
    ''' </summary>
    Public Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean
        If array01.Length <> array02.Length Then Return False
        Dim i As Integer
        For i = 0 To array01.Length - 1
            If array01(i) <> array02(i) Then Return False
        Next
        Return True
    End Function

    ' timer
    Private Function timer() As Long
        ' Milliseconds since midnight, so 01:02:03.004 gives (3600+120+3)×1000+4 = 3723004; the
        ' value starts again from 0 at midnight.
        Dim dt As New DateTime
        dt = Now()
        Return (dt.Hour * 3600 + dt.Minute * 60 + dt.Second) * 1000 + dt.Millisecond
    End Function

End Class
