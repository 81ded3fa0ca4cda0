' Verifies that data on a USB stick matches its source, either by comparing a raw disk image block
' by block against the stick's volume or by walking a source directory tree and comparing each
' file with its copy on the stick. Callers set the public input fields and call p1, which takes
' the image path when ucb.img exists in the source folder and the tree walk otherwise, then
' reports the outcome through done_very. All checks share the fehler_ field: an empty string means
' success and any other text is the error, so each routine clears it before it starts. Progress
' goes out through refresh_8, done1 and img_verify_response1, and milestones and errors are
' appended to log.txt by LOGprint.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Public Class datavery8

    Public WithEvents RAWimage1 As RAWmode_Port1
    ''' <summary>
    ''' Standard Win32 access, share and creation flags passed to CreateFile when img_verify opens
    ''' the stick's volume and the image file.
    ''' </summary>
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const OPEN_EXISTING As Integer = 3
    ''' <summary>
    ''' Disk geometry read from the first 100 bytes of the image by img_verify; their product sets
    ''' the block size and the number of blocks to compare.
    ''' </summary>
    Dim geometry_zlinder As Long
    Dim geometry_trackzylinder As Long
    Dim geometry_sekttorencylinder As Long
    Dim geometry_bytesektoren As Long

    <DllImport("kernel32", _
    EntryPoint:="Sleep", _
    SetLastError:=True, _
    CharSet:=CharSet.Ansi, _
    ExactSpelling:=True, _
    CallingConvention:=CallingConvention.StdCall)> _
       Private Shared Sub Sleep(ByVal dwMilliseconds As Long)


    End Sub


    ''' <summary>
    ''' Progress for the image compare: ist is the number of bytes compared so far, soll is
    ''' cylinders times block size, and rate receives the start time taken from timer.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Long)
    Public Event refresh_8(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    <DllImport("ref01.dll")> _
Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    <DllImport("ref01.dll")> _
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function

    <DllImport("oem_usb_support.dll", _
        SetLastError:=True, _
        CharSet:=CharSet.Ansi, _
        ExactSpelling:=True, _
        CallingConvention:=CallingConvention.StdCall)> _
      Private Shared Function Get_PDI(ByVal stick As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    End Function

    Private Declare Ansi Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    Private Declare Ansi Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    <DllImport("oem_usb_support.dll")> _
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    End Function
    <DllImport("oem_usb_support.dll")> _
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
    ''' <summary>
    ''' Inputs for p1, which must be set before it is called; quellpfad_ and laufwerk_ are used as
    ''' path prefixes, so they are expected to end in a backslash.
    ''' </summary>
    Public dir1_ As DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String
    Public zähler As Long
    ''' <summary>
    ''' Drive number passed to DirectCompare by prüfen_img.
    ''' </summary>
    Public ph_drive As Integer
    ''' <summary>
    ''' Shared result of the last check: empty means success, anything else is an error code or
    ''' message.
    ''' </summary>
    Public fehler_ As String
    Public FileNR As Integer
    Public Event done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String)  'wenn verify abgeschlossen
    ''' <summary>
    ''' Raised once for each source file visited by suche, with the running file count.
    ''' </summary>
    Public Event done1(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String)
    ''' <summary>
    ''' Entry point for a manual check; an error anywhere in it, or in the routines it calls, jumps
    ''' to the handler and raises done_very with the error text.
    ''' </summary>
    Public Sub p1()
        On Error GoTo fehler
        Dim dir As DirectoryInfo = dir1_
        ' stick_ must be numeric; otherwise CInt fails, and the handler reports ii as 0.
        Dim ii As Integer = CInt(stick_)
        Dim laufwerk As String = laufwerk_
        zähler = 0
        Dim quellpfad As String = quellpfad_
        LOGprint(" - Stick " & ii & " manuelle Überprüfung gestartet")
        ' A source image named ucb.img switches to the raw volume compare; without it every file
        ' under dir1_ is compared.
        If File.Exists(quellpfad & "ucb.img") And File.Exists(quellpfad & "ucb.img") Then
            img_verify(laufwerk, quellpfad & "ucb.img", CStr(ii))
        Else
            suche(dir, ii, laufwerk, quellpfad)
        End If
        If fehler_ = "" Then
            LOGprint(" - Stick " & ii & " manuelle Überprüfung erfolgreich")
            RaiseEvent done_very(Me, sprachdatei(26), ii)
        Else
            LOGprint(" - Stick " & ii & " manuelle Überprüfung fehlerhaft : " & fehler_)
            RaiseEvent done_very(Me, sprachdatei(33), ii)
            ' Clearing fehler_ after a failure means the next call starts clean.
            fehler_ = ""
        End If
        Exit Sub
fehler:
        RaiseEvent done_very(Me, sprachdatei(25), ii)


    End Sub
    ''' <summary>
    ''' Recursive tree compare: each file is checked for existence on the stick and then compared
    ''' with CheckFilesEqual, and the first failure stops the whole walk with the reason in fehler_.
    ''' </summary>
    Public Sub suche(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        Dim s As String
        Dim ziel As String
        Dim filename As String
        ' suche has no error handler, so an exception here propagates to p1's handler.
        For Each datei As FileInfo In dir.GetFiles
            zähler = zähler + 1
            RaiseEvent done1(Me, zähler, datei.Name, ii)
            ' Strips the source root from the full path, using the field quellpfad_ rather than
            ' the parameter; for example, quellpfad_ "C:\src\" and file "C:\src\a\b.txt" give
            ' "a\b.txt", checked as laufwerk & "a\b.txt".
            filename = Right(datei.FullName, Len(datei.FullName) - Len(quellpfad_))
            If Not File.Exists(laufwerk & filename) Then
                s = Replace(sprachdatei(31), "&ii&", " " & ii)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!  " & laufwerk & filename
                Exit Sub

            End If
            fehler_ = CheckFilesEqual(ii, datei.FullName, laufwerk & filename, True)
            ' CheckFilesEqual results 0 and 1 both count as a match; any other value is kept in
            ' fehler_ together with the source path.
            If CDbl(fehler_) <> 0 And CDbl(fehler_) <> 1 Then
                fehler_ = fehler_ & "//  File : " & datei.FullName
                Exit Sub
            Else
                fehler_ = ""
            End If
            ziel = ""
            filename = ""
        Next

        For Each dir1 As DirectoryInfo In dir.GetDirectories
            ' Stops descending once a nested call has recorded an error, so the first failure is
            ' the one reported.
            If fehler_ <> "" Then Exit For
            suche(dir1, ii, laufwerk, quellpfad)
        Next
    End Sub
    'diese Routine berechnet den hash für die datei input2

    Public Function getHash(ByVal input2 As String) As String
        ' On an error the handler releases the stream and hash object, and the function returns
        ' Nothing instead of a hash.
        On Error GoTo 7
        Dim hash As String = ""
        Dim buchstabe As String = ""
        If File.Exists(input2) = False Then Return "Datei nicht gefunden"
        Dim dateilänge As Long
        dateilänge = FileLen(input2)
        Dim stream As FileStream = New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
        Dim sha1 As SHA512Managed = New SHA512Managed()
        Dim hashValue As Byte() = sha1.ComputeHash(stream)
        stream.Close()
        ' Builds an upper-case hex string with two digits per byte, zero-padded, so the 64-byte
        ' SHA-512 result becomes 128 characters.
        For k As Integer = 0 To hashValue.Length - 1

            buchstabe = Hex(hashValue(k))
            If Len(buchstabe) = 1 Then buchstabe = "0" & buchstabe
            hash = hash & buchstabe
        Next
        Return hash
7:
        If stream IsNot Nothing Then stream.Close()
        If sha1 IsNot Nothing Then sha1.Clear()
    End Function


    ''' <summary>
    ''' Compares the image on drive ph_drive through DirectCompare; the outcome is reported only
    ''' through fehler_, where a negative result becomes "verify Fehler" plus its code.
    ''' </summary>
    Public Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer

        On Error GoTo 77


        fehler_ = ""

        Dim xx As Integer = DirectCompare(ziel & "ucb.img", ph_drive, ii)
        If xx < 0 Then
            fehler_ = "verify Fehler : " & xx
            Exit Function
        Else
            fehler_ = ""
            Exit Function
        End If
77:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    ''' <summary>
    ''' Builds reference files in a fresh temp folder for stick ii, then compares Result.Txt and
    ''' SD_REF.2 there with the copies under quelle; the outcome is in fehler_.
    ''' </summary>
    Public Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        Dim res As Boolean

        On Error GoTo 77


        fehler_ = ""
        ' The test uses "temp" and the creation uses "Temp"; Windows paths are case-insensitive,
        ' so both refer to the same folder.
        If Not Directory.Exists(Application.StartupPath & "\temp") Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If
        If Not Directory.Exists(Application.StartupPath & "\temp\stick" & ii) Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else ' vorhandenes löschen
            ' The old folder is removed so reference files from an earlier run cannot be compared
            ' by mistake.
            Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If
        res = Struktur(Application.StartupPath & "\temp\stick" & ii)

        ' res is Boolean, so Struktur's -1 becomes True and 0 becomes False; the build only
        ' continues when SetFilePath returned 0.
        If res <> 0 Then
            ' Passes the drive letter's character code, for example 69 for a ziel of "E:\".
            res = struktur2(Asc(Left(ziel, 1)))
            If res = False Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & res
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & res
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
77:
        fehler_ = "Systemfehler : " & Err.Description

    End Function

    ''' <summary>
    ''' Maps SetFilePath's result so that 0 becomes -1 and any other value becomes 0.
    ''' </summary>
    Public Function Struktur(ByVal f As String) As Integer

        Dim res As Integer = SetFilePath(f)
        If res = 0 Then
            Return -1
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' True only when CreateStructure returns 0.
    ''' </summary>
    Public Function struktur2(ByVal f As Byte) As Boolean

        Dim res As Integer = CreateStructure(f)
        If res = 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Appends the current time followed directly by the message, with no separator, to log.txt in
    ''' the startup folder.
    ''' </summary>
    Public Function LOGprint(ByVal message As String)
        On Error GoTo 111
        Dim n As Long = 0
        Dim offen As Boolean = False
138:
        FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        offen = True
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)
        Exit Function
111: n = n + 1  'zähler erhöhen 
        If offen Then FileClose(FileNR) : offen = False
        If n > 5 Then Exit Function
        Resume 138
    End Function
    ''' <summary>
    ''' Raw compare of an image file against the stick's volume; failures leave a code in fehler_
    ''' ("001", "01", "02", "032", "033", "04", "05", "055", "06", "08") and close both handles.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        Dim zeitende As Single
        On Error GoTo 778
        Dim res As Boolean
        Dim nrByteRead, nrByteWrite, length As Long
        Dim ii As Long = 0
        Dim zähler As Long = 0
        fehler_ = ""
        Dim s As String = quelle
        Dim laufwerk As Long = 0
        ' Opens the volume itself, not a file, for example "\\.\E:" for a ziel of "E:\".
        Dim laufwerk1 As String = "\\.\" & Left(ziel, 2)
        Dim laufwerk2 As String = s
        Dim laufwerk3 As String = s
        Dim lngBytesLeft As Long
        Dim qhandle As Long = CInt(IntPtr.Zero)
        Dim ihandle As Long
        ihandle = CreateFile(laufwerk1, _
GENERIC_READ Or GENERIC_WRITE, _
FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, _
OPEN_EXISTING, 0, 0)

        If ihandle = INVALID_HANDLE_VALUE Then
            fehler_ = "001"  'fehler beim initialisieren des laufwerks 
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(ihandle)
            Exit Sub

        End If
        ' The volume is locked before reading and unlocked at the end or in the error handler.
        If LockVolume2(ihandle) = False Then

            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(ihandle)
            Exit Sub
        Else
            qhandle = CreateFile(laufwerk2, _
GENERIC_READ, _
FILE_SHARE_READ, 0, _
OPEN_EXISTING, 0, 0)
            If qhandle = INVALID_HANDLE_VALUE Then
                LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
                fehler_ = "02"
                CloseHandle(ihandle)
                Exit Sub
            End If
        End If
        Dim buffer(99) As Byte
        res = ReadFile(qhandle, buffer, 100, nrByteRead, IntPtr.Zero)
        ii = 0
        ' Each 10-byte header field is read by writing every byte as decimal text, joining the
        ' texts and converting the result; for example nine 0 bytes followed by 8 give
        ' "0000000008", which is 8. A result too large for CInt raises an error and goes to the
        ' handler.
        geometry_zlinder = CInt(buffer(ii + 0) & buffer(ii + 1) & buffer(ii + 2) & buffer(ii + 3) & buffer(ii + 4) & buffer(ii + 5) & buffer(ii + 6) & buffer(ii + 7) & buffer(ii + 8) & buffer(ii + 9))
        ii = 10
        geometry_trackzylinder = CInt(buffer(ii + 0) & buffer(ii + 1) & buffer(ii + 2) & buffer(ii + 3) & buffer(ii + 4) & buffer(ii + 5) & buffer(ii + 6) & buffer(ii + 7) & buffer(ii + 8) & buffer(ii + 9))
        ii = 20
        geometry_sekttorencylinder = CInt(buffer(ii + 0) & buffer(ii + 1) & buffer(ii + 2) & buffer(ii + 3) & buffer(ii + 4) & buffer(ii + 5) & buffer(ii + 6) & buffer(ii + 7) & buffer(ii + 8) & buffer(ii + 9))
        ii = 30
        geometry_bytesektoren = CInt(buffer(ii + 0) & buffer(ii + 1) & buffer(ii + 2) & buffer(ii + 3) & buffer(ii + 4) & buffer(ii + 5) & buffer(ii + 6) & buffer(ii + 7) & buffer(ii + 8) & buffer(ii + 9))

        Dim fd3 As Long = geometry_zlinder
        ' Bytes per cylinder block, for example 255 tracks times 63 sectors times 512 bytes gives
        ' 8,225,280.
        length = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        nrByteWrite = geometry_zlinder * length
        ' ReDim and the array declaration both produce length+1 elements, so the two buffers
        ' always have the same size for vergleichen.
        ReDim buffer(length)
        Dim buffer3(length) As Byte
        RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(16))
        Dim zeitstart As Single = timer()
        ' One pass per cylinder, counting down; the logged block number is geometry_zlinder minus
        ' fd3, which counts up from 0.
        For fd3 = fd3 To 1 Step -1
            Debug.WriteLine(fd3)
            ' copystop is checked before every block, so a cancel takes effect within one block.
            If copystop = 1 Then  'sofort abbruch - anwender
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(ihandle)
                CloseHandle(qhandle)
                RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(23))
                Exit Sub
            End If
            res = ReadFile(qhandle, buffer, length, nrByteRead, IntPtr.Zero)
            If res = True And nrByteRead <> 0 Then 'ja alles richtig 
                ' The volume is read only for as many bytes as the image supplied, and a short
                ' read is an error.
                res = ReadFile(ihandle, buffer3, CInt(nrByteRead), lngBytesLeft, IntPtr.Zero)
                zeitende = timer()
                If Not res Or nrByteRead <> lngBytesLeft Then 'irgendwas war falsch
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - fd3 & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    CloseHandle(ihandle)
                    CloseHandle(qhandle)
                    RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(25))
                    Exit Sub
                End If
                If vergleichen(buffer, buffer3) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - fd3 & "/" & geometry_sekttorencylinder)
                    fehler_ = "033"
                    CloseHandle(ihandle)
                    CloseHandle(qhandle)
                    RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(25))
                    Exit Sub
                End If
                zähler = zähler + nrByteRead
                ' Progress is raised only once the clock has moved since the start.
                If zeitende - zeitstart <> 0 Then
                    RaiseEvent img_verify_response1(Me, port, zähler, nrByteWrite, sprachdatei(53), CLng(zeitstart))
                End If
            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - fd3 & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(ihandle)
                CloseHandle(qhandle)
                RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(25))
                Exit Sub
            End If
        Next
        ' Compares any tail left after the whole cylinders, minus the 100-byte header; for example
        ' a 1,000,150-byte image with 1,000,000 bytes already compared leaves 50.
        If zähler < FileLen(quelle) - 100 Then
            length = FileLen(quelle) - zähler - 100

            Debug.WriteLine("Restblock: " & length)
            ReDim buffer(length)
            ReDim buffer3(length)
            zeitstart = zeitende = timer()
            res = ReadFile(qhandle, buffer, CInt(length), nrByteRead, IntPtr.Zero)
            If res And nrByteRead <> 0 Then
                zeitstart = timer()
                res = ReadFile(ihandle, buffer3, CInt(nrByteRead), lngBytesLeft, IntPtr.Zero)
                zeitende = timer()
                If Not res Or nrByteRead <> lngBytesLeft Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(ihandle)
                    CloseHandle(qhandle)
                    Exit Sub
                End If
                If vergleichen(buffer, buffer3) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    CloseHandle(ihandle)
                    CloseHandle(qhandle)
                    Exit Sub
                End If
                zähler = zähler + nrByteRead
                If zeitende - zeitstart <> 0 Then
                    RaiseEvent img_verify_response1(Me, port, zähler, nrByteWrite, sprachdatei(53), CLng(zeitstart))
                End If
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(ihandle)
                CloseHandle(qhandle)
                Exit Sub
            End If
        End If
        ' On success the volume is dismounted, then unlocked and closed.
        DismountVolume(CType(ihandle, System.IntPtr))
        UnlockVolume(ihandle)
        CloseHandle(ihandle)
        CloseHandle(qhandle)
        RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(26))
        Exit Sub
778:
        UnlockVolume(ihandle)
        CloseHandle(ihandle)
        CloseHandle(qhandle)
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)

        fehler_ = "08"
        RaiseEvent refresh_8(Me, 0, zähler, 0, "err=" & Err.Description)
    End Sub
    ''' <summary>
    ''' Byte-by-byte equality; arrays of different lengths never match.
    ''' </summary>
    Public Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean
        If array01.Length <> array02.Length Then
            Return False
        End If
        For i As Integer = 0 To array01.Length - 1
            If array01(i) <> array02(i) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Milliseconds since midnight, for example 01:02:03.004 gives 3,723,004; the value starts
    ''' again from 0 at midnight.
    ''' </summary>
    Private Function timer() As Long
        Dim dx As Date = Now
        Return ((dx.Hour * 3600 + dx.Minute * 60 + dx.Second) * 1000 + dx.Millisecond)

    End Function
End Class
