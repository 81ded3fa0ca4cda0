' Copies a master data set onto one target drive and reports the outcome through events, either as
' a file-by-file copy of a source folder tree or as a raw sector image written straight to the
' volume. p1 is the entry point: it reads the public fields, may format the target first, picks
' image mode when ucb.img and ucb.info exist in the source folder, and otherwise mirrors the tree
' with suche. When verivy is set, it then checks the result with img_verify or prüfen. Every step
' reports success or failure only through the shared fehler_ string, where empty means success. p1
' turns that into a single done_8 event at the end.
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Threading
Imports System.Security.Cryptography
Imports System.ComponentModel
''' <summary>
''' Callers set dir1_, quellpfad_, laufwerk_, stick_, lösch and verivy before calling p1. One
''' instance holds the state of one copy run at a time, because fehler_, zähler and rate are shared
''' by every method.
''' </summary>
Public Class datacopy8
    Public WithEvents RAWimage1 As RAWmode_Port1
    ''' <summary>
    ''' Win32 access and share flags for CreateFile. The image routines pass &amp;HC0000000 for the
    ''' target, which is GENERIC_READ Or GENERIC_WRITE.
    ''' </summary>
    Const GENERIC_READ As Integer = &H80000000
    Const GENERIC_WRITE As Integer = &H40000000
    Const FILE_SHARE_READ As Integer = &H1
    Const FILE_SHARE_WRITE As Integer = &H2
    Const INVALID_HANDLE_VALUE As Integer = -1
    Const OPEN_EXISTING As Integer = 3
    ''' <summary>
    ''' Filled from the 100-byte image header by img_schreiben and img_verify: cylinder count,
    ''' tracks per cylinder, sectors per track and bytes per sector, in that order.
    ''' </summary>
    Private geometry_zlinder As Long
    Private geometry_trackzylinder As Long
    Private geometry_sekttorencylinder As Long
    Private geometry_bytesektoren As Long
    Private geometry_zlinder2 As Long
    Private geometry_trackzylinder2 As Long
    Private geometry_sekttorencylinder2 As Long
    Private geometry_bytesektoren2 As Long
    Const IOCTL_DISK_GET_DRIVE_GEOMETRY As Integer = &H70000
    ''' <summary>
    ''' Inputs for p1. quellpfad_ must be the exact leading part of every source path, because
    ''' relative target paths are made by cutting Len(quellpfad_) characters off each full name.
    ''' </summary>
    Public dir1_ As DirectoryInfo
    Public quellpfad_, laufwerk_, stick_, master_ As String
    ''' <summary>
    ''' zähler counts processed files for the refresh_8 progress events. lösch = 1 asks p1 to format
    ''' first. rate holds elapsed milliseconds after a copy, or the start time while one runs.
    ''' </summary>
    Public zähler, lösch, rate As Long
    ''' <summary>
    ''' When True, p1 runs a verify pass after the copy.
    ''' </summary>
    Public verivy As Boolean
    ''' <summary>
    ''' Result text shared by all steps. Each step clears it on entry, and any non-empty value ends
    ''' the run as a failure.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' Set to a fresh FreeFile number on each LOGprint attempt, so the error path can close that
    ''' same number.
    ''' </summary>
    Public FileNR As Integer
    Public lic_meldung As String
    ''' <summary>
    ''' Physical drive number handed to Write_DI and DirectCompare. img_kopie refuses to write when
    ''' it is 0.
    ''' </summary>
    Public ph_drive_2 As Integer
    ''' <summary>
    ''' Per-file progress: running count, file name, port and a localized status text from
    ''' sprachdatei.
    ''' </summary>
    Public Event refresh_8(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    ''' <summary>
    ''' Byte progress (done, total) plus a rate or start time value. It is raised by the CopyFileEx
    ''' callback and by the image writer.
    ''' </summary>
    Public Event refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer)
    Public Event verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String)
    ''' <summary>
    ''' Of the done_n events, only done_8 is raised in this class.
    ''' </summary>
    Public Event done_2(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_3(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_4(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_5(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_6(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_7(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_8(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_9(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_10(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer)
    Public Event verify_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String)

    ''' <summary>
    ''' Raised by img_verify after each compared chunk with the bytes checked so far (ist) and the
    ''' image size (soll).
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Integer)
    Public Declare Function GetLastError Lib "kernel32" Alias "GetLastError" () As Integer

    Private Declare Function SetFilePointerEx Lib "kernel32" _
    Alias "SetFilePointerEx" (ByVal hDevice As IntPtr, ByVal ToMove As Long, ByRef lpnewBuffer As IntPtr, ByVal MoveMethode As Long) As Boolean
    Private Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' Called by Struktur, which treats a return of 0 as failure.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function
    ''' <summary>
    ''' Used by prüfen_img, where any negative return counts as a verify failure.
    ''' </summary>
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    Private Declare Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    ''' <summary>
    ''' Its second output is compared by img_kopie against the sector count read from ucb.dat.
    ''' </summary>
    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    Private Declare Function Write_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal sektorgrösse As Integer, ByVal sektoranzahl As Integer, ByVal quelle As String) As Boolean

    ''' <summary>
    ''' Callers treat a return of 0 or 1 as a match and any other value as an error code kept in
    ''' fehler_.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
    ''' <summary>
    ''' ANSI CopyFileEx with a progress callback. A return of 0 means the copy failed and leads
    ''' suche into a retry.
    ''' </summary>
    Private Declare Function CopyFileEx Lib "kernel32.dll" Alias "CopyFileExA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As Fortschritt, ByVal lpData As Integer, ByRef pbcancel As Long, ByVal dwCopyFlags As Integer) As Integer
    Public Declare Function SetVolumeLabel Lib "kernel32.dll" Alias "SetVolumeLabelA" (ByVal lpRootPathName As String, ByVal lpVolumeName As String) As Long
    ''' <summary>
    ''' Signature of the CopyFileEx progress routine, implemented by Fortschrittsanzeige.
    ''' </summary>
    Private Delegate Function Fortschritt(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
    Private pbcancel As Long
    Private nresult As Long
    ''' <summary>
    ''' Passed to CopyFileEx so an interrupted copy can be resumed rather than restarted.
    ''' </summary>
    Private Const COPY_FILE_RESTARTABLE = &H2
    Public Event done(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    ''' <summary>
    ''' Runs one full copy of the configured master onto laufwerk_ and always ends in a done_8
    ''' event. sprachdatei(26) signals success and sprachdatei(25) failure, with rate as the elapsed
    ''' milliseconds.
    ''' </summary>
    Public Sub p1()
        ' Any exception, including those thrown inside suche, prüfen or Formatieren, jumps to
        ' label 1 and is reported as a failure.
        On Error GoTo 1
        Dim dir As DirectoryInfo = dir1_
        Dim ii As Integer = CInt(stick_)
        Dim laufwerk As String = laufwerk_
        zähler = 0
        Dim quellpfad As String = quellpfad_
        Dim löschen As Long = lösch
        fehler_ = ""
        ' A target that fails the write test is reported at once, before any formatting or
        ' copying.
        If schreibtest(laufwerk) = False Then
            LOGprint(" - Stick " & ii & " Kopie fehlerhaft : Der Zugriff auf den Datenträger ist nicht möglich - write protect")
            ' A write-protected target is reported through done_8, like every other outcome here.
            RaiseEvent done_8(Me, sprachdatei(25), ii, rate)
            Exit Sub
        End If
        ' Formatting runs before the timer starts, so rate does not include it. A format failure
        ' ends the run here.
        If löschen = 1 Then
            löschen_1()
            If fehler_ <> "" Then
                LOGprint(" - Stick " & ii & " Kopie fehlerhaft : " & fehler_)
                RaiseEvent done_8(Me, sprachdatei(25), ii, rate)
                Exit Sub
            End If
        End If
        Dim s2 As String
        ' Start time in milliseconds since midnight. Later it is replaced by the elapsed time.
        rate = timer()
        Debug.WriteLine("7. " & ph_drive_2)
        ' Image mode needs both files in the source folder. ucb.img is written raw to the volume,
        ' and ucb.info is only tested for existence here.
        If (File.Exists(quellpfad & "ucb.img") = True) And (File.Exists(quellpfad & "ucb.info") = True) Then
            LOGprint(" - Stick " & ii & " Imagekopie " & quellpfad)
            img_schreiben(laufwerk, quellpfad & "ucb.img", ii)
            rate = timer() - rate
            ' timer restarts at midnight, so a run that crosses it gives a negative difference.
            ' That value is clamped to 0.
            If rate < 0 Then rate = 0

            ' The verify pass starts from a zero file counter and replaces fehler_ with its own
            ' result.
            If verivy = True Then
                zähler = 0
                img_verify(laufwerk, quellpfad & "ucb.img", ii)
            End If
        Else
            ' The free space on the target must be strictly greater than masterspeicher. An equal
            ' value already fails.
            If freier_speicher(laufwerk) <= masterspeicher Then
                fehler_ = " Memory error"
                RaiseEvent done_8(Me, sprachdatei(25), ii, rate)
                LOGprint(" - Fehler beim Kopieren :  Zielspeicher zu gering!")
                Exit Sub
            End If
            LOGprint(" - Stick 8 Dateikopie " & quellpfad)
            ' suche leaves "cancel", "Copy error" or an empty string in fehler_.
            suche(dir, ii, laufwerk, quellpfad)
            If copystop = 1 Then
                fehler_ = "cancel"
            Else
                ' The label is set only when the copy was not cancelled, and it is set before the
                ' elapsed time is taken.
                s2 = SetVolumeLabel(laufwerk, VolumeName)
                rate = timer() - rate
                If rate < 0 Then rate = 0
                If verivy = True And fehler_ = "" Then
                    zähler = 0
                    prüfen(dir, ii, laufwerk, quellpfad)
                End If
            End If
        End If
        ' Success raises done_8 only when the port number is 8. The failure paths earlier in p1
        ' raise it whatever the port is.
        If fehler_ = "" Then
            LOGprint(" - Stick 8 Kopie fehlerfrei abgeschlossen")
            If ii = 8 Then
                RaiseEvent done_8(Me, sprachdatei(26), ii, rate)
            End If
        Else
            If ii = 8 Then RaiseEvent done_8(Me, sprachdatei(25), ii, rate)
        End If

        Exit Sub
1:
        LOGprint(" - Fehler beim Kopieren : " & Err.Description)
        RaiseEvent done_8(Me, sprachdatei(25), ii, rate)
    End Sub
    ''' <summary>
    ''' Mirrors one folder level of the source onto laufwerk, files first and then each subfolder
    ''' recursively. It stops at the first cancel or copy failure, with the reason in fehler_.
    ''' </summary>
    Public Sub suche(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        Dim d As DirectoryInfo
        Dim di As Integer
        Dim fi As FileInfo
        Dim wert2 As String
        For Each fi In dir.GetFiles
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            Dim jj As String

            ' Cuts the source root off the full name. For example, with quellpfad_ "C:\m\" and
            ' file "C:\m\sub\a.txt", wert2 is "sub\a.txt" and the target becomes laufwerk &
            ' "sub\a.txt".
            wert2 = Strings.Right(fi.FullName, Len(fi.FullName) - Len(quellpfad_))
            ' Setting an existing target file to Archive alone clears its ReadOnly and Hidden bits
            ' before it is overwritten.
            If File.Exists(laufwerk & wert2) Then
                File.SetAttributes(laufwerk & wert2, FileAttributes.Archive)
            End If
            di = 0
            ' In CopyFileEx mode a failed copy is retried until di exceeds copy_anzahl_vorgabe.
            ' With a limit of 3, up to four attempts are made before "Copy error".
            While True
                di = di + 1
                If copyformat = 1 Then
                    nresult = CopyFileEx(fi.FullName, laufwerk & wert2, AddressOf Fortschrittsanzeige, 0, pbcancel, COPY_FILE_RESTARTABLE)
                    If nresult = 0 Then    ' Falls die Datai bereits existiert oder im Zielverzeichnis ein Ordner mit dem selben Namen existiert
                        If di > copy_anzahl_vorgabe Then       '  und nach x- Versuchen ist dann bei Misserfolg schluss
                            fehler_ = "Copy error"
                            Exit Sub
                        End If
                    Else
                        Exit While
                    End If
                Else
                    ' FileCopy makes one attempt only. If it throws, the exception leaves suche
                    ' and reaches the error handler of the caller.
                    FileCopy(fi.FullName, laufwerk & wert2)
                    Exit While
                End If
            End While

            ' Only the Hidden and ReadOnly bits are carried over, and they are added on top of
            ' whatever the copy left on the target.
            Dim Fi_neu As New FileInfo(fi.FullName)
            Dim Fi_Ziel As New FileInfo(laufwerk & wert2)
            If (Fi_neu.Attributes And FileAttributes.Hidden) Then
                Fi_Ziel.Attributes = Fi_Ziel.Attributes Or FileAttributes.Hidden
            End If
            If (Fi_neu.Attributes And FileAttributes.ReadOnly) Then
                Fi_Ziel.Attributes = Fi_Ziel.Attributes Or FileAttributes.ReadOnly
            End If
            zähler += 1
            ' Progress events from the copy are raised for port 8 only.
            If ii = 8 Then
                RaiseEvent refresh_8(Me, zähler, fi.Name, ii, sprachdatei(24))
            End If


        Next fi
        Dim d2 As DirectoryInfo
        ' A missing subfolder is created and given the Hidden and ReadOnly bits of its source. A
        ' folder that already exists keeps its own attributes.
        For Each d2 In dir.GetDirectories

            wert2 = Strings.Right(d2.FullName, Len(d2.FullName) - Len(quellpfad_))
            If Not Directory.Exists(laufwerk & wert2) Then
                Directory.CreateDirectory(laufwerk & wert2)    '   ... und legt den neuen Ordner an
                Dim Di_neu As New DirectoryInfo(d2.FullName)
                Dim Di_Ziel As New DirectoryInfo(laufwerk & wert2)
                If (Di_neu.Attributes And FileAttributes.Hidden) Then
                    Di_Ziel.Attributes = Di_Ziel.Attributes Or FileAttributes.Hidden
                End If
                If (Di_neu.Attributes And FileAttributes.ReadOnly) Then
                    Di_Ziel.Attributes = Di_Ziel.Attributes Or FileAttributes.ReadOnly
                End If
            End If
            ' Each recursive call clears fehler_ on entry and sets it on failure, so this check
            ' stops the loop after the first subfolder that failed.
            If Not fehler_ = "" Then
                Exit Sub
            End If
            suche(d2, ii, laufwerk, quellpfad)
        Next d2
    End Sub

    ''' <summary>
    ''' Formatting errors are not raised here. The outcome shows only through fehler_, set by
    ''' Formatieren or to "format error" by the handler.
    ''' </summary>
    Sub löschen_1()
        On Error GoTo 1
        Dim ii As Integer = CInt(stick_)
        Dim laufwerk As String = laufwerk_
        Formatieren(laufwerk)
        Exit Sub
1:
        fehler_ = "format error"
    End Sub
    ''' <summary>
    ''' Verifies a finished file copy by walking the source tree the same way suche does. Every file
    ''' must exist on the target, and in CopyFileEx mode its content is also compared with
    ''' CheckFilesEqual. The first failure stops the walk, with its text in fehler_.
    ''' </summary>
    Public Sub prüfen(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        Dim d As DirectoryInfo
        Dim fi As FileInfo
        Dim s1 As String
        Dim wert2 As String
        For Each fi In dir.GetFiles
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            zähler += 1
            RaiseEvent refresh_8(Me, zähler, fi.Name, ii, sprachdatei(53))

            ' The relative path is built the same way as in suche, so both walks map each source
            ' file to the same target path.
            wert2 = Strings.Right(fi.FullName, Len(fi.FullName) - Len(quellpfad_))
            If Not File.Exists(laufwerk & wert2) Then
                s1 = Replace(sprachdatei(31), "&ii&", " " & ii)
                'nicht alle Daten kopiert
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!"
                Exit Sub
            End If
            If copyformat = 1 Then
                ' The integer result is stored as text. "0" and "1" count as equal and clear
                ' fehler_, while any other code stays in fehler_ as the failure.
                fehler_ = CheckFilesEqual(ii, fi.FullName, laufwerk & wert2, True)
                If (fehler_ <> "0") And (fehler_ <> "1") Then
                    Exit Sub
                Else
                    fehler_ = ""
                End If
            Else
                ' Without CopyFileEx mode only existence is checked, which the earlier test has
                ' already ensured.
                If Not File.Exists(laufwerk & wert2) Then
                    fehler_ = "-1"
                    Exit Sub
                End If
            End If
        Next fi
        Dim d2 As DirectoryInfo
        ' Subfolders are checked after the files, and the walk stops as soon as a deeper level has
        ' left an error.
        For Each d2 In dir.GetDirectories
            wert2 = Strings.Right(d2.FullName, Len(d2.FullName) - Len(quellpfad_))
            If Not fehler_ = "" Then
                Exit Sub
            End If
            prüfen(d2, ii, laufwerk, quellpfad)
        Next d2
    End Sub

    ''' <summary>
    ''' Returns the SHA-512 of a file as 128 uppercase hex characters. A missing file gives the text
    ''' "Datei nicht gefunden", and an exception returns the function's default value.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo 1

        Dim result As String = ""
        If Not File.Exists(input2) Then
            getHash = "Datei nicht gefunden"
            Exit Function
        End If

        Dim filelenge As Long = FileLen(input2)
        Dim h As String = ""

        Dim fs As New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
        Dim sha As New SHA512Managed()
        Dim hashvalue() As Byte = sha.ComputeHash(fs)
        fs.Close()

        ' Hex gives one or two characters per byte, so single digits get a leading zero. For
        ' example, byte 10 becomes "0A" and not "A".
        For i As Integer = 0 To hashvalue.Length - 1
            h = Hex(hashvalue(i))
            If Len(h) = 1 Then h = "0" & h
            result &= h
        Next i
        Return result
1:
    End Function

    ''' <summary>
    ''' Progress callback for CopyFileEx. It passes bytes transferred and the file size on through
    ''' refresh_22. It returns the default value 0, which CopyFileEx reads as PROGRESS_CONTINUE.
    ''' </summary>
    Public Function Fortschrittsanzeige(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
        RaiseEvent refresh_22(Me, Fix(TotalBytesTransferred), TotalFileSize, rate)
    End Function

    ''' <summary>
    ''' Milliseconds since midnight. For example, 13:05:07.250 gives (13*3600 + 5*60 + 7)*1000 + 250
    ''' = 47107250.
    ''' </summary>
    Function timer() As Long
        Dim jetzt As Date = Now
        Return ((jetzt.Hour * 3600) + (jetzt.Minute * 60) + (jetzt.Second)) * 1000 + (jetzt.Millisecond)
    End Function
    ''' <summary>
    ''' Writes ucb.img through Write_DI after checking that the sector count reported by Get_PDI for
    ''' the target matches the one recorded in ucb.dat. The result is left in fehler_.
    ''' </summary>
    Function img_kopie(ByVal laufwerk As String, ByVal quelle As String, ByVal ii As String)
        On Error GoTo 1
        Dim zähler As Long = 0
        Dim DISKSECTORS, BYTESPERSECTOR As Long
        Dim e As String = "Open File.."
        ' ucb.dat is read as eleven text lines in a fixed order. The file must have at least that
        ' many lines, or LineInput throws and the handler records the error.
        FileOpen(16, quelle & "ucb.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        Dim master As String = LineInput(16)
        Dim masterspeicher As String = LineInput(16)
        Dim File1 As String = LineInput(16)
        Dim masterseriennummer As String = LineInput(16)
        Dim einFehler As String = LineInput(16)
        Dim eingabe As String = LineInput(16)
        Dim manuell As String = LineInput(16)
        Dim t4 As String = LineInput(16)
        Dim serviceinfo As String = LineInput(16)
        Dim hash1 As String = LineInput(16)
        Dim hash2 As String = LineInput(16)
        FileClose(16)
        ' The value after "=" in the fourth line is the expected sector count, and the value after
        ' "=" in the tenth line is the bytes per sector. Each line must contain "=".
        Dim anzahl() As String = Strings.Split(masterseriennummer, "=")
        DISKSECTORS = anzahl(1)
        anzahl = Strings.Split(hash1, "=")                  'hash1
        BYTESPERSECTOR = anzahl(1)
        e = "Grösse Ziellaufwerk ermitteln ....."
        Dim gesamtgrösse As String
        Dim sektoranzahl As String
        Dim zylinder As String
        Dim medientyp As String
        ' The drive index comes from the drive letter, for example "E:\" gives Asc("E") - 65 = 4.
        Dim ergebnis As Boolean = Get_PDI(CInt(Asc(laufwerk) - 65), medientyp, sektoranzahl, zylinder, gesamtgrösse)

        ' Val turns the reported text into a number, so a target of any other size is refused
        ' before anything is written.
        If Not Val(sektoranzahl) = DISKSECTORS Then
            fehler_ = "Falsches Zielformat  / Stick 7 : " & DISKSECTORS & " -> " & sektoranzahl
            LOGprint(" - Stick 7 : " & fehler_)
            Exit Function
        End If
        ' Physical drive 0 is never written.
        If ph_drive_2 = 0 Then
            fehler_ = "Schreibversuch auf Laufwerk 0 - Abbruch "
            Exit Function
        End If
        ' The loop body runs once. zähler is already 1 when it is compared with 1, so a failed
        ' Write_DI sets "Schreibfehler" without a retry.
        While True
            e = "Image schreiben....." & zähler & "\2"
            zähler += 1
            If False = Write_DI(ii, ph_drive_2, DISKSECTORS, BYTESPERSECTOR, quelle & "ucb.img") Then
                If zähler < 1 Then Continue While
                fehler_ = "Schreibfehler"
            End If
            Exit While
        End While
        Exit Function
1:
        fehler_ = Err.Description
        LOGprint(" - Stick 7 IMG Schreibfehler : " & fehler_ & vbCr & "Zusatzinfo : " & e)
        Exit Function
    End Function

    ''' <summary>
    ''' Builds a fresh reference structure in Temp\stick&lt;ii&gt; through the ref01.dll calls. It
    ''' then compares the Result.Txt and SD_REF.2 created there with those in the source folder, and
    ''' leaves the first failure in fehler_.
    ''' </summary>
    Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo 1
        fehler_ = ""
        Dim wert1 As Boolean
        ' The per-port folder is always recreated empty, so files from an earlier run can never
        ' take part in the comparison.
        If Not System.IO.Directory.Exists(Application.StartupPath & "\temp") Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If
        If Not System.IO.Directory.Exists(Application.StartupPath & "\temp\stick" & ii) Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)   '   ... und legt den neuen Ordner an
        Else
            System.IO.Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)   '   ... und legt den neuen Ordner an
        End If


        ' Struktur gives a non-zero result exactly when SetFilePath returned 0. Only then does the
        ' code go on to CreateStructure, which gets the character code of the drive letter, for
        ' example 69 for "E".
        If Not Struktur(Application.StartupPath & "\temp\stick" & ii) = 0 Then
            wert1 = struktur2(Asc(Left(ziel, 1)))
            If Not wert1 = True Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & wert1
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & wert1
            Exit Function
        End If

        ' A comparison result of "0" or "1" counts as a match. Any other code is kept in the error
        ' text.
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\Result.Txt", quelle & "Result.Txt", True)
        If (fehler_ = "0") Or (fehler_ = "1") Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\SD_REF.2", quelle & "SD_REF.2", True)
        If (fehler_ = "0") Or (fehler_ = "1") Then
            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler  " & fehler_
            Exit Function
        End If
        Exit Function
1:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    ''' <summary>
    ''' Maps the SetFilePath result to an integer: 0 becomes -1, and any other value becomes 0.
    ''' </summary>
    Function Struktur(ByVal f As String) As Integer
        Dim r As Integer = SetFilePath(f)
        If r = 0 Then
            Return -1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Returns True only when CreateStructure returned 0.
    ''' </summary>
    Function struktur2(ByVal f As Byte) As Boolean
        Dim r As Integer = CreateStructure(f)
        If r = 0 Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Appends one line to log.txt in the program folder, prefixed with the current date and time.
    ''' </summary>
    Function LOGprint(ByVal message As String)
        Dim sicherung As Long = 0
        On Error GoTo 1
nochmal:
        FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now() & message)
        FileClose(FileNR)
        Exit Function
1:
        FileClose(FileNR)
        ' A failed open or write is retried from nochmal. The sixth failure gives up without
        ' raising, so logging never stops a copy.
        sicherung = sicherung + 1
        If sicherung > 5 Then Exit Function
        Resume nochmal
    End Function

    ''' <summary>
    ''' Verifies a written image by handing ucb.img in the folder ziel to DirectCompare together
    ''' with the physical drive number. A negative result becomes "verify Fehler : &lt;code&gt;".
    ''' </summary>
    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo 1
        fehler_ = ""
        Dim wert As Integer = 0
        RaiseEvent verify_done_1(Me, sprachdatei(53), ii)

        wert = DirectCompare(ziel & "ucb.img", ph_drive_2, ii)
        If wert < 0 Then
            fehler_ = "verify Fehler : " & wert
            Exit Function
        End If
        fehler_ = ""
        Exit Function
1:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    Function LicProtector(ByVal ii As String)

    End Function

    ''' <summary>
    ''' Formats the target with format.com and waits until it finishes. It then sets fehler_ to
    ''' "format error" when the resulting file system differs from DriveFormat_system.
    ''' </summary>
    Sub Formatieren(ByVal laufwerk_ As String)

        RaiseEvent refresh_8(Me, 1, "", 1, sprachdatei(79))

        Dim befehl As String = ""

        ' For example, "E:\" with FAT32, quick mode, a standard cluster size and Volumename_flag
        ' "0" gives "E: /FS:FAT32 /Q /V:  /Y".
        befehl = Strings.Left(laufwerk_, 2)
        befehl = befehl & " /FS:" & DriveFormat_system
        If DriveFormat_Quick = True Then befehl = befehl & " /Q"
        If Not DriveFormat_Cluster = "standard" Then befehl = befehl & " /A:" & DriveFormat_Cluster
        If Volumename_flag = "0" Then
            befehl = befehl & " /V: "
        Else
            befehl = befehl & " /V:" & VolumeName
        End If
        befehl = befehl & " /Y"
        Dim VolumeFormatInfo As New ProcessStartInfo("format.com", befehl)

        ' CreateNoWindow only has an effect when UseShellExecute is False, so both are set to hide
        ' the console.
        If Not formatfenster = True Then
            VolumeFormatInfo.UseShellExecute = False
            VolumeFormatInfo.CreateNoWindow = True
        End If
        Dim Formatierprozess As New Process()
        Formatierprozess.StartInfo = VolumeFormatInfo
        Formatierprozess.Start()
        ' WaitForExit blocks the calling thread until the format ends, so the file system check
        ' below sees the finished volume.
        Formatierprozess.WaitForExit()
        If Not format_check(Strings.Left(laufwerk_, 2)) Then
            fehler_ = "format error"
        End If
    End Sub
    ''' <summary>
    ''' Compares the file system name of the drive with DriveFormat_system, ignoring case. A drive
    ''' that is not ready throws, and that is reported as False.
    ''' </summary>
    Private Function format_check(ByVal drv As String) As Boolean
        On Error GoTo 1

        Dim myDisk As New DriveInfo(drv)
        Dim cDisk As String = myDisk.DriveFormat
        Dim com3 As String = myDisk.DriveType
        If Not UCase(DriveFormat_system) = UCase(cDisk) Then Return False
        Return True
1:
        Return False
    End Function
    ''' <summary>
    ''' Writes an image file raw onto the target volume. It locks the volume, skips the 100-byte
    ''' header, copies the data one cylinder at a time plus a final partial block, then flushes,
    ''' dismounts and unlocks. Each failure closes the handles and leaves a short code in fehler_.
    ''' </summary>
    Sub img_schreiben(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo 1
        Dim lastlogprint As Long = 0
        Dim ret, numblocks, numBytesRead, writeErr, numBytesWritten As Long
        Dim inbuffer, writeBuffer As Byte()
        Dim fs As Long
        Dim vstart As Single
        Dim quelldatei As String = quelle
        Dim totalsize As String
        Dim Dateisize As String
        Dim dateirestsize As String
        Dim dismountret As Boolean
        fehler_ = ""

        Dim targetfile As String
        Dim sourcefile As String

        ' "\\.\E:" is the Win32 device path that opens the whole volume instead of a file on it.
        targetfile = "\\.\" & Strings.Left(ziel, 2)
        sourcefile = quelldatei
        Dim datherrr As String = quelldatei
        Dim fsm As Long
        Dim lockErr, openDestErr, openSourceErr, readErr, verifyErr, locksector, zähler, lockver As Long
        Dim filesizeanalyse As Long = 0
        Dim rest_to_end As Long
        Dim lastsector As Long

        Dim VolSerial As String
        Dim PortSerial As String

        Dim geoGeometry As Object

        ' Both read and write access are requested. A failed open returns INVALID_HANDLE_VALUE and
        ' gives "001".
        fsm = CreateFile(targetfile, &HC0000000, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If fsm = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG Write Error : can not read destination handle")
            CloseHandle(fsm)
            Exit Sub
        End If
        locksector = 0

        ' LockVolume2 is tried up to ten times, with every failure logged. The tenth failure gives
        ' "01".
        While True
            If LockVolume2(fsm) = False Then
                LOGprint("Port " & port & " - IMG Write Error : can not protect destination drive")
                locksector = locksector + 1
                If locksector < 10 Then
                    Continue While
                End If
                fehler_ = "01"
                CloseHandle(fsm)
                Exit Sub
            End If
            Exit While
        End While

        fs = CreateFile(sourcefile, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If fs = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG Write Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(fsm)
            Exit Sub
        End If
        ' The first 100 bytes are the header. After this read the source position stands at the
        ' image data, which maps to volume offset 0.
        ReDim inbuffer(99)
        Dim result As Boolean
        ret = ReadFile(fs, inbuffer, 100, numBytesRead, IntPtr.Zero)
        result = CType(ret, Boolean)
        Dim offset As Long = 0

        ' Each field is ten bytes whose decimal forms are joined and converted. For example, nine
        ' zero bytes followed by a byte of 12 give "000000000" & "12", which is 12.
        geometry_zlinder = CInt(inbuffer(0 + offset) & inbuffer(1 + offset) & inbuffer(2 + offset) & inbuffer(3 + offset) & inbuffer(4 + offset) & inbuffer(5 + offset) & inbuffer(6 + offset) & inbuffer(7 + offset) & inbuffer(8 + offset) & inbuffer(9 + offset))
        offset = 10
        geometry_trackzylinder = CInt(inbuffer(0 + offset) & inbuffer(1 + offset) & inbuffer(2 + offset) & inbuffer(3 + offset) & inbuffer(4 + offset) & inbuffer(5 + offset) & inbuffer(6 + offset) & inbuffer(7 + offset) & inbuffer(8 + offset) & inbuffer(9 + offset))
        offset = 20
        geometry_sekttorencylinder = CInt(inbuffer(0 + offset) & inbuffer(1 + offset) & inbuffer(2 + offset) & inbuffer(3 + offset) & inbuffer(4 + offset) & inbuffer(5 + offset) & inbuffer(6 + offset) & inbuffer(7 + offset) & inbuffer(8 + offset) & inbuffer(9 + offset))
        offset = 30
        geometry_bytesektoren = CInt(inbuffer(0 + offset) & inbuffer(1 + offset) & inbuffer(2 + offset) & inbuffer(3 + offset) & inbuffer(4 + offset) & inbuffer(5 + offset) & inbuffer(6 + offset) & inbuffer(7 + offset) & inbuffer(8 + offset) & inbuffer(9 + offset))
        Dim z As Long = geometry_zlinder
        ' Bytes per cylinder. For example, 255 tracks * 63 sectors * 512 bytes = 8225280.
        ' numblock_image is that value times the cylinder count.
        Dim byte_in_zylinder As Long = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        Dim numblock_image As Long = geometry_zlinder * byte_in_zylinder

        ' ReDim with an upper bound of byte_in_zylinder gives one more element than the ReadFile
        ' count asks for. Only numBytesRead bytes are written.
        ReDim inbuffer(byte_in_zylinder)


        RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(24))
        Dim dauer As Single
        Dim dauer2 As Single
        vstart = timer()
        ' One cylinder per pass. z counts down from the header's cylinder count, and copystop = 1
        ' is checked before each read.
        While z >= 1
            Debug.WriteLine(z)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG Write canceled")
                fehler_ = "08"
                CloseHandle(fsm)
                CloseHandle(fs)
                Exit Sub
            End If
            ' A failed or empty read inside the expected cylinder range ends the write with "04".
            ret = ReadFile(fs, inbuffer, byte_in_zylinder, numBytesRead, IntPtr.Zero)
            result = CType(ret, Boolean)
            If (result = True) And Not numBytesRead = 0 Then
                ret = WriteFile(fsm, inbuffer, numBytesRead, numBytesWritten, IntPtr.Zero)
                result = CType(ret, Boolean)
                dauer2 = timer()
                If (result = False) And Not numBytesRead = numBytesWritten Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write all data from numblock: " & geometry_zlinder - z & "/" & geometry_sekttorencylinder)
                    fehler_ = "03"
                    CloseHandle(fsm)
                    CloseHandle(fs)
                    Exit Sub
                End If
                filesizeanalyse = filesizeanalyse + numBytesRead
                If Not dauer2 - vstart = 0 Then
                    ' Progress reaches listeners only once the clock has moved since the start.
                    ' The last argument here is the start time, not a rate.
                    RaiseEvent refresh_22(Form1, filesizeanalyse, numblock_image, vstart)
                End If
                RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(24))
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read all Data : numblck: " & geometry_zlinder - z & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(fsm)
                CloseHandle(fs)
                Exit Sub
            End If
            z = z - 1
        End While
        ' Whatever the cylinder loop left between the data copied and the file length minus the
        ' header is copied in one last block. For example, a file of 100 + 2*8225280 + 4096 bytes
        ' with 2 cylinders leaves 4096.
        If filesizeanalyse < FileLen(quelle) - 100 Then
            rest_to_end = FileLen(quelle) - filesizeanalyse - 100
            ReDim inbuffer(rest_to_end)
            Debug.WriteLine("Restblock: " & rest_to_end)
            vstart = timer()
            ret = ReadFile(fs, inbuffer, rest_to_end, numBytesRead, IntPtr.Zero)
            result = CType(ret, Boolean)
            dauer2 = timer()
            If (result = True) And Not numBytesRead = 0 Then
                vstart = timer()
                ret = WriteFile(fsm, inbuffer, numBytesRead, numBytesWritten, IntPtr.Zero)
                result = CType(ret, Boolean)
                dauer2 = timer()
                If (result = False) And Not numBytesRead = numBytesWritten Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write last sector")
                    fehler_ = "05"
                    CloseHandle(fsm)
                    CloseHandle(fs)
                    Exit Sub
                End If
                filesizeanalyse = filesizeanalyse + numBytesRead
                If Not dauer2 - vstart = 0 Then
                    RaiseEvent refresh_22(Form1, filesizeanalyse, numblock_image, numBytesRead / 1024 / 1024 / ((dauer2 - vstart) / 1000))
                End If
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(fsm)
                CloseHandle(fs)
                Exit Sub
            End If
        End If

        ' Buffered writes are flushed before the dismount, so the volume holds all data once the
        ' lock is released.
        result = FlushFileBuffers(fsm)


        ' Dismounting before unlocking makes the system remount the volume and read the new file
        ' system from the written data.
        dismountret = DismountVolume(fsm)

        Call UnlockVolume(fsm)
        Call CloseHandle(fsm)
        Call CloseHandle(fs)

        RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(20))
        Exit Sub

1:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        ' A failure before a handle was opened leaves it at 0, so only handles that were assigned
        ' are released.
        If fsm <> 0 Then
            UnlockVolume(fsm)
            CloseHandle(fsm)
        End If
        If fs <> 0 Then CloseHandle(fs)
        fehler_ = "08"
        RaiseEvent refresh_8(Me, 0, filesizeanalyse, 0, "err=" & Err.Description)

    End Sub
    ''' <summary>
    ''' Reads the image data back from the target volume and compares it chunk by chunk with
    ''' ucb.img. It uses the same header, chunk sizes and final block as img_schreiben. The first
    ''' mismatch or short read leaves a code in fehler_, and an empty fehler_ means the volume
    ''' matches.
    ''' </summary>
    Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)

        On Error GoTo 1
        Dim lastlogprint As Long = 0
        Dim ret, numblocks, numBytesRead, writeErr, numBytesWritten As Long
        Dim inbuffer, writeBuffer As Byte()
        Dim fs As Long
        Dim vstart, vstart2 As Single
        Dim quelldatei As String = quelle
        Dim result As Boolean
        Dim totalsize As String
        Dim Dateisize As String
        Dim dateirestsize As String
        Dim dismountret As Boolean
        fehler_ = ""

        Dim targetfile As String
        Dim sourcefile As String

        targetfile = "\\.\" & Strings.Left(ziel, 2)
        sourcefile = quelldatei
        Dim datherrr As String = quelldatei
        Dim fsm As Long
        Dim lockErr, openDestErr, openSourceErr, readErr, verifyErr, locksector, zähler, lockver As Long
        Dim filesizeanalyse As Long = 0
        Dim numblock_image As Long
        Dim rest_to_end As Long
        Dim var_target As Double
        Dim lastsector As Long

        Dim VolSerial As String
        Dim PortSerial As String

        Dim geoGeometry As Object


        fsm = CreateFile(targetfile, &HC0000000, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If fsm = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(fsm)
            Exit Sub
        End If

        ' Unlike the writer, the lock is tried only once, and failure gives "01".
        If LockVolume2(fsm) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(fsm)
            Exit Sub
        End If

        fs = CreateFile(sourcefile, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If fs = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(fsm)
            Exit Sub
        End If
        ReDim inbuffer(99)
        ret = ReadFile(fs, inbuffer, 100, numBytesRead, IntPtr.Zero)
        result = CType(ret, Boolean)
        Dim offset As Long = 0
        geometry_zlinder = CInt(inbuffer(0 + offset) & inbuffer(1 + offset) & inbuffer(2 + offset) & inbuffer(3 + offset) & inbuffer(4 + offset) & inbuffer(5 + offset) & inbuffer(6 + offset) & inbuffer(7 + offset) & inbuffer(8 + offset) & inbuffer(9 + offset))
        offset = 10
        geometry_trackzylinder = CInt(inbuffer(0 + offset) & inbuffer(1 + offset) & inbuffer(2 + offset) & inbuffer(3 + offset) & inbuffer(4 + offset) & inbuffer(5 + offset) & inbuffer(6 + offset) & inbuffer(7 + offset) & inbuffer(8 + offset) & inbuffer(9 + offset))
        offset = 20
        geometry_sekttorencylinder = CInt(inbuffer(0 + offset) & inbuffer(1 + offset) & inbuffer(2 + offset) & inbuffer(3 + offset) & inbuffer(4 + offset) & inbuffer(5 + offset) & inbuffer(6 + offset) & inbuffer(7 + offset) & inbuffer(8 + offset) & inbuffer(9 + offset))
        offset = 30
        geometry_bytesektoren = CInt(inbuffer(0 + offset) & inbuffer(1 + offset) & inbuffer(2 + offset) & inbuffer(3 + offset) & inbuffer(4 + offset) & inbuffer(5 + offset) & inbuffer(6 + offset) & inbuffer(7 + offset) & inbuffer(8 + offset) & inbuffer(9 + offset))
        Dim z As Long = geometry_zlinder
        Dim byte_in_zylinder As Long = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        numblock_image = geometry_zlinder * byte_in_zylinder

        ' Both buffers get the same length, because vergleichen compares their whole length,
        ' including the extra element from ReDim.
        ReDim inbuffer(byte_in_zylinder)
        ReDim writeBuffer(byte_in_zylinder)


        RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(16))
        Dim dauer As Single
        Dim dauer2 As Single
        vstart = timer()
        While z >= 1
            Debug.WriteLine(z)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(fsm)
                CloseHandle(fs)
                Exit Sub
            End If
            ret = ReadFile(fs, inbuffer, byte_in_zylinder, numBytesRead, IntPtr.Zero)
            result = CType(ret, Boolean)
            If (result = True) And Not numBytesRead = 0 Then
                ' The target is read from offset 0 with exactly as many bytes as the source read
                ' returned. Fewer bytes from the volume give "032".
                ret = ReadFile(fsm, writeBuffer, numBytesRead, numBytesWritten, IntPtr.Zero)
                result = CType(ret, Boolean)
                dauer2 = timer()
                If (result = False) Or Not numBytesRead = numBytesWritten Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - z & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    CloseHandle(fsm)
                    CloseHandle(fs)
                    Exit Sub
                End If

                ' A mismatch anywhere in the chunk ends the verify with "033". The log names the
                ' cylinder by its index counted from the start.
                If Not vergleichen(inbuffer, writeBuffer) Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - z & "/" & geometry_sekttorencylinder)
                    fehler_ = "033"
                    CloseHandle(fsm)
                    CloseHandle(fs)
                    Exit Sub
                End If

                filesizeanalyse = filesizeanalyse + numBytesRead
                If Not dauer2 - vstart = 0 Then
                    RaiseEvent img_verify_response1(Form1, port, filesizeanalyse, numblock_image, sprachdatei(53), vstart)
                End If

            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - z & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(fsm)
                CloseHandle(fs)
                Exit Sub
            End If
            z = z - 1
        End While
        ' The final block is sized and compared the same way as in img_schreiben, giving "05" for
        ' a short read and "055" for a mismatch.
        If filesizeanalyse < FileLen(quelle) - 100 Then
            byte_in_zylinder = FileLen(quelle) - filesizeanalyse - 100
            Debug.WriteLine("Restblock: " & byte_in_zylinder)
            ReDim inbuffer(byte_in_zylinder)
            ReDim writeBuffer(byte_in_zylinder)
            vstart = timer()
            ret = ReadFile(fs, inbuffer, byte_in_zylinder, numBytesRead, IntPtr.Zero)
            result = CType(ret, Boolean)
            dauer2 = timer()
            If (result = True) And Not numBytesRead = 0 Then
                vstart = timer()
                ret = ReadFile(fsm, writeBuffer, numBytesRead, numBytesWritten, IntPtr.Zero)
                result = CType(ret, Boolean)
                dauer2 = timer()
                If (result = False) Or Not numBytesRead = numBytesWritten Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(fsm)
                    CloseHandle(fs)
                    Exit Sub
                End If

                If Not vergleichen(inbuffer, writeBuffer) Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    CloseHandle(fsm)
                    CloseHandle(fs)
                    Exit Sub
                End If

                filesizeanalyse = filesizeanalyse + numBytesRead
                If Not dauer2 - vstart = 0 Then
                    RaiseEvent img_verify_response1(Form1, port, filesizeanalyse, numblock_image, sprachdatei(53), vstart)
                End If

            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(fsm)
                CloseHandle(fs)
                Exit Sub
            End If
        End If

        ' The volume is dismounted and unlocked just as after writing, so it is remounted with the
        ' verified content.
        dismountret = DismountVolume(fsm)

        Call UnlockVolume(fsm)
        Call CloseHandle(fsm)
        Call CloseHandle(fs)

        RaiseEvent refresh_8(Me, 0, 0, 0, sprachdatei(20))
        Exit Sub

1:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        If fsm <> 0 Then
            UnlockVolume(fsm)
            CloseHandle(fsm)
        End If
        If fs <> 0 Then CloseHandle(fs)
        fehler_ = "08"
        RaiseEvent refresh_8(Me, 0, filesizeanalyse, 0, "err=" & Err.Description)

    End Sub
    ''' <summary>
    ''' Byte-by-byte equality. Arrays of different length are never equal, and two empty arrays are
    ''' equal.
    ''' </summary>
    Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean

        If Not array01.Length = array02.Length Then Return False
        For i As Integer = 0 To array01.Length - 1
            If Not array01(i) = array02(i) Then
                Return False
            End If
        Next i
        Return True
    End Function
End Class
