' Verifies that a USB stick holds the same data as a master source, either by comparing a raw disk
' image against the stick's volume or by comparing a directory tree file by file. The caller fills
' the public fields dir1_, quellpfad_, laufwerk_ and stick_ and then calls p1. p1 picks img_verify
' when the source root holds ucb.img, and the recursive suche otherwise. Every check reports
' through the shared fehler_ string, which is empty on success. Results reach the caller through
' the done_very, done1, refresh_4 and img_verify_response1 events and through lines appended to
' log.txt by LOGprint.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports USB_Copy.Module1

Public Class datavery4
    Private Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Long)
    ' If you replace this declaration, add a MarshalAs(UnmanagedType.LPStr) attribute to the first argument.
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    ''' <summary>
    ''' Used by struktur2, which passes a drive letter's character code and treats a 0 result as
    ''' success.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function
    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef c As String) As Boolean
    ' If you replace this declaration, add a MarshalAs(UnmanagedType.LPStr) attribute to the first argument.
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef quelldatei As String, ByVal laufwerk As Integer, ByVal [port] As Integer) As Integer
    <DllImport("oem_usb_support.dll", EntryPoint:="Get_USB_Information2", CharSet:=CharSet.Ansi)>
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    End Function
    ''' <summary>
    ''' Callers here accept 0 and 1 as a match and treat any other returned value as an error code
    ''' to report.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
    Public WithEvents RAWimage1 As RAWmode_Port1

    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = 1
    Private Const FILE_SHARE_WRITE As Integer = 2
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const OPEN_EXISTING As Integer = 3

    ''' <summary>
    ''' Filled by img_verify from the 100-byte image header: cylinder count, tracks per cylinder,
    ''' sectors per track and bytes per sector.
    ''' </summary>
    Private geometry_zlinder As Long
    Private geometry_trackzylinder As Long
    Private geometry_sekttorencylinder As Long
    Private geometry_bytesektoren As Long


    ''' <summary>
    ''' ist is the number of bytes verified so far and soll is the total from the header geometry;
    ''' rate carries the start timestamp in milliseconds since midnight.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, port As String, ist As Long, soll As Long, status As String, rate As Long)
    ''' <summary>
    ''' img_verify passes only status text here, except its error handler, which also passes the
    ''' byte count reached.
    ''' </summary>
    Public Event refresh_4(ByVal obj As Object, zähler As String, datei As String, ii As String, status As String)

    ''' <summary>
    ''' dir1_, quellpfad_, laufwerk_ and stick_ must be set before p1 runs; quellpfad_ and laufwerk_
    ''' are joined directly with relative paths, so both need a trailing separator.
    ''' </summary>
    Public dir1_ As IO.DirectoryInfo 'untergeordnetes Verzeichnis
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String
    Public zähler As Long
    ''' <summary>
    ''' Empty means success; otherwise it holds an error text or a short numeric code such as "032",
    ''' depending on which check failed.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' Only prüfen_img reads this, passing it to DirectCompare.
    ''' </summary>
    Public ph_drive As Integer ' physical Drive Nr
    Public Event done_very(ByVal obj As Object, result As String, ii As String)
    ''' <summary>
    ''' Reassigned by every LOGprint call from FreeFile, so it names only the most recent log
    ''' handle.
    ''' </summary>
    Public FileNR As Integer ' File Nr für Log File

    ''' <summary>
    ''' Runs one manual verification for the stick in stick_ and always ends by raising done_very
    ''' with a success, failure or system-error text.
    ''' </summary>
    Public Sub p1()
        On Error GoTo err_
        Dim dir As IO.DirectoryInfo
        Dim ii As Integer
        Dim laufwerk As String
        Dim quellpfad As String


        dir = dir1_
        ' stick_ is converted to Integer here, so a non-numeric value jumps straight to err_.
        ii = stick_
        zähler = 0
        laufwerk = laufwerk_
        quellpfad = quellpfad_
        LOGprint(" - Stick " & ii & " manuelle Überprüfung gestartet")
        ' An image file in the source root selects raw volume comparison; without it the source
        ' tree is compared file by file.
        If IO.File.Exists(quellpfad & "ucb.img") And IO.File.Exists(quellpfad & "ucb.img") Then
            img_verify(laufwerk, quellpfad & "ucb.img", ii)

        Else
            suche(dir, ii, laufwerk, quellpfad)
        End If
        ' Both verification paths leave fehler_ empty on success, so this one test covers either
        ' path.
        If fehler_ = "" Then
            LOGprint(" - Stick " & ii & " manuelle Überprüfung erfolgreich")
            RaiseEvent done_very(Me, sprachdatei(26), ii)

            Return

        Else
            LOGprint(" - Stick " & ii & " manuelle Überprüfung fehlerhaft : " & fehler_)
            RaiseEvent done_very(Me, sprachdatei(33), ii)
            ' Cleared after reporting so the next run on this instance starts with no leftover
            ' error.
            fehler_ = ""
        End If


        Exit Sub
err_:


        RaiseEvent done_very(Me, sprachdatei(25), ii)
    End Sub
    ''' <summary>
    ''' Compares files first and then recurses into subdirectories, stopping at the first problem,
    ''' which is left in fehler_. zähler counts files across the whole recursion because p1 resets
    ''' it only once.
    ''' </summary>
    Public Sub suche(ByVal dir As IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)

        fehler_ = ""

        Dim dir1 As IO.DirectoryInfo
        Dim _Directory As IO.DirectoryInfo
        Dim file1 As IO.FileInfo
        Dim _File As IO.FileInfo
        Dim relat_path As String
        Dim meldung As String
        Dim hash_masterfile As String
        Dim hash_targetfile As String

        For Each _File In dir.GetFiles

            zähler = zähler + 1
            RaiseEvent done1(Me, zähler, _File.Name, ii)
            ' Strips the length of quellpfad_ from the full name. For example, quellpfad_
            ' "C:\src\" (7 characters) and file "C:\src\a\b.txt" give "a\b.txt", which is checked
            ' on the stick as laufwerk & "a\b.txt".
            relat_path = Microsoft.VisualBasic.Right(_File.FullName, Len(_File.FullName) - Len(quellpfad_))
            If Not IO.File.Exists(laufwerk & relat_path) Then
                meldung = Replace(sprachdatei(31), "&ii&", " " & ii, , , CompareMethod.Binary)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!  " & laufwerk & relat_path

                Exit Sub
            End If
            ' The Integer result is stored in fehler_ as text, so the CDbl tests below read it
            ' back as a number.
            fehler_ = CheckFilesEqual(ii, _File.FullName, laufwerk & relat_path, True)
            If CDbl(fehler_) <> 0 And CDbl(fehler_) <> 1 Then
                fehler_ = fehler_ & "//  File : " & _File.FullName
                Exit Sub
            Else
                fehler_ = ""
            End If
            hash_targetfile = ""
            hash_masterfile = ""


        Next


        For Each _Directory In dir.GetDirectories

            ' A failure found in an earlier subdirectory stops the walk before the next one is
            ' entered.
            If fehler_ <> "" Then Exit Sub
            suche(_Directory, ii, laufwerk, quellpfad)

        Next

    End Sub

    ''' <summary>
    ''' Returns the SHA-512 of a file as 128 uppercase hex characters. A missing file gives a short
    ''' message instead, which differs from a hash by its length.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo err_

        If Not File.Exists(input2) Then
            Return "Datei nicht gefunden"
        End If
        Dim fileSize As Long
        fileSize = FileLen(input2)

        Dim inStream As FileStream = New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
        Dim sha512provider As SHA512Managed = New SHA512Managed()

        Dim hash() As Byte = sha512provider.ComputeHash(inStream)
        inStream.Close()

        Dim hashcode As String = ""
        Dim temp_Fun As String = ""
        ' Hex drops leading zeros, so single-digit values are padded to keep exactly two
        ' characters per byte; byte 10 becomes "0A".
        For i As Integer = 0 To hash.Length - 1
            temp_Fun = Hex(hash(i))
            If Len(temp_Fun) = 1 Then
                temp_Fun = "0" & temp_Fun
            End If
            hashcode += temp_Fun
        Next

        Return hashcode

' On any error the function falls through here and returns Nothing.
err_:
    End Function

    ''' <summary>
    ''' Asks the native DirectCompare to check ziel's ucb.img against the physical drive ph_drive.
    ''' The outcome is reported through fehler_, not the return value.
    ''' </summary>
    Public Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        Dim hash1 As String
        Dim hash2 As String
        On Error GoTo err_

        Dim p As Integer
        Dim ich As Integer
        Dim str As String

        fehler_ = ""


        str = ziel & "ucb.img"
        ich = DirectCompare(str, ph_drive, ii)
        ' A negative result counts as a failure, and its value is kept in the message; zero and
        ' positive results pass.
        If ich < 0 Then
            fehler_ = "verify Fehler : " & ich
            Return p


        End If
        fehler_ = ""
        Return p
err_:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    ''' <summary>
    ''' The parameter order here is ziel and then quelle, the reverse of prüfen_img. The native
    ''' library rebuilds reference files from the stick into a fresh temp folder, and these are
    ''' compared with Result.Txt and SD_REF.2 in the source.
    ''' </summary>
    Public Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        Dim hash1 As String
        Dim hash2 As String
        On Error GoTo err_

        Dim p As Integer
        Dim ich As Integer
        Dim str As String
        Dim fehler_komperatro As String

        fehler_ = ""

        If Not Directory.Exists(Application.StartupPath & "\temp") Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp")

        End If
        ' The per-stick folder is deleted recursively and recreated, so files from an earlier run
        ' cannot be compared by mistake.
        If Not Directory.Exists(Application.StartupPath & "\temp\stick" & ii) Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)

            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If


        ' Struktur returns -1 (True) when SetFilePath returns 0, and 0 (False) otherwise.
        If Struktur(Application.StartupPath & "\temp\stick" & ii) Then
            ' Passes the character code of the stick's drive letter; for "E:\" that is 69.
            If Not struktur2(Asc(Left(ziel, 1))) Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & ich
                Return p

            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & ich
            Return p

        End If
        ' Either reference file failing ends the check with its own message; both must give 0 or
        ' 1.
        fehler_komperatro = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\Result.Txt", quelle & "Result.Txt", True)
        If fehler_komperatro = "0" Or fehler_komperatro = "1" Then
            fehler_ = ""
        Else

            fehler_ = "Result.txt error - verify Fehler " & fehler_komperatro
            Return p


        End If

        fehler_komperatro = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\SD_REF.2", quelle & "SD_REF.2", True)
        If fehler_komperatro = "0" Or fehler_komperatro = "1" Then
            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler " & fehler_komperatro
            Return p


        End If

        Return p
