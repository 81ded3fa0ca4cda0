' Copies a master source onto one target drive and can verify the result, reporting progress and
' the final outcome through events and a log file. p1 is the entry point. It reads the public
' fields the caller fills in: source directory and path, target drive, port number, and the format
' and verify switches. It may first format the target through format.com. It then writes a raw
' image (ucb.img beside ucb.info) block by block, or copies the directory tree file by file. The
' steps report failure by putting text into the shared fehler_ field, which p1 and the recursive
' walks test, so an empty fehler_ means success. Verification either repeats the tree walk
' (prüfen) or rereads the volume against the image (img_verify), and LOGprint appends each
' milestone to log.txt in the program folder.
Imports System.IO
Imports System.Runtime.InteropServices


Public Class datacopy5


#Region "DRUCK"
    Public WithEvents RAWimage1 As RAWmode_Port1

    Declare Function GetLastError Lib "kernel32" () As Integer
    Private Declare Function SetFilePointerEx Lib "kernel32" (ByVal hDevice As IntPtr, ByVal ToMove As Long, ByRef lpnewBuffer As IntPtr, ByVal MoveMethode As Long) As Boolean

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' Used only through Struktur, which hands it the per-port temp folder before prüfen_img_ref
    ''' compares the generated files.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    ''' <summary>
    ''' Used only through struktur2, which passes the character code of the target drive letter and
    ''' treats a return of 0 as success.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function
    ''' <summary>
    ''' Get_PDI fills img_kopie's geometry strings for a drive index, Write_DI writes ucb.img to the
    ''' physical drive in img_kopie, and DirectCompare checks the image in prüfen_img.
    ''' </summary>
    Private Declare Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    Private Declare Function Write_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal sektorgrösse As Integer, ByVal sektoranzahl As Integer, ByVal quelle As String) As Boolean
    ''' <summary>
    ''' Both prüfen and prüfen_img_ref convert the integer result to text and accept only "0" or "1"
    ''' as a match; any other value is kept in fehler_ as the error.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
    Public Declare Function SetVolumeLabel Lib "kernel32.dll" Alias "SetVolumeLabelA" (ByVal lpRootPathName As String, ByVal lpVolumeName As String) As Long

    ''' <summary>
    ''' Per-file or per-step progress: a running counter, the file name, the port number and a
    ''' status text taken from sprachdatei.
    ''' </summary>
    Public Event refresh_5(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    ''' <summary>
    ''' Byte progress for the current transfer: bytes done, total bytes and an integer passed
    ''' through from the caller's timing value.
    ''' </summary>
    Public Event refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer)
    Public Event verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String)
    ''' <summary>
    ''' Image verification progress, carrying bytes compared so far against the total image size
    ''' from the header.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Integer)
    ''' <summary>
    ''' Within this file only done_5 is raised; it carries sprachdatei(26) on success or
    ''' sprachdatei(25) on failure, plus the port and the elapsed milliseconds.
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
    Public Event verify_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    Public Event done(ByVal obj As Object, ByVal result As String, ByVal ii As String)

    '### IMG
    Private Geometry_Zlinder As Long
    ''' <summary>
    ''' Together with Geometry_Zlinder above, these hold the four numbers read from the first 100
    ''' bytes of ucb.img by img_schreiben and img_verify. The block size per pass is the product of
    ''' the last three, and Geometry_Zlinder gives the number of passes.
    ''' </summary>
    Private Geometry_Trackzylinder As Long
    Private Geometry_Sekttorencylinder As Long
    Private Geometry_Bytesektoren As Long

    Private Geometry_Zlinder2 As Long
    Private Geometry_Trackzylinder2 As Long
    Private Geometry_Sekttorencylinder2 As Long
    Private Geometry_Bytesektoren2 As Long

    ''' <summary>
    ''' Access and share flags plus the open mode passed to CreateFile when opening the raw target
    ''' volume and the image file.
    ''' </summary>
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2

    ''' <summary>
    ''' CreateFile handles are compared against this value to detect a failed open.
    ''' </summary>
    Private Const INVALID_HANDLE_VALUE As Integer = (-1)
    Private Const OPEN_EXISTING As Integer = 3

    Private Const IOCTL_DISK_GET_DRIVE_GEOMETRY As Integer = &H70000

    ''' <summary>
    ''' Inputs to p1, set by the caller before the job starts: the source directory object, the
    ''' source root path (with trailing backslash, since file names are appended directly) and the
    ''' target drive root.
    ''' </summary>
    Public dir1_ As DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    ''' <summary>
    ''' Port number as text; p1 converts it with CInt, so it must hold digits.
    ''' </summary>
    Public stick_ As String '       -  kopierdurchlauf
    ''' <summary>
    ''' Files processed in the current pass; p1 resets it to 0 before the copy pass and again before
    ''' the verify pass.
    ''' </summary>
    Public zähler As Long '        -  kopierdurchlauf
    ''' <summary>
    ''' When 1, p1 formats the target through löschen_1 before copying.
    ''' </summary>
    Public lösch As Long
    ''' <summary>
    ''' Holds the start reading of timer() during a copy and afterwards the elapsed milliseconds
    ''' reported in done_5.
    ''' </summary>
    Public rate As Long
    ''' <summary>
    ''' When True, p1 runs img_verify or prüfen after a successful copy.
    ''' </summary>
    Public verivy As Boolean
    ''' <summary>
    ''' Physical drive number handed to Write_DI and DirectCompare; img_kopie refuses to write when
    ''' it is 0.
    ''' </summary>
    Public ph_drive_2 As Integer
    Public lic_meldung As String


    Public master_ As String
    ''' <summary>
    ''' Shared error channel: each step clears it, writes a message or short code on failure, and
    ''' callers treat any non-empty value as failure.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' File number chosen by FreeFile in LOGprint, kept as a field so the error handler there can
    ''' close the same number.
    ''' </summary>
    Public FileNR As Integer
#End Region


    '##############################################################################################################
    ' start einzeldatei
    '##############################################################################################################
