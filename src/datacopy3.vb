' Copies a master source to one target drive and optionally verifies the result, reporting
' progress and outcome through events. p1 is the entry point. It reads public fields set
' beforehand (dir1_, quellpfad_, laufwerk_, stick_, lösch, verivy), runs a write test, optionally
' formats, and then takes one of two paths. It writes a raw image with img_schreiben and checks it
' with img_verify, or it copies the tree file by file with suche and checks it with prüfen. Every
' step reports failure through the shared fehler_ string, which steps clear at their start and
' callers test afterwards; an empty value means success.
Imports System.Threading
Public Class datacopy3


#Region "Variablen"
    Public WithEvents RAWimage1 As RAWmode_Port1

    ''' <summary>
    ''' Access, share and creation values passed to CreateFile when img_schreiben and img_verify
    ''' open the raw volume and the image file; INVALID_HANDLE_VALUE is the -1 result that marks a
    ''' failed open.
    ''' </summary>
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = 1
    Private Const FILE_SHARE_WRITE As Integer = 2
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const OPEN_EXISTING As Integer = 3

    ''' <summary>
    ''' Geometry taken from the 100-byte image header. geometry_zlinder is the number of blocks to
    ''' transfer, and the product of the other three is the size of one block in bytes.
    ''' </summary>
    Dim geometry_zlinder As Int64
    Dim geometry_trackzylinder As Int64
    Dim geometry_sekttorencylinder As Int64
    Dim geometry_bytesektoren As Int64

    Dim geometry_zlinder2 As Int64
    Dim geometry_trackzylinder2 As Int64
    Dim geometry_sekttorencylinder2 As Int64
    Dim geometry_bytesektoren2 As Int64

    Private Const IOCTL_DISK_GET_DRIVE_GEOMETRY As Integer = &H70000

    ''' <summary>
    ''' Inputs the caller fills in before calling p1. quellpfad_ is the source root whose length is
    ''' cut from each full path to get the relative path, laufwerk_ is the target root, and stick_
    ''' is the port number as text.
    ''' </summary>
    Public dir1_ As System.IO.DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String

    ''' <summary>
    ''' zähler counts processed files and is reset before each copy or verify pass. lösch = 1
    ''' requests formatting first. rate holds a start timestamp from timer and is then turned into
    ''' elapsed milliseconds.
    ''' </summary>
    Public zähler As Int64
    Public lösch As Int64
    Public rate As Int64
    ''' <summary>
    ''' Physical drive number handed to Write_DI and DirectCompare; img_kopie refuses to write when
    ''' it is 0.
    ''' </summary>
    Public ph_drive_2 As Integer
    ''' <summary>
    ''' When True, p1 runs a verify pass after a copy.
    ''' </summary>
    Public verivy As Boolean
    Public lic_meldung As String
    Public master_ As String
    ''' <summary>
    ''' Shared error text. Empty means success; the steps below fill it with a message or a short
    ''' code naming the step that failed.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' File number reused by LOGprint for each log append.
    ''' </summary>
    Public FileNR As Integer
#End Region