err_:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    ''' <summary>
    ''' Maps SetFilePath's 0 to -1 so that callers can use the result directly as a Boolean.
    ''' </summary>
    Public Function Struktur(ByVal f As String) As Integer

        Dim i As Integer

        i = SetFilePath(f)
        If i = 0 Then
            Return -1
        End If
        Return 0
    End Function
    Public Function struktur2(ByVal f As Byte) As Boolean
        Dim i As Integer

        i = CreateStructure(f)
        If i = 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Each call opens log.txt, appends one line and closes it again. The message follows the
    ''' timestamp with no separator, so callers supply their own leading text.
    ''' </summary>
    Public Function LOGprint(ByVal message As String)

        Dim startekopier As Long = 0


        On Error GoTo err1_
neu_:

        FileNR = FreeFile()

        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared, -1)
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)

        Exit Function
' The counter is raised on each failure, and resuming stops once it passes 5, so at most six
' attempts are made before the message is dropped silently.
err1_:
        FileClose(FileNR)
        startekopier = startekopier + 1
        If startekopier > 5 Then

            Exit Function
        End If
        Resume neu_

    End Function

    ''' <summary>
    ''' Compares an image file with the raw volume named by the first two characters of ziel. A
    ''' 100-byte header gives the geometry; the body is then read one cylinder at a time from both
    ''' sides, compared, and followed by any remaining tail bytes. Each failure sets a distinct code
    ''' in fehler_.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        Dim old_file_pos As Long = 0
        Dim write_handle As Long
        Dim read_handle As Long
        Dim quellstring As String
        Dim dst1 As String
        Dim bResult As Boolean
        Dim ReadTotal As Long
        Dim WriteTotal As Long
        Dim Blocks As Long
        Dim ReadBuffer() As Byte
        Dim WriteBuffer() As Byte
        Dim writevolume As String
        Dim test As String
        Dim samplenumber As Long
        Dim geometry_blocks As Long
        Dim Geometrysize As Long
        Dim stime1 As Single
        Dim etime1 As Single
        Dim recordcount As Long
        On Error GoTo err_

        recordcount = 0


        fehler_ = ""
        quellstring = quelle

        writevolume = "\\.\" & Microsoft.VisualBasic.Left(ziel, 2)
        dst1 = quellstring
        test = quellstring
        ' The "\\.\X:" form opens the volume itself, so later reads on this handle return raw
        ' bytes from the start of the volume.
        write_handle = CreateFile(writevolume, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, Nothing, OPEN_EXISTING, 0, Nothing)

        If write_handle = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(write_handle)


            Exit Sub
        End If
        ' Once the volume is locked, every exit below closes the handle; only the success path and
        ' err_ unlock it.
        If LockVolume2(write_handle) <> True Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(write_handle)
            Exit Sub
        End If

        read_handle = CreateFile(quellstring, GENERIC_READ, FILE_SHARE_READ, Nothing, OPEN_EXISTING, 0, Nothing)

        If read_handle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(write_handle)
            Exit Sub
        End If

        ReDim ReadBuffer(99)


        bResult = ReadFile(read_handle, ReadBuffer, 100, ReadTotal, Nothing)

        old_file_pos = 0


        ' Each of the ten bytes adds its own decimal digits to the text. For example, bytes
        ' 0,0,0,0,0,0,0,0,5,12 give "00000000512", which is 512.
        geometry_zlinder = CInt(ReadBuffer(old_file_pos + 0) & ReadBuffer(old_file_pos + 1) & ReadBuffer(old_file_pos + 2) & ReadBuffer(old_file_pos + 3) & ReadBuffer(old_file_pos + 4) & ReadBuffer(old_file_pos + 5) & ReadBuffer(old_file_pos + 6) & ReadBuffer(old_file_pos + 7) & ReadBuffer(old_file_pos + 8) & ReadBuffer(old_file_pos + 9))
        old_file_pos = 10
        geometry_trackzylinder = CInt(ReadBuffer(old_file_pos + 0) & ReadBuffer(old_file_pos + 1) & ReadBuffer(old_file_pos + 2) & ReadBuffer(old_file_pos + 3) & ReadBuffer(old_file_pos + 4) & ReadBuffer(old_file_pos + 5) & ReadBuffer(old_file_pos + 6) & ReadBuffer(old_file_pos + 7) & ReadBuffer(old_file_pos + 8) & ReadBuffer(old_file_pos + 9))
        old_file_pos = 20
        geometry_sekttorencylinder = CInt(ReadBuffer(old_file_pos + 0) & ReadBuffer(old_file_pos + 1) & ReadBuffer(old_file_pos + 2) & ReadBuffer(old_file_pos + 3) & ReadBuffer(old_file_pos + 4) & ReadBuffer(old_file_pos + 5) & ReadBuffer(old_file_pos + 6) & ReadBuffer(old_file_pos + 7) & ReadBuffer(old_file_pos + 8) & ReadBuffer(old_file_pos + 9))
        old_file_pos = 30
        geometry_bytesektoren = CInt(ReadBuffer(old_file_pos + 0) & ReadBuffer(old_file_pos + 1) & ReadBuffer(old_file_pos + 2) & ReadBuffer(old_file_pos + 3) & ReadBuffer(old_file_pos + 4) & ReadBuffer(old_file_pos + 5) & ReadBuffer(old_file_pos + 6) & ReadBuffer(old_file_pos + 7) & ReadBuffer(old_file_pos + 8) & ReadBuffer(old_file_pos + 9))


        Blocks = geometry_zlinder
        ' One loop pass covers a full cylinder. For example, 2 tracks × 4 sectors × 512 bytes
        ' gives 4096 bytes per pass.
        geometry_blocks = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        Geometrysize = geometry_zlinder * geometry_blocks

        ' An upper bound of geometry_blocks gives one more element than is read. Neither read
        ' writes that last element, so it stays equal in both buffers and does not affect
        ' vergleichen.
        ReDim ReadBuffer(geometry_blocks)
        ReDim WriteBuffer(geometry_blocks)


        RaiseEvent refresh_4(Me, "0", "0", "0", sprachdatei(16))


        stime1 = timer()
        ' Runs once per cylinder, counting Blocks down from the header's cylinder count.
        While Blocks >= 1


            Debug.WriteLine(Blocks)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(write_handle)


                CloseHandle(read_handle)


                RaiseEvent refresh_4(Me, "0", "0", "0", sprachdatei(23))


                Exit Sub
            End If


            ' The image read continues right after the 100-byte header while the volume read
            ' starts at byte 0, so image body byte k is compared with volume byte k.
            bResult = ReadFile(read_handle, ReadBuffer, geometry_blocks, ReadTotal, Nothing)


            If bResult And ReadTotal <> 0 Then

                ' The destination is only read here, asking for exactly as many bytes as the image
                ' returned, so both sides cover the same range.
                bResult = ReadFile(write_handle, WriteBuffer, ReadTotal, WriteTotal, Nothing)


                etime1 = timer()
                If bResult = False Or ReadTotal <> WriteTotal Then

                    ' geometry_zlinder - Blocks is the zero-based index of the cylinder that
                    ' failed.
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & (geometry_zlinder - Blocks) & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"

                    CloseHandle(write_handle)


                    CloseHandle(read_handle)


                    RaiseEvent refresh_4(Me, "0", "0", "0", sprachdatei(25))


                    Exit Sub
                End If


                If Not vergleichen(ReadBuffer, WriteBuffer) Then

                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & (geometry_zlinder - Blocks) & "/" & geometry_sekttorencylinder)
                    fehler_ = "033"

                    CloseHandle(write_handle)


                    CloseHandle(read_handle)


                    RaiseEvent refresh_4(Me, "0", "0", "0", sprachdatei(25))


                    Exit Sub
                End If

                ' Counts image bytes verified, header excluded, and is used below to find any tail
                ' left after whole cylinders.
                recordcount = recordcount + ReadTotal
                ' Progress is raised only once a non-zero elapsed time has been measured.
                If (etime1 - stime1) = 0 Then

                Else

                    RaiseEvent img_verify_response1(Me, port, recordcount, Geometrysize, sprachdatei(53), stime1)


                End If
            Else

                ' A failed or empty image read before every cylinder is done counts as an error,
                ' so an image shorter than its header geometry fails here.
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & (geometry_zlinder - Blocks) & "/" & geometry_sekttorencylinder)
                fehler_ = "04"


                CloseHandle(write_handle)


                CloseHandle(read_handle)


                RaiseEvent refresh_4(Me, "0", "0", "0", sprachdatei(25))


                Exit Sub
            End If
            Blocks = Blocks - 1
        End While


        ' Handles bytes beyond the last whole cylinder. For example, a 42060-byte file with 40960
        ' bytes verified leaves 42060 - 40960 - 100 = 1000 bytes to compare.
        If recordcount < Microsoft.VisualBasic.FileSystem.FileLen(quelle) - 100 Then

            geometry_blocks = Microsoft.VisualBasic.FileSystem.FileLen(quelle) - recordcount - 100

            Debug.WriteLine("Restblock: " & geometry_blocks)
            ReDim ReadBuffer(geometry_blocks)
            ReDim WriteBuffer(geometry_blocks)
            stime1 = etime1 = timer()
            bResult = ReadFile(read_handle, ReadBuffer, geometry_blocks, ReadTotal, Nothing)

            If bResult And ReadTotal <> 0 Then

                stime1 = timer()

                bResult = ReadFile(write_handle, WriteBuffer, ReadTotal, WriteTotal, Nothing)


                etime1 = timer()
                If bResult = False Or ReadTotal <> WriteTotal Then

                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"

                    CloseHandle(write_handle)


                    CloseHandle(read_handle)


                    Exit Sub
                End If


                If Not vergleichen(ReadBuffer, WriteBuffer) Then

                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"

                    CloseHandle(write_handle)


                    CloseHandle(read_handle)


                    Exit Sub
                End If

                recordcount = recordcount + ReadTotal
                If (etime1 - stime1) = 0 Then

                Else

                    RaiseEvent img_verify_response1(Me, port, recordcount, Geometrysize, sprachdatei(53), stime1)


                End If
            Else

                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"

                CloseHandle(write_handle)


                CloseHandle(read_handle)


                Exit Sub
            End If
        End If

        ' On success the volume is dismounted and unlocked before both handles close.
        DismountVolume(write_handle)


        UnlockVolume(write_handle)


        CloseHandle(write_handle)


        CloseHandle(read_handle)


        RaiseEvent refresh_4(Me, "0", "0", "0", sprachdatei(26))

        Exit Sub