#Region "start einzeldatei"


    ''' <summary>
    ''' Runs one complete job for the port in stick_. Order: write-protection test, optional format,
    ''' then image copy or file copy, volume label, optional verify, and finally done_5. Early
    ''' failures raise done_5 with the failure text and return at once.
    ''' </summary>
    Sub p1() 'multifunktionsdatei
        On Error GoTo L1
        Dim dir1 As DirectoryInfo
        dir1 = dir1_

        zähler = 0 '    Kopierdurchlauf

        Dim i_int As Integer
        i_int = CInt(stick_)
        Dim ziellw As String
        Dim quellpfad As String
        Dim loesch As Long
        ziellw = laufwerk_
        quellpfad = quellpfad_
        loesch = lösch
        Dim front As String, frontlaufwerk As Char

        fehler_ = ""
        ' schreibtest runs first, so a write-protected target ends the job before anything is
        ' formatted or overwritten.
        Debug.WriteLine("5. " & ph_drive_2)

        'START Write_Protect!
        If schreibtest(ziellw) = False Then 'write protect
            LOGprint(" - Stick " & i_int & " Kopie fehlerhaft : Der Zugriff auf den Datenträger ist nicht möglich - write protect")
            RaiseEvent done_5(Me, sprachdatei(25), i_int, CInt(rate))
            Exit Sub
        End If
        '   ENDE Write_Protect
        If loesch = 1 Then
            ' A failed format leaves fehler_ set and ends the job here.
            löschen_1()
            If fehler_ <> "" Then
                LOGprint(" - Stick " & i_int & " Kopie fehlerhaft : " & fehler_)
                RaiseEvent done_5(Me, sprachdatei(25), i_int, CInt(rate))
                Exit Sub
            End If
        End If
        ' rate starts as the timer() reading in milliseconds since midnight; the copy paths
        ' turn it into elapsed milliseconds.
        rate = timer()
        ' The image path is taken only when both ucb.img and ucb.info exist in the source folder;
        ' otherwise the tree is copied file by file.
        If File.Exists(quellpfad & "ucb.img") And File.Exists(quellpfad & "ucb.info") Then
            LOGprint(" - Stick " & i_int & " Imagekopie " & quellpfad)
            ' img_schreiben sets fehler_ itself, which the result check at the end of p1 reads.
            img_schreiben(ziellw, quellpfad & "ucb.img", i_int)
            ' A negative difference means the clock passed midnight. For example, a start of
            ' 23:59:59.500 (86399500 ms) and an end of 00:00:00.300 (300 ms) would give a negative
            ' value, so it is clamped to 0.
            rate = timer() - rate
            If rate < 0 Then rate = 0
            If verivy = True Then
                zähler = 0 '   verivy Durchlauf
                img_verify(ziellw, quellpfad & "ucb.img", i_int)
            End If
        Else 'normale Kopie
            ' The copy is refused when free space on the target is not larger than masterspeicher,
            ' so an equal amount also counts as too little.
            If freier_speicher(ziellw) <= masterspeicher Then
                fehler_ = " Memory error"
                RaiseEvent done_5(Me, sprachdatei(25), i_int, CInt(rate))
                LOGprint(" - Fehler beim Kopieren :  Zielspeicher zu gering!")
                Exit Sub
            End If
            LOGprint(" - Stick 5 Dateikopie " & quellpfad)
            ' suche walks the whole source tree recursively and leaves fehler_ empty only if every
            ' file was copied.
            suche(dir1, i_int, ziellw, quellpfad)
            If copystop = 1 Then
                fehler_ = "cancel"
            Else
                ' The label is set only after an uncancelled copy; its return value is not
                ' checked.
                front = SetVolumeLabel(ziellw, VolumeName)
                rate = timer() - rate
                If rate < 0 Then rate = 0
                ' Verification is skipped when the copy already failed, so fehler_ still reports
                ' the copy error.
                If verivy = True And fehler_ = "" Then
                    zähler = 0 '   verivy Durchlauf
                    prüfen(dir1, i_int, ziellw, quellpfad)
                End If
            End If
        End If

        ' Success and failure are always logged, but done_5 is raised here only when the port is
        ' 5.
        If fehler_ = "" Then
            LOGprint(" - Stick 5 Kopie fehlerfrei abgeschlossen")
            If i_int = 5 Then RaiseEvent done_5(Me, sprachdatei(26), i_int, CInt(rate))
        Else
            LOGprint(" - Stick 5 Kopie fehlerhaft : " & fehler_)
            If i_int = 5 Then RaiseEvent done_5(Me, sprachdatei(25), i_int, CInt(rate))
        End If
        Exit Sub
' Any runtime error in p1 ends up here and is reported as a failure with whatever rate held at
' that moment.
L1:
        LOGprint(" - Fehler beim Kopieren : " & Err.Description)

        RaiseEvent done_5(Me, sprachdatei(25), i_int, CInt(rate))


    End Sub


    ''' <summary>
    ''' Copies every file of dir, then every subdirectory, recursively onto laufwerk, keeping the
    ''' Hidden and ReadOnly flags. The relative path is computed from the field quellpfad_, not from
    ''' the quellpfad parameter.
    ''' </summary>
    Sub suche(ByVal dir As IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        Dim teildir As IO.DirectoryInfo
        Dim teildatei As IO.FileInfo
        Dim ostr As String
        Dim lPos As Integer
        Dim meldung As String


        fehler_ = ""
        For Each teildatei In dir.GetFiles
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            ' Strips the source root to get the relative path. For example, quellpfad_
            ' "D:\master\" (10 characters) and "D:\master\sub\a.txt" give "sub\a.txt", written to
            ' "E:\sub\a.txt" when laufwerk is "E:\".
            ostr = Right(teildatei.FullName, Len(teildatei.FullName) - Len(quellpfad_))

            ' An existing target file is reset to Archive only, clearing ReadOnly and Hidden so
            ' that the copy can overwrite it.
            If File.Exists(laufwerk & ostr) Then
                File.SetAttributes(laufwerk & ostr, FileAttributes.Archive)
            End If
            lPos = 0
' Retry point: lPos counts attempts. With copy_anzahl_vorgabe = 3, attempts 1 to 3 jump back, and
' the fourth failure sets "Copy error", so at most four attempts are made.
loop1:
            lPos = lPos + 1

            If copyformat = 1 Then
                ' A result of 0 from CopyFileEx means the copy failed; progress while copying
                ' arrives through Fortschrittsanzeige.
                nresult = CopyFileEx(teildatei.FullName, laufwerk & ostr, AddressOf Fortschrittsanzeige, 0, pbcancel, 2) 'COPY_FILE_RESTARTABLE
                If nresult = 0 Then
                    If lPos > copy_anzahl_vorgabe Then
                        fehler_ = "Copy error"
                        Exit Sub
                    End If
                    GoTo loop1
                End If

            Else
                ' Without copyformat = 1 there is no retry: a failing FileCopy raises a runtime
                ' error that leaves this method for the caller's handler.
                FileCopy(teildatei.FullName, laufwerk & ostr)
            End If


            ' Only Hidden and ReadOnly are carried over, by OR-ing them onto whatever attributes
            ' the copy produced.
            Dim info As New FileInfo(teildatei.FullName)
            Dim info2 As New FileInfo(laufwerk & ostr)
            If (info.Attributes And FileAttributes.Hidden) <> 0 Then
                info2.Attributes = info2.Attributes Or FileAttributes.Hidden
            End If
            If (info.Attributes And FileAttributes.ReadOnly) <> 0 Then
                info2.Attributes = info2.Attributes Or FileAttributes.ReadOnly
            End If
            zähler = zähler + 1
            ' The counter advances for every file, but progress is raised only for port 5.
            If ii = 5 Then RaiseEvent refresh_5(Me, zähler, teildatei.Name, ii, sprachdatei(24))

        Next

        ' Each subdirectory is created and given its Hidden and ReadOnly flags before recursing,
        ' so files copied into it have a destination.
        For Each teildir In dir.GetDirectories
            ostr = Right(teildir.FullName, Len(teildir.FullName) - Len(quellpfad_))

            If Not Directory.Exists(laufwerk & ostr) Then
                Directory.CreateDirectory(laufwerk & ostr)
                Dim info As New DirectoryInfo(teildir.FullName)
                Dim info2 As New DirectoryInfo(laufwerk & ostr)
                If (info.Attributes And FileAttributes.Hidden) <> 0 Then
                    info2.Attributes = info2.Attributes Or FileAttributes.Hidden
                End If
                If (info.Attributes And FileAttributes.ReadOnly) <> 0 Then
                    info2.Attributes = info2.Attributes Or FileAttributes.ReadOnly
                End If
            End If

            ' A failure from the previous recursive call stops the walk before the next
            ' subdirectory is entered.
            If fehler_ <> "" Then Exit Sub
            suche(teildir, ii, laufwerk, quellpfad)
        Next
    End Sub
    '#############################################################################################################
    'LÖSCHEN
    '#############################################################################################################
    Sub löschen_1()
        ' A runtime error while formatting sets fehler_ to "format error", which p1 checks right
        ' after calling this.
        On Error GoTo L0

        Dim ii As Integer
        Dim ziellw As String

        ii = CInt(stick_)
        ziellw = laufwerk_

        ' Formatieren also sets fehler_ itself when the resulting file system does not match.
        Formatieren(ziellw)


        Exit Sub
L0:
        fehler_ = "format error"


    End Sub
    ''' <summary>
    ''' Verification pass mirroring suche: every source file must exist on the target and, with
    ''' copyformat = 1, compare equal through CheckFilesEqual. The first failure leaves fehler_ set
    ''' and stops the walk.
    ''' </summary>
    Sub prüfen(ByVal dir As IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)

        Dim teildir As IO.DirectoryInfo
        Dim teildatei As IO.FileInfo
        Dim anz As String
        Dim ostr As String


        ' Cleared on entry so that a value left by a finished subdirectory call does not count as
        ' a failure here.
        fehler_ = ""
        For Each teildatei In dir.GetFiles
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            ' Progress is raised for every file here, regardless of port, and with the verify
            ' status text.
            zähler = zähler + 1
            RaiseEvent refresh_5(Me, zähler, teildatei.Name, ii, sprachdatei(53))

            ' Uses the same relative-path rule as suche, so both walks map a source file to the
            ' same target path.
            ostr = Right(teildatei.FullName, Len(teildatei.FullName) - Len(quellpfad_))
            If Not File.Exists(laufwerk & ostr) Then
                anz = Replace(sprachdatei(31), "&ii&", " " & ii)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!"
                Exit Sub
            End If

            If copyformat = 1 Then
                ' start C++ compare 

                fehler_ = CheckFilesEqual(ii, teildatei.FullName, laufwerk & ostr, True)

                ' The integer result arrives as text; "0" and "1" are accepted, and any other
                ' value stays in fehler_ and ends the walk.
                If (fehler_ <> "0" And fehler_ <> "1") Then
                    Exit Sub
                End If

                ' Cleared after an accepted compare so the loop and the recursion check see no
                ' failure.
                fehler_ = ""
            Else
                ' Without the native compare, existence is the only check, and it was already made
                ' above.
                If Not File.Exists(laufwerk & ostr) Then
                    fehler_ = "-1"
                    Exit Sub
                End If
            End If
        Next

        ' The recursion stops as soon as a deeper call leaves fehler_ set.
        For Each teildir In dir.GetDirectories
            If fehler_ <> "" Then Exit Sub
            prüfen(teildir, ii, laufwerk, quellpfad)
        Next
    End Sub
#End Region
    '##############################################################################################################
    ' checktat    HASH
    '##############################################################################################################
#Region "hash"
    ''' <summary>
    ''' Returns the SHA-512 of a file as uppercase hexadecimal text, 64 bytes giving 128 characters,
    ''' or a German "file not found" message when the path does not exist.
    ''' </summary>
    Function getHash(ByVal input2 As String) As String
        On Error GoTo L0
        Dim byteData As Byte()
        Dim sha As System.Security.Cryptography.SHA512Managed
        Dim filesiz As Long
        Dim fs2 As FileStream
        Dim result As String
        Dim sstr As String
        Dim i As Integer
        ' Callers cannot tell this message from a hash by type, only by its content.
        If Not File.Exists(input2) Then Return "Datei nicht gefunden"

        filesiz = FileLen(input2)

        result = ""
        sstr = ""
        fs2 = New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)

        sha = New System.Security.Cryptography.SHA512Managed

        ' The stream is hashed in one call and closed right after, so the file is not held open
        ' past this point.
        byteData = sha.ComputeHash(fs2)
        fs2.Close()

        ' Each byte is padded to two digits. For example, byte 10 gives Hex "A", which becomes
        ' "0A", so every byte adds exactly two characters.
        For i = 0 To byteData.Length - 1
            sstr = Hex(byteData(i))
            If Len(sstr) = 1 Then
                sstr = "0" & sstr
            End If

            result = result & sstr
        Next

        Return result
L0:
        Return getHash
    End Function

    '   ------------------------------------------------------------------------------
    '   Display a progress bar with TotalFileSize as maximum limit
    '   and display TotalBytesTransferred on as progress value.

    Dim pbcancel As Long
    ''' <summary>
    ''' Receives the CopyFileEx result in suche; 0 triggers the retry there.
    ''' </summary>
    Private nresult As Long
    ''' <summary>
    ''' The ANSI entry point is used, so paths are passed as ANSI strings. The progress callback is
    ''' passed as a Fortschritt delegate.
    ''' </summary>
    Private Declare Function CopyFileEx Lib "kernel32.dll" Alias "CopyFileExA" _
                (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, _
                ByVal lpProgressRoutine As Fortschritt, ByVal lpData As Integer, _
                ByRef pbcancel As Long, ByVal dwCopyFlags As Integer) As Integer

    Const COPY_FILE_RESTARTABLE = 2

    ''' <summary>
    ''' Signature of the progress routine that CopyFileEx calls during a copy; Fortschrittsanzeige
    ''' matches it.
    ''' </summary>
    Private Delegate Function Fortschritt(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, _
            ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, _
            ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, _
            ByVal lpData As Integer) As Integer

    ''' <summary>
    ''' Called by CopyFileEx while it copies. It raises refresh_22 with bytes done and file size,
    ''' and returns the default 0, which CopyFileEx reads as "continue".
    ''' </summary>
    Public Function Fortschrittsanzeige(ByVal TotalFileSize As Long, _
            ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, _
            ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, _
            ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, _
            ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
        RaiseEvent refresh_22(Me, Fix(TotalBytesTransferred), TotalFileSize, CInt(rate))
    End Function

    ''' <summary>
    ''' Milliseconds since midnight from the local clock, so values run from 0 to 86399999 and
    ''' restart each day.
    ''' </summary>
    Function timer() As Long
        Dim TDNow As Date
        TDNow = Now
        ' Worked example: 10:02:03.450 gives (36000 + 120 + 3) * 1000 + 450 = 36123450.
        Return (TDNow.Hour * 3600 + TDNow.Minute * 60 + TDNow.Second) * 1000 + TDNow.Millisecond
    End Function

    ''' <summary>
    ''' Writes ucb.img through Write_DI after checking that the target matches the sector count
    ''' recorded in ucb.dat. Failures go to fehler_; nothing is returned.
    ''' </summary>
    Function img_kopie(ByVal laufwerk As String, ByVal quelle As String, ByVal ii As String)
        On Error GoTo L0
        Dim metadaten As String
        Dim a1 As String
        Dim b1 As String
        Dim a2 As String
        Dim d2 As String
        Dim c2 As String
        Dim e2 As String
        Dim g As Long
        Dim qu_sektoren As Long
        Dim qu_sektorgröße As Long
        Dim DAtei As String
        Dim hDevice As String
        Dim byteArray() As Byte
        Dim merker As String
        Dim i As Long
        Dim geometry_tracks As String
        Dim geometry_zylinder As String
        Dim geometry_sektoren As String
        Dim geometry_bytes As String
        Dim array01() As String
        Dim z2 As Integer
        Dim bresult As Boolean
        Dim data_vers As String

        Dim p As Long
        p = 0

        ' ucb.dat is read as eleven lines in fixed order. Only the fourth line (merker) and the
        ' tenth (metadaten) are used, and both must have the form key=value.
        FileOpen(14, quelle & "ucb.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared, -1)
        a1 = LineInput(14)
        b1 = LineInput(14)
        c2 = LineInput(14)
        merker = LineInput(14)
        d2 = LineInput(14)
        e2 = LineInput(14)
        a2 = LineInput(14)
        b1 = LineInput(14)
        c2 = LineInput(14)
        metadaten = LineInput(14)
        data_vers = LineInput(14)
        FileClose(14)

        ' The text after the first "=" is the value. For example, "sektoren=123" gives 123. A line
        ' without "=" makes array01(1) fail and jumps to L0.
        array01 = Split(merker, "=")
        qu_sektoren = CLng(array01(1))

        array01 = Split(metadaten, "=")

        qu_sektorgröße = CLng(array01(1)) 'sektorgröße quelle(ziel)

        ' The drive letter becomes an index from A = 0. For example, "E:\" gives Asc("E") - 65 =
        ' 69 - 65 = 4.
        bresult = Get_PDI(Asc(laufwerk) - 65, geometry_tracks, geometry_zylinder, geometry_sektoren, geometry_bytes)

        ' The geometry value returned by Get_PDI must equal the source sector count; otherwise the
        ' write is refused with both numbers in the message.
        If Not (Val(geometry_zylinder) = qu_sektoren) Then
            fehler_ = "Falsches Zielformat  / Stick 5 : " & qu_sektoren & " -> " & geometry_zylinder
            LOGprint(" - Stick 5 : " & fehler_)
            Exit Function
        End If

        ' Refuses when ph_drive_2 is 0, so drive 0 is never written.
        If ph_drive_2 = 0 Then ' Sicherheit
            fehler_ = "Schreibversuch auf Laufwerk 0 - Abbruch "
            Exit Function
        End If

        ' Write_DI receives the port, the physical drive, the sector count and sector size from
        ' ucb.dat, and the image path. A False result is reported as "Schreibfehler".
        Do
            p = p + 1
            bresult = Write_DI(CInt(ii), ph_drive_2, CInt(qu_sektoren), CInt(qu_sektorgröße), quelle & "ucb.img")
            If bresult = False Then
                If p < 1 Then Continue Do
                fehler_ = "Schreibfehler"
            End If
            Exit Do
        Loop
        Exit Function
' Closes file number 14 in case the error happened while ucb.dat was open.
L0:
        FileClose(14)
        fehler_ = Err.Description
        LOGprint(" - Stick 5 IMG Schreibfehler : " & fehler_)
        Exit Function
    End Function

    ''' <summary>
    ''' Recreates an empty temp folder for this port, has the native library generate reference
    ''' files for the target drive there, and compares Result.Txt and SD_REF.2 with the copies in
    ''' the source folder. Any failure ends with fehler_ set; success leaves it empty.
    ''' </summary>
    Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo L0
        Dim erg As Boolean
        Dim tempctr As Long
        fehler_ = ""

        'sicherheit
        If Not Directory.Exists(Application.StartupPath & "\temp") Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If

        ' An existing stick folder is deleted with its contents and recreated, so files left by an
        ' earlier run cannot be compared by mistake.
        If Not Directory.Exists(Application.StartupPath & "\temp\stick" & ii) Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If

        ' Struktur returns -1 on success, which becomes True as a Boolean. struktur2 gets the
        ' character code of the target's first letter, for example 69 for "E:\".
        erg = Struktur(Application.StartupPath & "\temp\stick" & ii)
        If erg Then
            erg = struktur2(Asc(Left(ziel, 1)))
            If erg = False Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & erg
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & erg
            Exit Function
        End If

        ' The same acceptance rule as in prüfen applies: "0" or "1" means equal, and any other
        ' code is kept in the message.
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\Result.Txt", quelle & "Result.Txt", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If


        ' Checked only after Result.Txt passed, so fehler_ names the first file that differed.
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\SD_REF.2", quelle & "SD_REF.2", True)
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
    ''' Maps the native return value: 0 becomes -1 (True when used as a Boolean) and any other value
    ''' becomes 0 (False).
    ''' </summary>
    Function Struktur(ByVal f As String) As Integer

        Dim i As Integer

        i = SetFilePath(f)

        If i = 0 Then
            Return (-1)
        Else
            Return (0)
        End If

    End Function
    ''' <summary>
    ''' Returns True only when CreateStructure reports 0.
    ''' </summary>
    Function struktur2(ByVal f As Byte) As Boolean

        Dim i As Integer
        i = CreateStructure(f)

        If i = 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Appends one timestamped line to log.txt in the program folder. The timestamp from Now is
    ''' followed directly by the message, which is why messages begin with " - ".
    ''' </summary>
    Function LOGprint(ByVal message As String)
        'etwas unschön  aber harmlos
        Dim ungültig As Long

        ungültig = 0
        On Error GoTo L1
L0:
        ' Retry point: each failure increments ungültig and resumes here. On the sixth failure
        ' ungültig reaches 6, the method gives up, and the message is lost without an error
        ' reaching the caller.
        FileNR = FreeFile()

        FileOpen(FileNR, (Application.StartupPath & "\log.txt"), OpenMode.Append, OpenAccess.Write, OpenShare.Shared, -1)

        PrintLine(FileNR, Now & message)

        FileClose(FileNR)
        Exit Function
' The file is closed before retrying, so a half-open number does not block the next FreeFile.
L1:
        FileClose(FileNR)
        ungültig = ungültig + 1
        If ungültig > 5 Then Exit Function
        Resume L0
    End Function

    ''' <summary>
    ''' Raises the verify status, then lets DirectCompare check ziel &amp; "ucb.img" against the
    ''' physical drive; a negative result is reported with its value.
    ''' </summary>
    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo L0
        Dim erg As Integer
        Dim DAtei As String
        Dim teildatei As IO.FileInfo

        fehler_ = ""
        RaiseEvent verify_done_1(Me, sprachdatei(53), ii)
        DAtei = ziel & "ucb.img"


        ' Only negative values count as failure; zero and positive results pass.
        erg = DirectCompare(DAtei, ph_drive_2, ii) ' um geänderten kopierweg zu unterscheiden
        If erg < 0 Then
            fehler_ = "verify Fehler : " & erg
            Exit Function
        End If

        fehler_ = ""
        Exit Function
L0:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    Function LicProtector(ByVal ii As String)
    End Function
#End Region
#Region "Formatieren"
    ''' <summary>
    ''' Builds a format.com command line from the global format settings, runs it, waits for it to
    ''' finish, and then checks the resulting file system. The parameter shadows the field
    ''' laufwerk_.
    ''' </summary>
    Sub Formatieren(ByVal laufwerk_ As String)
        Dim strParameter As String


        ' Progress shows the format status text before the external process starts.
        RaiseEvent refresh_5(Me, 1, "", 5, sprachdatei(79)) '1 UNlock!

        strParameter = ""
        ' Only the drive part is used. For example, "E:\" gives "E:".
        strParameter = Left(laufwerk_, 2)

        ' Example of a complete line: "E: /FS:FAT32 /Q /A:4096 /V:STICK /Y", with /Q and /A only
        ' when the quick and cluster settings ask for them.
        strParameter = strParameter & " /FS:" & DriveFormat_system

        If DriveFormat_Quick = True Then
            strParameter = strParameter & " /Q"
        End If

        ' mit bestimmter Clustergröße (=Blocksize)

        If DriveFormat_Cluster <> "standard" Then
            strParameter = strParameter & " /A:" & DriveFormat_Cluster
        End If

        ' eindeutige Bezeichnung

        If Volumename_flag = "0" Then
            ' With Volumename_flag "0" an empty label is given; otherwise VolumeName is used.
            strParameter = strParameter & " /V: "
        Else
            strParameter = strParameter & " /V:" & VolumeName
        End If

        ' /Y answers format.com's confirmation prompt, so the process can run without user input.
        strParameter = strParameter & " /Y"

        ' The console window is hidden unless formatfenster is set; UseShellExecute must be False
        ' for CreateNoWindow to take effect.
        Dim meins As New ProcessStartInfo("format.com", strParameter)

        If Not formatfenster Then
            meins.UseShellExecute = False
            meins.CreateNoWindow = True

        End If


        Dim meinPro As New Process

        meinPro.StartInfo = meins
        meinPro.Start()
        ' Blocks until format.com exits; its exit code is not read, and the result is judged only
        ' by format_check.
        meinPro.WaitForExit()

        ' A format counts as failed when the drive's file system afterwards differs from
        ' DriveFormat_system.
        If Not format_check(Left(laufwerk_, 2)) Then
            fehler_ = "format error"
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the drive reports the configured file system, compared case-insensitively.
    ''' Any exception, for example a drive not ready, gives False.
    ''' </summary>
    Private Function format_check(ByVal drv As String) As Boolean
        On Error GoTo L0
        Dim fsystem As String
        Dim dtyp As String
        Dim info As System.IO.DriveInfo = New System.IO.DriveInfo(drv)
        fsystem = info.DriveFormat
        dtyp = info.DriveType

        If UCase(DriveFormat_system) <> UCase(fsystem) Then
            Return False
        End If
        Return True
L0:
        Return False
    End Function
#End Region
    '   ###################################################################################################################################
    '   70 70
    '   ###################################################################################################################################
#Region "70 70 Routine"
#Region "Schreiben"

    ''' <summary>
    ''' Copies the image file raw onto the target volume. It opens and locks the volume, reads the
    ''' 100-byte header for the geometry, copies Geometry_Zlinder blocks and then any remainder, and
    ''' finally flushes, dismounts, unlocks and closes. Each exit path sets fehler_ to a short code
    ''' that marks where it stopped and closes the handles it opened.
    ''' </summary>
    Sub img_schreiben(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo L0
        Dim versuch As Long
        versuch = 0
        Dim bresult As Boolean
        Dim dlaufwerk As String
        Dim qlaufwerk As String
        Dim hDevice1 As Long
        Dim hDevice2 As Long
        Dim byteArray() As Byte
        Dim wb As Long
        Dim merker As String
        Dim i As Long
        Dim array01() As String
        Dim z As Long
        Dim z2 As Integer

        Dim bt0 As Long
        Dim bt_read As Long
        Dim bt_write As Long
        Dim bt_all As Long
        Dim sstart As Single
        Dim sstop As Single
        Dim sektorgröße As Long
        Dim puffer As Long
        Dim x As Long
        Dim y As Single
        Dim naktbtr_ges As Long
        bt0 = 0
        fehler_ = ""
        qlaufwerk = quelle
        ' Turns the drive root into a volume device path. For example, "E:\" becomes "\\.\E:".
        dlaufwerk = "\\.\" & Left(ziel, 2)

        ' The volume is opened for reading and writing with read and write sharing, so the lock
        ' below is what keeps other users off it.
        hDevice1 = CreateFile(dlaufwerk, GENERIC_READ Or GENERIC_WRITE _
            , FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If hDevice1 = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG Write Error : can not read destination handle")
            CloseHandle(hDevice1)
            Exit Sub
        End If

        z = 0

' Locking is tried up to 10 times. z counts failures, and the tenth failure ends with code "01".
L101:
        If LockVolume2(hDevice1) = False Then
            LOGprint("Port " & port & " - IMG Write Error : can not protect destination drive")
            z = z + 1
            If z < 10 Then GoTo L101
            fehler_ = "01"
            CloseHandle(hDevice1)
            Exit Sub
        End If

        ' The image file is opened read-only. Its first 100 bytes are the header, and the sector
        ' data follows directly.
        hDevice2 = CreateFile(qlaufwerk, GENERIC_READ _
          , FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If hDevice2 = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG Write Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(hDevice1)
            Exit Sub
        End If

        ' Reads the 100-byte header. This also moves the file position, so the block loop starts
        ' at the first data byte.
        ReDim byteArray(99)
        bresult = ReadFile(hDevice2, byteArray, 100, bt_read, IntPtr.Zero)

        z = 0

        ' Each of the ten header bytes is turned into its decimal text and the texts are joined
        ' before CInt. For example, the bytes 0,0,0,0,0,0,0,0,1,2 give "0000000012", which becomes
        ' 12.
        Geometry_Zlinder = CInt(byteArray(0 + z) & _
                             byteArray(1 + z) & _
                             byteArray(2 + z) & _
                             byteArray(3 + z) & _
                             byteArray(4 + z) & _
                             byteArray(5 + z) & _
                             byteArray(6 + z) & _
                             byteArray(7 + z) & _
                             byteArray(8 + z) & _
                             byteArray(9 + z))
        z = 10
        Geometry_Trackzylinder = CInt(byteArray(0 + z) & _
                                  byteArray(1 + z) & _
                                  byteArray(2 + z) & _
                                  byteArray(3 + z) & _
                                  byteArray(4 + z) & _
                                  byteArray(5 + z) & _
                                  byteArray(6 + z) & _
                                  byteArray(7 + z) & _
                                  byteArray(8 + z) & _
                                  byteArray(9 + z))
        z = 20
        Geometry_Sekttorencylinder = CInt(byteArray(0 + z) & _
                                       byteArray(1 + z) & _
                                       byteArray(2 + z) & _
                                       byteArray(3 + z) & _
                                       byteArray(4 + z) & _
                                       byteArray(5 + z) & _
                                       byteArray(6 + z) & _
                                       byteArray(7 + z) & _
                                       byteArray(8 + z) & _
                                       byteArray(9 + z))
        z = 30
        Geometry_Bytesektoren = CInt(byteArray(0 + z) & _
                                       byteArray(1 + z) & _
                                       byteArray(2 + z) & _
                                       byteArray(3 + z) & _
                                       byteArray(4 + z) & _
                                       byteArray(5 + z) & _
                                       byteArray(6 + z) & _
                                       byteArray(7 + z) & _
                                       byteArray(8 + z) & _
                                       byteArray(9 + z))

        ' The block size is tracks times sectors times bytes. For example, 16 * 63 * 512 = 516096
        ' bytes per pass, and 100 passes give naktbtr_ges = 51609600 bytes.
        x = Geometry_Zlinder
        sektorgröße = Geometry_Trackzylinder * Geometry_Sekttorencylinder * Geometry_Bytesektoren
        naktbtr_ges = Geometry_Zlinder * sektorgröße
        ReDim byteArray(sektorgröße)
        RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(24))

        sstart = timer()
        ' One pass per Geometry_Zlinder. Each pass reads up to one block from the image and writes
        ' exactly the bytes read.
        Do While x >= 1
            Debug.WriteLine(x)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG Write canceled")
                fehler_ = "08"
                CloseHandle(hDevice1)
                CloseHandle(hDevice2)
                Exit Sub
            End If
            ' A failed read, or a read returning 0 bytes before all passes are done, ends the copy
            ' with code "04".
            bresult = ReadFile(hDevice2, byteArray, sektorgröße, bt_read, IntPtr.Zero)
            If bresult And bt_read <> 0 Then
                bresult = WriteFile(hDevice1, byteArray, bt_read, bt_write, IntPtr.Zero)
                sstop = timer()
                If Not bresult And bt_read <> bt_write Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write all data from numblock: " & Geometry_Zlinder - x & "/" & Geometry_Sekttorencylinder)
                    fehler_ = "03"
                    CloseHandle(hDevice1)
                    CloseHandle(hDevice2)
                    Exit Sub
                Else
                    bt0 = bt0 + bt_read
                    If sstop - sstart <> 0 Then
                        ' Byte progress is reported only once the timer has moved since the start,
                        ' which avoids a zero interval.
                        RaiseEvent refresh_22(Form1, bt0, naktbtr_ges, CInt(sstart)) 'EVENT
                    End If

                End If
                RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(24))
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read all Data : numblck: " & Geometry_Zlinder - x & "/" & Geometry_Sekttorencylinder)
                fehler_ = "04"
                CloseHandle(hDevice1)
                CloseHandle(hDevice2)
                Exit Sub
            End If

            x = x - 1
        Loop

        ' Data beyond the full blocks is copied in one last read. For example, a file of 100 + 10
        ' * 4096 + 512 bytes with 4096-byte blocks gives bt0 = 40960 and a remainder of 512.
        If bt0 < FileLen(quelle) - 100 Then
            ' in Sektorgröße einpassen (Annahme: IMG kleiner als 50MB
            sektorgröße = FileLen(quelle) - bt0 - 100
            ReDim byteArray(sektorgröße)
            Debug.WriteLine("Restblock: " & sektorgröße)
            sstart = timer()
            bresult = ReadFile(hDevice2, byteArray, sektorgröße, bt_read, IntPtr.Zero)
            sstop = timer()
            If bresult And bt_read <> 0 Then
                sstart = timer()
                bresult = WriteFile(hDevice1, byteArray, bt_read, bt_write, IntPtr.Zero)
                sstop = timer()
                If Not bresult And bt_read <> bt_write Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write last sector")
                    fehler_ = "05"
                    CloseHandle(hDevice1)
                    CloseHandle(hDevice2)
                    Exit Sub
                Else
                    bt0 = bt0 + bt_read
                    If sstop - sstart <> 0 Then
                        RaiseEvent refresh_22(Form1, bt0, naktbtr_ges, CInt(bt_read / 1024 / 1024 / ((sstop - sstart) / 1000))) 'EVENT
                    End If

                End If
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(hDevice1)
                CloseHandle(hDevice2)
                Exit Sub
            End If
        End If

        ' Buffered writes are flushed before the volume is dismounted, unlocked and closed.
        bresult = FlushFileBuffers(hDevice1)


        DismountVolume(hDevice1)

        UnlockVolume(hDevice1)
        CloseHandle(hDevice1)
        CloseHandle(hDevice2)
        RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(20)) 'UNlock

        Exit Sub
' Any runtime error closes both handles and reports the bytes written so far through refresh_5.
L0:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        CloseHandle(hDevice1)
        CloseHandle(hDevice2)
        RaiseEvent refresh_5(Me, 0, bt0, 0, "err=" & Err.Description)


    End Sub

    ''' <summary>
    ''' Checks the target volume against the image file. It reads the same header, then reads each
    ''' block from the image and the same number of bytes from the volume, and compares them with
    ''' vergleichen. The first mismatch or short read ends with a short code in fehler_.
    ''' </summary>
    Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo L0
        Dim bresult As Boolean
        Dim dlaufwerk As String
        Dim qlaufwerk As String
        Dim hDevice1 As Long
        Dim hDevice2 As Long
        Dim byteArray() As Byte
        Dim wb As Long
        Dim merker As String
        Dim i As Long
        Dim array01() As Byte
        Dim z As Long
        Dim z2 As Integer

        Dim bt0 As Long
        Dim bt_read As Long
        Dim bt_write As Long
        Dim bt_all As Long
        Dim sstart As Single
        Dim sstop As Single
        Dim sektorgröße As Long
        Dim puffer As Long
        Dim x As Long
        Dim y As Single
        Dim naktbtr_ges As Long
        bt0 = 0
        fehler_ = ""
        qlaufwerk = quelle
        dlaufwerk = "\\.\" & Left(ziel, 2)

        hDevice1 = CreateFile(dlaufwerk, GENERIC_READ Or GENERIC_WRITE _
            , FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If hDevice1 = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(hDevice1)
            Exit Sub
        End If

        ' Unlike img_schreiben, locking is tried only once here.
        If LockVolume2(hDevice1) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(hDevice1)
            Exit Sub
        End If

        hDevice2 = CreateFile(qlaufwerk, GENERIC_READ _
          , FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If hDevice2 = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(hDevice1)
            Exit Sub
        End If

        ' The header is consumed from the image only. The volume is read from its first byte,
        ' matching where img_schreiben started writing.
        ReDim byteArray(99)
        bresult = ReadFile(hDevice2, byteArray, 100, bt_read, IntPtr.Zero)

        z = 0
        Geometry_Zlinder = CInt(byteArray(0 + z) & _
                             byteArray(1 + z) & _
                             byteArray(2 + z) & _
                             byteArray(3 + z) & _
                             byteArray(4 + z) & _
                             byteArray(5 + z) & _
                             byteArray(6 + z) & _
                             byteArray(7 + z) & _
                             byteArray(8 + z) & _
                             byteArray(9 + z))
        z = 10
        Geometry_Trackzylinder = CInt(byteArray(0 + z) & _
                                  byteArray(1 + z) & _
                                  byteArray(2 + z) & _
                                  byteArray(3 + z) & _
                                  byteArray(4 + z) & _
                                  byteArray(5 + z) & _
                                  byteArray(6 + z) & _
                                  byteArray(7 + z) & _
                                  byteArray(8 + z) & _
                                  byteArray(9 + z))
        z = 20
        Geometry_Sekttorencylinder = CInt(byteArray(0 + z) & _
                                       byteArray(1 + z) & _
                                       byteArray(2 + z) & _
                                       byteArray(3 + z) & _
                                       byteArray(4 + z) & _
                                       byteArray(5 + z) & _
                                       byteArray(6 + z) & _
                                       byteArray(7 + z) & _
                                       byteArray(8 + z) & _
                                       byteArray(9 + z))
        z = 30
        Geometry_Bytesektoren = CInt(byteArray(0 + z) & _
                                       byteArray(1 + z) & _
                                       byteArray(2 + z) & _
                                       byteArray(3 + z) & _
                                       byteArray(4 + z) & _
                                       byteArray(5 + z) & _
                                       byteArray(6 + z) & _
                                       byteArray(7 + z) & _
                                       byteArray(8 + z) & _
                                       byteArray(9 + z))

        ' Block count and block size follow the same rule as in img_schreiben, so both walk the
        ' volume in the same steps.
        x = Geometry_Zlinder
        sektorgröße = Geometry_Trackzylinder * Geometry_Sekttorencylinder * Geometry_Bytesektoren
        naktbtr_ges = Geometry_Zlinder * sektorgröße
        ReDim byteArray(sektorgröße)
        ' Second buffer of the same size for the data read back from the volume.
        ReDim array01(sektorgröße)
        RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(16)) 'Init
        sstart = timer()
        Do While x >= 1
            Debug.WriteLine(x)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(hDevice1)
                CloseHandle(hDevice2)
                Exit Sub
            End If

            bresult = ReadFile(hDevice2, byteArray, sektorgröße, bt_read, IntPtr.Zero)
            If bresult And bt_read <> 0 Then
                ' Exactly as many bytes as the image supplied are read from the volume; a failed
                ' or shorter read gives code "032".
                bresult = ReadFile(hDevice1, array01, bt_read, bt_write, IntPtr.Zero)
                sstop = timer()
                If Not bresult Or bt_read <> bt_write Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & Geometry_Zlinder - x & "/" & Geometry_Sekttorencylinder)
                    fehler_ = "032"
                    CloseHandle(hDevice1)
                    CloseHandle(hDevice2)
                    Exit Sub
                End If
                ' Any differing byte ends the verify with code "033" and logs the block position
                ' counted from the start.
                If Not vergleichen(byteArray, array01) Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & Geometry_Zlinder - x & "/" & Geometry_Sekttorencylinder)
                    fehler_ = "033"
                    CloseHandle(hDevice1)
                    CloseHandle(hDevice2)
                    Exit Sub
                End If

                bt0 = bt0 + bt_read
                If sstop - sstart <> 0 Then
                    RaiseEvent img_verify_response1(Form1, port, bt0, naktbtr_ges, sprachdatei(53), CInt(sstart)) 'verify IMG
                End If
            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & Geometry_Zlinder - x & "/" & Geometry_Sekttorencylinder)
                fehler_ = "04"
                CloseHandle(hDevice1)
                CloseHandle(hDevice2)
                Exit Sub
            End If

            x = x - 1
        Loop

        ' The remainder is handled as in img_schreiben: the bytes past the full blocks, minus the
        ' 100-byte header, are compared in one final step.
        If bt0 < FileLen(quelle) - 100 Then
            ' in Sektorgröße einpassen (Annahme: IMG kleiner als 50MB
            sektorgröße = FileLen(quelle) - bt0 - 100
            Debug.WriteLine("Restblock: " & sektorgröße)
            ReDim byteArray(sektorgröße)
            ReDim array01(sektorgröße)
            sstart = timer()
            bresult = ReadFile(hDevice2, byteArray, sektorgröße, bt_read, IntPtr.Zero)
            sstop = timer()
            If bresult And bt_read <> 0 Then
                sstart = timer()
                bresult = ReadFile(hDevice1, array01, bt_read, bt_write, IntPtr.Zero)
                sstop = timer()
                If Not bresult Or bt_read <> bt_write Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(hDevice1)
                    CloseHandle(hDevice2)
                    Exit Sub
                End If
                If Not vergleichen(byteArray, array01) Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    CloseHandle(hDevice1)
                    CloseHandle(hDevice2)
                    Exit Sub
                End If
                bt0 = bt0 + bt_read
                If sstop - sstart <> 0 Then
                    RaiseEvent img_verify_response1(Form1, port, bt0, naktbtr_ges, sprachdatei(53), CInt(sstart)) 'verify IMG

                End If
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(hDevice1)
                CloseHandle(hDevice2)
                Exit Sub
            End If
        End If

        ' After a full match the volume is dismounted, unlocked and closed, and the unlock status
        ' text is raised.
        DismountVolume(hDevice1)
        UnlockVolume(hDevice1)
        CloseHandle(hDevice1)
        CloseHandle(hDevice2)
        RaiseEvent refresh_5(Me, 0, 0, 0, sprachdatei(20)) 'UNlock

        Exit Sub
L0:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        CloseHandle(hDevice1)
        CloseHandle(hDevice2)
        RaiseEvent refresh_5(Me, 0, bt0, 0, "err=" & Err.Description)


    End Sub
#End Region

#End Region
    ''' <summary>
    ''' Returns True only when both arrays have the same length and every byte matches. The
    ''' comparison stops at the first difference.
    ''' </summary>
    Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean
        Dim i As Integer
        If array01.Length <> array02.Length Then
            Return False
        End If
        For i = 0 To array01.Length - 1
            If array01(i) <> array02(i) Then
                Return False
            End If
        Next
        Return True
    End Function

End Class
