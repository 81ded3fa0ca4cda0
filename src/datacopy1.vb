' Duplicates a master source onto a USB drive and can verify the result, reporting progress and
' outcome through events and a log file. p1 is the entry point: it reads the job settings from the
' public fields, can format the target through format.com, and then takes one of two paths. If
' ucb.img exists, img_schreiben streams that image block by block onto the raw volume and
' img_verify reads it back. Otherwise suche copies the source tree recursively and prüfen checks
' it. The workers report failure by setting the shared fehler_ string, which p1 inspects after
' each step, and the copy and verify loops poll copystop so a run can be cancelled between files
' or blocks.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
''' <summary>
''' One instance handles one target drive per job; its public fields hold both the inputs and the
''' results of that job, so parallel jobs need separate instances.
''' </summary>
Public Class datacopy1
    Public WithEvents RAWimage1 As RAWmode_Port1
    ''' <summary>
    ''' Win32 access, sharing and creation values passed to CreateFile when opening the raw volume
    ''' and the image file.
    ''' </summary>
    Const GENERIC_READ As Integer = &H80000000
    Const GENERIC_WRITE As Integer = &H40000000
    Const FILE_SHARE_READ As Integer = 1
    Const FILE_SHARE_WRITE As Integer = 2
    Const INVALID_HANDLE_VALUE As Integer = -1
    Const OPEN_EXISTING As Integer = 3
    ''' <summary>
    ''' Geometry read from the 100-byte image header by img_schreiben and img_verify; img_kopie
    ''' declares locals of the same names that hide these fields.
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
    '  *****************USB************************

    Public FileNR As Integer

    ' **************welche Routine+ Fortschritt********
    Public dir1_ As DirectoryInfo
    ''' <summary>
    ''' p1 copies laufwerk_, dir1_, quellpfad_, stick_ and lösch into locals at its start, so they
    ''' must be set before p1 runs; suche and prüfen also read quellpfad_ directly to strip the
    ''' source root from each path.
    ''' </summary>
    Public quellpfad_ As String
    Public laufwerk_ As String

    Public stick_ As String
    ''' <summary>
    ''' Counts files handled; p1 resets it before copying and again before verifying, so each
    ''' phase's refresh_1 counter starts at 1.
    ''' </summary>
    Public zähler As Long
    Public lösch As Long
    Public mmp_s As Long
    Public master_ As String
    ''' <summary>
    ''' Physical drive number handed to Write_DI and DirectCompare; img_kopie refuses to write when
    ''' it is 0.
    ''' </summary>
    Public ph_drive_2 As Integer
    Public lic_meldung As String
    ''' <summary>
    ''' When True, p1 runs the matching verify pass after the copy.
    ''' </summary>
    Public verivy As Boolean
    ''' <summary>
    ''' Shared error channel: an empty string means success, any text or short code means failure,
    ''' and p1 decides the outcome from it after each step.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' Holds the start time in ms during a copy and the elapsed ms afterwards; it is passed on in
    ''' the progress and done events.
    ''' </summary>
    Public Rate As Long
    Public Declare Function GetLastError Lib "kernel32" () As Integer

    Private Declare Function SetFilePointerEx Lib "kernel32" (ByVal hDevice As IntPtr, ByVal ToMove As Long, ByRef lpnewBuffer As IntPtr, ByVal MoveMethode As Long) As Boolean
    ''' <summary>
    ''' Native entry points wrapped by Struktur and struktur2 to build the reference structure of a
    ''' drive into a temp folder.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function
    ''' <summary>
    ''' Native drive helpers; in this class Write_DI is called by img_kopie and DirectCompare by
    ''' prüfen_img.
    ''' </summary>
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    Private Declare Function Write_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal sektorgrösse As Integer, ByVal sektoranzahl As Integer, ByVal quelle As String) As Boolean
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    <DllImport("oem_usb_support.dll", EntryPoint:="Get_USB_Information2", CharSet:=CharSet.Ansi)>
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    End Function
    <DllImport("oem_usb_support.dll", EntryPoint:="Get_PDI", CharSet:=CharSet.Ansi)>
    Private Shared Function Get_PDI(ByVal laufwerk As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Callers treat a return of 0 or 1 as equal files and any other value as a failure, storing
    ''' that value in fehler_ as text.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function

    ''' <summary>
    ''' ANSI CopyFileEx that calls Fortschrittsanzeige during each copy; a zero return means the
    ''' copy failed, and suche retries in that case.
    ''' </summary>
    Private Declare Function CopyFileEx Lib "kernel32.dll" Alias "CopyFileExA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As Fortschritt, ByVal lpData As Integer, ByRef pbcancel As Long, ByVal dwCopyFlags As Integer) As Integer
    Public Declare Function SetVolumeLabel Lib "kernel32.dll" Alias "SetVolumeLabelA" (ByVal lpRootPathName As String, ByVal lpVolumeName As String) As Long

    ''' <summary>
    ''' Signature of the CopyFileEx progress routine; Fortschrittsanzeige matches it, so AddressOf
    ''' can build the delegate.
    ''' </summary>
    Private Delegate Function Fortschritt(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer

    Private pbcancel As Long ' Breakflag FileCopy
    Private nresult As Long ' Umsetzung FileCopy
    Const COPY_FILE_RESTARTABLE As Integer = 2

    '******************************************Event********************************
    Public Event refresh_1(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    ''' <summary>
    ''' Byte progress: bytes done, bytes total and a rate value, raised from the CopyFileEx callback
    ''' and from the image write loop.
    ''' </summary>
    Public Event refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer)
    Public Event verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String)
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Integer)
    ''' <summary>
    ''' Final outcome of a p1 run, with result text from sprachdatei, the stick number, elapsed ms,
    ''' the error text and lic_meldung.
    ''' </summary>
    Public Event done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer, ByVal f_meldung As String, ByVal lc_meldung1 As String)
    Public Event done_2(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_3(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_4(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_5(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_6(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_7(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_8(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_9(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_10(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event verify_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    Public Event done(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    '***************************
    Public Sub p1()
        ' Any exception jumps to L1, which logs it and still raises done_1, so the caller hears of
        ' the failure.
        On Error GoTo L1

        Dim laufwerk As String = laufwerk_
        Dim dir1 As DirectoryInfo = dir1_
        Dim quellpfad As String = quellpfad_
        zähler = 0
        Dim lösch As Long = Me.lösch
        ' stick_ is a string; this assignment converts it to a number, so a non-numeric value
        ' raises an error and lands at L1.
        Dim ii As Integer = stick_
        fehler_ = ""
        ' Schreibtest probes the target before anything destructive runs; a failure ends the job
        ' as write protection without formatting.
        If Schreibtest(laufwerk) = False Then
            LOGprint(" - Stick " & ii & " Kopie fehlerhaft : Der Zugriff auf den Datenträger ist nicht möglich - write protect")
            RaiseEvent done_1(Me, sprachdatei(25), CStr(ii), Rate, "write protection", "")
            Exit Sub
        End If

        ' lösch = 1 formats the drive first; löschen_1 reports problems only through fehler_,
        ' hence the check right after it.
        If lösch = 1 Then
            löschen_1()
            If fehler_ <> "" Then
                LOGprint(" - Stick " & ii & " Kopie fehlerhaft : " & fehler_)
                RaiseEvent done_1(Me, sprachdatei(25), CStr(ii), Rate, fehler_, "")
                Exit Sub
            End If
        End If

        ' Start time in ms; after copying it becomes the elapsed time, e.g. start 3723004 and end
        ' 3725504 give 2500.
        Rate = timer()
        ' Both ucb.img and ucb.info must exist for image mode; otherwise the whole directory tree
        ' is copied file by file. quellpfad must end with a separator for these paths to work.
        If File.Exists(quellpfad & "ucb.img") And File.Exists(quellpfad & "ucb.info") Then
            LOGprint(" - Stick " & ii & " Imagekopie " & quellpfad)
            img_schreiben(laufwerk, quellpfad & "ucb.img", ii)
            Rate = timer() - Rate
            ' timer restarts at 0 at midnight, so a run that crosses midnight gives a negative
            ' difference, which is clamped to 0 here.
            If Rate < 0 Then Rate = 0
            If verivy = True Then
                zähler = 0
                ' img_verify re-reads the volume and compares it with the same image; its outcome
                ' is left in fehler_.
                img_verify(laufwerk, quellpfad & "ucb.img", CStr(ii))
            End If
        Else
            ' The free space on the target must exceed masterspeicher; equal values fail as well.
            If freier_speicher(laufwerk) <= masterspeicher Then
                fehler_ = " Memory error"
                RaiseEvent done_1(Me, sprachdatei(25), CStr(ii), Rate, fehler_, "")
                LOGprint(" - Fehler beim Kopieren :  Zielspeicher zu gering!")
                Exit Sub
            End If
            LOGprint(" - Stick 1 Dateikopie " & quellpfad)
            ' suche copies into the drive root and sets fehler_ on a cancel or a repeated
            ' CopyFileEx failure.
            suche(dir1, ii, laufwerk, quellpfad)
            If copystop = 1 Then
                fehler_ = "cancel"
            Else
                ' SetVolumeLabel returns 0 on failure; a failed label is only logged and does not
                ' fail the job.
                If SetVolumeLabel(laufwerk, VolumeName) = 0 Then
                    LOGprint(" - Fehler beim Schreiben des Volumename :" & VolumeName)
                End If
                Rate = timer() - Rate
                If Rate < 0 Then Rate = 0

                lic_meldung = ""
                ' Verification runs only when copying left fehler_ empty; prüfen walks the same
                ' source tree and checks each file on the target.
                If verivy = True And fehler_ = "" Then
                    zähler = 0
                    prüfen(dir1, ii, laufwerk, quellpfad)
                End If
            End If
        End If
        ' On this path done_1 is raised only for stick 1; other sticks are reported here through
        ' the log alone.
        If fehler_ = "" Then
            LOGprint(" - Stick 1 Kopie fehlerfrei abgeschlossen")
            If ii = 1 Then
                RaiseEvent done_1(Me, sprachdatei(26), CStr(ii), Rate, fehler_, lic_meldung)
            End If
        Else
            LOGprint(" - Stick 1 Kopie fehlerhaft : " & fehler_)
            If ii = 1 Then
                RaiseEvent done_1(Me, sprachdatei(25), CStr(ii), Rate, fehler_, lic_meldung)
            End If
        End If
        Exit Sub
L1:
        LOGprint(" - Fehler beim Kopieren : " & Err.Description)
        RaiseEvent done_1(Me, sprachdatei(25), CStr(ii), Rate, fehler_, lic_meldung)
    End Sub
    ''' <summary>
    ''' Copies the files of dir into laufwerk and then descends into each subfolder, keeping the
    ''' same relative layout. The relative part is the full path minus the length of quellpfad_. For
    ''' example, quellpfad_ D:\master\ and file D:\master\sub\a.txt give sub\a.txt, which is written
    ''' to E:\sub\a.txt for laufwerk E:\. laufwerk must therefore end with a separator.
    ''' </summary>
    Public Sub suche(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""

        Dim a As Integer
        Dim pfad As String
        Dim f As FileInfo
        ' GetFiles lists only this folder, so all files of a level are copied before its
        ' subfolders are handled by the recursion below.
        For Each f In dir.GetFiles()
            Dim error_code As String = ""

            ' Cancellation is checked once per file, so a copy already running finishes before the
            ' walk stops.
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            pfad = Right(f.FullName, Len(f.FullName) - Len(quellpfad_))
            a = 0
            ' Clearing the attributes of an existing target lets a read-only or hidden copy be
            ' overwritten.
            If File.Exists(laufwerk & pfad) Then File.SetAttributes(laufwerk & pfad, FileAttributes.Normal)
DO_AGAIN:
            ' a counts attempts; with copy_anzahl_vorgabe = 2, a failing copy runs three times (a
            ' = 1, 2, 3) before fehler_ becomes Copy error.
            a = a + 1

            If copyformat = 1 Then
                error_code = CopyFileEx(f.FullName, laufwerk & pfad, AddressOf Fortschrittsanzeige, 0, pbcancel, COPY_FILE_RESTARTABLE)
                If error_code = 0 Then
                    If a > copy_anzahl_vorgabe Then
                        fehler_ = "Copy error"
                        Exit Sub
                    Else
                        GoTo DO_AGAIN
                    End If
                End If
            Else
                ' FileCopy throws on failure instead of returning a code, so the error propagates
                ' to the handler in p1.
                FileCopy(f.FullName, laufwerk & pfad)
                error_code = 1
            End If
            Dim sourceFileInfo As New FileInfo(f.FullName)
            Dim destinationFileInfo As New FileInfo(laufwerk & pfad)

            ' Only Hidden and ReadOnly are carried over, and only after writing, since a file
            ' already marked read-only could not be written.
            If (sourceFileInfo.Attributes And FileAttributes.Hidden) <> 0 Then
                destinationFileInfo.Attributes = destinationFileInfo.Attributes Or FileAttributes.Hidden
            End If
            If (sourceFileInfo.Attributes And FileAttributes.ReadOnly) <> 0 Then
                destinationFileInfo.Attributes = destinationFileInfo.Attributes Or FileAttributes.ReadOnly
            End If
            ' Progress is sent to the UI only for ii = 1.
            zähler = zähler + 1
            If ii = 1 Then  ' master 
                RaiseEvent refresh_1(Me, CStr(zähler), f.Name, CStr(ii), sprachdatei(24))
            End If

        Next
        Dim di As DirectoryInfo
        For Each di In dir.GetDirectories()
            pfad = Right(di.FullName, Len(di.FullName) - Len(quellpfad_))

            ' Folder attributes are copied only when the folder is created now; an existing target
            ' folder keeps its own.
            If Not Directory.Exists(laufwerk & pfad) Then
                Directory.CreateDirectory(laufwerk & pfad)
                Dim sourceFileInfo As New DirectoryInfo(di.FullName)
                Dim destinationFileInfo As New DirectoryInfo(laufwerk & pfad)

                If (sourceFileInfo.Attributes And FileAttributes.Hidden) <> 0 Then
                    destinationFileInfo.Attributes = destinationFileInfo.Attributes Or FileAttributes.Hidden
                End If
                If (sourceFileInfo.Attributes And FileAttributes.ReadOnly) <> 0 Then
                    destinationFileInfo.Attributes = destinationFileInfo.Attributes Or FileAttributes.ReadOnly
                End If
            End If
            ' An error left by the previous subfolder's recursion stops the walk before the next
            ' subfolder.
            If fehler_ <> "" Then Exit Sub
            suche(di, ii, laufwerk, quellpfad)
        Next

    End Sub
    ''' <summary>
    ''' Formats the drive named by laufwerk_. Exceptions thrown from Formatieren are caught at L0,
    ''' while Formatieren itself sets fehler_ when the resulting file system is wrong.
    ''' </summary>
    Public Sub löschen_1()
        On Error GoTo L0
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        Formatieren(laufwerk)
        ' An error during formatting sets fehler_, so p1 ends the job.
        Exit Sub
L0:
        fehler_ = "format error"
    End Sub
    ''' <summary>
    ''' Verifies a finished copy by walking the source tree the same way suche does, stopping at the
    ''' first missing or unequal file.
    ''' </summary>
    Public Sub prüfen(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        Dim s_ As String
        Dim pfad As String
        Dim f As FileInfo
        For Each f In dir.GetFiles()

            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            zähler = zähler + 1
            RaiseEvent refresh_1(Me, CStr(zähler), f.Name, CStr(ii), sprachdatei(53))

            pfad = Right(f.FullName, Len(f.FullName) - Len(quellpfad_))
            ' A missing target file fails with a message text rather than a code.
            If File.Exists(laufwerk & pfad) = False Then
                s_ = Replace(sprachdatei(31), "&ii&", " " & CStr(ii))
                fehler_ = "Achtung : bei Stick " & CStr(ii) & " wurden nicht alle Daten kopiert!"
                Exit Sub
            End If
            If copyformat = 1 Then
                ' CheckFilesEqual's integer result is stored as text; 0 and 1 pass and clear
                ' fehler_, and any other value ends the walk with that value.
                fehler_ = CheckFilesEqual(ii, f.FullName, laufwerk & pfad, True)
                If fehler_ <> "0" And fehler_ <> "1" Then Exit Sub
                fehler_ = ""
            Else
                If File.Exists(laufwerk & pfad) = False Then fehler_ = "-1" : Exit Sub
            End If

        Next
        Dim di As DirectoryInfo
        For Each di In dir.GetDirectories()
            pfad = Right(di.FullName, Len(di.FullName) - Len(quellpfad_))
            If fehler_ <> "" Then Exit Sub
            prüfen(di, ii, laufwerk, quellpfad)
        Next

    End Sub
    ''' <summary>
    ''' Returns the SHA-512 of a file as uppercase hex, two digits per byte, so 128 characters. A
    ''' missing file gives the text Datei nicht gefunden, and an exception closes the stream and
    ''' returns Nothing.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        ' SHA512-Hash der Datei als HEX-String
        On Error GoTo L0
        If Not File.Exists(input2) Then Return "Datei nicht gefunden"

        Dim filelength As Long = FileLen(input2)
        Dim Hash As String = ""
        Dim hexwert As String = ""
        ' FileShare.Read lets other readers keep access to the file while it is hashed.
        Dim FileStream As New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
        Dim sha As New SHA512Managed
        Dim Hashbyte As Byte() = sha.ComputeHash(FileStream)
        FileStream.Close()

        For i As Integer = 0 To Hashbyte.Length - 1
            hexwert = Hex(Hashbyte(i))
            ' Hex drops leading zeros, e.g. 10 becomes A, so single digits are padded to 0A to
            ' keep two characters per byte.
            If Len(hexwert) = 1 Then hexwert = "0" & hexwert
            Hash &= hexwert
        Next
        Return Hash
L0:
        If FileStream IsNot Nothing Then FileStream.Close()
    End Function

    ''' <summary>
    ''' Progress routine for CopyFileEx. It forwards the byte counts through refresh_22 and returns
    ''' the default 0, which CopyFileEx reads as "continue copying".
    ''' </summary>
    Public Function Fortschrittsanzeige(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
        RaiseEvent refresh_22(Me, CStr(Fix(TotalBytesTransferred)), CStr(TotalFileSize), Rate)
    End Function

    ''' <summary>
    ''' Milliseconds since midnight on the local clock, e.g. 01:02:03.004 gives (3600 + 120 + 3) *
    ''' 1000 + 4 = 3723004; the count restarts at 0 each midnight.
    ''' </summary>
    Public Function timer() As Long ' Long
        'Zeit
        Dim thistime As Date = Now()
        Return ((thistime.Hour * 3600) + (thistime.Minute * 60) + thistime.Second) * 1000 + thistime.Millisecond

    End Function


    Public Function LicProtector(ByVal ii As String)

    End Function
    ''' <summary>
    ''' Writes an image through Write_DI using parameters read from ucb.dat in quelle. The fourth
    ''' and tenth lines must be key=value pairs, and their values become the sector size and sector
    ''' count for Write_DI. A file that is too short, or a line without =, raises an error and lands
    ''' at L0.
    ''' </summary>
    Public Function img_kopie(ByVal laufwerk As String, ByVal quelle As String, ByVal ii As String)
        On Error GoTo L0
        Dim run As Long = 0
        Dim ZBS1 As Long
        Dim ZBS As Long
        FileOpen(10, quelle & "ucb.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        Dim zeile1 As String = LineInput(10)
        Dim zeile2 As String = LineInput(10)
        Dim zeile3 As String = LineInput(10)

        Dim zeile4 As String = LineInput(10)
        Dim zeile5 As String = LineInput(10)
        Dim zeile6 As String = LineInput(10)
        Dim zeile7 As String = LineInput(10)

        Dim zeile8 As String = LineInput(10)
        Dim zeile9 As String = LineInput(10)
        Dim zeile10 As String = LineInput(10)
        Dim zeile11 As String = LineInput(10)
        FileClose(10)
        Dim feld() As String
        feld = Split(zeile4, "=")
        ZBS1 = CLng(feld(1))
        feld = Split(zeile10, "=")
        ZBS = CLng(feld(1))

        Dim erfolg As Boolean
        Dim geometry_zlinder As String
        Dim geometry_trackzylinder As String
        Dim geometry_sekttorencylinder As String
        Dim geometry_bytesektoren As String
        ' The drive index comes from the letter, e.g. E gives 69 - 65 = 4; these locals hide the
        ' class geometry fields.
        erfolg = Get_PDI(Asc(laufwerk) - 65, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)

        ' A mismatch is recorded in fehler_ and logged but does not stop the write.
        If Val(geometry_trackzylinder) <> ZBS1 Then
            fehler_ = "Falsches Zielformat  / Stick 1 : " & CStr(ZBS1) & " -> " & geometry_trackzylinder
            LOGprint(" - Stick 1 : " & fehler_)
        End If

        ' Physical drive 0 is refused before any write.
        If ph_drive_2 = 0 Then
            fehler_ = "Schreibversuch auf Laufwerk 0 - Abbruch "
            Exit Function
        End If
DO_AGAIN:
        ' run allows one retry; fehler_ is set only when the second Write_DI call also fails.
        run = run + 1
        If Write_DI(CInt(ii), ph_drive_2, CInt(ZBS1), CInt(ZBS), quelle & "ucb.img") = False Then
            If run < 2 Then GoTo DO_AGAIN
            fehler_ = "Schreibfehler \ Ph_drive=" & CStr(ph_drive_2) & "  Quelle=" & quelle & "ucb.img" & Chr(13) & " Bytes/Sektor= " & CStr(ZBS1) & " , Copy sector= " & CStr(ZBS)

        End If
        Exit Function
L0:
        fehler_ = Err.Description
        LOGprint(" - Stick 1 IMG Schreibfehler : " & fehler_)
        ' File 10 may still be open when LineInput fails, so it is closed here.
        FileClose(10)
    End Function
    ''' <summary>
    ''' Appends a timestamped line to log.txt beside the executable, opening and closing the file
    ''' for each message so other writers can share it. On an error it retries and gives up silently
    ''' after the sixth failed attempt. The timestamp is followed directly by the message, with no
    ''' separator.
    ''' </summary>
    Public Function LOGprint(ByVal message As String)
        Dim error_count As Long = 0
        ' Error
        On Error GoTo L1
L0:
        FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)

        PrintLine(FileNR, Now() & message)
        FileClose(FileNR)
        Exit Function
L1:
        FileClose(FileNR)
        error_count += 1
        If error_count > 5 Then Exit Function
        Resume L0
    End Function
    ' ******************IMG schreiben*********************

    Public Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        ' Rebuilds the reference structure of drive ziel in temp\stickN, then compares its
        ' Result.Txt and SD_REF.2 with the copies in quelle. The outcome is reported only in
        ' fehler_.
        On Error GoTo L0
        fehler_ = ""

        If Directory.Exists(Application.StartupPath & "\temp") = False Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If
        ' An earlier folder for this stick is deleted with its contents, so old reference files
        ' cannot take part in the comparison.
        If Directory.Exists(Application.StartupPath & "\temp\stick" & CStr(ii)) = False Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & CStr(ii))
        Else
            Directory.Delete(Application.StartupPath & "\Temp\stick" & CStr(ii), True)
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & CStr(ii))
        End If

        Dim s As Boolean
        ' Struktur returns -1 when SetFilePath returns 0, and only that case goes on to
        ' CreateStructure, which must return 0. The drive is passed as the character code of
        ' ziel's first letter, e.g. 69 for E.
        If Struktur(Application.StartupPath & "\temp\stick" & CStr(ii)) <> 0 Then
            If struktur2(Asc(Left(CStr(ziel), 1))) = False Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & CStr(s)
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & CStr(s)
            Exit Function
        End If

        ' Both files must compare as 0 or 1; the first other value ends the check with its code in
        ' the message.
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & CStr(ii) & "\Result.Txt", quelle & "Result.Txt", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & CStr(ii) & "\SD_REF.2", quelle & "SD_REF.2", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler  " & fehler_

            Exit Function
        End If

        Exit Function
L0:
        fehler_ = "Systemfehler : " & Err.Description

        Exit Function
    End Function
    ''' <summary>
    ''' Compares the raw drive ph_drive_2 with ziel &amp; ucb.img through DirectCompare. Negative
    ''' results are errors, while zero and positive results pass. verify_done_1 announces the phase
    ''' first.
    ''' </summary>
    Public Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer

        On Error GoTo L0
        fehler_ = ""
        RaiseEvent verify_done_1(Me, sprachdatei(53), CStr(ii))
        Dim ergebniswert As Integer

        ergebniswert = DirectCompare(ziel & "ucb.img", ph_drive_2, ii)
        If ergebniswert < 0 Then
            fehler_ = "verify Fehler : " & CStr(ergebniswert)
            Exit Function
        Else
            fehler_ = ""
        End If

        Exit Function
L0:
        fehler_ = "Systemfehler : " & Err.Description
        Exit Function
    End Function
    ''' <summary>
    ''' Maps SetFilePath's result: 0 becomes -1, and any other value becomes 0.
    ''' </summary>
    Public Function Struktur(ByVal f As String) As Integer
        Dim ret As Integer
        ret = SetFilePath(f)
        If ret = 0 Then
            Return (-1)
        End If
        Return (0)
    End Function
    ''' <summary>
    ''' True only when CreateStructure returns 0.
    ''' </summary>
    Public Function struktur2(ByVal f As Byte) As Boolean
        Dim Ret As Integer

        Ret = CreateStructure(f)
        If Ret = 0 Then
            Return (True)
        End If
        Return (False)
    End Function
    ''' <summary>
    ''' Formats the drive with format.com, using arguments built from the DriveFormat settings,
    ''' waits for it to finish and then checks the resulting file system. For example, laufwerk_ E:\
    ''' with FAT32, quick mode, cluster standard and Volumename_flag 0 gives the arguments E:
    ''' /FS:FAT32 /Q /V:  /Y.
    ''' </summary>
    Public Sub Formatieren(ByVal laufwerk_ As String)

        RaiseEvent refresh_1(Me, CStr(1), "", CStr(1), sprachdatei(79))
        Dim command As String = ""
        command = Left(laufwerk_, 2)

        command = command & " /FS:" & DriveFormat_system
        If DriveFormat_Quick = True Then command = command & " /Q"
        ' /A is added only when DriveFormat_Cluster is something other than standard.
        If DriveFormat_Cluster <> "standard" Then command = command & " /A:" & DriveFormat_Cluster
        ' With Volumename_flag 0 the label is left empty; otherwise VolumeName is used, the same
        ' name p1 sets after a file copy.
        If Volumename_flag = "0" Then
            command = command & " /V: "
        Else
            command = command & " /V:" & VolumeName
        End If
        command = command & " /Y"
        Dim startInfo As New ProcessStartInfo("format.com", command)

        ' With formatfenster False the process runs hidden; UseShellExecute must be False for
        ' CreateNoWindow to take effect.
        If formatfenster = False Then
            startInfo.UseShellExecute = False
            startInfo.CreateNoWindow = True
        End If
        Dim proc As New Process()

        proc.StartInfo = startInfo
        proc.Start()

        proc.WaitForExit()
        ' Success is judged by format_check reading the drive afterwards, not by the process
        ' result.
        If format_check(Left(laufwerk_, 2)) = False Then fehler_ = "format error"


    End Sub
    ''' <summary>
    ''' True when the drive's reported file system equals DriveFormat_system, ignoring case; a drive
    ''' that is not ready throws, lands at L0 and gives False.
    ''' </summary>
    Private Function format_check(ByVal drv As String) As Boolean
        On Error GoTo L0
        Dim driveType As String
        Dim strDriveFormat As String
        Dim dr As New System.IO.DriveInfo(drv)
        strDriveFormat = dr.DriveFormat

        driveType = CStr(dr.DriveType)
        If UCase(DriveFormat_system) <> UCase(strDriveFormat) Then GoTo L0
        Return (True)
L0:
        Return (False)
    End Function
    ''' <summary>
    ''' Writes an image file onto the volume of ziel through a raw \\.\X: handle. The file starts
    ''' with a 100-byte header of four 10-byte geometry fields. The rest is written one
    ''' cylinder-sized block at a time, followed by any remainder. Each failure leaves a short code
    ''' in fehler_ and is logged with the port.
    ''' </summary>
    Public Sub img_schreiben(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        Dim drv As String

        Dim RAW_Imagefile As String, RAW_Target As String
        Dim error_count As Long = 0
        On Error GoTo L0

        Dim bytesread As Long
        Dim byteswritten As Long
        Dim ret As Boolean
        Dim hsize2 As Long = 0
        fehler_ = ""
        Dim RAWimageFile As String = quelle ' Argument
        ' Left(ziel, 2) keeps the drive letter and colon, e.g. E:\ gives \\.\E: for the raw
        ' volume.
        Dim RAWtarget As String = "\\.\" & Left(ziel, 2)
        Dim buffer() As Byte
        RAW_Imagefile = RAWimageFile
        RAW_Target = RAWtarget
        drv = RAWimageFile

        Dim zylinder As Long
        Dim numBlocks As Long
        Dim gesamtblock As Long
        Dim a1 As Single
        Dim a2 As Single

        Dim dest As IntPtr = 0
        Dim source_handle As Long, destination_handle As Long

        destination_handle = CreateFile(RAW_Target, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If destination_handle = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG Write Error : can not read destination handle")
            CloseHandle(destination_handle)
            Exit Sub
        End If
        Dim unlocks As Long = 0
        ' Locking fails while other handles are open on the volume; it is retried up to ten times,
        ' logging each failure, before giving up with code 01.
        While LockVolume2(destination_handle) = False
            LOGprint("Port " & port & " - IMG Write Error : can not protect destination drive")

            unlocks = unlocks + 1
            If unlocks >= 10 Then
                fehler_ = "01"
                CloseHandle(destination_handle)
                Exit Sub
            End If
        End While

        source_handle = CreateFile(RAWimageFile, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If source_handle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG Write Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(destination_handle)
            Exit Sub
        End If
        ' The header is read first, so the data loop starts at file offset 100 and the header
        ' bytes never reach the drive.
        ReDim buffer(99)
        ret = ReadFile(source_handle, buffer, 100, bytesread, IntPtr.Zero)
        ' Umwandeln der Daten in GEO
        Dim zwi As Long
        zwi = 0
        ' Each field is the decimal text of its ten bytes joined and converted, e.g. bytes
        ' 0,0,0,0,0,0,0,0,0,8 give 0000000008, so 8.
        geometry_zlinder = CInt(buffer(zwi + 0) & buffer(zwi + 1) & buffer(zwi + 2) & buffer(zwi + 3) & buffer(zwi + 4) & buffer(zwi + 5) & buffer(zwi + 6) & buffer(zwi + 7) & buffer(zwi + 8) & buffer(zwi + 9))
        zwi = 10
        geometry_trackzylinder = CInt(buffer(zwi + 0) & buffer(zwi + 1) & buffer(zwi + 2) & buffer(zwi + 3) & buffer(zwi + 4) & buffer(zwi + 5) & buffer(zwi + 6) & buffer(zwi + 7) & buffer(zwi + 8) & buffer(zwi + 9))
        zwi = 20
        geometry_sekttorencylinder = CInt(buffer(zwi + 0) & buffer(zwi + 1) & buffer(zwi + 2) & buffer(zwi + 3) & buffer(zwi + 4) & buffer(zwi + 5) & buffer(zwi + 6) & buffer(zwi + 7) & buffer(zwi + 8) & buffer(zwi + 9))
        zwi = 30
        geometry_bytesektoren = CInt(buffer(zwi + 0) & buffer(zwi + 1) & buffer(zwi + 2) & buffer(zwi + 3) & buffer(zwi + 4) & buffer(zwi + 5) & buffer(zwi + 6) & buffer(zwi + 7) & buffer(zwi + 8) & buffer(zwi + 9))

        zylinder = geometry_zlinder

        ' Bytes per cylinder, e.g. 255 * 63 * 512 = 8225280; gesamtblock is the total for all
        ' cylinders and serves as the progress maximum.
        numBlocks = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        gesamtblock = geometry_zlinder * numBlocks
        ' ReDim with upper bound numBlocks makes numBlocks + 1 bytes, one more than each ReadFile
        ' asks for.
        ReDim buffer(CInt(numBlocks))
        RaiseEvent refresh_1(Me, CStr(0), CStr(0), CStr(0), sprachdatei(24))
        a1 = timer()
        ' One pass per cylinder, counting down from geometry_zlinder to 1, with a cancel check at
        ' the start of each pass.
        While zylinder >= 1
            Debug.WriteLine(zylinder)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG Write canceled")
                fehler_ = "08"
                CloseHandle(destination_handle)
                CloseHandle(source_handle)
                Exit Sub
            End If
            ' A failed or zero-byte read means the image ended before the header said it would,
            ' which ends the write with code 04.
            ret = ReadFile(source_handle, buffer, numBlocks, bytesread, IntPtr.Zero)
            If (ret) And (Not bytesread = 0) Then
                ret = WriteFile(destination_handle, buffer, bytesread, byteswritten, IntPtr.Zero)
                a2 = timer()
                If Not ret And Not bytesread = byteswritten Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write all data from numblock: " & CStr(geometry_zlinder - zylinder) & "/" & CStr(geometry_sekttorencylinder))
                    fehler_ = "03"
                    CloseHandle(destination_handle)
                    CloseHandle(source_handle)
                    Exit Sub
                Else
                    ' hsize2 sums the bytes written and feeds both the progress event and the
                    ' remainder check after the loop.
                    hsize2 = hsize2 + bytesread
                    If Not a2 - a1 = 0 Then RaiseEvent refresh_22(My.Forms.Form1, CStr(hsize2), CStr(gesamtblock), CInt(a1))
                End If
                RaiseEvent refresh_1(Me, CStr(0), CStr(0), CStr(0), sprachdatei(24))
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read all Data : numblck: " & CStr(geometry_zlinder - zylinder) & "/" & CStr(geometry_sekttorencylinder))
                fehler_ = "04"
                CloseHandle(destination_handle)
                CloseHandle(source_handle)

                Exit Sub
            End If
            zylinder = zylinder - 1

        End While

        ' Image data is the file length minus the 100-byte header, and whatever the cylinder loop
        ' left is written as one last block. For example, a 3500-byte file with three 1000-byte
        ' cylinders leaves 3500 - 3000 - 100 = 400.
        If hsize2 < (FileLen(quelle) - 100) Then
            numBlocks = (FileLen(quelle) - hsize2) - 100
            ReDim buffer(CInt(numBlocks))
            Debug.WriteLine("Restblock: " & CStr(numBlocks))
            a1 = timer()
            ret = ReadFile(source_handle, buffer, numBlocks, bytesread, IntPtr.Zero)
            a2 = timer()
            If (ret) And (Not bytesread = 0) Then
                a1 = timer()
                ret = WriteFile(destination_handle, buffer, bytesread, byteswritten, IntPtr.Zero)
                a2 = timer()
                If Not ret And Not bytesread = byteswritten Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write last sector")
                    fehler_ = "05"
                    CloseHandle(destination_handle)
                    CloseHandle(source_handle)
                    Exit Sub
                Else
                    hsize2 = hsize2 + bytesread
                    If Not a2 - a1 = 0 Then RaiseEvent refresh_22(My.Forms.Form1, CStr(hsize2), CStr(gesamtblock), CInt(bytesread / 1024 / 1024 / ((a2 - a1) / 1000)))
                End If

            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(destination_handle)
                CloseHandle(source_handle)
                Exit Sub
            End If
        End If
        ' Flushing before the dismount pushes cached writes to the drive; the dismount makes the
        ' system reread the volume on its next use, and unlocking releases it.
        ret = FlushFileBuffers(destination_handle)

        DismountVolume(destination_handle)

        UnlockVolume(destination_handle)

        CloseHandle(destination_handle)
        CloseHandle(source_handle)

        RaiseEvent refresh_1(Me, CStr(0), CStr(0), CStr(0), sprachdatei(20))

        Exit Sub

L0:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        RaiseEvent refresh_1(Me, CStr(0), CStr(hsize2), CStr(0), "err=" & Err.Description)
        ' Handles are closed only when they were opened, so both 0 and INVALID_HANDLE_VALUE are
        ' skipped.
        If source_handle <> 0 And source_handle <> INVALID_HANDLE_VALUE Then CloseHandle(source_handle)
        If destination_handle <> 0 And destination_handle <> INVALID_HANDLE_VALUE Then
            UnlockVolume(destination_handle)
            CloseHandle(destination_handle)
        End If
    End Sub
    ' ***********************IMG verify*****************

    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        ' Reads the volume of ziel back and compares it block by block with the image quelle,
        ' using the same header, cylinder loop and remainder as img_schreiben. Codes 032, 033 and
        ' 055 mark a short read from the drive or unequal data.
        Dim drv As String
        Dim RAW_Imagefile As String, RAW_Target As String
        Dim error_count As Long = 0
        On Error GoTo L0

        Dim bytesread As Long
        Dim byteswritten As Long
        Dim ret As Boolean
        Dim hsize2 As Long = 0
        fehler_ = ""
        Dim RAWimageFile As String = quelle ' Argument
        Dim RAWtarget As String = "\\.\" & Left(ziel, 2)
        Dim buffer() As Byte
        Dim buffer2() As Byte
        RAW_Imagefile = RAWimageFile
        RAW_Target = RAWtarget
        drv = RAWimageFile

        Dim zylinder As Long
        Dim numBlocks As Long
        Dim gesamtblock As Long
        Dim a1 As Single
        Dim a2 As Single

        Dim dest As IntPtr = 0
        Dim source_handle As Long, destination_handle As Long

        destination_handle = CreateFile(RAW_Target, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If destination_handle = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(destination_handle)
            Exit Sub
        End If
        ' Unlike img_schreiben, the lock is tried only once here.
        If Not LockVolume2(destination_handle) Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(destination_handle)
            Exit Sub
        End If

        source_handle = CreateFile(RAWimageFile, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If source_handle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(destination_handle)
            Exit Sub
        End If
        ReDim buffer(99)
        ret = ReadFile(source_handle, buffer, 100, bytesread, IntPtr.Zero)
        ' Umwandeln der Daten in GEO
        Dim zwi As Long
        zwi = 0
        geometry_zlinder = CInt(buffer(zwi + 0) & buffer(zwi + 1) & buffer(zwi + 2) & buffer(zwi + 3) & buffer(zwi + 4) & buffer(zwi + 5) & buffer(zwi + 6) & buffer(zwi + 7) & buffer(zwi + 8) & buffer(zwi + 9))
        zwi = 10
        geometry_trackzylinder = CInt(buffer(zwi + 0) & buffer(zwi + 1) & buffer(zwi + 2) & buffer(zwi + 3) & buffer(zwi + 4) & buffer(zwi + 5) & buffer(zwi + 6) & buffer(zwi + 7) & buffer(zwi + 8) & buffer(zwi + 9))
        zwi = 20
        geometry_sekttorencylinder = CInt(buffer(zwi + 0) & buffer(zwi + 1) & buffer(zwi + 2) & buffer(zwi + 3) & buffer(zwi + 4) & buffer(zwi + 5) & buffer(zwi + 6) & buffer(zwi + 7) & buffer(zwi + 8) & buffer(zwi + 9))
        zwi = 30
        geometry_bytesektoren = CInt(buffer(zwi + 0) & buffer(zwi + 1) & buffer(zwi + 2) & buffer(zwi + 3) & buffer(zwi + 4) & buffer(zwi + 5) & buffer(zwi + 6) & buffer(zwi + 7) & buffer(zwi + 8) & buffer(zwi + 9))


        zylinder = geometry_zlinder

        numBlocks = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        gesamtblock = geometry_zlinder * numBlocks
        ReDim buffer(CInt(numBlocks))
        ReDim buffer2(CInt(numBlocks))
        RaiseEvent refresh_1(Me, CStr(0), CStr(0), CStr(0), sprachdatei(16))
        a1 = timer()
        While zylinder >= 1
            Debug.WriteLine(zylinder)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(destination_handle)
                CloseHandle(source_handle)
                Exit Sub
            End If
            ret = ReadFile(source_handle, buffer, numBlocks, bytesread, IntPtr.Zero)
            If (ret) And (Not bytesread = 0) Then
                ' The drive is read with the byte count just read from the image, so equal counts
                ' are required before any comparison.
                ret = ReadFile(destination_handle, buffer2, bytesread, byteswritten, IntPtr.Zero)
                a2 = timer()
                If Not ret Or Not bytesread = byteswritten Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & CStr(geometry_zlinder - zylinder) & "/" & CStr(geometry_sekttorencylinder))
                    fehler_ = "032"
                    CloseHandle(destination_handle)
                    CloseHandle(source_handle)
                    Exit Sub

                Else

                    ' vergleichen compares the whole buffers, including the last byte, which
                    ' ReadFile never fills and which stays 0 in both.
                    If vergleichen(buffer, buffer2) = False Then
                        LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & CStr(geometry_zlinder - zylinder) & "/" & CStr(geometry_sekttorencylinder))
                        fehler_ = "033"
                        CloseHandle(destination_handle)
                        CloseHandle(source_handle)
                        Exit Sub
                    End If
                    hsize2 = hsize2 + bytesread
                    If Not a2 - a1 = 0 Then RaiseEvent img_verify_response1(My.Forms.Form1, port, hsize2, gesamtblock, sprachdatei(53), CInt(a1))
                End If
            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & CStr(geometry_zlinder - zylinder) & "/" & CStr(geometry_sekttorencylinder))
                fehler_ = "04"
                CloseHandle(destination_handle)
                CloseHandle(source_handle)
                Exit Sub
            End If
            zylinder = zylinder - 1

        End While
        If hsize2 < (FileLen(quelle) - 100) Then
            numBlocks = (FileLen(quelle) - hsize2) - 100
            Debug.WriteLine("Restblock: " & CStr(numBlocks))
            ReDim buffer(CInt(numBlocks))
            ReDim buffer2(CInt(numBlocks))
            a1 = timer()
            ret = ReadFile(source_handle, buffer, numBlocks, bytesread, IntPtr.Zero)
            a2 = timer()
            If (ret) And (Not bytesread = 0) Then
                a1 = timer()
                ret = ReadFile(destination_handle, buffer2, bytesread, byteswritten, IntPtr.Zero)
                a2 = timer()
                If Not ret Or Not bytesread = byteswritten Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(destination_handle)
                    CloseHandle(source_handle)
                    Exit Sub
                Else
                    If vergleichen(buffer, buffer2) = False Then
                        LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                        fehler_ = "055"
                        CloseHandle(destination_handle)
                        CloseHandle(source_handle)
                        Exit Sub
                    End If
                    hsize2 = hsize2 + bytesread
                    If Not a2 - a1 = 0 Then RaiseEvent img_verify_response1(My.Forms.Form1, port, hsize2, gesamtblock, sprachdatei(53), CInt(a1))
                End If

            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(destination_handle)
                CloseHandle(source_handle)
                Exit Sub
            End If
        End If
        ' Only reads took place, so the volume is dismounted and unlocked without a flush.
        DismountVolume(destination_handle)

        UnlockVolume(destination_handle)

        CloseHandle(destination_handle)
        CloseHandle(source_handle)

        RaiseEvent refresh_1(Me, CStr(0), CStr(0), CStr(0), sprachdatei(20))

        Exit Sub

L0:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        RaiseEvent refresh_1(Me, CStr(0), CStr(hsize2), CStr(0), "err=" & Err.Description)
        If source_handle <> 0 And source_handle <> INVALID_HANDLE_VALUE Then CloseHandle(source_handle)
        If destination_handle <> 0 And destination_handle <> INVALID_HANDLE_VALUE Then
            UnlockVolume(destination_handle)
            CloseHandle(destination_handle)
        End If
    End Sub

    ''' <summary>
    ''' Byte-by-byte equality: arrays of different length are unequal, and the first differing byte
    ''' returns False.
    ''' </summary>
    Public Function vergleichen(ByVal array01 As Byte(), ByVal array02 As Byte()) As Boolean
        If array01.Length <> array02.Length Then Return False
        Dim i As Integer
        For i = 0 To array02.Length - 1
            If array01(i) <> array02(i) Then Return False
        Next
        Return True
    End Function

End Class
