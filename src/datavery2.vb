' Verifies that a target drive holds the same data as a source, either as one raw image or file by
' file. p1 reads the public fields dir1_, stick_, laufwerk_ and quellpfad_. It picks img_verify
' when the source folder holds ucb.img and suche otherwise, then reports through done_very. Every
' verify routine leaves its outcome in the shared fehler_ string, where empty means success, and
' raises progress events along the way. img_verify reads a 100-byte header from the image to size
' its blocks, then reads image and device side by side and compares each block with vergleichen.
' Results from functions imported from external DLLs are turned into fehler_ text, and LOGprint
' appends timestamped lines to log.txt.
Imports System
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading
Imports System.Runtime.InteropServices

Public Class datavery2

    Public WithEvents RAWimage1 As RAWmode_Port1


    #Region "import APIs"
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)


    ''' <summary>
    ''' Struktur treats this Integer result as a flag: a 0 makes its comparison with False true and
    ''' yields -1.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    ''' <summary>
    ''' struktur2 passes the character code of a drive letter here, and only a result of 0 counts as
    ''' success.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function


    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean

    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    ''' <summary>
    ''' prüfen_img treats any negative result as a failure and writes that number into fehler_.
    ''' </summary>
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    <DllImport("oem_usb_support.dll", EntryPoint:="Get_USB_Information2", CharSet:=CharSet.Ansi)>
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    End Function

    ''' <summary>
    ''' suche and prüfen_img_ref accept only the results 0 and 1 as a pass, and any other value
    ''' becomes part of the error text.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
    <DllImport("oem_usb_support.dll", EntryPoint:="DerKleineSpock", CharSet:=CharSet.Ansi)>
    Private Shared Function DerKleineSpock(ByVal wert1 As Integer, ByVal wert2 As Integer) As Integer
    End Function


    'Datavery 03.01
    Const GENERIC_READ = &H80000000
    Const GENERIC_WRITE = &H40000000
    Const FILE_SHARE_READ = &H1
    Const FILE_SHARE_WRITE = &H2
    ''' <summary>
    ''' img_verify holds its handles in Long variables so that they can be compared with this -1
    ''' sentinel after each CreateFile.
    ''' </summary>
    Const INVALID_HANDLE_VALUE = -1
    Const OPEN_EXISTING = 3

    ''' <summary>
    ''' These four are filled by img_verify from the first 40 header bytes of the image, ten bytes
    ''' each. Their product sets the block size and the block count.
    ''' </summary>
    Private geometry_zlinder As Long
    Private geometry_trackzylinder As Long
    Private geometry_sekttorencylinder As Long
    Private geometry_bytesektoren As Long
#End Region


    ''' <summary>
    ''' ist is the number of bytes compared so far and soll is the expected total from the geometry.
    ''' rate receives the starting timer value.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Long)

    Public Event refresh_2(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    ''' <summary>
    ''' These are inputs that p1 copies into locals. dir1_ is the source folder walked by suche, and
    ''' quellpfad_ is its path prefix, ending in a separator because file names are appended to it
    ''' directly. laufwerk_ is the target root. stick_ must hold a number, because p1 converts it to
    ''' Integer.
    ''' </summary>
    Public dir1_ As System.IO.DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String
    ''' <summary>
    ''' Running count of checked files. p1 resets it, and suche reports it through done1.
    ''' </summary>
    Public zähler As Long
    ''' <summary>
    ''' Shared result of every verify routine: empty means success, and anything else is error text
    ''' or a short code. Each routine clears it at its start.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' Drive value passed to DirectCompare by prüfen_img.
    ''' </summary>
    Public ph_drive As Integer
    ''' <summary>
    ''' File number used by LOGprint. It is kept as a field so the error branch there can close the
    ''' same number it opened.
    ''' </summary>
    Public FileNR As Integer

    #Region "zu Paramod"
    Public Event done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String)

    Public Sub p1()
        ' Any runtime error, including a non-numeric stick_ failing the Integer conversion below,
        ' jumps to label 9. That path reports the failure with sprachdatei(25).
        On Error GoTo 9
        zähler = 0
        Dim z1 As System.IO.DirectoryInfo = dir1_
        Dim z2 As Integer = stick_
        Dim z4 As String = laufwerk_
        Dim z3 As String = quellpfad_
        LOGprint(" - Stick " & z2 & " manuelle Überprüfung gestartet")
        ' The image route is taken whenever ucb.img exists directly in quellpfad_, and the
        ' file-by-file walk is used otherwise.
        If File.Exists(z3 & "ucb.img") = True And File.Exists(z3 & "ucb.img") = True Then
            'IMG-Copy
            img_verify(z4, z3 & "ucb.img", z2.ToString)

        Else
            'ref2 suche und verify
            suche(z1, z2, z4, z3)
        End If

        ' Both routes report only through fehler_. On failure it is cleared after logging, so a
        ' following run starts without the old error.
        If fehler_ = "" Then
            LOGprint(" - Stick " & z2 & " manuelle Überprüfung erfolgreich")
            RaiseEvent done_very(Me, sprachdatei(26), z2.ToString)
        Else
            LOGprint(" - Stick " & z2 & " manuelle Überprüfung fehlerhaft : " & fehler_)
            RaiseEvent done_very(Me, sprachdatei(33), z2.ToString)
            fehler_ = ""
        End If
        Exit Sub
