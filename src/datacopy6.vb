' Copies a master folder or a raw disk image onto one target drive, optionally formatting it first
' and verifying it afterwards, and reports progress and the outcome through events. p1 is the
' entry point. It reads the public fields the caller filled in, formats through löschen_1 and
' Formatieren when asked, and then takes one of two paths. If ucb.img and ucb.info are in the
' source, it writes the image block by block with img_schreiben and reads it back with img_verify;
' otherwise it copies files recursively with suche and checks them with prüfen. Each step reports
' failure as text in the shared field fehler_, which p1 checks between steps; an empty fehler_
' means success. The copy and verify loops poll the shared copystop flag to cancel, and LOGprint
' appends every step to log.txt in the program folder.
Imports System.IO
Imports System.Runtime.InteropServices
Public Class datacopy6
    Public WithEvents RAWimage1 As RAWmode_Port1
    ''' <summary>
    ''' Access and share flags for the CreateFile calls in img_schreiben and img_verify; the target
    ''' volume is opened for read and write with both share modes.
    ''' </summary>
    Const GENERIC_READ As Integer = &H80000000
    Const GENERIC_WRITE As Integer = &H40000000
    Const FILE_SHARE_READ As Integer = &H1
    Const FILE_SHARE_WRITE As Integer = &H2
    ''' <summary>
    ''' CreateFile results are held in Long variables and compared with this value to detect a
    ''' failed open.
    ''' </summary>
    Const INVALID_HANDLE_VALUE As Integer = -1
    Const OPEN_EXISTING As Integer = &H3
    ''' <summary>
    ''' Filled from the 100-byte header of the image file by img_schreiben and img_verify: the block
    ''' count, then three factors whose product is the size of one block.
    ''' </summary>
    Dim geometry_zlinder As Long
    Dim geometry_trackzylinder As Long
    Dim geometry_sekttorencylinder As Long
    Dim geometry_bytesektoren As Long
    Dim geometry_zlinder2 As Long
    Dim geometry_trackzylinder2 As Long
    Dim geometry_sekttorencylinder2 As Long
    Dim geometry_bytesektoren2 As Long
    Const IOCTL_DISK_GET_DRIVE_GEOMETRY As Integer = &H70000
    ''' <summary>
    ''' Inputs the caller sets before calling p1: the source folder, its path prefix, the target
    ''' root and the slot number as text.
    ''' </summary>
    Public dir1_ As System.IO.DirectoryInfo
    ''' <summary>
    ''' quellpfad_ is the exact source prefix that suche and prüfen cut from every full path, so it
    ''' must match dir1_'s path character for character, including the trailing separator.
    ''' </summary>
    Public quellpfad_, laufwerk_, stick_ As String
    ''' <summary>
    ''' zähler counts files copied or verified and is reset by p1 before each pass; lösch = 1 asks
    ''' p1 to format the target first.
    ''' </summary>
    Public zähler, lösch As Long
    Public lic_meldung As String
    Public master_ As String
    ''' <summary>
    ''' Holds the start time in ms since midnight while copying, then the elapsed ms, and is passed
    ''' out with the progress and done events.
    ''' </summary>
    Public rate As Long
    ''' <summary>
    ''' When True, p1 runs a verify pass after the copy or image write.
    ''' </summary>
    Public verivy As Boolean
    ''' <summary>
    ''' Shared error text: every step clears it at the start and writes a message on failure, and an
    ''' empty value after a step means it succeeded.
    ''' </summary>
    Public fehler_ As String

    ''' <summary>
    ''' Matches the progress routine signature that CopyFileEx expects; suche passes
    ''' Fortschrittsanzeige as this delegate.
    ''' </summary>
    Private Delegate Function Fortschritt(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
    Private Declare Function SetFilePointerEx Lib "kernel32" _
    (ByVal hDevice As IntPtr, ByVal ToMove As Long, ByRef lpnewBuffer As IntPtr, ByVal MoveMethode As Long) As Boolean
    Private Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Long)
    ''' <summary>
    ''' SetFilePath from ref01.dll is called only through Struktur, and CreateStructure only through
    ''' struktur2.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function
    ''' <summary>
    ''' DirectCompare is used by prüfen_img to compare an image file with a physical drive.
    ''' </summary>
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    Private Declare Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    ''' <summary>
    ''' Get_PDI fills four integers for a zero-based drive index; img_kopie maps them to total
    ''' sectors, sector count, media capacity and sector size.
    ''' </summary>
    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    ''' <summary>
    ''' Write_DI is used by img_kopie to write the image file to the physical drive in ph_drive_2.
    ''' </summary>
    Private Declare Function Write_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal sektorgrösse As Integer, ByVal sektoranzahl As Integer, ByVal quelle As String) As Boolean
    ''' <summary>
    ''' Both callers treat a result of 0 or 1 as a match and any other value as a failure.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
    Public Declare Function GetLastError Lib "kernel32" Alias "GetLastError" () As Integer
    ''' <summary>
    ''' ANSI CopyFileEx; it returns 0 on failure, and pbcancel is passed by reference as the cancel
    ''' flag the copy watches.
    ''' </summary>
    Private Declare Function CopyFileEx Lib "kernel32.dll" Alias "CopyFileExA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As Fortschritt, ByVal lpData As Integer, ByRef pbcancel As Long, ByVal dwCopyFlags As Integer) As Integer
    ''' <summary>
    ''' Sets the label of a drive root; p1 calls it after a file copy with Module1.VolumeName.
    ''' </summary>
    Declare Function SetVolumeLabel Lib "kernel32.dll" Alias "SetVolumeLabelA" (ByVal lpRootPathName As String, ByVal lpVolumeName As String) As Long
    ''' <summary>
    ''' Per-file and status progress; only slot 6 raises it from suche, while prüfen, Formatieren
    ''' and the image routines raise it regardless.
    ''' </summary>
    Public Event refresh_6(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    Public Event verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String)
    ''' <summary>
    ''' Progress of the image verify; ist is the number of bytes compared so far and soll is the
    ''' expected total.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, rate As Integer)
    ''' <summary>
    ''' Byte progress; raised by the CopyFileEx callback and by img_schreiben.
    ''' </summary>
    Public Event refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, rate As Integer)
    ''' <summary>
    ''' Of the done_1 to done_10 events, only done_6 is raised in this class.
    ''' </summary>
    Public Event done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String, rate As Integer)
    Public Event done_2(ByVal obj As Object, ByVal result As String, ByVal ii As String, rate As Integer)
    Public Event done_3(ByVal obj As Object, ByVal result As String, ByVal ii As String, rate As Integer)
    Public Event done_4(ByVal obj As Object, ByVal result As String, ByVal ii As String, rate As Integer)
    Public Event done_5(ByVal obj As Object, ByVal result As String, ByVal ii As String, rate As Integer)
    Public Event done_6(ByVal obj As Object, ByVal result As String, ByVal ii As String, rate As Integer)
    Public Event done_7(ByVal obj As Object, ByVal result As String, ByVal ii As String, rate As Integer)
    Public Event done_8(ByVal obj As Object, ByVal result As String, ByVal ii As String, rate As Integer)
    Public Event done_9(ByVal obj As Object, ByVal result As String, ByVal ii As String, rate As Integer)
    Public Event done_10(ByVal obj As Object, ByVal result As String, ByVal ii As String, rate As Integer)
    ''' <summary>
    ''' Raised by prüfen_img before it starts DirectCompare.
    ''' </summary>
    Public Event verify_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    Public Event done(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    ''' <summary>
    ''' pbcancel is the cancel flag handed to CopyFileEx by reference; nresult holds the result of
    ''' the last CopyFileEx call.
    ''' </summary>
    Dim pbcancel, nresult As Long
    ''' <summary>
    ''' Win32 flag that lets an interrupted copy be restarted from where it stopped.
    ''' </summary>
    Private Const COPY_FILE_RESTARTABLE As Integer = &H2
    ''' <summary>
    ''' Physical drive number used by img_kopie and prüfen_img; img_kopie refuses to write when it
    ''' is 0.
    ''' </summary>
    Public ph_drive_2 As Integer
    ''' <summary>
    ''' File number taken from FreeFile by LOGprint; its error path uses it to close the log file.
    ''' </summary>
    Public FileNR As Integer

    ''' <summary>
    ''' Runs one complete job for the slot: write test, optional format, then image or file copy,
    ''' optional verify, and one done_6 event with the result text and the elapsed ms.
    ''' </summary>
    Public Sub p1()
        ' Runtime errors in p1 and in anything it calls that has no handler of its own, such as
        ' FileCopy in suche, end up here; they are logged and reported as a failure.
        On Error GoTo Fehler_
        Dim dir As DirectoryInfo = dir1_
        ' stick_ is text and is converted to Integer implicitly; a non-numeric value raises an
        ' error that is caught at Fehler_.
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        zähler = 0
        Dim quellpfad As String = quellpfad_
        Dim lösch00 As Long
        lösch00 = lösch
        ' Cleared here so that an error text from a previous job cannot make this one look failed.
        fehler_ = ""

        ' A target that fails Module1.schreibtest ends the job before any format or copy runs.
        If Not Module1.schreibtest(laufwerk) Then
            LOGprint(" - Stick " & ii & " Kopie fehlerhaft : Der Zugriff auf den Datenträger ist nicht möglich - write protect")
            RaiseEvent done_6(Me, sprachdatei(25), ii, rate) '"Fehler..."
            Exit Sub
        End If
        ' lösch = Format
        If lösch00 = 1 Then
            ' A failed format ends the job here, before any copy starts.
            Call löschen_1()
            If fehler_ <> "" Then
                LOGprint(" - Stick " & ii & " Kopie fehlerhaft : " & fehler_)
                RaiseEvent done_6(Me, sprachdatei(25), ii, rate) '"Fehler..."
                Exit Sub
            End If
        End If
        ' Start time in ms since midnight; after the copy it is replaced by the elapsed time.
        rate = timer()

        Debug.WriteLine("6. " & ph_drive_2)

        ' Image mode needs both files in the source folder; if either is missing, the folder is
        ' copied file by file.
        If File.Exists(quellpfad & "ucb.img") And File.Exists(quellpfad & "ucb.info") Then
            LOGprint(" - Stick " & ii & " Imagekopie " & quellpfad)
            Call img_schreiben(laufwerk, quellpfad & "ucb.img", ii)
            ' If the copy crosses midnight, timer wraps around and the difference is negative,
            ' which is clamped to 0; for example, a start of 86,399,000 and an end of 1,000 give
            ' -86,398,000, which becomes 0.
            rate = timer() - rate
            If rate < 0 Then rate = 0
            ' The verify reads the whole drive back and compares it with the image; zähler starts
            ' again at 0 for this pass.
            If verivy Then
                zähler = 0
                Call img_verify(laufwerk, quellpfad & "ucb.img", ii)
            End If
        Else
            ' Free space must be strictly greater than Module1.masterspeicher; equal space counts
            ' as too little, and the job ends with done_6 before anything is copied.
            If Module1.freier_speicher(laufwerk) <= Module1.masterspeicher Then fehler_ = " Memory error" : RaiseEvent done_6(Me, sprachdatei(25), ii, rate) : LOGprint(" - Fehler beim Kopieren :  Zielspeicher zu gering!") : Exit Sub
            LOGprint(" - Stick 6 Dateikopie " & quellpfad)
            ' Copies the whole tree from the root folder dir; suche sets fehler_ on a copy failure
            ' or cancel.
            Call suche(dir, ii, laufwerk, quellpfad)
            ' A cancel returns here without raising done_6.
            If copystop = 1 Then fehler_ = "cancel" : Exit Sub
            ' The label is written after all files are in place.
            Dim VolumeLabel As String = SetVolumeLabel(laufwerk, Module1.VolumeName)
            'Add VolumeLabel
            rate = timer() - rate
            If rate < 0 Then rate = 0
            ' The file verify runs only if the copy left no error text.
            If verivy And fehler_ = "" Then
                zähler = 0
                Call prüfen(dir, ii, laufwerk, quellpfad)
            End If
        End If
        ' The success and failure events are raised only when the slot number is 6, while the log
        ' line is written in either case.
        If fehler_ = "" Then
            LOGprint(" - Stick 6 Kopie fehlerfrei abgeschlossen")
            If ii = 6 Then RaiseEvent done_6(Me, sprachdatei(26), ii, rate)
        Else
            LOGprint(" - Stick 6 Kopie fehlerhaft : " & fehler_)
            If ii = 6 Then RaiseEvent done_6(Me, sprachdatei(25), ii, rate)
        End If

        Exit Sub
' Error path of p1: the job is reported as failed using the runtime error's description.
Fehler_:
        LOGprint(" - Fehler beim Kopieren : " & Err.Description)
        RaiseEvent done_6(Me, sprachdatei(25), ii, rate) '"Fehler..."

    End Sub

    ''' <summary>
    ''' Copies the files of dir first, then recurses into each subfolder and creates missing target
    ''' folders on the way, so the target mirrors the source tree below quellpfad_.
    ''' </summary>
    Sub suche(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        Dim fehler_zähler As Integer
        Dim dir2 As System.IO.DirectoryInfo
        Dim datei As System.IO.FileInfo
        Dim pfad As String
        ' Each recursion level clears fehler_ on entry; an error from a child level is seen by the
        ' check in the subfolder loop, which then stops the walk.
        fehler_ = ""
        For Each datei In dir.GetFiles() ' Dateien duchsuchen (und durchkopieren)
            If copystop = 1 Then fehler_ = "cancel" : Exit Sub
            ' Relative path is the full path minus the length of quellpfad_; for example, with
            ' quellpfad_ "D:\master\", the file "D:\master\sub\a.txt" gives "sub\a.txt", which is
            ' written to laufwerk & "sub\a.txt".
            pfad = Right(datei.FullName, Len(datei.FullName) - Len(quellpfad_))
            ' An existing target file is reset to Archive only, which clears ReadOnly and Hidden
            ' so the copy can overwrite it.
            If System.IO.File.Exists(laufwerk & pfad) Then System.IO.File.SetAttributes(laufwerk & pfad, FileAttributes.Archive)
            fehler_zähler = 0
' Retry point for a failed CopyFileEx; fehler_zähler counts attempts for the current file only.
try_:
            fehler_zähler = fehler_zähler + 1

            ' copyformat 1 copies with CopyFileEx, progress and retries; any other value uses
            ' FileCopy, which throws on failure, and that error reaches p1's handler.
            If Module1.copyformat = 1 Then
                nresult = CopyFileEx(datei.FullName, laufwerk & pfad, AddressOf Fortschrittsanzeige, 0, pbcancel, COPY_FILE_RESTARTABLE)
                If nresult = 0 Then
                    ' Gives copy_anzahl_vorgabe + 1 attempts in all; with a setting of 3, attempts
                    ' 1 to 3 retry and the fourth failure ends the walk with "Copy error".
                    If fehler_zähler > copy_anzahl_vorgabe Then fehler_ = "Copy error" : Exit Sub
                    GoTo try_
                End If
            Else
                FileCopy(datei.FullName, laufwerk & pfad)
            End If
            ' Copies the Hidden and ReadOnly flags from the source file to the target file after
            ' the copy; other attributes are left as the copy made them.
            Dim attrib1 As New IO.FileInfo(datei.FullName)
            Dim attrib2 As New IO.FileInfo(laufwerk & pfad)
            If (attrib1.Attributes And IO.FileAttributes.Hidden) <> 0 Then
                attrib2.Attributes = attrib2.Attributes Or IO.FileAttributes.Hidden
            End If

            If (attrib1.Attributes And IO.FileAttributes.ReadOnly) <> 0 Then
                attrib2.Attributes = attrib2.Attributes Or IO.FileAttributes.ReadOnly
            End If
            ' Counts each copied file; the progress event is sent only for slot 6.
            zähler += 1
            If ii = 6 Then RaiseEvent refresh_6(Me, zähler, datei.Name, ii, sprachdatei(24))

        Next datei
        ' Subfolders are handled after all files of this level.
        For Each dir2 In dir.GetDirectories
            pfad = Right(dir2.FullName, Len(dir2.FullName) - Len(quellpfad_))
            ' Attributes are copied only when the folder is newly created; a folder that already
            ' exists keeps its own attributes.
            If Not System.IO.Directory.Exists(laufwerk & pfad) Then
                System.IO.Directory.CreateDirectory(laufwerk & pfad)
                Dim attrib3 As New IO.DirectoryInfo(dir2.FullName)
                Dim attrib4 As New IO.DirectoryInfo(laufwerk & pfad)
                If (attrib3.Attributes And IO.FileAttributes.Hidden) <> 0 Then
                    attrib4.Attributes = attrib4.Attributes Or IO.FileAttributes.Hidden
                End If
                If (attrib3.Attributes And IO.FileAttributes.ReadOnly) <> 0 Then
                    attrib4.Attributes = attrib4.Attributes Or IO.FileAttributes.ReadOnly
                End If
            End If
            ' Stops before the next subfolder once a deeper level has reported an error or cancel.
            If fehler_ <> "" Then Exit Sub
            suche(dir2, ii, laufwerk, quellpfad)
        Next dir2
    End Sub

    ''' <summary>
    ''' Runs the format for laufwerk_; an exception becomes "format error", and Formatieren also
    ''' sets that text itself when the resulting file system does not match.
    ''' </summary>
    Sub löschen_1()
        On Error GoTo Fehler_
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        Formatieren(laufwerk)
        Exit Sub
Fehler_:
        fehler_ = "format error"
    End Sub


    ''' <summary>
    ''' Verify pass that walks the source tree in the same order as suche; it fails on the first
    ''' missing target file or the first comparison that is not 0 or 1.
    ''' </summary>
    Sub prüfen(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)

        Dim dir2 As System.IO.DirectoryInfo
        Dim datei As System.IO.FileInfo
        Dim v_, pfad As String
        'Verify
        fehler_ = ""
        ' Only files are checked at this level; subfolders are visited afterwards by recursion.
        For Each datei In dir.GetFiles() ' Dateien duchsuchen
            If copystop = 1 Then fehler_ = "cancel" : Exit Sub

            zähler += 1
            ' Unlike suche, this progress event is raised whatever the slot number.
            RaiseEvent refresh_6(Me, zähler, datei.Name, ii, sprachdatei(53))
            pfad = Right(datei.FullName, Len(datei.FullName) - Len(quellpfad_))
            ' A missing target file ends the verify with a fixed German message in fehler_.
            If Not System.IO.File.Exists(laufwerk & pfad) Then
                v_ = Replace(sprachdatei(31), "&ii&", " " & ii) ' Achtung : Bei Stick 3 wurden nicht alle Daten kopiert!"
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!"
                Exit Sub
            End If
            If Module1.copyformat = 1 Then
                ' The Integer result is stored as text in fehler_; "0" and "1" both count as equal
                ' and the field is then cleared.
                fehler_ = CheckFilesEqual(ii, datei.FullName, laufwerk & pfad, True)
                If fehler_ <> "0" And fehler_ <> "1" Then
                    Exit Sub
                End If
                fehler_ = ""
            Else
                ' Without CheckFilesEqual, this mode only checks that the target file exists.
                If Not System.IO.File.Exists(laufwerk & pfad) Then
                    fehler_ = "-1"
                    Exit Sub
                End If
            End If
        Next datei
        For Each dir2 In dir.GetDirectories
            ' Stops recursion as soon as any level has set an error.
            If fehler_ <> "" Then Exit Sub
            prüfen(dir2, ii, laufwerk, quellpfad)
        Next dir2
    End Sub
    ''' <summary>
    ''' Returns the SHA-512 hash of a file as uppercase hex, two characters per byte, so 128
    ''' characters in all.
    ''' </summary>
    Function getHash(ByVal input2 As String) As String
        On Error GoTo err1
        ' A missing file gives this German text instead of a hash.
        If File.Exists(input2) = False Then Return "Datei nicht gefunden"
        Dim hashValue() As Byte
        Dim sha1Obj As New System.Security.Cryptography.SHA512Managed
        Dim dateilänge As Long = FileLen(input2)
        Dim i As Integer
        Dim ergebnis As String = ""
        Dim Bytefehler_ As String = ""
        ' The stream is read-only and allows other readers, so the file can be hashed while it is
        ' open elsewhere for reading.
        Dim fs As New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
        hashValue = sha1Obj.ComputeHash(fs)
        fs.Close()
        ' Hex drops leading zeros, so a single digit is padded; for example, byte 10 gives "A",
        ' which becomes "0A".
        For i = 0 To hashValue.Length - 1
            Bytefehler_ = Hex(hashValue(i))
            If Len(Bytefehler_) = 1 Then Bytefehler_ = "0" & Bytefehler_
            ergebnis = ergebnis & Bytefehler_
        Next
        Return ergebnis
' On error the stream is closed and the function returns Nothing.
err1:
        If fs IsNot Nothing Then fs.Close()
    End Function

    ''' <summary>
    ''' CopyFileEx progress callback: it forwards the bytes copied so far and the file size with
    ''' refresh_22.
    ''' </summary>
    Function Fortschrittsanzeige(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
        RaiseEvent refresh_22(Me, Fix(TotalBytesTransferred), TotalFileSize, rate)
        ' 0 is PROGRESS_CONTINUE, so the copy always goes on.
        Return 0
    End Function

    ''' <summary>
    ''' Milliseconds since midnight, from 0 to 86,399,999; for example, 10:15:30.250 gives (36000 +
    ''' 900 + 30) * 1000 + 250 = 36,930,250.
    ''' </summary>
    Function timer() As Long
        Dim jetzt As Date = Now
        Return (jetzt.Hour * 3600 + jetzt.Minute * 60 + jetzt.Second) * 1000 + jetzt.Millisecond
    End Function

    ''' <summary>
    ''' Checks that the target's total sector count, from Get_PDI, equals the one stored in ucb.dat,
    ''' then writes ucb.img with Write_DI and retries on failure.
    ''' </summary>
    Function img_kopie(ByVal laufwerk As String, ByVal quelle As String, ByVal ii As String)

        On Error GoTo Fehler_
        Dim f1 As Long = 0
        ' File number 15 is fixed, and the error path closes it too.
        FileOpen(15, quelle & "ucb.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        Dim y As String
        y = LineInput(15) 'version
        Dim media_size_string As String = LineInput(15) 'file bit order="false" 
        Dim total_size_string As String = LineInput(15)   'total_sectors 
        Dim sect_size_string As String = LineInput(15)       'sector_size 
        Dim interleave_string As String = LineInput(15)   'inter_leave
        Dim fixed_value_string As String = LineInput(15) 'alternate_head_zero
        Dim sector_per_block_string As String = LineInput(15) 'set sector_multiplier
        Dim reserve_1 As String = LineInput(15)         'reserve_1 2(x)
        Dim reserve_2 As String = LineInput(15)         'reserve_2   "
        Dim reserve_3 As String = LineInput(15)         'reserve_3   "
        Dim reserve_4 As String = LineInput(15)         'reserve_4   "
        Dim Anzahl_Sektoren_string As String = LineInput(15)  'total-sektoren
        Dim sektorgrösse_string As String = LineInput(15)      'sectorsize
        'bmp_count, tab_num, img_sign, copy_name, das alles war bis jetzt 0-8, also 9 zeilen.
        FileClose(15)
        Dim DiskValue() As String
        Dim laufwerk_kapazität As Long
        ' The text after the first "=" of the third and fourth lines of ucb.dat is used; a line
        ' without "=" raises an index error that is caught at Fehler_.
        DiskValue = Split(total_size_string, "=")
        laufwerk_kapazität = CLng(DiskValue(1))
        DiskValue = Split(sect_size_string, "=")
        Dim sektorgrösse As Long = CLng(DiskValue(1))
        Dim ph_drive, i, a As Integer
        Dim c As Integer
        Dim sektoren_gesammt As Long
        Dim sektorgrösse_lokal, sektor_anzahl_lokal, sektoren_gesamt_lokal, media_kapazität As String
        Dim byte2 As Long
        ' The drive letter becomes a zero-based index, so "E:\" gives 69 - 65 = 4; only an
        ' uppercase letter maps this way.
        If Get_PDI(Asc(laufwerk) - 65, a, i, c, ph_drive) = False Then
            fehler_ = "error 1"
            Exit Function
        Else
            ' Get_PDI returns total sectors in a, sector count in i, capacity in c and sector size
            ' in ph_drive.
            sektorgrösse_lokal = ph_drive
            sektor_anzahl_lokal = i
            sektoren_gesamt_lokal = a
            media_kapazität = c
        End If
        ' A target whose sector total differs from the image's is refused, so an image is never
        ' written to a drive of another size.
        If Val(sektoren_gesamt_lokal) <> laufwerk_kapazität Then
            fehler_ = "Falsches Zielformat  / Stick 6 : " & laufwerk_kapazität & " -> " & sektoren_gesamt_lokal
            LOGprint(" - Stick 6 : " & fehler_)
            Exit Function
        End If
        ' Physical drive 0 is refused.
        If ph_drive_2 = 0 Then fehler_ = "Schreibversuch auf Laufwerk 0 - Abbruch " : Exit Function
3:

        ' Retry point: f1 counts Write_DI attempts.
        f1 += 1

        ' Up to 31 attempts: attempts 1 to 30 jump back, and a failure on the 31st sets
        ' "Schreibfehler".
        If Write_DI(ii, ph_drive_2, sektorgrösse, laufwerk_kapazität, quelle & "ucb.img") = False Then
            If f1 < 31 Then
                GoTo 3 ' auf einmal
            Else
                fehler_ = "Schreibfehler"
            End If
        End If

        Exit Function
' Error path: the runtime message goes into fehler_ and the header file is closed in case it was
' still open.
Fehler_:
        fehler_ = Err.Description
        LOGprint(" - Stick 6 IMG Schreibfehler : " & fehler_)
        FileClose(15)
        Exit Function
    End Function


    ''' <summary>
    ''' Creates a fresh temp folder for the slot, has Struktur and struktur2 generate reference
    ''' files into it, then compares Result.Txt and SD_REF.2 with the source copies.
    ''' </summary>
    Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo Fehler_
        fehler_ = ""
        ' Windows paths ignore case, so "temp" and "Temp" name the same folder.
        If Not IO.Directory.Exists(Application.StartupPath & "\temp") Then
            IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If
        If Not IO.Directory.Exists(Application.StartupPath & "\temp\stick" & ii) Then
            IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            ' An existing slot folder is deleted with all its content so that files from an
            ' earlier run cannot be compared.
            IO.Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If
        ' Struktur returns -1 when SetFilePath returns 0, so this branch runs only when
        ' SetFilePath returned 0.
        If Struktur(Application.StartupPath & "\temp\stick" & ii) <> 0 Then
            ' struktur2 receives the character code of the target's drive letter, for example 69
            ' for "E:\".
            If struktur2(Asc(Left(ziel, 1))) Then

            Else
                ' Building this message calls struktur2 again, so CreateStructure runs a second
                ' time.
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & struktur2(Asc(Left(ziel, 1)))
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & Struktur(Application.StartupPath & "\temp\stick" & ii)
            Exit Function
        End If
        ' Comparison results 0 and 1 are accepted; anything else ends the check with its code in
        ' the message.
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
            fehler_ = "REF2 error - verify Fehler  " & fehler_
            Exit Function
        End If

        Exit Function
Fehler_:
        fehler_ = "Systemfehler : " & Err.Description
    End Function
    ''' <summary>
    ''' Maps SetFilePath's result: 0 gives -1, and any other value gives 0.
    ''' </summary>
    Function Struktur(ByVal f As String) As Integer
        Dim Ergebnis As Integer
        Ergebnis = SetFilePath(f)
        If Ergebnis = 0 Then
            Return -1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' True only when CreateStructure returns 0.
    ''' </summary>
    Function struktur2(ByVal f As Byte) As Boolean
        Dim Ergebnis As Integer
        Ergebnis = CreateStructure(f)
        If Ergebnis = 0 Then

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Appends the current time followed by the message to log.txt in the program folder; the
    ''' messages start with " - " to separate them from the time.
    ''' </summary>
    Function LOGprint(ByVal message As String)
        Dim error_count As Long = 0
3:
        ' Set after the label so that Resume 3 runs through it again on every retry.
        On Error GoTo Fehler_

        FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        ' Shared open and append mode let several copy objects write to the same log.
        PrintLine(FileNR, Now() & message)
        FileClose(FileNR)
        Exit Function
Fehler_:

        ' Up to six attempts in all: errors 1 to 5 close the file and resume, and the sixth gives
        ' up without logging.
        error_count += 1
        If FileNR > 0 Then FileClose(FileNR)
        If error_count > 5 Then
            Exit Function
        End If
        ' Opens, writes and closes again from the top with a new file number.
        Resume 3

    End Function

    ''' <summary>
    ''' Compares ucb.img in ziel with the physical drive ph_drive_2 through DirectCompare; a
    ''' negative result is reported as a verify error with that value.
    ''' </summary>
    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo Fehler_
        fehler_ = ""

        RaiseEvent verify_done_1(Me, sprachdatei(53), ii) '"prüfe.."
        Dim Ergebnis As Integer
        ' The slot number is passed in the port position.
        Ergebnis = DirectCompare(ziel & "ucb.img", ph_drive_2, ii)
        If Ergebnis < 0 Then
            fehler_ = "verify Fehler : " & Ergebnis
            Exit Function
        End If

        fehler_ = ""
        Exit Function
Fehler_:
        fehler_ = "Systemfehler : " & Err.Description
    End Function
    Function LicProtector(ByVal ii As String)

    End Function
    ''' <summary>
    ''' Runs format.com on the first two characters of the drive path and then checks the resulting
    ''' file system with format_check.
    ''' </summary>
    Sub Formatieren(ByVal laufwerk_ As String)
        RaiseEvent refresh_6(Me, 1, "", 6, sprachdatei(79)) '"Formatieren..."
        Dim laufwerk As String = ""
        laufwerk = Left(laufwerk_, 2)
        ' For example, "E:\" with FAT32, quick format, standard cluster size and label STICK gives
        ' "E: /FS:FAT32 /Q /V:STICK /Y".
        laufwerk = laufwerk & " /FS:" & Module1.DriveFormat_system
        If Module1.DriveFormat_Quick = True Then laufwerk = laufwerk & " /Q"
        If Module1.DriveFormat_Cluster <> "standard" Then laufwerk = laufwerk + " /A:" + Module1.DriveFormat_Cluster
        ' A flag of "0" passes an empty label, "/V: ".
        If Module1.Volumename_flag = "0" Then
            laufwerk = laufwerk & " /V: "
        Else
            laufwerk = laufwerk & " /V:" & Module1.VolumeName
        End If
        ' /Y answers format's confirmation prompt, so it can run without input.
        laufwerk = laufwerk & " /Y"
        Dim startinfo As New ProcessStartInfo("format.com", laufwerk)
        ' Ist teilweise in Formatfenster enthalten.
        If Module1.formatfenster = False Then
            startinfo.UseShellExecute = False
            startinfo.CreateNoWindow = True
        End If
        Dim myprocess As New Process
        myprocess.StartInfo = startinfo
        myprocess.Start()
        ' Blocks until format ends; its exit code is not read, and success is judged only by
        ' format_check.
        myprocess.WaitForExit()
        ' The format counts as failed if the drive's file system name does not equal the
        ' configured one.
        If format_check(Left(laufwerk_, 2)) = False Then fehler_ = "format error"
    End Sub

    ''' <summary>
    ''' True when the drive's file system name equals Module1.DriveFormat_system, ignoring case; any
    ''' exception, such as a drive that is not ready, gives False.
    ''' </summary>
    Private Function format_check(ByVal drv As String) As Boolean
        On Error GoTo Fehler_
        Dim objDrive As New System.IO.DriveInfo(drv)
        Dim format As String
        Dim drv_art As String
        ' DriveFormat throws if the drive is not ready, which sends the call to Fehler_.
        format = objDrive.DriveFormat
        drv_art = objDrive.DriveType
        ' For example, "fat32" and "FAT32" count as equal.
        If UCase(Module1.DriveFormat_system) <> UCase(format) Then
            Return False
        End If
        Return True
Fehler_:
        Return False

    End Function
    ''' <summary>
    ''' Writes the image file raw to the volume: it opens and locks the volume, reads the 100-byte
    ''' geometry header, copies whole blocks, then any remainder, and finally flushes, dismounts,
    ''' unlocks and closes.
    ''' </summary>
    Sub img_schreiben(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo Fehler_
        Dim f1 As Long = 0
        Dim Hash2 As String
        Dim Anzahl As Long
        Dim File1, File2 As Long
        Dim ergebnis_bool As Boolean
        Dim ergebnis, readsize, writesize As Long
        Dim i As Long
        Dim ergebnis_byte() As Byte
        Dim pfad As String
        Dim length As Long
        Dim zeit, cztimer As Single, datamax As Long
        Dim read As Long = 0, quelle_org As String
        Dim Named2, Named1 As String

        fehler_ = ""
        pfad = quelle
        ' Builds the volume device path, such as "\\.\E:", from the drive letter and colon.
        Named2 = "\\.\" & Left(ziel, 2)
        Named1 = pfad
        Hash2 = Named1
        File2 = 0
        Dim x2 As IntPtr
        x2 = 0
        ' The volume is opened with read and write access so WriteFile can write sectors directly.
        File2 = Modul_anabmeldung.CreateFile(Named2, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_WRITE Or FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If File2 = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG Write Error : can not read destination handle")
            Modul_anabmeldung.CloseHandle(File2)
            Exit Sub
        End If
        read = 0
' Up to 10 lock attempts: read counts the failures, and the tenth failure ends with "01".
try2:

        ' Locking gives this handle exclusive use of the volume while raw sectors are written.
        If Modul_anabmeldung.LockVolume2(File2) = False Then
            LOGprint("Port " & port & " - IMG Write Error : can not protect destination drive")
            read += 1
            If read < 10 Then GoTo try2
            fehler_ = "01" : Modul_anabmeldung.CloseHandle(File2) : Exit Sub
        End If

        ' The source image is opened read-only.
        File1 = Modul_anabmeldung.CreateFile(Hash2, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If File1 = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG Write Error : can not read source handle")
            fehler_ = "02"
            Modul_anabmeldung.CloseHandle(File2)
            Exit Sub
        End If
        ' The first 100 bytes of the image are a header; the data written to the drive starts
        ' after it.
        ReDim ergebnis_byte(99)

        ' Reads the header; the file position is now at byte 100, where the block reads continue.
        ergebnis_bool = Modul_anabmeldung.ReadFile(File1, ergebnis_byte, 100, readsize, IntPtr.Zero)
        read = 0

        ' Each field is the decimal text of ten bytes joined together and converted to Long; for
        ' example, bytes 0,0,0,0,0,0,0,1,2,8 give "0000000128", which is 128.
        geometry_zlinder = ergebnis_byte(0 + read) & ergebnis_byte(1 + read) & ergebnis_byte(2 + read) & ergebnis_byte(3 + read) & ergebnis_byte(4 + read) & ergebnis_byte(5 + read) & ergebnis_byte(6 + read) & ergebnis_byte(7 + read) & ergebnis_byte(8 + read) & ergebnis_byte(9 + read)
        read = 10
        geometry_trackzylinder = ergebnis_byte(0 + read) & ergebnis_byte(1 + read) & ergebnis_byte(2 + read) & ergebnis_byte(3 + read) & ergebnis_byte(4 + read) & ergebnis_byte(5 + read) & ergebnis_byte(6 + read) & ergebnis_byte(7 + read) & ergebnis_byte(8 + read) & ergebnis_byte(9 + read)
        read = 20
        geometry_sekttorencylinder = ergebnis_byte(0 + read) & ergebnis_byte(1 + read) & ergebnis_byte(2 + read) & ergebnis_byte(3 + read) & ergebnis_byte(4 + read) & ergebnis_byte(5 + read) & ergebnis_byte(6 + read) & ergebnis_byte(7 + read) & ergebnis_byte(8 + read) & ergebnis_byte(9 + read)

        read = 30
        geometry_bytesektoren = ergebnis_byte(0 + read) & ergebnis_byte(1 + read) & ergebnis_byte(2 + read) & ergebnis_byte(3 + read) & ergebnis_byte(4 + read) & ergebnis_byte(5 + read) & ergebnis_byte(6 + read) & ergebnis_byte(7 + read) & ergebnis_byte(8 + read) & ergebnis_byte(9 + read)
        datamax = geometry_zlinder
        ' Block size is the product of the three factors; for example, 16 * 63 * 512 = 516,096
        ' bytes, and length is block count * block size.
        writesize = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        length = geometry_zlinder * writesize
        ' ReDim(n) gives n + 1 elements, so the buffer holds one full block.
        ReDim ergebnis_byte(writesize)
        RaiseEvent refresh_6(Me, 0, 0, 0, sprachdatei(24))
        cztimer = timer()
        ' The loop counts down from the block count and runs once per block; geometry_zlinder - i
        ' gives the block number used in the log messages.
        i = geometry_zlinder

        ' Each pass reads one block from the image and writes it to the volume at the next
        ' position.
        For i = i To 1 Step -1
            Debug.WriteLine(i)
            If copystop = 1 Then LOGprint("Port " & port & " - IMG Write canceled") : fehler_ = "08" : Modul_anabmeldung.CloseHandle(File2) : Modul_anabmeldung.CloseHandle(File1) : Exit Sub
            ' A failed read or a read of 0 bytes ends the write with "04".
            ergebnis_bool = Modul_anabmeldung.ReadFile(File1, ergebnis_byte, writesize, readsize, IntPtr.Zero)
            If ergebnis_bool = True And readsize <> 0 Then
                ergebnis_bool = Modul_anabmeldung.WriteFile(File2, ergebnis_byte, readsize, writesize, IntPtr.Zero)
                zeit = timer()
                If ergebnis_bool = False And readsize <> writesize Then LOGprint("Port " & port & " - IMG Write Error:  could not write all data from numblock: " & geometry_zlinder - i & "/" & geometry_sekttorencylinder) : fehler_ = "03" : Modul_anabmeldung.CloseHandle(File2) : Modul_anabmeldung.CloseHandle(File1) : Exit Sub
                ' f1 is the running total of bytes written, which the remainder step after the
                ' loop uses.
                f1 = f1 + readsize
                ' The last argument is the start time cztimer (ms since midnight); the window's
                ' handler takes timer() minus it as the time for the speed.
                If zeit - cztimer <> 0 Then RaiseEvent refresh_22(Form1, f1, length, CInt(cztimer))
                RaiseEvent refresh_6(Me, 0, 0, 0, sprachdatei(24))
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read all Data : numblck: " & geometry_zlinder - i & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                Modul_anabmeldung.CloseHandle(File2)
                Modul_anabmeldung.CloseHandle(File1)
                Exit Sub
            End If
        Next i
        ' Bytes left between f1 and the image length minus the 100-byte header are written as one
        ' final short block; for example, an image of 1,032,392 bytes with two blocks of 516,096
        ' leaves 100 bytes.
        If f1 < FileLen(quelle) - 100 Then
            writesize = FileLen(quelle) - f1 - 100
            ReDim ergebnis_byte(writesize)
            Debug.WriteLine("Restblock: " & writesize)
            cztimer = timer()
            ergebnis_bool = Modul_anabmeldung.ReadFile(File1, ergebnis_byte, writesize, readsize, IntPtr.Zero)
            zeit = timer()
            If ergebnis_bool = True And readsize <> 0 Then
                cztimer = timer()
                ergebnis_bool = Modul_anabmeldung.WriteFile(File2, ergebnis_byte, readsize, writesize, IntPtr.Zero)
                zeit = timer()
                If ergebnis_bool = False And readsize <> writesize Then LOGprint("Port " & port & " - IMG Write Error:  could not write last sector") : fehler_ = "05" : Modul_anabmeldung.CloseHandle(File2) : Modul_anabmeldung.CloseHandle(File1) : Exit Sub
                f1 = f1 + readsize
                ' Here the last argument is a speed in MB/s: (readsize / 1024 / 1024) / ((zeit -
                ' cztimer) / 1000), so 1 MiB in 500 ms gives 2.
                If zeit - cztimer <> 0 Then RaiseEvent refresh_22(Form1, f1, length, (readsize / 1024 / 1024) / ((zeit - cztimer) / 1000))
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read last sector")
                fehler_ = "06"
                Modul_anabmeldung.CloseHandle(File2)
                Modul_anabmeldung.CloseHandle(File1)
                Exit Sub
            End If
        End If
        ' Flushing comes before dismount and unlock so buffered writes reach the device before the
        ' volume is released.
        ergebnis_bool = Module1.FlushFileBuffers(File2)
        Modul_anabmeldung.DismountVolume(File2)
        Modul_anabmeldung.UnlockVolume(File2)
        ergebnis_bool = Modul_anabmeldung.CloseHandle(File2)
        ergebnis_bool = Modul_anabmeldung.CloseHandle(File1)

        RaiseEvent refresh_6(Me, 0, 0, 0, sprachdatei(20))
        Exit Sub
' Error path: closes whichever handles were opened; 0 means a handle was never assigned.
Fehler_:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        RaiseEvent refresh_6(Me, 0, 0, 0, "err=" & Err.Description)
        If File2 <> 0 And File2 <> INVALID_HANDLE_VALUE Then Modul_anabmeldung.CloseHandle(File2)
        If File1 <> 0 And File1 <> INVALID_HANDLE_VALUE Then Modul_anabmeldung.CloseHandle(File1)
        Exit Sub
    End Sub


    ''' <summary>
    ''' Reads the volume back block by block and compares each block with the same block of the
    ''' image file after its 100-byte header, using the same geometry header and block size as
    ''' img_schreiben.
    ''' </summary>
    Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo Fehler_
        Dim byte1 As Long = 0
        Dim Hash2 As String
        Dim Anzahl As Long
        Dim File1, File2, File3 As Long
        Dim ergebnis_bool As Boolean
        Dim ergebnis, readsize, writesize As Long
        Dim i As Long
        Dim ergebnis_byte(), ergebnis_byte_write() As Byte
        Dim pfad As String
        Dim length As Long
        Dim zeit, cztimer As Single, datamax As Long
        Dim read As Long = 0, quelle_org As String
        Dim Named2, Named1 As String

        fehler_ = ""
        pfad = quelle
        Named2 = "\\.\" & Left(ziel, 2)
        Named1 = pfad
        Hash2 = Named1
        File2 = 0
        Dim x2 As IntPtr
        x2 = 0
        ' Read and write access as in img_schreiben, although only reads are done here.
        File2 = Modul_anabmeldung.CreateFile(Named2, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_WRITE Or FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If File2 = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            Modul_anabmeldung.CloseHandle(File2)
            Exit Sub
        End If

        ' Unlike img_schreiben, the lock is tried only once.
        If Modul_anabmeldung.LockVolume2(File2) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01" : Modul_anabmeldung.CloseHandle(File2) : Exit Sub
        End If

        File1 = Modul_anabmeldung.CreateFile(Hash2, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If File1 = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            Modul_anabmeldung.CloseHandle(File2)
            Exit Sub
        End If
        ' Header read as in img_schreiben, leaving the image position at byte 100.
        ReDim ergebnis_byte(99)


        ergebnis_bool = Modul_anabmeldung.ReadFile(File1, ergebnis_byte, 100, readsize, IntPtr.Zero)
        read = 0

        geometry_zlinder = ergebnis_byte(0 + read) & ergebnis_byte(1 + read) & ergebnis_byte(2 + read) & ergebnis_byte(3 + read) & ergebnis_byte(4 + read) & ergebnis_byte(5 + read) & ergebnis_byte(6 + read) & ergebnis_byte(7 + read) & ergebnis_byte(8 + read) & ergebnis_byte(9 + read)
        read = 10
        geometry_trackzylinder = ergebnis_byte(0 + read) & ergebnis_byte(1 + read) & ergebnis_byte(2 + read) & ergebnis_byte(3 + read) & ergebnis_byte(4 + read) & ergebnis_byte(5 + read) & ergebnis_byte(6 + read) & ergebnis_byte(7 + read) & ergebnis_byte(8 + read) & ergebnis_byte(9 + read)
        read = 20
        geometry_sekttorencylinder = ergebnis_byte(0 + read) & ergebnis_byte(1 + read) & ergebnis_byte(2 + read) & ergebnis_byte(3 + read) & ergebnis_byte(4 + read) & ergebnis_byte(5 + read) & ergebnis_byte(6 + read) & ergebnis_byte(7 + read) & ergebnis_byte(8 + read) & ergebnis_byte(9 + read)

        read = 30
        geometry_bytesektoren = ergebnis_byte(0 + read) & ergebnis_byte(1 + read) & ergebnis_byte(2 + read) & ergebnis_byte(3 + read) & ergebnis_byte(4 + read) & ergebnis_byte(5 + read) & ergebnis_byte(6 + read) & ergebnis_byte(7 + read) & ergebnis_byte(8 + read) & ergebnis_byte(9 + read)
        datamax = geometry_zlinder
        writesize = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        length = geometry_zlinder * writesize
        ' Two buffers of equal size, one for the image and one for the drive, so vergleichen
        ' compares arrays of the same length.
        ReDim ergebnis_byte(writesize)
        ReDim ergebnis_byte_write(writesize)
        RaiseEvent refresh_6(Me, 0, 0, 0, sprachdatei(16))
        cztimer = timer()
        i = geometry_zlinder

        ' One pass per block; a failure closes both handles and leaves with a code in fehler_.
        For i = i To 1 Step -1
            Debug.WriteLine(i)
            If copystop = 1 Then LOGprint("Port " & port & " - IMG verify canceled") : fehler_ = "08" : Modul_anabmeldung.CloseHandle(File2) : Modul_anabmeldung.CloseHandle(File1) : Exit Sub
            ergebnis_bool = Modul_anabmeldung.ReadFile(File1, ergebnis_byte, writesize, readsize, IntPtr.Zero)
            If ergebnis_bool = True And readsize <> 0 Then
                ' Reads from the drive the same number of bytes that were read from the image.
                ergebnis_bool = Modul_anabmeldung.ReadFile(File2, ergebnis_byte_write, readsize, writesize, IntPtr.Zero)
                zeit = timer()
                ' A failed drive read, or a byte count that differs from the image read, ends the
                ' verify with "032".
                If ergebnis_bool = False Or readsize <> writesize Then LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - i & "/" & geometry_sekttorencylinder) : fehler_ = "032" : Modul_anabmeldung.CloseHandle(File2) : Modul_anabmeldung.CloseHandle(File1) : Exit Sub
                ' The first block that differs ends the verify with "033" and logs the block
                ' number.
                If vergleichen(ergebnis_byte, ergebnis_byte_write) = False Then LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - i & "/" & geometry_sekttorencylinder) : fehler_ = "033" : Modul_anabmeldung.CloseHandle(File2) : Modul_anabmeldung.CloseHandle(File1) : Exit Sub

                byte1 = byte1 + readsize
                ' The last argument is the start time cztimer; the window's handler takes timer()
                ' minus it as the time for the speed.
                If zeit - cztimer <> 0 Then RaiseEvent img_verify_response1(Form1, port, byte1, length, sprachdatei(53), CInt(cztimer))
            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - i & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                Modul_anabmeldung.CloseHandle(File2)
                Modul_anabmeldung.CloseHandle(File1)
                Exit Sub
            End If
        Next i
        ' Same remainder rule as in img_schreiben: the bytes after the whole blocks and before the
        ' end of the image are compared as one short block.
        If byte1 < FileLen(quelle) - 100 Then
            writesize = FileLen(quelle) - byte1 - 100
            Debug.WriteLine("Restblock: " & writesize)
            ReDim ergebnis_byte(writesize)
            ReDim ergebnis_byte_write(writesize)

            zeit = timer()
            cztimer = timer()
            ergebnis_bool = Modul_anabmeldung.ReadFile(File1, ergebnis_byte, writesize, readsize, IntPtr.Zero)
            zeit = timer()
            If ergebnis_bool = True And readsize <> 0 Then
                cztimer = timer()
                ergebnis_bool = Modul_anabmeldung.ReadFile(File2, ergebnis_byte_write, readsize, writesize, IntPtr.Zero)
                zeit = timer()
                If ergebnis_bool = False Or readsize <> writesize Then LOGprint("Port " & port & " - IMG verify Error:  could not read last sector") : fehler_ = "05" : Modul_anabmeldung.CloseHandle(File2) : Modul_anabmeldung.CloseHandle(File1) : Exit Sub
                If vergleichen(ergebnis_byte, ergebnis_byte_write) = False Then LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ") : fehler_ = "055" : Modul_anabmeldung.CloseHandle(File2) : Modul_anabmeldung.CloseHandle(File1) : Exit Sub

                byte1 = byte1 + readsize
                ' Here the last argument is the elapsed ms of the final read, not the start time
                ' as in the loop.
                If zeit - cztimer <> 0 Then RaiseEvent img_verify_response1(Form1, port, byte1, length, sprachdatei(53), CLng(zeit - cztimer))
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                Modul_anabmeldung.CloseHandle(File2)
                Modul_anabmeldung.CloseHandle(File1)
                Exit Sub
            End If
        End If

        ' No flush is needed because only reads were done; the volume is dismounted, unlocked and
        ' closed as after the write.
        Modul_anabmeldung.DismountVolume(File2)
        Modul_anabmeldung.UnlockVolume(File2)
        ergebnis_bool = Modul_anabmeldung.CloseHandle(File2)
        ergebnis_bool = Modul_anabmeldung.CloseHandle(File1)


        RaiseEvent refresh_6(Me, 0, 0, 0, sprachdatei(20))

        Exit Sub
' Error path: byte1 tells how far the comparison got before the runtime error.
Fehler_:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        RaiseEvent refresh_6(Me, 0, byte1, 0, "err=" & Err.Description)
        If File2 <> 0 And File2 <> INVALID_HANDLE_VALUE Then Modul_anabmeldung.CloseHandle(File2)
        If File1 <> 0 And File1 <> INVALID_HANDLE_VALUE Then Modul_anabmeldung.CloseHandle(File1)
        Exit Sub
    End Sub
    ''' <summary>
    ''' True only if both arrays have the same length and every byte matches; it returns False at
    ''' the first difference, and two empty arrays count as equal.
    ''' </summary>
    Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean
        Dim i As Integer
        ' Arrays of different lengths never match, so no byte is compared.
        If array01.Length <> array02.Length Then Return False
        For i = 0 To array01.Length - 1
            If array01(i) <> array02(i) Then Return False
        Next
        Return True
    End Function
End Class