err_:


        ' Any runtime error lands here with code "07". Only handles above 0 are unlocked and
        ' closed, since an unopened handle is still 0.
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        If write_handle > 0 Then
            UnlockVolume(write_handle)
            CloseHandle(write_handle)
        End If
        If read_handle > 0 Then CloseHandle(read_handle)

        RaiseEvent refresh_4(Me, "0", recordcount, "0", "err=" & Err.Description)

    End Sub

    ''' <summary>
    ''' Fails on a length difference, then stops at the first differing byte; two empty arrays
    ''' compare equal.
    ''' </summary>
    Public Function vergleichen(ByVal array01 As Byte(), ByVal array02 As Byte()) As Boolean
        Dim samplenumber As Integer
        Dim i As Integer


        If array01.Length <> array02.Length Then
            vergleichen = False
            Exit Function
        End If

        For i = 0 To array01.Length - 1
            If Not array01(i) = array02(i) Then
                vergleichen = False
                Exit Function
            End If
        Next
        vergleichen = True
    End Function

    ''' <summary>
    ''' Returns milliseconds since midnight, so 01:02:03.004 gives (3600 + 120 + 3) × 1000 + 4 =
    ''' 3723004. The value starts again from 0 at midnight.
    ''' </summary>
    Private Function timer() As Long
        Dim computertime As DateTime
        computertime = Now
        Return ((computertime.Hour * 3600) + (computertime.Minute * 60) + computertime.Second) * 1000 + computertime.Millisecond
    End Function

    ''' <summary>
    ''' Raised by suche for each file before it is checked, with the running file count and the file
    ''' name.
    ''' </summary>
    Public Event done1(ByVal obj As Object, zähler As String, datei As String, ii As String)

End Class
