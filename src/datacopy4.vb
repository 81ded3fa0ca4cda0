' Copies a master source onto one target drive and optionally verifies the result, reporting
' progress and the outcome through events. A caller fills the public fields (source directory and
' path, target drive, stick number, erase and verify flags) and then runs p1. p1 checks that the
' drive is writable and formats it if asked. It then writes a raw sector image through
' img_schreiben when ucb.img and ucb.info are present, or otherwise copies the tree file by file
' through suche. Verification follows the same split: img_verify reads the device back block by
' block, and prüfen checks each copied file. Every step reports through the shared fehler_ string,
' where an empty string means success, and p1 turns that into one done_4 event.
Imports System.ComponentModel
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.IO

''' <summary>
''' Holds the state of one copy job in public fields. Those fields are read and overwritten by p1
''' and the routines it calls, so a single instance runs one job at a time.
''' </summary>
Public Class datacopy4
#Region "win.dll"

    Declare Function GetLastError Lib "kernel32" () As Integer
    Private Declare Function SetFilePointerEx Lib "kernel32" (ByVal hDevice As IntPtr, ByVal ToMove As Long, ByRef lpnewBuffer As IntPtr, ByVal MoveMethode As Long) As Boolean
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' Used by Struktur with the temp folder path. A result of 0 becomes -1 (success) there, and
    ''' any other value becomes 0.
    ''' </summary>
    <DllImport("ref01.dll", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    ''' <summary>
    ''' Used by struktur2 with the character code of the target drive letter. A result of 0 counts
    ''' as success.
    ''' </summary>
    <DllImport("ref01.dll", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function
    Private Declare Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    ''' <summary>
    ''' Used by img_kopie with the stick number, the physical drive number, the sector size, the
    ''' sector count and the image path. False marks a failed write.
    ''' </summary>
    Private Declare Function Write_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal sektorgrösse As Integer, ByVal sektoranzahl As Integer, ByVal quelle As String) As Boolean
    ''' <summary>
    ''' Used by prüfen_img. A negative result is treated as a verify failure and is copied into
    ''' fehler_.
    ''' </summary>
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    ''' <summary>
    ''' Fills four values by reference. img_kopie compares the second value with the sector size
    ''' read from ucb.dat.
    ''' </summary>
    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    ''' <summary>
    ''' Callers accept "0" or "1" as equal files and treat any other value as a failure code.
    ''' </summary>
    <DllImport("oem_usb_support.dll", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
    ''' <summary>
    ''' ANSI copy that calls the Fortschritt delegate during the copy. suche uses it only when
    ''' copyformat is 1, and treats a zero result as a failed attempt.
    ''' </summary>
    Private Declare Function CopyFileEx Lib "kernel32.dll" Alias "CopyFileExA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As Fortschritt, ByVal lpData As Int32, ByRef pbcancel As Int64, ByVal dwCopyFlags As Int32) As Int32
    Public Declare Function SetVolumeLabel Lib "kernel32.dll" Alias "SetVolumeLabelA" (ByVal lpRootPathName As String, ByVal lpVolumeName As String) As Int64
    ''' <summary>
    ''' Holds the last CopyFileEx result. Zero makes suche retry the same file.
    ''' </summary>
    Private nresult As Long
    Private Const COPY_FILE_RESTARTABLE = &H2
    ''' <summary>
    ''' Passed by reference to CopyFileEx as its cancel flag. Nothing in this class sets it, so
    ''' cancelling goes through the copystop checks between files and blocks instead.
    ''' </summary>
    Dim pbcancel As Int64
    ''' <summary>
    ''' Standard access, share and open flags for opening the raw target device and the image file
    ''' in img_schreiben and img_verify. A handle equal to INVALID_HANDLE_VALUE means the open
    ''' failed.
    ''' </summary>
    Private Const GENERIC_READ As Int32 = &H80000000
    Private Const GENERIC_WRITE As Int32 = &H40000000
    Private Const FILE_SHARE_READ As Int32 = 1
    Private Const FILE_SHARE_WRITE As Int32 = 2
    Private Const INVALID_HANDLE_VALUE As Int32 = -1
    Private Const OPEN_EXISTING As Int32 = 3
    ''' <summary>
    ''' These four are filled from the first four 10-byte fields of the image header. The first
    ''' gives the block count, and the product of the other three gives the bytes per block.
    ''' </summary>
    Dim geometry_zlinder As Long
    Dim geometry_trackzylinder As Long
    Dim geometry_sekttorencylinder As Long
    Dim geometry_bytesektoren As Long
    Dim geometry_zlinder2 As Long
    Dim geometry_trackzylinder2 As Long
    Dim geometry_sekttorencylinder2 As Long
    Dim geometry_bytesektoren2 As Long

    Private Const IOCTL_DISK_GET_DRIVE_GEOMETRY As Int32 = &H70000

#End Region

#Region "done"

    ''' <summary>
    ''' Matches the CopyFileEx progress callback. Fortschrittsanzeige returns the default 0, which
    ''' CopyFileEx takes as continue.
    ''' </summary>
    Private Delegate Function Fortschritt(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Int32, ByVal dwCallbackReason As Int32, ByVal hSourceFile As Int32, ByVal hDestinationFile As Int32, ByVal lpData As Int32) As Integer
    Public WithEvents RAWimage1 As RAWmode_Port1
    ''' <summary>
    ''' Root of the source tree that p1 hands to suche and prüfen.
    ''' </summary>
    Public dir1_ As System.IO.DirectoryInfo
    ''' <summary>
    ''' Source root prefix, ending with a separator. suche and prüfen cut its length from each full
    ''' path, so it must match the start of the dir1_ paths exactly.
    ''' </summary>
    Public quellpfad_ As String
    ''' <summary>
    ''' Target root such as "E:\". Its first two characters form the device path and the format
    ''' argument, and its first letter picks the drive number.
    ''' </summary>
    Public laufwerk_ As String
    ''' <summary>
    ''' Stick number held as text. p1 assigns it to an Integer, so it must be numeric. Only the
    ''' value 4 produces refresh_4 and done_4 events from the file copy.
    ''' </summary>
    Public stick_ As String
    ''' <summary>
    ''' Running count of files handled. It is reset before the copy and again before the verify, and
    ''' is sent as text in refresh_4.
    ''' </summary>
    Public zähler As Long
    ''' <summary>
    ''' When this equals 1, p1 formats the target before copying.
    ''' </summary>
    Public lösch As Long
    ''' <summary>
    ''' Holds a start timestamp from timer() at first, then the elapsed milliseconds sent with
    ''' done_4.
    ''' </summary>
    Public rate As Long
    Public lic_meldung As String
    Public master_ As String
    ''' <summary>
    ''' When True, p1 runs img_verify or prüfen after the copy.
    ''' </summary>
    Public verivy As Boolean
    ''' <summary>
    ''' Shared result of every step, where an empty string means success. suche and prüfen reset it
    ''' on entry, so it must be read before the next step starts.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' Physical drive number passed to Write_DI and DirectCompare. img_kopie refuses the value 0.
    ''' </summary>
    Public ph_drive_2 As Integer
    ''' <summary>
    ''' File number taken from FreeFile for each log write.
    ''' </summary>
    Public FileNR As Integer
    ''' <summary>
    ''' Per-file progress: the counter, the file name, the stick number and a status text.
    ''' </summary>
    Public Event refresh_4(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    ''' <summary>
    ''' Byte progress: bytes done and the total, both as text, plus a rate value.
    ''' </summary>
    Public Event refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer)

    Public Event verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String)
    ''' <summary>
    ''' Of the done_n events, only done_4 is raised in this class.
    ''' </summary>
    Public Event done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_2(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_3(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_4(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_5(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_6(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_7(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_8(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_9(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_10(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    ''' <summary>
    ''' Raised by prüfen_img before the device compare starts.
    ''' </summary>
    Public Event verify_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    ''' <summary>
    ''' Raised by img_verify with the bytes verified so far and the total image size.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Integer)
    Public Event done(ByVal obj As Object, ByVal result As String, ByVal ii As String)
#End Region


#Region "Kopie"
    ''' <summary>
    ''' Runs one whole job for the stick in stick_. Each outcome ends in exactly one done_4 event
    ''' when the stick number is 4, carrying the failure text sprachdatei(25) or the success text
    ''' sprachdatei(26).
    ''' </summary>
    Sub p1()
        ' Any runtime error here or in a called routine without its own handler, such as a
        ' FileCopy failure in suche, jumps to L1 and is reported as a failed copy.
        On Error GoTo L1
        Dim dir1 As System.IO.DirectoryInfo = dir1_
        ' Implicit conversion from the string field. A non-numeric stick_ raises an error that
        ' goes to L1.
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        Dim quellpfad As String = quellpfad_
        Dim löschen_master As Long = lösch
        zähler = 0
        fehler_ = ""
        'schreibtest
        Dim test As Boolean
        ' A write-protected or unreachable target stops the job before anything is formatted or
        ' copied.
        test = schreibtest(laufwerk)
        If test = False Then
            LOGprint(" - Stick " & CStr(ii) & " Kopie fehlerhaft : " & "Der Zugriff auf den Datenträger ist nicht möglich - write protect")
            RaiseEvent done_4(Me, sprachdatei(25), CStr(ii), CInt(rate))
            Exit Sub
        End If
        ' löschen_1 reports a failed format only through fehler_, which was cleared just above, so
        ' the check below sees only the format result.
        If löschen_master = 1 Then löschen_1()
        If fehler_ <> "" Then
            LOGprint(" - Stick 4 Kopie fehlerhaft : " & fehler_)
            RaiseEvent done_4(Me, sprachdatei(25), CStr(ii), CInt(rate))
            Exit Sub
        End If
        ' Start timestamp in milliseconds since midnight. It is turned into elapsed time after the
        ' copy.
        rate = timer()
        Debug.WriteLine("4. " & ph_drive_2)
        ' Image mode needs both files. The names are appended directly, so quellpfad must end with
        ' a path separator.
        If System.IO.File.Exists(quellpfad & "ucb.img") = True And System.IO.File.Exists(quellpfad & "ucb.info") = True Then

            LOGprint(" - Stick " & CStr(ii) & " Imagekopie " & quellpfad)
            img_schreiben(laufwerk, quellpfad & "ucb.img", CStr(ii))
            ' timer() restarts at midnight. A copy that crosses midnight gives a negative
            ' difference, which is clamped to 0.
            rate = timer() - rate
            If rate < 0 Then rate = 0

            If verivy = True Then
                zähler = 0
                img_verify(laufwerk, quellpfad & "ucb.img", CStr(ii))
            End If
        Else
            ' File mode needs strictly more free space than masterspeicher; equal space already
            ' fails.
            If freier_speicher(laufwerk) <= masterspeicher Then
                fehler_ = " Memory error"
                RaiseEvent done_4(Me, sprachdatei(25), CStr(ii), rate)
                LOGprint(" - Fehler beim Kopieren :  Zielspeicher zu gering!")
                Exit Sub
            End If
            LOGprint(" - Stick 4 Dateikopie " & quellpfad)
            suche(dir1, ii, laufwerk, quellpfad)
            ' copystop may be set during suche. In that case the volume label, the rate and the
            ' verify are all skipped.
            If copystop = 1 Then
                fehler_ = "cancel"
            Else
                Dim output2 As String
                ' The label is set only after a file copy, never in image mode.
                output2 = SetVolumeLabel(laufwerk, VolumeName)

                rate = timer() - rate
                If rate < 0 Then rate = 0
                ' File verify runs only when the copy left no error, and it restarts the file
                ' counter for the verify pass.
                If verivy = True And fehler_ = "" Then
                    zähler = 0
                    prüfen(dir1, ii, laufwerk, quellpfad)
                End If
            End If
        End If
        ' Other stick numbers are only logged here and raise no done_4 event.
        If fehler_ = "" Then
            LOGprint(" - Stick 4 Kopie fehlerfrei abgeschlossen")
            If ii = 4 Then
                RaiseEvent done_4(Me, sprachdatei(26), CStr(ii), rate)
            End If
        Else
            LOGprint(" - Stick 4 Kopie fehlerhaft : " & fehler_)
            If ii = 4 Then
                RaiseEvent done_4(Me, sprachdatei(25), CStr(ii), rate)
            End If
        End If

        Exit Sub
' Error path: logs the error text and always reports failure, even for a stick number other than
' 4.
L1:
        LOGprint(" - Fehler beim Kopieren : " & Err.Description)
        RaiseEvent done_4(Me, sprachdatei(25), CStr(ii), rate)
    End Sub

    ''' <summary>
    ''' Copies the files of one directory level and then recurses into its subdirectories,
    ''' rebuilding each relative path under laufwerk.
    ''' </summary>
    Sub suche(ByVal dir As System.IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        For Each f As System.IO.FileInfo In dir.GetFiles
            Dim rel_pfad As String
            Dim retryintervall As Integer
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            ' The relative path is the full name minus the length of quellpfad_. For example,
            ' quellpfad_ "C:\m\" and file "C:\m\sub\a.txt" give "sub\a.txt", which becomes
            ' "E:\sub\a.txt" for laufwerk "E:\".
            rel_pfad = Right(f.FullName, Len(f.FullName) - Len(quellpfad_))
            ' Resetting an existing target to Archive only clears ReadOnly and Hidden, so the copy
            ' below can overwrite it.
            If System.IO.File.Exists(laufwerk & rel_pfad) Then
                System.IO.File.SetAttributes(laufwerk & rel_pfad, System.IO.FileAttributes.Archive)
            End If
            retryintervall = 0
' Retry point for CopyFileEx. With copy_anzahl_vorgabe at 3, attempts 1 to 3 loop back, and the
' fourth failure gives "Copy error", so there are copy_anzahl_vorgabe + 1 tries in all.
copy1:

            retryintervall += 1
            If copyformat = 1 Then
                nresult = CopyFileEx(f.FullName, laufwerk & rel_pfad, AddressOf Fortschrittsanzeige, 0, pbcancel, COPY_FILE_RESTARTABLE)

                If nresult = 0 Then
                    If retryintervall > copy_anzahl_vorgabe Then
                        fehler_ = "Copy error"
                        Exit Sub
                    End If
                    GoTo copy1
                End If
            Else
                ' FileCopy has no retry and no progress callback. A failure raises an error that
                ' ends up in p1's L1 handler.
                FileCopy(f.FullName, laufwerk & rel_pfad)
            End If
            ' Only the Hidden and ReadOnly bits are carried over from the source, and they are
            ' added to whatever the copy left on the target.
            Dim datei_orig As New System.IO.FileInfo(f.FullName)
            Dim datei_ziel As New System.IO.FileInfo(laufwerk & rel_pfad)
            If (datei_orig.Attributes And System.IO.FileAttributes.Hidden) <> 0 Then
                datei_ziel.Attributes = datei_ziel.Attributes Or System.IO.FileAttributes.Hidden
            End If
            If (datei_orig.Attributes And System.IO.FileAttributes.ReadOnly) <> 0 Then
                datei_ziel.Attributes = datei_ziel.Attributes Or System.IO.FileAttributes.ReadOnly
            End If
            zähler = zähler + 1
            If ii = 4 Then RaiseEvent refresh_4(Me, CStr(zähler), f.Name, CStr(ii), sprachdatei(24))
        Next

        ' Subdirectories get their attributes copied only when they are newly created. Directories
        ' that already exist keep their current attributes.
        For Each der As System.IO.DirectoryInfo In dir.GetDirectories
            Dim rel_pfad As String
            rel_pfad = Right(der.FullName, Len(der.FullName) - Len(quellpfad_))
            If Not System.IO.Directory.Exists(laufwerk & rel_pfad) Then
                System.IO.Directory.CreateDirectory(laufwerk & rel_pfad)
                Dim dir_orig As New System.IO.DirectoryInfo(der.FullName)
                Dim dir_ziel As New System.IO.DirectoryInfo(laufwerk & rel_pfad)
                If (dir_orig.Attributes And System.IO.FileAttributes.Hidden) <> 0 Then
                    dir_ziel.Attributes = dir_ziel.Attributes Or System.IO.FileAttributes.Hidden
                End If
                If (dir_orig.Attributes And System.IO.FileAttributes.ReadOnly) <> 0 Then
                    dir_ziel.Attributes = dir_ziel.Attributes Or System.IO.FileAttributes.ReadOnly
                End If
            End If
            ' Stops before the next subtree once a nested call has failed or been cancelled. This
            ' check is needed because each nested suche clears fehler_ on entry.
            If fehler_ <> "" Then Exit Sub
            suche(der, ii, laufwerk, quellpfad)

        Next
    End Sub

    ''' <summary>
    ''' Formats the target in laufwerk_. Formatieren reports a wrong file system through fehler_,
    ''' and a runtime error while starting format.com is turned into "format error" plus the error
    ''' text.
    ''' </summary>
    Sub löschen_1()
        On Error GoTo L0
        Dim port As Integer = stick_
        Dim laufwerk As String = laufwerk_
        Formatieren(laufwerk)
        Exit Sub
L0:
        fehler_ = "format error " & Err.Description
    End Sub

    ''' <summary>
    ''' Walks the source tree again, in the same order as suche. It checks that each file exists on
    ''' the target and, when copyformat is 1, compares the contents through CheckFilesEqual. It
    ''' stops at the first failure.
    ''' </summary>
    Sub prüfen(ByVal dir As System.IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        Dim output As String
        fehler_ = ""
        For Each f As System.IO.FileInfo In dir.GetFiles
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            ' The counter advances before the check, so a failure is reported at the count of the
            ' failing file.
            zähler = zähler + 1
            RaiseEvent refresh_4(Me, CStr(zähler), f.Name, CStr(ii), sprachdatei(53))
            Dim rel_pfad As String
            rel_pfad = Right(f.FullName, Len(f.FullName) - Len(quellpfad_))
            ' A missing target file ends the whole verify with a message naming the stick.
            If Not System.IO.File.Exists(laufwerk & rel_pfad) Then
                output = Replace(sprachdatei(31), "&ii&", " " & CStr(ii))

                fehler_ = "Achtung : bei Stick " & CStr(ii) & " wurden nicht alle Daten kopiert!"
                Exit Sub
            Else
                If copyformat = 1 Then
                    ' The Integer result becomes text in fehler_. "0" and "1" count as equal and
                    ' clear it, and any other code is left in fehler_ as the failure.
                    fehler_ = CheckFilesEqual(ii, f.FullName, laufwerk & rel_pfad, True)
                    If fehler_ <> "0" And fehler_ <> "1" Then
                        Exit Sub
                    Else
                        fehler_ = ""
                    End If
                Else
                    ' Without CopyFileEx mode, only existence is checked, which the branch above
                    ' has already confirmed.
                    If Not System.IO.File.Exists(laufwerk & rel_pfad) Then
                        fehler_ = "-1"
                        Exit Sub
                    End If

                End If
            End If
        Next

        ' Stops at the first subtree that reports an error. A nested call clears fehler_ on entry,
        ' so the check comes before each recursion.
        For Each d As System.IO.DirectoryInfo In dir.GetDirectories
            If fehler_ <> "" Then
                Exit Sub
            End If
            prüfen(d, ii, laufwerk, quellpfad)
        Next
    End Sub
    ''' <summary>
    ''' Returns the SHA-512 of a file as upper-case hex, 128 characters. A missing file returns
    ''' "Datei nicht gefunden", and a runtime error jumps to L0 and returns Nothing.
    ''' </summary>
    Function getHash(ByVal input2 As String) As String
        On Error GoTo L0
        If System.IO.File.Exists(input2) = False Then
            Return "Datei nicht gefunden"

        Else
            Dim rsz As Long
            rsz = FileLen(input2)
            Dim oFileStream As System.IO.FileStream
            Dim hash() As Byte
            Dim s1, s3 As String
            s1 = ""
            s3 = ""
            oFileStream = New System.IO.FileStream(input2, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read, 8192)
            Dim oSHA512 As New SHA512Managed()

            ' Compute the hash of the fileStream.
            hash = oSHA512.ComputeHash(oFileStream)

            ' Close the file.
            oFileStream.Close()

            For i As Integer = 0 To hash.Length - 1 ' wandelt wert von byte in hex
                s3 = Hex(hash(i))
                ' Hex drops the leading zero, so it is padded back: byte 10 gives "A" and then
                ' "0A", which keeps every byte at two characters.
                If Len(s3) = 1 Then s3 = "0" & s3
                s1 = s1 + s3
            Next
            Return s1
        End If
L0:
    End Function

    ''' <summary>
    ''' CopyFileEx progress callback, called on the copying thread during each CopyFileEx call.
    ''' </summary>
    Overloads Function Fortschrittsanzeige(ByVal TotalFileSize As Long, ByVal _
    TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal _
    StreamBytesTransferred As Long, ByVal dwStreamNumber As Int32, ByVal _
    dwCallbackReason As Int32, ByVal hSourceFile As Int32, ByVal _
    hDestinationFile As Int32, ByVal lpData As Int32) As Integer
        ' Forwards bytes copied and total size as text, together with the current rate field.
        RaiseEvent refresh_22(Me, CStr(Fix(TotalBytesTransferred)), CStr(TotalFileSize), rate)
    End Function
    ''' <summary>
    ''' Milliseconds since local midnight. For example, 01:02:03.004 gives (3600 + 120 + 3) * 1000 +
    ''' 4 = 3723004. The value drops back to 0 at midnight.
    ''' </summary>
    Function timer() As Long
        Dim t As DateTime
        t = Microsoft.VisualBasic.Now

        Return (t.Hour * 3600 + t.Minute * 60 + t.Second) * 1000 + t.Millisecond
    End Function

    ''' <summary>
    ''' Writes the image through Write_DI after reading sector size and count from ucb.dat and
    ''' checking them against the target drive. Results are reported only through fehler_ and the
    ''' log.
    ''' </summary>
    Public Function img_kopie(ByVal laufwerk As String, ByVal quelle As String, ByVal ii As String)
        Dim zylinder, köpfe, sektoren, partitionsize_ As String
        On Error GoTo L0
        Dim jjj As Long = 0
        ' Fixed file number 13. The error path closes it as well, so a failure while reading does
        ' not leave it open.
        FileOpen(13, quelle & "ucb.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        Dim sektorgrösse, sektoranzahl As Long
        Dim mode As String = LineInput(13)
        Dim sektoranzahlinfo, partitioninfo As String
        Dim partitionnumber As String = LineInput(13)
        Dim sectorsizeinfo As String = LineInput(13)
        Dim sektorgrösseinfo As String = LineInput(13) 'info aus Port-session
        Dim cylinders As String = LineInput(13)
        Dim heads As String = LineInput(13)
        Dim sectors As String = LineInput(13)
        Dim partitionsize As String = LineInput(13)
        Dim partition_offset As String = LineInput(13)
        sektoranzahlinfo = LineInput(13) 'info aus Port-session
        partitioninfo = LineInput(13)
        Dim tmp() As String 'Rückgabe des Splittens
        Dim ausg2 As Boolean
        FileClose(13)
        ' Each info line has the form name=value, and the part after the first "=" is used. For
        ' example, "x=512" gives 512. A line without "=" makes tmp(1) fail and jumps to L0.
        tmp = Split(sektorgrösseinfo, "=")
        sektorgrösse = tmp(1)
        tmp = Split(sektoranzahlinfo, "=")
        sektoranzahl = tmp(1)

        ' Drive index from the letter: "E" has code 69, minus 65 gives 4.
        Dim ausgang As Integer = Asc(laufwerk) - 65
        ausg2 = Get_PDI(ausgang, zylinder, köpfe, sektoren, partitionsize_)

        ' A mismatch stops before anything is written, with both values placed in the message.
        If Val(köpfe) <> sektorgrösse Then
            fehler_ = "Falsches Zielformat  / Stick 4 : " & CStr(sektorgrösse) & " -> " & köpfe
            LOGprint(" - Stick 4 : " & fehler_)
            Exit Function 'das stimmt nicht überein!!!!
        End If
        ' Physical drive 0 is refused before any write.
        If ph_drive_2 = 0 Then
            fehler_ = "Schreibversuch auf Laufwerk 0 - Abbruch "
            Exit Function
        End If
' jjj is 1 after the first attempt, so a failed Write_DI sets fehler_ to "Schreibfehler".
WR_IMG:
        jjj = jjj + 1
        ausg2 = Write_DI(CInt(ii), ph_drive_2, sektorgrösse, sektoranzahl, quelle & "ucb.img")
        If ausg2 = False Then
            If jjj < 1 Then
                GoTo WR_IMG
            Else
                fehler_ = "Schreibfehler"
            End If
        End If
        Exit Function
L0:
        fehler_ = Err.Description
        FileClose(13)
        LOGprint(" - Stick 4 IMG Schreibfehler : " & fehler_)

    End Function
    ''' <summary>
    ''' Builds reference files for the target in a fresh temp\stickN folder under the program
    ''' folder. It then compares Result.Txt and SD_REF.2 there with the copies in quelle. The
    ''' outcome is only in fehler_.
    ''' </summary>
    Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo L0
        fehler_ = ""
        ' Any earlier stickN folder is deleted with its contents, so the compare never sees files
        ' from an older run.
        If Not System.IO.Directory.Exists(System.Windows.Forms.Application.StartupPath & "\temp") Then
            System.IO.Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath & "\Temp")
        End If
        If Not System.IO.Directory.Exists(System.Windows.Forms.Application.StartupPath & "\temp\stick" & CStr(ii)) Then
            System.IO.Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath & "\Temp\stick" & CStr(ii))
        Else
            System.IO.Directory.Delete(System.Windows.Forms.Application.StartupPath & "\Temp\stick" & CStr(ii), True)
            System.IO.Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath & "\Temp\stick" & CStr(ii))
        End If
        ' Struktur returns -1 on success, so any nonzero value counts as OK.
        Dim struktur_ok As Boolean = Struktur(System.Windows.Forms.Application.StartupPath & "\temp\stick" & CStr(ii)) <> 0
        If struktur_ok Then
            ' Passes the character code of the first letter of ziel. For example, "E:\" gives 69.
            struktur_ok = struktur2(Asc(Microsoft.VisualBasic.Left(ziel, 1)))
            If struktur_ok <> True Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & CStr(struktur_ok)
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & CStr(struktur_ok)
            Exit Function
        End If
        ' "0" or "1" count as equal, just as in prüfen. The first mismatch stops before SD_REF.2
        ' is checked.
        fehler_ = CheckFilesEqual(ii, System.Windows.Forms.Application.StartupPath & "\temp\stick" & CStr(ii) & "\Result.Txt", quelle & "Result.Txt", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If
        fehler_ = CheckFilesEqual(ii, System.Windows.Forms.Application.StartupPath & "\temp\stick" & CStr(ii) & "\SD_REF.2", quelle & "SD_REF.2", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler  " & fehler_
            Exit Function
        End If
        Exit Function
L0:
        fehler_ = "Systemfehler : " & Err.Description
    End Function
    ''' <summary>
    ''' Maps the SetFilePath result: 0 gives -1 and anything else gives 0, so callers test for
    ''' nonzero as success.
    ''' </summary>
    Function Struktur(ByVal f As String) As Integer
        Dim error1 As Integer

        error1 = SetFilePath(f)
        If error1 = 0 Then
            Return -1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' True only when CreateStructure returns 0.
    ''' </summary>
    Function struktur2(ByVal f As Byte) As Boolean
        Dim error1 As Integer

        error1 = CreateStructure(f)
        If error1 = 0 Then
            Return True
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Appends the current date and time plus the message to log.txt in the program folder. The
    ''' messages start with " - " to separate them from the date.
    ''' </summary>
    Function LOGprint(ByVal message As String)
        Dim procentz As Long = 0
        On Error GoTo L1
L0:
        ' A fresh file number on each attempt, so a retry does not reuse a number still held from
        ' the failed try.
        FileNR = FreeFile()
        FileOpen(FileNR, System.Windows.Forms.Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.ReadWrite, OpenShare.Shared)
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)
        Exit Function
' On failure the file is closed and the write is tried again. procentz reaches 6 on the sixth
' failure, so there are six attempts in all before the message is dropped.
L1:
        FileClose(FileNR)
        procentz = procentz + 1
        If procentz > 5 Then Exit Function
        Resume L0

    End Function
    ''' <summary>
    ''' Compares ucb.img in ziel with physical drive ph_drive_2 through DirectCompare. The result is
    ''' only in fehler_, and the return value stays 0.
    ''' </summary>
    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo L0
        Dim vergleich As Integer

        fehler_ = ""
        RaiseEvent verify_done_1(Me, sprachdatei(53), CStr(ii))
        vergleich = DirectCompare(ziel & "ucb.img", ph_drive_2, ii)
        ' Only negative results count as failures. Zero and positive values clear fehler_.
        If vergleich < 0 Then

            fehler_ = "verify Fehler : " & CStr(vergleich)

            Exit Function
        Else
            fehler_ = ""
            Exit Function


        End If

L0:
        fehler_ = "Systemfehler : " & Err.Description
        Exit Function
    End Function

    Function LicProtector(ByVal ii As String)

    End Function

    ''' <summary>
    ''' Runs format.com on the target and waits for it to finish. Success is judged afterwards from
    ''' the file system the drive reports, not from the exit code.
    ''' </summary>
    Sub Formatieren(ByVal laufwerk_ As String)
        RaiseEvent refresh_4(Me, CStr(1), "", CStr(4), sprachdatei(79))
        Dim a_string As String = ""
        ' For example, laufwerk "E:\" with FAT32, quick mode, cluster "standard" and label
        ' "MY/STICK" gives "E: /FS:FAT32 /Q /V:MYSTICK /Y".
        a_string = Microsoft.VisualBasic.Left(laufwerk_, 2)
        a_string = a_string & " /FS:" & DriveFormat_system
        If DriveFormat_Quick = True Then a_string = a_string & " /Q"
        If DriveFormat_Cluster <> "standard" Then a_string = a_string & " /A:" & DriveFormat_Cluster
        If Volumename_flag = "0" Then
            a_string = a_string & " /V: "
        Else
            ' Slashes and double quotes are removed from the label so they cannot end the /V
            ' argument or start a new switch.
            a_string = a_string & " /V:" & Replace(Replace(VolumeName, "/", ""), """", "")
        End If
        a_string = a_string & " /Y"

        Dim PMyProcessStartInfo As New ProcessStartInfo("format.com", a_string)
        ' CreateNoWindow only takes effect with UseShellExecute off, so both are set together.
        If formatfenster = False Then
            PMyProcessStartInfo.UseShellExecute = False
            PMyProcessStartInfo.CreateNoWindow = True
        End If
        Dim myProcess As New Process()
        myProcess.StartInfo = PMyProcessStartInfo
        myProcess.Start()
        ' Blocks the calling thread until format.com ends.
        myProcess.WaitForExit()

        ' The drive must report the requested file system afterwards. Otherwise fehler_ is set,
        ' and p1 stops when it sees it.
        If format_check(Microsoft.VisualBasic.Left(laufwerk_, 2)) = False Then
            fehler_ = "format error"
        End If
    End Sub
    ''' <summary>
    ''' True only when the drive's file system name matches DriveFormat_system, ignoring case. Any
    ''' error, such as a drive that is not ready, gives False.
    ''' </summary>
    Private Function format_check(ByVal drv As String) As Boolean
        On Error GoTo L0

        Dim di As System.IO.DriveInfo = New System.IO.DriveInfo(drv)
        Dim userID, privateKey As String
        userID = di.DriveFormat
        privateKey = CType(di.DriveType, String)
        If UCase(DriveFormat_system) = UCase(userID) Then
            Return True
        Else
            Return False
        End If

L0:
        Return False
    End Function
#End Region


#Region "imagedateischreiben"
    ''' <summary>
    ''' Writes the data part of an image file to the raw target device, block by block, after a
    ''' 100-byte header that describes the block layout. Error codes go to fehler_, one per stage:
    ''' 001 and 01 for the target, 02 for the source, 03 to 06 for block writes and reads, 07 for
    ''' runtime errors and 08 for cancel.
    ''' </summary>
    Sub img_schreiben(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo L0
        Dim WRITEcount As Long
        Dim blocklenght As Long
        Dim numbytes As Long
        Dim numbytes2 As Long
        fehler_ = ""
        Dim iso_file As String = quelle
        Dim Zieldrive, zieldrive2, quelldatei As String
        Dim hQ, hZ As Long
        quelldatei = iso_file
        ' "E:\" becomes "\\.\E:", which opens the volume itself instead of a file on it.
        Zieldrive = "\\.\" & Microsoft.VisualBasic.Left(ziel, 2)
        zieldrive2 = quelldatei
        Dim numblock As Long
        Dim Lockcount As Long
        Dim readfehler As Boolean

        Dim input() As Byte
        Dim write_gesamtmenge As Int64
        Dim gesamt_groesse As Int64
        Dim rate2 As Single
        write_gesamtmenge = 0
        ' Opened for read and write with sharing, so the volume lock below decides exclusive
        ' access.
        hZ = CreateFile(Zieldrive, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If hZ = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG Write Error : can not read destination handle")
            CloseHandle(hZ)
            Exit Sub
        End If
        ' The lock is tried up to 10 times, and each failed try is logged.
        Lockcount = 0
LOCKP:
        If LockVolume2(hZ) = False Then
            LOGprint("Port " & port & " - IMG Write Error : can not protect destination drive")
            Lockcount = Lockcount + 1
            If Lockcount < 10 Then GoTo LOCKP
            fehler_ = "01"
            CloseHandle(hZ)
            Exit Sub
        End If
        ' If the source cannot be opened, only the target handle is closed, since it is the only
        ' one open.
        hQ = CreateFile(quelldatei, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If hQ = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG Write Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(hZ)

            Exit Sub
        End If

        ' Reads the 100-byte header. The data stream then starts at offset 100, which the
        ' remainder check below relies on.
        ReDim input(99)

        readfehler = ReadFile(hQ, input, 100, numbytes, IntPtr.Zero)

        WRITEcount = 0
        ' Each field joins the decimal text of 10 bytes and converts the result. For example,
        ' bytes 0,0,0,0,0,0,0,1,2,8 give "0000000128", which is 128. A value beyond the Integer
        ' range raises an error and goes to L0.
        geometry_zlinder = CInt(input(WRITEcount + 0) & input(WRITEcount + 1) & input(WRITEcount + 2) & input(WRITEcount + 3) & input(WRITEcount + 4) & input(WRITEcount + 5) & input(WRITEcount + 6) & input(WRITEcount + 7) & input(WRITEcount + 8) & input(WRITEcount + 9))
        WRITEcount = 10
        geometry_trackzylinder = CInt(input(WRITEcount + 0) & input(WRITEcount + 1) & input(WRITEcount + 2) & input(WRITEcount + 3) & input(WRITEcount + 4) & input(WRITEcount + 5) & input(WRITEcount + 6) & input(WRITEcount + 7) & input(WRITEcount + 8) & input(WRITEcount + 9))
        WRITEcount = 20
        geometry_sekttorencylinder = CInt(input(WRITEcount + 0) & input(WRITEcount + 1) & input(WRITEcount + 2) & input(WRITEcount + 3) & input(WRITEcount + 4) & input(WRITEcount + 5) & input(WRITEcount + 6) & input(WRITEcount + 7) & input(WRITEcount + 8) & input(WRITEcount + 9))
        WRITEcount = 30
        geometry_bytesektoren = CInt(input(WRITEcount + 0) & input(WRITEcount + 1) & input(WRITEcount + 2) & input(WRITEcount + 3) & input(WRITEcount + 4) & input(WRITEcount + 5) & input(WRITEcount + 6) & input(WRITEcount + 7) & input(WRITEcount + 8) & input(WRITEcount + 9))
        ' The loop runs geometry_zlinder times, once per block.
        numblock = geometry_zlinder
        ' Bytes per block is the product of the three other fields. For example, 255 * 63 * 512 =
        ' 8225280.
        blocklenght = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        gesamt_groesse = geometry_zlinder * blocklenght 'numblock
        ' ReDim gives blocklenght + 1 elements, and only blocklenght bytes are requested per read.
        ReDim input(blocklenght)
        RaiseEvent refresh_4(Me, CStr(0), CStr(0), CStr(0), sprachdatei(24))

        Dim zeit As Single = timer()

        ' Counts down from the block count to 1. The logged block index is geometry_zlinder minus
        ' numblock.
        For numblock = numblock To 1 Step -1
            Debug.WriteLine(numblock)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG Write canceled")
                fehler_ = "08"
                CloseHandle(hZ)
                CloseHandle(hQ)
                Exit Sub
            End If
            ' The file and the device both advance their own positions, so block n of the image
            ' lands at offset n * blocklenght on the device.
            readfehler = ReadFile(hQ, input, blocklenght, numbytes, IntPtr.Zero)
            If readfehler = True And numbytes <> 0 Then
                readfehler = WriteFile(hZ, input, numbytes, numbytes2, IntPtr.Zero)
                rate2 = timer()
                If readfehler = False And numbytes <> numbytes2 Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write all data from numblock: " & CStr(geometry_zlinder - numblock) & "/" & CStr(geometry_sekttorencylinder))
                    fehler_ = "03"
                    CloseHandle(hZ)
                    CloseHandle(hQ)

                    Exit Sub
                Else
                    write_gesamtmenge = write_gesamtmenge + numbytes
                    ' Progress is sent with Form1 as the sender and only once the millisecond
                    ' clock has moved past zeit.
                    If rate2 - zeit <> 0 Then RaiseEvent refresh_22(Form1, CStr(write_gesamtmenge), gesamt_groesse, CInt(zeit))
                    RaiseEvent refresh_4(Me, CStr(0), CStr(0), CStr(0), sprachdatei(24))
                End If
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read all Data : numblck: " & CStr(geometry_zlinder - numblock) & "/" & CStr(geometry_sekttorencylinder))
                fehler_ = "04"
                CloseHandle(hZ)
                CloseHandle(hQ)

                Exit Sub
            End If
        Next
        ' Writes any bytes left after the full blocks. For example, a file of 100 + 2 * 8225280 +
        ' 4096 bytes with 2 blocks leaves 4096.
        If write_gesamtmenge < FileLen(quelle) - 100 Then
            blocklenght = FileLen(quelle) - write_gesamtmenge - 100
            ReDim input(blocklenght)
            Debug.WriteLine("Restblock: " & CStr(blocklenght))
            zeit = timer()
            readfehler = ReadFile(hQ, input, blocklenght, numbytes, IntPtr.Zero)
            rate2 = timer()
            If readfehler = True And numbytes <> 0 Then
                zeit = timer()
                readfehler = WriteFile(hZ, input, numbytes, numbytes2, IntPtr.Zero)
                rate2 = timer()
                If readfehler = False And numbytes <> numbytes2 Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write last sector")
                    fehler_ = "05"
                    CloseHandle(hZ)
                    CloseHandle(hQ)
                    Exit Sub
                Else
                    write_gesamtmenge = write_gesamtmenge + numbytes
                    If rate2 - zeit <> 0 Then RaiseEvent refresh_22(Form1, CStr(write_gesamtmenge), gesamt_groesse, CInt(numbytes / 1024 / 1024 / ((rate2 - zeit) / 1000)))
                End If
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(hZ)
                CloseHandle(hQ)
                Exit Sub
            End If
        End If
        ' Buffers are flushed before the dismount, so all data has reached the device before the
        ' volume is released.
        readfehler = FlushFileBuffers(hZ)
        DismountVolume(hZ)
        UnlockVolume(hZ)
        CloseHandle(hZ)
        CloseHandle(hQ)
        ' Zeroed so that the error handler does not close these handles a second time.
        hZ = 0 : hQ = 0

        RaiseEvent refresh_4(Me, CStr(0), CStr(0), CStr(0), sprachdatei(20))

        Exit Sub

' Closes only the handles that are still open and reports the byte count reached before the error.
L0:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        If hZ <> 0 Then CloseHandle(hZ)
        If hQ <> 0 Then CloseHandle(hQ)
        RaiseEvent refresh_4(Me, CStr(0), CStr(write_gesamtmenge), CStr(0), "err=" & Err.Description)

    End Sub

    ''' <summary>
    ''' Reads the image file and the raw device in step and compares each block with vergleichen. It
    ''' uses the same header parsing, block size and remainder rule as img_schreiben. The error
    ''' codes match it, plus 032 for short device reads and 033 or 055 for differing data.
    ''' </summary>
    Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo L0
        Dim WRITEcount As Long
        Dim blocklenght As Long
        Dim numbytes As Long
        Dim numbytes2 As Long
        fehler_ = ""
        Dim iso_file As String = quelle
        Dim Zieldrive, zieldrive2, quelldatei As String
        Dim hQ, hZ As Long
        quelldatei = iso_file
        Zieldrive = "\\.\" & Microsoft.VisualBasic.Left(ziel, 2)
        zieldrive2 = quelldatei
        Dim numblock As Long
        Dim readfehler As Boolean

        Dim input() As Byte
        Dim input_buffer() As Byte
        Dim gesamt_groesse As Int64
        Dim verifysize As Int64
        Dim rate2 As Single
        verifysize = 0
        ' The device is opened fresh, so reading starts at offset 0, where img_schreiben began
        ' writing.
        hZ = CreateFile(Zieldrive, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If hZ = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(hZ)
            Exit Sub
        End If

        ' Unlike the write, the lock is tried only once here.
        If LockVolume2(hZ) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(hZ)
            Exit Sub
        End If

        hQ = CreateFile(quelldatei, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If hQ = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(hZ)
            Exit Sub
        End If

        ' Skips the 100-byte header so that the file position matches device offset 0.
        ReDim input(99)

        readfehler = ReadFile(hQ, input, 100, numbytes, IntPtr.Zero)
        WRITEcount = 0
        geometry_zlinder = CInt(input(WRITEcount + 0) & input(WRITEcount + 1) & input(WRITEcount + 2) & input(WRITEcount + 3) & input(WRITEcount + 4) & input(WRITEcount + 5) & input(WRITEcount + 6) & input(WRITEcount + 7) & input(WRITEcount + 8) & input(WRITEcount + 9))
        WRITEcount = 10
        geometry_trackzylinder = CInt(input(WRITEcount + 0) & input(WRITEcount + 1) & input(WRITEcount + 2) & input(WRITEcount + 3) & input(WRITEcount + 4) & input(WRITEcount + 5) & input(WRITEcount + 6) & input(WRITEcount + 7) & input(WRITEcount + 8) & input(WRITEcount + 9))
        WRITEcount = 20
        geometry_sekttorencylinder = CInt(input(WRITEcount + 0) & input(WRITEcount + 1) & input(WRITEcount + 2) & input(WRITEcount + 3) & input(WRITEcount + 4) & input(WRITEcount + 5) & input(WRITEcount + 6) & input(WRITEcount + 7) & input(WRITEcount + 8) & input(WRITEcount + 9))
        WRITEcount = 30
        geometry_bytesektoren = CInt(input(WRITEcount + 0) & input(WRITEcount + 1) & input(WRITEcount + 2) & input(WRITEcount + 3) & input(WRITEcount + 4) & input(WRITEcount + 5) & input(WRITEcount + 6) & input(WRITEcount + 7) & input(WRITEcount + 8) & input(WRITEcount + 9))
        ' The same layout as the write: geometry_zlinder blocks of blocklenght bytes each.
        numblock = geometry_zlinder
        blocklenght = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        gesamt_groesse = geometry_zlinder * blocklenght 'numblock
        ' Both buffers have the same size, so vergleichen compares them element for element,
        ' including the extra last element.
        ReDim input(blocklenght)
        ReDim input_buffer(blocklenght)
        RaiseEvent refresh_4(Me, CStr(0), CStr(0), CStr(0), sprachdatei(16))

        Dim zeit As Single = timer()
        ' Each block is read from the file first, and then the same number of bytes is read from
        ' the device.
        For numblock = numblock To 1 Step -1
            System.Diagnostics.Debug.WriteLine(numblock)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(hZ)
                CloseHandle(hQ)
                Exit Sub
            End If

            readfehler = ReadFile(hQ, input, blocklenght, numbytes, IntPtr.Zero)
            If readfehler = True And numbytes <> 0 Then
                ' A short read from the device counts as failure 032 before any compare is done.
                readfehler = ReadFile(hZ, input_buffer, numbytes, numbytes2, IntPtr.Zero)
                rate2 = timer()
                If readfehler = False Or numbytes <> numbytes2 Then

                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & CStr(geometry_zlinder - numblock) & "/" & CStr(geometry_sekttorencylinder))
                    fehler_ = "032"
                    CloseHandle(hZ)
                    CloseHandle(hQ)

                    Exit Sub
                End If
                ' The first block that differs stops the verify, and its index is logged.
                If vergleichen(input, input_buffer) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & CStr(geometry_zlinder - numblock) & "/" & CStr(geometry_sekttorencylinder))
                    fehler_ = "033"
                    CloseHandle(hZ)
                    CloseHandle(hQ)
                    Exit Sub
                End If
                verifysize = verifysize + numbytes
                If rate2 - zeit <> 0 Then RaiseEvent img_verify_response1(Form1, port, verifysize, gesamt_groesse, sprachdatei(53), CInt(zeit))
            Else

                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & CStr(geometry_zlinder - numblock) & "/" & CStr(geometry_sekttorencylinder))
                fehler_ = "04"
                CloseHandle(hZ)
                CloseHandle(hQ)

                Exit Sub
            End If

        Next
        ' The tail after the full blocks is read and compared in the same way as the write's last
        ' block.
        If verifysize < FileLen(quelle) - 100 Then
            blocklenght = FileLen(quelle) - verifysize - 100
            System.Diagnostics.Debug.WriteLine("Restblock: " & CStr(blocklenght))
            ReDim input(blocklenght)
            ReDim input_buffer(blocklenght)

            zeit = timer()
            readfehler = ReadFile(hQ, input, blocklenght, numbytes, IntPtr.Zero)
            rate2 = timer()
            If readfehler = True And numbytes <> 0 Then
                zeit = timer()
                readfehler = ReadFile(hZ, input_buffer, numbytes, numbytes2, IntPtr.Zero)
                rate2 = timer()
                If readfehler = False Or numbytes <> numbytes2 Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(hZ)
                    CloseHandle(hQ)
                    Exit Sub
                End If
                If vergleichen(input, input_buffer) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    CloseHandle(hZ)
                    CloseHandle(hQ)
                    Exit Sub
                End If
                verifysize = verifysize + numbytes
                If rate2 - zeit <> 0 Then RaiseEvent img_verify_response1(Form1, port, verifysize, gesamt_groesse, sprachdatei(53), CInt(zeit))
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(hZ)
                CloseHandle(hQ)

                Exit Sub
            End If
        End If
        ' Nothing was written, so there is no flush; the volume is dismounted and unlocked before
        ' the handles close.
        DismountVolume(hZ)
        UnlockVolume(hZ)
        CloseHandle(hZ)
        CloseHandle(hQ)
        hZ = 0 : hQ = 0
        RaiseEvent refresh_4(Me, CStr(0), CStr(0), CStr(0), sprachdatei(20))

        Exit Sub
L0:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        If hZ <> 0 Then CloseHandle(hZ)
        If hQ <> 0 Then CloseHandle(hQ)
        RaiseEvent refresh_4(Me, CStr(0), CStr(verifysize), CStr(0), "err=" & Err.Description)

    End Sub
#End Region

    ''' <summary>
    ''' Byte-by-byte equality. For example, {1,2,3} against {1,2,4} returns False at index 2, and
    ''' two empty arrays return True because the loop does not run.
    ''' </summary>
    Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean
        Dim i, anz As Integer
        ' Arrays of different lengths are never equal, so the element loop can index both arrays
        ' safely.
        If array01.Length <> array02.Length Then Return False
        anz = array01.Length - 1
        For i = 0 To anz
            If array01(i) <> array02(i) Then Return False
        Next
        Return True
    End Function
End Class