9:      RaiseEvent done_very(Me, sprachdatei(25), z2.ToString)
    End Sub


    Public Event done1(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String)
    ''' <summary>
    ''' Walks one folder recursively and stops at the first file that is missing on the target or
    ''' fails the comparison. That stop leaves fehler_ set for p1, while a clean walk leaves it
    ''' empty.
    ''' </summary>
    Sub suche(ByVal dir As System.IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        Dim x As String
        Dim y As String
        Dim u As String
        Dim t As String
        fehler_ = ""
        For Each f As System.IO.FileInfo In dir.GetFiles
            zähler = zähler + 1
            RaiseEvent done1(Me, zähler, f.Name, ii)
            ' The field quellpfad_ is stripped to get the relative path. For example, quellpfad_
            ' "D:\src\" and file "D:\src\a\b.txt" give "a\b.txt", which is then looked up under
            ' laufwerk.
            x = Right(f.FullName, Len(f.FullName) - Len(quellpfad_))

            ' A missing target file ends the walk at once with a message naming the expected path.
            If File.Exists(laufwerk & x) = False Then
                y = Replace(sprachdatei(31), "&ii&", " " & ii, , , CompareMethod.Binary)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!  " & laufwerk & x
                Exit Sub

            Else

                ' The Integer result is stored in the String field and compared numerically on the
                ' next line. Only 0 and 1 let the walk continue, and any other value gets the
                ' source path appended.
                fehler_ = CheckFilesEqual(ii, f.FullName, laufwerk & x, True)
                If fehler_ <> 0 And fehler_ <> 1 Then
                    fehler_ = fehler_ & "//  File : " & f.FullName
                    Exit Sub
                End If
            End If
            ' Clearing after each passing file keeps a leftover "0" or "1" from being taken as an
            ' error by the folder loop or by p1.
            fehler_ = ""
            t = ""
            u = ""

        Next
        Dim d1 As System.IO.DirectoryInfo
        For Each d1 In dir.GetDirectories
            ' A failure inside a deeper folder leaves fehler_ set, so this check stops the
            ' remaining sibling folders from being visited.
            If fehler_ <> "" Then Exit Sub
            Call suche(d1, ii, laufwerk, quellpfad)
        Next d1


        Exit Sub
9:      y = Replace(sprachdatei(32), "&ii&", " " & ii, , , CompareMethod.Binary)
        MsgBox(y)
        fehler_ = y
        FileClose(8)
        FileClose(9)
    End Sub
    #End Region

    ''' <summary>
    ''' Returns the SHA-512 digest as hex text. Hex gives uppercase digits, and single digits are
    ''' padded, so byte 10 becomes "0A" and the result has 128 characters. A missing file returns a
    ''' German message instead, and an error returns Nothing after the stream is closed.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo fehler

        If Not File.Exists(input2) Then
            Return "Datei nicht gefunden"
        End If

        Dim fl As Long = FileLen(input2)

        Dim ergebnis As String = ""
        Dim digit1 As String = ""

        ' The file is opened read-only and shared for reading, with an 8192-byte buffer, and the
        ' whole stream is hashed in one call.
        Dim stream2 As New FileStream(input2, IO.FileMode.Open, IO.FileAccess.Read, _
      IO.FileShare.Read, 8192)

        Dim md5crypt As New SHA512Managed()

        Dim hash2() As Byte = md5crypt.ComputeHash(stream2)
        stream2.Close()

        For index As Integer = 0 To hash2.Length - 1
            digit1 = Hex(hash2(index))
            If Len(digit1) = 1 Then digit1 = "0" & digit1
            ergebnis += digit1
        Next

        Return ergebnis
fehler:
        If stream2 IsNot Nothing Then stream2.Close()
    End Function

    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo 9

        fehler_ = ""

        Dim a As Integer
        Dim d As String = ziel & "ucb.img"

        a = DirectCompare(d, ph_drive, ii)

        If a < 0 Then
            fehler_ = "verify Fehler : " & a
            Exit Function
        End If
        fehler_ = ""
        Exit Function
9:
        fehler_ = "Systemfehler : " & Err.Description
    End Function


    ''' <summary>
    ''' Rebuilds an empty temp\stick&lt;ii&gt; folder under the application path and runs Struktur
    ''' on it. It then runs struktur2 with the drive letter of ziel and compares Result.Txt and
    ''' SD_REF.2 there with the same names under quelle. The first failing step sets fehler_ and
    ''' returns.
    ''' </summary>
    Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo 9

        fehler_ = ""

        ' "temp" and "Temp" name the same folder, because Windows paths ignore case.
        If Directory.Exists(Application.StartupPath & "\temp") = False Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If
        If Directory.Exists(Application.StartupPath & "\temp\stick" & ii) = False Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            ' A folder left from an earlier run is deleted with its contents and recreated, so the
            ' checks only see newly built files.
            Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If


        ' Struktur's Integer result converts to Boolean. -1 (returned when SetFilePath gives 0)
        ' becomes True and 0 becomes False, so struktur2 runs only in the first case. ziel "E:\"
        ' passes Asc("E") = 69.
        Dim s As Boolean = Struktur(Application.StartupPath & "\temp\stick" & ii)
        If s Then
            s = struktur2(Asc(Left(ziel, 1)))
            If s = False Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & s
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & s
            Exit Function
        End If


        '_____________________ Datei prüfen Result.txt_______________________
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\Result.Txt", quelle & "Result.Txt", True)

        ' The comparison result arrives as text, so "0" and "1" are matched as strings here.
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If
        '_____________________ Datei prüfen SD_REF.2_______________________
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\SD_REF.2", quelle & "SD_REF.2", True)

        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler " & fehler_
            Exit Function
        End If
        Exit Function
9:
        fehler_ = "Systemfehler : " & Err.Description
    End Function


    ''' <summary>
    ''' Returns -1 when SetFilePath gives 0 and returns 0 for any other result.
    ''' </summary>
    Function Struktur(ByVal f As String) As Integer

        Dim s = SetFilePath(f)
        If s = False Then
            Return -1
        End If
        Return 0

    End Function

    ''' <summary>
    ''' Maps a CreateStructure result of 0 to True and everything else to False.
    ''' </summary>
    Function struktur2(ByVal f As Byte) As Boolean
        Dim s1 = CreateStructure(f)
        If s1 = 0 Then
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' Appends Now followed directly by the message to log.txt, opened shared so other writers can
    ''' append too. On an error it closes the number and retries from label 10. The sixth error
    ''' gives up silently, so a line costs at most six attempts.
    ''' </summary>
    Function LOGprint(ByVal message As String)
        Dim i As Long = 0
        On Error GoTo 11