#Region "Events"
    ''' <summary>
    ''' refresh_3 reports per-file or per-phase status, refresh_22 reports bytes transferred against
    ''' a total, and done_3 reports the final result of p1 together with the measured rate.
    ''' </summary>
    Public Event refresh_3(obj As Object, zähler As String, datei As String, ii As String, status As String)
    Public Event refresh_22(obj As Object, wert As String, wertmax As String, rate As Integer)
    Public Event verivy_11(obj As Object, port As String, meldung As String)
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Integer)
    Public Event done_1(obj As Object, result As String, ii As String, rate As Integer)
    Public Event done_2(obj As Object, result As String, ii As String, rate As Integer)
    Public Event done_3(obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_4(obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_5(obj As Object, result As String, ii As String, rate As Integer)
    Public Event done_6(obj As Object, result As String, ii As String, rate As Integer)
    Public Event done_7(obj As Object, result As String, ii As String, rate As Integer)
    Public Event done_8(obj As Object, result As String, ii As String, rate As Integer)
    Public Event done_9(obj As Object, result As String, ii As String, rate As Integer)
    Public Event done_10(obj As Object, result As String, ii As String, rate As Integer)
    Public Event verify_done_1(obj As Object, result As String, ii As String)
    Public Event done(obj As Object, result As String, ii As String)
#End Region

#Region "Standard Funktionen"
    '-- Funktionsdekleration : WINAPI ---------------------------------------------------------
    Declare Function GetLastError Lib "kernel32" () As Integer
    '---------------------------------------------------------------------------------------------------
    Private Declare Function SetFilePointerEx Lib "kernel32" (ByVal hDevice As IntPtr, ByVal ToMove As Int64, ByRef lpnewBuffer As IntPtr, ByVal MoveMethode As Int64) As Boolean
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    'Referenzfunktionen
    <System.Runtime.InteropServices.DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    ''' <summary>
    ''' Called by struktur2 with the character code of the target drive letter; a result of 0 counts
    ''' as success there.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function

    'Stickfunktionen
    Private Declare Ansi Function DirectCompare Lib "oem_usb_support.dll" Alias "DirectCompare" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    Private Declare Ansi Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    ''' <summary>
    ''' img_kopie uses this to read drive parameters, comparing the second output value with the
    ''' sector size from ucb.dat.
    ''' </summary>
    Private Declare Ansi Function Get_PDI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean

    Private Declare Ansi Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    ''' <summary>
    ''' Raw write used by img_kopie with the port, physical drive, sector size, sector count and
    ''' image path; False means failure.
    ''' </summary>
    Private Declare Ansi Function Write_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal sektorgrösse As Integer, ByVal sektoranzahl As Integer, ByVal quelle As String) As Boolean

    ''' <summary>
    ''' Both prüfen and prüfen_img_ref accept a result of 0 or 1 and treat any other value as a
    ''' verify failure, keeping the number in fehler_.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
#End Region

#Region "Copy und Verify Funktionen"
    ''' <summary>
    ''' ANSI CopyFileEx with a progress callback; a return of 0 means the copy failed, which suche
    ''' uses to trigger a retry.
    ''' </summary>
    Private Declare Function CopyFileEx Lib "kernel32.dll" Alias "CopyFileExA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As Fortschritt, ByVal lpData As Integer, ByRef pbcancel As Long, ByVal dwCopyFlags As Integer) As Integer
    ''' <summary>
    ''' Lets an interrupted copy be resumed from where it stopped instead of starting over.
    ''' </summary>
    Const COPY_FILE_RESTARTABLE As Integer = &H2
    ''' <summary>
    ''' Passed by reference as the cancel flag of CopyFileEx. Shown code never sets it, so
    ''' cancellation goes through copystop, which is checked between files.
    ''' </summary>
    Private pbcancel As Long
    Private nresult As Long
#End Region

#Region "Volume Label kopieren"
    ''' <summary>
    ''' p1 applies VolumeName to the target after a file-by-file copy; the nonzero or zero result is
    ''' only stored, not checked.
    ''' </summary>
    Declare Function SetVolumeLabel Lib "kernel32.dll" Alias "SetVolumeLabelA" (ByVal lpRootPathName As String, ByVal lpVolumeName As String) As Long
#End Region

#Region "copy job1"
    ''' <summary>
    ''' Runs one complete job for the current target. It runs the write test and optional format,
    ''' picks image or file mode, measures elapsed time into rate, optionally verifies, and finally
    ''' logs and raises done_3 with the success or failure text.
    ''' </summary>
    Public Sub p1()

        ' Runtime errors here, including those raised inside suche or FileCopy, which have no
        ' handler of their own, land at fehler01. That handler logs the error and reports failure
        ' through done_3.
        On Error GoTo fehler01
        Dim dir1 As System.IO.DirectoryInfo = dir1_
        ' stick_ is text converted implicitly; non-numeric text raises an error and ends up at
        ' fehler01.
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        Dim rückmeldung As String
        zähler = 0
        Dim quellpfad As String = quellpfad_
        Dim löschen As Int64 = lösch

        fehler_ = ""

        ' Stop before anything is formatted or copied when the target cannot be written.
        If schreibtest(laufwerk) = False Then
            LOGprint(" - Stick " & ii & " Kopie fehlerhaft : Der Zugriff auf den Datenträger ist nicht möglich - write protect")
            RaiseEvent done_3(Me, sprachdatei(25), ii, rate)
            Exit Sub
        End If
        ' Formatting runs before any copy. löschen_1 reports failure only through fehler_, so it
        ' is tested right after the call.
        If löschen = 1 Then löschen_1()
        If fehler_ <> "" Then
            LOGprint(" - Stick " & ii & " Kopie fehlerhaft : " & fehler_)
            RaiseEvent done_3(Me, sprachdatei(25), ii, rate)
            Exit Sub
        End If
        ' Start stamp in milliseconds since midnight; it is replaced by the elapsed time once
        ' copying ends.
        rate = timer()
        Debug.WriteLine("3. " & ph_drive_2)
        ' Image mode is chosen only when both ucb.img and ucb.info exist in the source root;
        ' otherwise the directory tree is copied file by file.
        If System.IO.File.Exists(quellpfad & "ucb.img") = True And System.IO.File.Exists(quellpfad & "ucb.info") = True Then
            LOGprint(" - Stick " & ii & " Imagekopie " & quellpfad)
            img_schreiben(laufwerk, quellpfad & "ucb.img", ii)
            ' timer restarts at midnight, so a job that crosses it gives a negative difference.
            ' For example, a start of 86 399 000 and an end of 500 give a negative value, which is
            ' clamped to 0.
            rate = timer() - rate
            If rate < 0 Then rate = 0

            If verivy Then

                ' The counter is reset so the verify pass counts from 1 again.
                zähler = 0
                img_verify(laufwerk, quellpfad & "ucb.img", ii)

            End If

        Else
            ' File mode needs free space strictly greater than masterspeicher; an exactly equal
            ' amount also aborts.
            If freier_speicher(laufwerk) <= masterspeicher Then
                fehler_ = " Memory error"
                RaiseEvent done_3(Me, sprachdatei(25), ii, rate)
                LOGprint(" - Fehler beim Kopieren :  Zielspeicher zu gering!")
                Exit Sub
            End If

            LOGprint(" - Stick 3 Dateikopie " & quellpfad)

            suche(dir1, ii, laufwerk, quellpfad)

            ' copystop can be set while suche runs; the cancel is recorded as an error so the
            ' final branch reports failure.
            If copystop = 1 Then
                fehler_ = "cancel"

            Else
                rückmeldung = SetVolumeLabel(laufwerk, VolumeName)
                rate = timer() - rate

                If rate < 0 Then rate = 0
                ' Verify runs only when the copy itself left no error, because prüfen clears
                ' fehler_ at its start and would hide a copy failure.
                If verivy And fehler_ = "" Then
                    zähler = 0
                    prüfen(dir1, ii, laufwerk, quellpfad)
                End If
            End If

        End If

        ' On this final branch done_3 is raised only for port 3, while the early exits above raise
        ' it for any port.
        If fehler_ = "" Then
            LOGprint(" - Stick 3 Kopie fehlerfrei abgeschlossen")

            If ii = 3 Then RaiseEvent done_3(Me, sprachdatei(26), ii, rate)

        Else
            LOGprint(" - Stick 3 Kopie fehlerhaft : " & fehler_)
            If ii = 3 Then RaiseEvent done_3(Me, sprachdatei(25), ii, rate)
        End If
        Exit Sub
fehler01:
        LOGprint(" - Fehler beim Kopieren : " & Err.Description)
        RaiseEvent done_3(Me, sprachdatei(25), ii, rate)
        Exit Sub
    End Sub
#End Region

#Region "suche REF"
    ''' <summary>
    ''' Recursively copies the files of dir and then its subdirectories to the same relative path
    ''' under laufwerk. It stops at the first cancel or copy error, leaving the reason in fehler_
    ''' for p1.
    ''' </summary>
    Public Sub suche(ByVal dir As System.IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)

        Dim i As Integer

        ' Each recursion level clears fehler_. The loop below therefore checks it after every
        ' child call so that an error from a deeper level is not overwritten.
        fehler_ = ""

        Dim files As System.IO.FileInfo() = dir.GetFiles()
        Dim file As System.IO.FileInfo
        Dim dest_, quell_ As String
        Dim file_ As String

        For Each file In files
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If

            ' Relative path is the full name minus the length of quellpfad_. For example, with
            ' quellpfad_ "D:\master\" (10 chars), "D:\master\a\b.txt" (17 chars) gives the right 7
            ' chars "a\b.txt", and with laufwerk "E:\" the target becomes "E:\a\b.txt".
            file_ = Right(file.FullName, Len(file.FullName) - Len(quellpfad_))

            ' Setting the attributes to Archive alone clears ReadOnly and Hidden on an existing
            ' target file so that it can be overwritten.
            If System.IO.File.Exists(laufwerk & file_) Then System.IO.File.SetAttributes(laufwerk & file_, System.IO.FileAttributes.Archive)
            i = 0
Label_1:
            i = i + 1
            ' With copyformat 1 a failed CopyFileEx is retried. Attempt i fails for good only when
            ' i exceeds copy_anzahl_vorgabe, so a limit of 2 allows attempts 1, 2 and 3 before
            ' "Copy error" is set.
            If copyformat = 1 Then
                nresult = CopyFileEx(file.FullName, laufwerk & file_, New Fortschritt(AddressOf Fortschrittsanzeige), 0, pbcancel, COPY_FILE_RESTARTABLE)
                If nresult = 0 Then
                    If i > copy_anzahl_vorgabe Then
                        fehler_ = "Copy error"
                        Exit Sub
                    Else
                        GoTo Label_1
                    End If
                End If
            Else
                ' Plain copy with no retry; a failure raises an error that reaches the handler in
                ' p1.
                FileCopy(file.FullName, laufwerk & file_)
            End If

            ' Hidden and ReadOnly are carried over only after the copy, because a ReadOnly target
            ' could not have been written. Other source attributes are not transferred.
            Dim dateiInfo As New System.IO.FileInfo(file.FullName)
            Dim dateiInfo2 As New System.IO.FileInfo(laufwerk & file_)
            If ((dateiInfo.Attributes And System.IO.FileAttributes.Hidden) <> 0) Then
                dateiInfo2.Attributes = dateiInfo2.Attributes Or System.IO.FileAttributes.Hidden
            End If
            If ((dateiInfo.Attributes And System.IO.FileAttributes.ReadOnly) <> 0) Then
                dateiInfo2.Attributes = dateiInfo2.Attributes Or System.IO.FileAttributes.ReadOnly
            End If

            zähler = zähler + 1

            ' Per-file progress is raised only for port 3, with zähler as the running count.
            If ii = 3 Then RaiseEvent refresh_3(Me, zähler, file.Name, ii, sprachdatei(24))
        Next

        ' Subdirectories are handled after all files of the current level. A missing target
        ' directory is created and given the source's Hidden and ReadOnly flags, while an existing
        ' one keeps its attributes.
        Dim subdirs() As System.IO.DirectoryInfo = dir.GetDirectories()
        Dim dir__ As System.IO.DirectoryInfo

        For Each dir__ In subdirs
            file_ = Right(dir__.FullName, Len(dir__.FullName) - Len(quellpfad_))


            If Not System.IO.Directory.Exists(laufwerk & file_) Then
                System.IO.Directory.CreateDirectory(laufwerk & file_)
                Dim dateiInfo As New System.IO.DirectoryInfo(dir__.FullName)
                Dim dateiInfo2 As New System.IO.DirectoryInfo(laufwerk & file_)
                If ((dateiInfo.Attributes And System.IO.FileAttributes.Hidden) <> 0) Then
                    dateiInfo2.Attributes = dateiInfo2.Attributes Or System.IO.FileAttributes.Hidden
                End If
                If ((dateiInfo.Attributes And System.IO.FileAttributes.ReadOnly) <> 0) Then
                    dateiInfo2.Attributes = dateiInfo2.Attributes Or System.IO.FileAttributes.ReadOnly
                End If
            End If
            ' Stops recursion once a file error has been recorded at this level or below.
            If fehler_ <> "" Then Exit Sub
            suche(dir__, ii, laufwerk, quellpfad)
        Next
    End Sub
#End Region

#Region " löschen REF"
    ''' <summary>
    ''' Formats laufwerk_ through Formatieren. A runtime error becomes "format error" in fehler_,
    ''' and Formatieren sets the same text itself when the resulting file system does not match.
    ''' </summary>
    Public Sub löschen_1()
        On Error GoTo fehler01
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_

        Formatieren(laufwerk)

        Exit Sub
fehler01:
        fehler_ = "format error"
    End Sub
#End Region

#Region "Prüfen REF"
    ''' <summary>
    ''' Recursively checks that every source file exists under laufwerk at its relative path. With
    ''' copyformat 1 it also compares contents through CheckFilesEqual. It stops at the first
    ''' cancel, missing file or mismatch, leaving the reason in fehler_.
    ''' </summary>
    Public Sub prüfen(ByVal dir As System.IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, quellpfad As String)

        fehler_ = ""
        Dim file_, dest_ As String

        For Each file In dir.GetFiles()
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            ' The counter and the refresh_3 event advance before the check, so the count includes
            ' the file that may fail.
            zähler = zähler + 1

            RaiseEvent refresh_3(Me, zähler, file.Name, ii, sprachdatei(53))

            file_ = Right(file.FullName, Len(file.FullName) - Len(quellpfad_))

            ' A missing target file ends the whole verify with a message naming the port.
            If System.IO.File.Exists(laufwerk & file_) = False Then
                dest_ = Replace(sprachdatei(31), "&ii&", " " & ii)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!"


                Exit Sub
            End If

            If copyformat = 1 Then
                ' The integer result is stored as text in fehler_; "0" and "1" are accepted and
                ' cleared, and any other code stays in fehler_ and ends the verify.
                fehler_ = CheckFilesEqual(ii, file.FullName, laufwerk & file_, True)

                If fehler_ <> "0" And fehler_ <> "1" Then
                    Exit Sub
                Else
                    fehler_ = ""
                End If
            Else
                If System.IO.File.Exists(laufwerk & file_) = False Then
                    fehler_ = "-1"
                    Exit Sub
                End If
            End If

        Next

        ' Subdirectories are visited only after all files of this level passed; recursion stops as
        ' soon as a child leaves an error.
        Dim subdirs2() As System.IO.DirectoryInfo = dir.GetDirectories()

        For Each dir__ As System.IO.DirectoryInfo In subdirs2
            If fehler_ <> "" Then Exit Sub
            prüfen(dir__, ii, laufwerk, quellpfad)
        Next
    End Sub
#End Region

#Region "SHA512 Hash"
    ''' <summary>
    ''' Returns the SHA-512 of a file as uppercase hex, two characters per byte, so 128 characters
    ''' in all. A missing file returns a fixed message instead. On a runtime error the function
    ''' exits without assigning a result, so callers get Nothing.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String

        On Error GoTo fehler
        Dim datei As String = input2
        Dim dw As Long = 0
        If System.IO.File.Exists(datei) = False Then Return "Datei nicht gefunden"
        Dim grösse As Long = FileLen(datei)
        Dim hash() As Byte
        Dim shaM As New Security.Cryptography.SHA512Managed
        Dim filestream1b As System.IO.FileStream
        Dim hashstring, zwischenwert As String
        hashstring = ""
        zwischenwert = ""
        ' The first open is closed at once and acts as a check that the file can be opened for
        ' reading with read sharing; a failure jumps to the handler.
        filestream1b = New System.IO.FileStream(datei, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
        filestream1b.Close()
        filestream1b = New System.IO.FileStream(datei, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read, 8192)
        hash = shaM.ComputeHash(filestream1b)
        filestream1b.Close()
        For i As Integer = 0 To hash.Length - 1
            zwischenwert = Hex(hash(i))
            ' Hex drops leading zeros, so a byte of 10 gives "A", which is padded to "0A" to keep
            ' two characters per byte.
            If Len(zwischenwert) = 1 Then zwischenwert = "0" & zwischenwert
            hashstring += zwischenwert
        Next
        getHash = hashstring
        Exit Function
fehler:
    End Function
#End Region

#Region "Fortschrittsanzeige"
    ''' <summary>
    ''' Progress callback for CopyFileEx in suche. It forwards the bytes copied so far and the file
    ''' size through refresh_22 and returns 0, which tells CopyFileEx to continue.
    ''' </summary>
    Function Fortschrittsanzeige(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
        RaiseEvent refresh_22(Me, Fix(TotalBytesTransferred), TotalFileSize, rate)
        Fortschrittsanzeige = 0
    End Function
#End Region

#Region "timer"
    ''' <summary>
    ''' Milliseconds since midnight. For example, 13:05:07.250 gives (13*3600 + 5*60 + 7) * 1000 +
    ''' 250 = 47 107 250. The value starts again at 0 each midnight.
    ''' </summary>
    Function timer() As Long
        Dim t As DateTime = Now()
        timer = (t.Hour * 3600 + t.Minute * 60 + t.Second) * 1000 + t.Millisecond
    End Function
#End Region

#Region "IMG Copy funktion for ucb"
    Function img_kopie(ByVal laufwerk As String, ByVal quelle As String, ByVal ii As String)
        On Error GoTo fehler00
        Dim sektoranzahl As Int64 = 0
        FileOpen(12, quelle & "ucb.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        Dim Model As String = LineInput(12)
        Dim grösse As String = LineInput(12)
        Dim NOsektoren As String = LineInput(12)
        Dim bytesektoren As String = LineInput(12)
        Dim Jahr As String = LineInput(12)
        Dim Monat As String = LineInput(12)
        Dim Tag As String = LineInput(12)
        Dim Stunde As String = LineInput(12)
        Dim minuten As String = LineInput(12)
        Dim bytesektoren_ As String = LineInput(12)
        Dim NOsektoren_ As String = LineInput(12)
        FileClose(12)
        Dim array1() As String
        array1 = Split(bytesektoren, "=")
        Dim bytegröße As Int64 = array1(1)
        array1 = Split(bytesektoren_, "=")
        Dim sektorgröße As Int64 = array1(1)

        GoTo weiter01

fehler00:
        FileClose(12)
        fehler_ = Err.Description
        LOGprint(" - Stick 3 IMG Schreibfehler : " & fehler_)
        Exit Function
weiter01:
        Dim test As Boolean
        Dim max, max1, max2, anbieter As String
        ' Drive letters map to indices from 0, so "E:\" gives Asc("E") - Asc("A") = 4.
        test = Get_PDI(Asc(laufwerk) - Asc("A"), max, max1, max2, anbieter)

        Dim i_ As Integer = 0

        ' Writing is refused when the sector size reported for the drive differs from the one
        ' recorded with the image.
        If Val(max1) <> bytegröße Then
            fehler_ = "Falsches Zielformat  / Stick 3 : " & bytegröße & " -> " & max1
            LOGprint(" - Stick 3 : " & fehler_)
            Exit Function
        End If
        If ph_drive_2 = 0 Then
            fehler_ = "Schreibversuch auf Laufwerk 0 - Abbruch "
            Exit Function
        End If
Label222:
        i_ = i_ + 1
        test = Write_DI(ii, ph_drive_2, bytegröße, sektorgröße, quelle & "ucb.img")
        If test = False Then
            If i_ < 1 Then GoTo Label222
            fehler_ = "Schreibfehler"
        End If

    End Function
#End Region

#Region "Referenzprüfungen"
    ''' <summary>
    ''' Rebuilds the reference structure of drive ziel into a fresh temp\stick&lt;ii&gt; folder
    ''' under the program directory, then compares Result.Txt and SD_REF.2 there with the copies in
    ''' quelle. Any step that fails leaves its message in fehler_.
    ''' </summary>
    Function prüfen_img_ref(
                            ByVal ii As Integer,
                            ByVal ziel As String,
                            ByVal quelle As String) As Integer

        On Error GoTo fehler
        fehler_ = ""

        If Not System.IO.Directory.Exists(Application.StartupPath & "\temp") Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If

        ' An existing per-port folder is deleted and recreated, so no files from an earlier run
        ' take part in the comparison.
        If Not System.IO.Directory.Exists(Application.StartupPath & "\temp\stick" & ii) Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            System.IO.Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If


        ' Struktur returns -1 when SetFilePath gives 0, and -1 converts to True. The structure is
        ' therefore built only when SetFilePath returned 0.
        Dim test As Boolean = Struktur(Application.StartupPath & "\temp\stick" & ii)
        If test Then
            test = struktur2(Asc(Left(ziel, 1)))
            If test = False Then
                fehler_ = ("Strukturfehler beim Erzeugen der temp REF2=" & test)
                Exit Function
            End If
        Else
            fehler_ = ("Strukturfehler beim erzeugen der temp REF1=" & test)
            Exit Function
        End If

        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\Result.Txt", quelle & "Result.Txt", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = ("Result.txt error - verify Fehler " & fehler_)
            Exit Function
        End If
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\SD_REF.2", quelle & "SD_REF.2", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = ("REF2 error - verify Fehler  " & fehler_)
            Exit Function
        End If


        Exit Function
fehler:
        fehler_ = ("Systemfehler : " & Err.Description)


    End Function

    ''' <summary>
    ''' Maps a SetFilePath result of 0 to -1, which is the Visual Basic value of True, and any other
    ''' result to 0.
    ''' </summary>
    Function Struktur(ByVal f As String) As Integer
        Dim test As Integer
        test = SetFilePath(f)
        If test = 0 Then Return (-1) Else Return 0
    End Function

    Function struktur2(ByVal f As Byte) As Boolean
        Dim test As Integer
        test = CreateStructure(f)
        If test = 0 Then Return True Else Return False
    End Function
#End Region

#Region "Daten log"
    ''' <summary>
    ''' Appends the current time followed directly by message to log.txt in the program folder. On
    ''' an error it closes the file and retries via Resume, giving up silently after the sixth
    ''' failed attempt. The local zähler shadows the field, so logging never changes the file
    ''' counter.
    ''' </summary>
    Function LOGprint(ByVal message As String)
        Dim zähler As Int64 = 0

        On Error GoTo fehlermeldung
nochmal:
        FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now() & message)
        FileClose(FileNR)
        Exit Function
fehlermeldung:
        FileClose(FileNR)
        zähler = zähler + 1
        If zähler > 5 Then Exit Function

        Resume nochmal
    End Function
#End Region

#Region "IMG verify"
    ''' <summary>
    ''' Compares ucb.img under ziel with the physical drive ph_drive_2 through DirectCompare. Any
    ''' negative result becomes a verify error in fehler_, and zero or positive clears it.
    ''' </summary>
    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer


        On Error GoTo fehler
        fehler_ = ""
        RaiseEvent verify_done_1(Me, sprachdatei(53), ii)
        Dim test As Integer
        test = DirectCompare(ziel & "ucb.img", ph_drive_2, ii)

        If test < 0 Then
            fehler_ = ("verify Fehler : " & test)
            Exit Function
        Else
            fehler_ = ""
            Exit Function
        End If


        Exit Function
fehler:
        fehler_ = ("Systemfehler : " & Err.Description)

    End Function
#End Region

#Region "LIC protector und SH"
    Function LicProtector(ByVal ii As String)


    End Function
#End Region

#Region "Formatieren"
    ''' <summary>
    ''' Runs format.com on the drive in laufwerk_ with settings from shared options and waits for it
    ''' to finish. For example, "E:\" with FAT32, quick mode, cluster "standard" and Volumename_flag
    ''' "0" gives "E: /FS:FAT32 /Q /V:  /Y". /Y suppresses the confirmation prompt.
    ''' </summary>
    Public Sub Formatieren(ByVal laufwerk_ As String)

        RaiseEvent refresh_3(Me, 1, "", 3, sprachdatei(79))
        Dim st As String = ""
        st = Left(laufwerk_, 2)
        st = st & " /FS:" & DriveFormat_system
        If DriveFormat_Quick Then st = st & " /Q"
        If DriveFormat_Cluster <> "standard" Then st = st & " /A:" & DriveFormat_Cluster
        If Volumename_flag = "0" Then
            st = st & " /V: "
        Else
            st = st & " /V:" & VolumeName
        End If
        st = st & " /Y"

        Dim startInfo As New System.Diagnostics.ProcessStartInfo("format.com", st)
        ' CreateNoWindow only takes effect when UseShellExecute is False, so both are set to hide
        ' the console.
        If Not formatfenster Then
            startInfo.UseShellExecute = False
            startInfo.CreateNoWindow = True
        End If

        ' Zu startende Anwendung definieren
        Dim Proc As New System.Diagnostics.Process
        Proc.StartInfo = startInfo
        Proc.Start()
        Proc.WaitForExit()

        ' The exit code of format.com is not read. Success is judged only by whether the drive now
        ' reports the requested file system.
        If format_check(Left(laufwerk_, 2)) = False Then
            fehler_ = "format error"
        End If

    End Sub
    ''' <summary>
    ''' True when the drive's file system name equals DriveFormat_system, ignoring case. Any
    ''' exception, such as a drive that is not ready, yields False.
    ''' </summary>
    Private Function format_check(ByVal drv As String) As Boolean
        On Error GoTo Fehler3
        Dim deviceInfo As New System.IO.DriveInfo(drv)
        Dim dateisystem As String = deviceInfo.DriveFormat
        Dim isUSB As String = deviceInfo.DriveType
        If UCase(DriveFormat_system) <> UCase(dateisystem) Then Return False
        Return True
Fehler3:
        Return False
    End Function

#End Region

#Region "IMG Daten schreiben"


    ''' <summary>
    ''' Writes an image file sector-for-sector to the raw volume of ziel. The image holds a 100-byte
    ''' header with the geometry, followed by the data. The volume is opened and locked, the image
    ''' is copied in geometry-sized blocks plus a final remainder, and the volume is then flushed,
    ''' dismounted and unlocked. Each failure point leaves its own code in fehler_ and logs the
    ''' port.
    ''' </summary>
    Public Sub img_schreiben(ByVal ziel As String, ByVal quelle As String, ByVal port As String)

        On Error GoTo fehler00
        Dim v As Boolean
        Dim readed As Int64 = 0
        Dim writed As Int64
        Dim _writed As Int64
        Dim _readed As Int64
        Dim _a As Integer
        Dim b() As Byte
        Dim file_io_v As Int64
        Dim file_io_n As Int64
        Dim pfad_MBR As String = quelle
        Dim pfad_MBR_ As String = pfad_MBR
        Dim pfad_MBR__ As String = pfad_MBR
        Dim FileHandler As Int64
        Dim _file As String
        Dim file As String
        Dim file01 As IntPtr = 0
        Dim file02 As IntPtr = 0


        ' "E:\..." becomes "\\.\E:", the device path of the volume itself rather than a file on
        ' it.
        _file = "\\.\" & Left(ziel, 2)  ' ... Binary copy via Windows api
        file = pfad_MBR__

        Dim _file2 As String = pfad_MBR__

        fehler_ = ""

        ' Open device for writing
        file_io_v = CreateFile(_file, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If file_io_v = INVALID_HANDLE_VALUE Then

            fehler_ = "001"
            LOGprint("Port " & port & " - IMG Write Error : can not read destination handle")

            CloseHandle(file_io_v)

            Exit Sub
        End If


        Dim num1 As Int64 = 0
lock_nochmal:
        ' Locking is retried without delay; num1 counts failures, so at most 10 attempts are made
        ' before code "01".
        v = LockVolume2(file_io_v)

        If v = False Then
            LOGprint("Port " & port & " - IMG Write Error : can not protect destination drive")
            num1 = num1 + 1
            If num1 < 10 Then GoTo lock_nochmal
            fehler_ = "01"
            CloseHandle(file_io_v)

            Exit Sub
        End If


        file_io_n = CreateFile(_file2, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If file_io_n = INVALID_HANDLE_VALUE Then

            LOGprint("Port " & port & " - IMG Write Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(file_io_v)

            Exit Sub
        End If


        ' Upper bound 99 gives 100 bytes, exactly the header; the reads below continue from offset
        ' 100.
        ReDim b(99)
        v = ReadFile(file_io_n, b, 100, readed, IntPtr.Zero)

        Dim num As Int64 = 0
        ' Each value spans ten header bytes. Each byte's decimal value is appended as text and the
        ' result is converted, so bytes 0,0,0,0,0,0,0,5,1,2 give "0000000512", which is 512. Only
        ' bytes holding 0 to 9 contribute a single digit.
        geometry_zlinder = CInt(b(num + 0) & b(num + 1) & b(num + 2) & b(num + 3) & b(num + 4) & b(num + 5) & b(num + 6) & b(num + 7) & b(num + 8) & b(num + 9))
        num = 10
        geometry_trackzylinder = CInt(b(num + 0) & b(num + 1) & b(num + 2) & b(num + 3) & b(num + 4) & b(num + 5) & b(num + 6) & b(num + 7) & b(num + 8) & b(num + 9))
        num = 20
        geometry_sekttorencylinder = CInt(b(num + 0) & b(num + 1) & b(num + 2) & b(num + 3) & b(num + 4) & b(num + 5) & b(num + 6) & b(num + 7) & b(num + 8) & b(num + 9))
        num = 30
        geometry_bytesektoren = CInt(b(num + 0) & b(num + 1) & b(num + 2) & b(num + 3) & b(num + 4) & b(num + 5) & b(num + 6) & b(num + 7) & b(num + 8) & b(num + 9))

        Dim file_anz_z As Int64 = geometry_zlinder
        Dim bps_z As Int64
        ' Block size is the product of the three factors. For example, 8 * 4 * 512 = 16 384 bytes
        ' per block, and 1000 blocks make max = 16 384 000, which is used as the progress total.
        bps_z = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        Dim max As Int64 = geometry_zlinder * bps_z

        ' An upper bound of bps_z gives bps_z + 1 elements; each read below requests bps_z bytes.
        ReDim b(bps_z)


        RaiseEvent refresh_3(Me, 0, 0, 0, sprachdatei(24))

        Dim starttime, stoptime As Single

        Dim readed_2 As Int64 = 0
        Dim free As Int64
        starttime = timer()
        ' Counts down from the block count to 1, so geometry_zlinder - file_anz_z is the 0-based
        ' index of the current block used in log messages.
        For file_anz_z = file_anz_z To 1 Step -1
            Debug.WriteLine(file_anz_z)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG Write canceled")
                fehler_ = "08"
                CloseHandle(file_io_v)

                CloseHandle(file_io_n)


                Exit Sub
            End If
            v = False
            v = ReadFile(file_io_n, b, bps_z, readed, IntPtr.Zero)

            If v And readed <> 0 Then

                ' Only the bytes actually read are written, so a short read is passed on
                ' unchanged.
                v = WriteFile(file_io_v, b, readed, writed, IntPtr.Zero)
                stoptime = timer()
                If v = False And readed <> writed Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write all data from numblock: " & (geometry_zlinder - file_anz_z) & "/" & geometry_sekttorencylinder)
                    fehler_ = "03"
                    CloseHandle(file_io_v)
                    CloseHandle(file_io_n)
                    Exit Sub
                End If

                readed_2 = readed_2 + readed
                ' Byte progress is skipped while the clock shows no time since the loop started;
                ' the per-block refresh_3 still fires.
                If stoptime - starttime = 0 Then GoTo Line5

                RaiseEvent refresh_22(Form1, readed_2, max, starttime)

Line5:          RaiseEvent refresh_3(Me, 0, 0, 0, sprachdatei(24))

            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read all Data : numblck: " & (geometry_zlinder - file_anz_z) & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(file_io_v)

                CloseHandle(file_io_n)

                Exit Sub

            End If


        Next

        ' Data remaining after the full blocks is file length minus header minus bytes written.
        ' For example, a file of 16 384 612 bytes with 16 384 000 written leaves 16 384 612 - 100
        ' - 16 384 000 = 512 bytes for one last read.
        If readed_2 < FileLen(quelle) - 100 Then
            bps_z = FileLen(quelle) - readed_2 - 100
            ReDim b(bps_z)
            Debug.WriteLine("Restblock: " & bps_z)
            starttime = timer()
            v = ReadFile(file_io_n, b, bps_z, readed, IntPtr.Zero)
            stoptime = timer()
            If v And readed <> 0 Then
                starttime = timer()
                v = WriteFile(file_io_v, b, readed, writed, IntPtr.Zero)
                stoptime = timer()
                If v = False And readed <> writed Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write last sector")
                    fehler_ = "05"
                    CloseHandle(file_io_v)
                    CloseHandle(file_io_n)
                    Exit Sub
                End If

                readed_2 = readed_2 + readed
                If stoptime - starttime = 0 Then GoTo Line4

                ' The rate is MB per second: 1 048 576 bytes in 500 ms gives 1 / 0.5 = 2.
                RaiseEvent refresh_22(Form1, readed_2, max, readed / 1024 / 1024 / ((stoptime - starttime) / 1000))
Line4:

            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(file_io_v)

                CloseHandle(file_io_n)

                Exit Sub

            End If

        End If
        ' Cached writes are flushed before dismounting. The volume is then dismounted and unlocked
        ' so the file system is mounted again from the new contents when next accessed.
        v = FlushFileBuffers(file_io_v)
        DismountVolume(file_io_v)
        UnlockVolume(file_io_v)
        CloseHandle(file_io_v)

        CloseHandle(file_io_n)

        RaiseEvent refresh_3(Me, 0, 0, 0, sprachdatei(20))
        Exit Sub
' Handles not yet opened are still 0 when an error arrives early; both are passed to CloseHandle
' regardless.
fehler00:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        CloseHandle(file_io_v)
        CloseHandle(file_io_n)
        RaiseEvent refresh_3(Me, 0, readed_2, 0, "err=" & Err.Description)
    End Sub
#End Region

#Region "IMG verify"
    ''' <summary>
    ''' Checks a written image against the raw volume, using the same header, geometry and block
    ''' layout as img_schreiben. Each block is read from the image and the same number of bytes from
    ''' the volume, and the two are compared with vergleichen. Locking is tried once only, and the
    ''' first mismatch or short read ends the check with its own code in fehler_.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)

        On Error GoTo fehler00
        Dim v As Boolean
        Dim readed As Int64 = 0
        Dim writed As Int64
        Dim _writed As Int64
        Dim _readed As Int64
        Dim _a As Integer
        Dim b() As Byte
        Dim b_() As Byte

        Dim file_io_v As Int64
        Dim file_io_n As Int64
        Dim pfad_MBR As String = quelle
        Dim pfad_MBR_ As String = pfad_MBR
        Dim pfad_MBR__ As String = pfad_MBR
        Dim FileHandler As Int64
        Dim _file As String
        Dim file As String
        Dim file01 As IntPtr = 0
        Dim file02 As IntPtr = 0


        _file = "\\.\" & Left(ziel, 2)  ' ... Binary copy via Windows api
        file = pfad_MBR__

        Dim _file2 As String = pfad_MBR__

        fehler_ = ""

        ' Open device for writing
        file_io_v = CreateFile(_file, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If file_io_v = INVALID_HANDLE_VALUE Then

            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(file_io_v)
            Exit Sub
        End If


        v = LockVolume2(file_io_v)


        If v = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(file_io_v)
            Exit Sub
        End If


        file_io_n = CreateFile(_file2, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If file_io_n = INVALID_HANDLE_VALUE Then

            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(file_io_v)

            Exit Sub
        End If

        ReDim b(99)
        v = ReadFile(file_io_n, b, 100, readed, IntPtr.Zero)

        Dim num As Int64 = 0
        geometry_zlinder = CInt(b(num + 0) & b(num + 1) & b(num + 2) & b(num + 3) & b(num + 4) & b(num + 5) & b(num + 6) & b(num + 7) & b(num + 8) & b(num + 9))
        num = 10
        geometry_trackzylinder = CInt(b(num + 0) & b(num + 1) & b(num + 2) & b(num + 3) & b(num + 4) & b(num + 5) & b(num + 6) & b(num + 7) & b(num + 8) & b(num + 9))
        num = 20
        geometry_sekttorencylinder = CInt(b(num + 0) & b(num + 1) & b(num + 2) & b(num + 3) & b(num + 4) & b(num + 5) & b(num + 6) & b(num + 7) & b(num + 8) & b(num + 9))
        num = 30
        geometry_bytesektoren = CInt(b(num + 0) & b(num + 1) & b(num + 2) & b(num + 3) & b(num + 4) & b(num + 5) & b(num + 6) & b(num + 7) & b(num + 8) & b(num + 9))

        Dim file_anz_z As Int64 = geometry_zlinder
        Dim bps_z As Int64
        bps_z = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        Dim max As Int64 = geometry_zlinder * bps_z

        ReDim b(bps_z)
        ReDim b_(bps_z)


        RaiseEvent refresh_3(Me, 0, 0, 0, sprachdatei(16))

        Dim starttime, stoptime As Single

        Dim readed_2 As Int64 = 0
        Dim free As Int64
        starttime = timer()
        For file_anz_z = file_anz_z To 1 Step -1
            Debug.WriteLine(file_anz_z)

            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(file_io_v)

                CloseHandle(file_io_n)

                Exit Sub
            End If

            v = False

            v = ReadFile(file_io_n, b, bps_z, readed, IntPtr.Zero)


            If v = True And readed <> 0 Then
                ' Reads exactly as many bytes from the device as came from the image, so both
                ' buffers hold the same range before comparing.
                v = ReadFile(file_io_v, b_, readed, _readed, IntPtr.Zero)

                stoptime = timer()
                If v = False Or readed <> _readed Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & (geometry_zlinder - file_anz_z) & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"

                    CloseHandle(file_io_v)

                    CloseHandle(file_io_n)


                    Exit Sub
                End If

                ' A mismatch reports the 0-based block index and ends the verify with "033".
                If vergleichen(b, b_) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & (geometry_zlinder - file_anz_z) & "/" & geometry_sekttorencylinder)
                    fehler_ = "033"
                    CloseHandle(file_io_v)

                    CloseHandle(file_io_n)


                    Exit Sub
                End If

                readed_2 = readed_2 + readed
                If stoptime - starttime = 0 Then GoTo Line5

                RaiseEvent img_verify_response1(Form1, port, readed_2, max, sprachdatei(53), starttime)

Line5:

            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & (geometry_zlinder - file_anz_z) & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(file_io_v)

                CloseHandle(file_io_n)

                Exit Sub

            End If
        Next

        ' Remaining bytes are computed as in img_schreiben: file length minus 100 header bytes
        ' minus bytes already compared.
        If readed_2 < FileLen(quelle) - 100 Then
            bps_z = FileLen(quelle) - readed_2 - 100
            Debug.WriteLine("Restblock: " & bps_z)
            ReDim b(bps_z)
            ReDim b_(bps_z)
            starttime = timer()
            v = ReadFile(file_io_n, b, bps_z, readed, IntPtr.Zero)

            stoptime = timer()
            If v And readed <> 0 Then
                starttime = timer()
                v = ReadFile(file_io_v, b_, readed, _readed, IntPtr.Zero)

                stoptime = timer()
                If v = False Or readed <> _readed Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(file_io_v)
                    CloseHandle(file_io_n)
                    Exit Sub
                End If

                If vergleichen(b, b_) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    CloseHandle(file_io_v)
                    CloseHandle(file_io_n)
                    Exit Sub
                End If
                readed_2 = readed_2 + readed

                If stoptime - starttime = 0 Then GoTo Line4

                RaiseEvent img_verify_response1(Form1, port, readed_2, max, sprachdatei(53), starttime)

Line4:

            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(file_io_v)

                CloseHandle(file_io_n)

                Exit Sub

            End If

        End If

        ' No flush is needed because nothing was written; the volume is dismounted and unlocked so
        ' it is usable again afterwards.
        DismountVolume(file_io_v)
        UnlockVolume(file_io_v)
        CloseHandle(file_io_v)

        CloseHandle(file_io_n)


        RaiseEvent refresh_3(Me, 0, 0, 0, sprachdatei(20))
        Exit Sub
' Besides closing the handles, this handler also unlocks the volume so the drive is not left
' locked after an error.
fehler00:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        UnlockVolume(file_io_v)
        CloseHandle(file_io_v)
        CloseHandle(file_io_n)
        RaiseEvent refresh_3(Me, 0, readed_2, 0, "err=" & Err.Description)
    End Sub
#End Region

#Region "vergleichen der Daten"
    ''' <summary>
    ''' False as soon as the lengths differ or at the first differing byte; two empty arrays compare
    ''' as equal.
    ''' </summary>
    Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean
        Dim i As Integer
        If array01.Length <> array02.Length Then Return False
        For i = 0 To array01.Length - 1
            If array01(i) <> array02(i) Then Return False
        Next

        Return True

    End Function
#End Region

    ''' <summary>
    ''' Signature CopyFileEx expects for its progress callback; suche creates a new instance
    ''' pointing at Fortschrittsanzeige for each copy attempt.
    ''' </summary>
    Private Delegate Function Fortschritt(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer

End Class