10:     FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)
        Exit Function
11:     i = i + 1
        FileClose(FileNR)
        If i > 5 Then Exit Function
        Resume 10
    End Function
    ''' <summary>
    ''' Compares ucb.img with the raw device behind ziel. The target is locked, the 100-byte header
    ''' is read, then one block per cylinder is compared, followed by any remainder. Each failure
    ''' closes the open handles and sets a short code in fehler_.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo 9
        Dim dummy2 As Long = 0
        Dim read As Boolean
        Dim written As Long
        Dim written1 As Long
        ' Only the first two characters of ziel are used, so "E:\" opens the device path "\\.\E:".
        Dim ziel_Device_path As String = "\\.\" & Left(ziel, 2)
        Dim quelle_File_path As String = quelle
        Dim hDevice2_1 As String = quelle_File_path
        Dim hDevice2_2 As String = quelle_File_path

        Dim handle_Ziel As Long
        Dim handle_Quelle As Long
        Dim a1 As Long
        'Datavery 0.3.1
        Dim Sectordata() As Byte

        Dim Sectorpudel() As Byte
        Dim datensumme As Long
        Dim Buffersize As Long
        Dim Sectorbuffersize As Long
        Dim Buffer As Single
        Dim Buffer2 As Single
        'Datavery 0.3.1 ende
        fehler_ = ""

        handle_Ziel = CreateFile(ziel_Device_path, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If handle_Ziel = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(handle_Ziel)
            Exit Sub
        End If

        ' The target must be locked before any reads, and a failed lock ends the run with code
        ' "01".
        If LockVolume2(handle_Ziel) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(handle_Ziel)
            Exit Sub
        End If

        handle_Quelle = CreateFile(quelle_File_path, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If handle_Quelle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(handle_Ziel)
            Exit Sub
        End If

        ' This first read consumes the header, so block reads start at image offset 100. The
        ' remainder calculation later subtracts those 100 bytes.
        ReDim Sectordata(99)
        read = ReadFile(handle_Quelle, Sectordata, 100, written, IntPtr.Zero)

        ' Each value joins the decimal text of ten header bytes and converts it with CInt. The
        ' bytes are therefore read as single digits: 0,0,0,0,0,0,0,5,1,2 gives "0000000512", which
        ' is 512. Larger byte values add digits and can overflow into the error handler.
        Dim idx2 As Long = 0

        'Nur mal für die Geometrie_Daten-------------------------

        geometry_zlinder = CInt(Sectordata(0 + idx2) & Sectordata(1 + idx2) & Sectordata(2 + idx2) & Sectordata(3 + idx2) & Sectordata(4 + idx2) & Sectordata(5 + idx2) & Sectordata(6 + idx2) & Sectordata(7 + idx2) & Sectordata(8 + idx2) & Sectordata(9 + idx2))
        idx2 += 10
        geometry_trackzylinder = CInt(Sectordata(0 + idx2) & Sectordata(1 + idx2) & Sectordata(2 + idx2) & Sectordata(3 + idx2) & Sectordata(4 + idx2) & Sectordata(5 + idx2) & Sectordata(6 + idx2) & Sectordata(7 + idx2) & Sectordata(8 + idx2) & Sectordata(9 + idx2))
        idx2 += 10
        geometry_sekttorencylinder = CInt(Sectordata(0 + idx2) & Sectordata(1 + idx2) & Sectordata(2 + idx2) & Sectordata(3 + idx2) & Sectordata(4 + idx2) & Sectordata(5 + idx2) & Sectordata(6 + idx2) & Sectordata(7 + idx2) & Sectordata(8 + idx2) & Sectordata(9 + idx2))
        idx2 += 10
        geometry_bytesektoren = CInt(Sectordata(0 + idx2) & Sectordata(1 + idx2) & Sectordata(2 + idx2) & Sectordata(3 + idx2) & Sectordata(4 + idx2) & Sectordata(5 + idx2) & Sectordata(6 + idx2) & Sectordata(7 + idx2) & Sectordata(8 + idx2) & Sectordata(9 + idx2))
        a1 = geometry_zlinder
        '20.03 zu ersatz
        Sectorbuffersize = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        Buffersize = geometry_zlinder * Sectorbuffersize
        ' ReDim takes an upper bound, so both arrays hold Sectorbuffersize + 1 bytes. Because they
        ' are always the same size, the length check in vergleichen passes.
        ReDim Sectordata(Sectorbuffersize)
        ReDim Sectorpudel(Sectorbuffersize)
        RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(16))
        ' The start time is in milliseconds since midnight, taken from the private timer function.
        Buffer = timer()

        ' Counts down from the cylinder count, so geometry_zlinder - a1 in the log messages is the
        ' zero-based index of the failing block.
        For a1 = a1 To 1 Step -1
            Debug.WriteLine(a1)
            ' Setting copystop to 1 elsewhere cancels the run before the next block, with code
            ' "08".
            If copystop = 1 Then

                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(handle_Ziel)
                CloseHandle(handle_Quelle)
                RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(23))
                Exit Sub

            End If

            read = ReadFile(handle_Quelle, Sectordata, Sectorbuffersize, written, IntPtr.Zero)
            ' Exactly the number of bytes obtained from the image is read from the device. A
            ' device read that is shorter or fails ends with code "032".
            If read = True And written <> 0 Then
                'keine Kontrolle
                read = ReadFile(handle_Ziel, Sectorpudel, written, written1, IntPtr.Zero)

                Buffer2 = timer()
                If read = False Or written <> written1 Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - a1 & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    CloseHandle(handle_Ziel)
                    CloseHandle(handle_Quelle)
                    RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(25))
                    Exit Sub
                End If
                If vergleichen(Sectordata, Sectorpudel) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - a1 & "/" & geometry_sekttorencylinder)
                    fehler_ = "033"
                    CloseHandle(handle_Ziel)
                    CloseHandle(handle_Quelle)
                    RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(25))
                    Exit Sub
                End If

                ' Adds the bytes verified so far. Progress is raised only once the timer has moved
                ' since the start.
                datensumme = datensumme + written
                If Buffer2 - Buffer = 0 Then
                Else
                    RaiseEvent img_verify_response1(Me, port, datensumme, Buffersize, sprachdatei(53), Buffer)
                End If

            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - a1 & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(handle_Ziel)
                CloseHandle(handle_Quelle)
                RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(25))
                Exit Sub
            End If
        Next
        'Datavery 0.3.1 ende

        If datensumme < FileLen(quelle) - 100 Then

            ' The rest of the image past the header and full blocks is compared in one read. For
            ' example, a 51,610,700-byte file with 51,609,600 bytes already verified leaves 1,000
            ' bytes.
            Sectorbuffersize = FileLen(quelle) - datensumme - 100
            Debug.WriteLine("Restblock: " & Sectorbuffersize)
            ReDim Sectordata(Sectorbuffersize)
            ReDim Sectorpudel(Sectorbuffersize)

            Buffer = Buffer2 = timer()
            read = ReadFile(handle_Quelle, Sectordata, Sectorbuffersize, written, IntPtr.Zero)
            If read = True And written <> 0 Then
                Buffer = timer()
                read = ReadFile(handle_Ziel, Sectorpudel, written, written1, IntPtr.Zero)
                Buffer2 = timer()
                If read = False Or written <> written1 Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(handle_Ziel)
                    CloseHandle(handle_Quelle)
                    Exit Sub
                End If

                If vergleichen(Sectordata, Sectorpudel) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    CloseHandle(handle_Ziel)
                    CloseHandle(handle_Quelle)
                    Exit Sub
                End If

                datensumme = datensumme + written
                If Buffer2 - Buffer = 0 Then
                Else
                    RaiseEvent img_verify_response1(Me, port, datensumme, Buffersize, sprachdatei(53), Buffer)
                End If
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(handle_Ziel)
                CloseHandle(handle_Quelle)
                Exit Sub
            End If

        End If


        'unlock
        DismountVolume(handle_Ziel)
        ' This point is reached only when every block and the remainder matched. The target is
        ' dismounted and unlocked before both handles are closed and success is reported.
        UnlockVolume(handle_Ziel)
        CloseHandle(handle_Ziel)
        CloseHandle(handle_Quelle)

        RaiseEvent refresh_2(Me, 0, 0, 0, sprachdatei(26))
        Exit Sub
9:      LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        If handle_Ziel <> 0 Then CloseHandle(handle_Ziel)
        If handle_Quelle <> 0 Then CloseHandle(handle_Quelle)
        fehler_ = "07"
        RaiseEvent refresh_2(Me, 0, datensumme, 0, "err=" & Err.Description)
    End Sub
    ''' <summary>
    ''' Returns False on a length difference or at the first differing byte, and True otherwise,
    ''' including for two empty arrays.
    ''' </summary>
    Public Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean
        Dim i As Integer
        If array01.Length <> array02.Length Then Return False

        For i = 0 To array01.Length - 1

            If array01(i) <> array02(i) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Milliseconds since local midnight, so the value drops back to 0 at midnight. 01:02:03.004
    ''' gives (3600 + 120 + 3) × 1000 + 4 = 3,723,004.
    ''' </summary>
    Private Function timer() As Long
        Dim time1 As DateTime
        time1 = Nothing
        time1 = Now
        Return (time1.Hour * 3600 + time1.Minute * 60 + time1.Second) * 1000 + time1.Millisecond
    End Function

End Class
