' Copies a master data set onto one target drive and reports progress and outcome through events.
' Callers fill the public fields dir1_, quellpfad_, laufwerk_, stick_, lösch and verivy, then call
' p1. p1 can format the drive first. It then either writes a raw sector image when ucb.img and
' ucb.info are both present, or copies the folder tree file by file, and it can verify the result
' afterwards. Each stage reports failure by leaving non-empty text in fehler_, which p1 reads
' after the stage to choose the outcome text. The image write and image verify share the geometry
' fields, which both read from the image header. Every stage appends to log.txt through LOGprint.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security
Imports System.Text
Imports Microsoft.Win32
Imports System.Threading

Public Class datacopy9

    Public WithEvents RAWimage1 As RAWmode_Port1

#Region "WinApi deklarationen"

    <DllImport("kernel32", CharSet:=CharSet.Ansi, ExactSpelling:=True, _
                EntryPoint:="GetLastError", SetLastError:=True)> _
             Public Shared Function GetLastError() As Int32
    End Function
#Region "Winapi declarationen"


#Region "File-create"  'Workaround für Fälle in denen Create File kein Handle zurückgibt
    <DllImport("kernel32", CharSet:=CharSet.Ansi, ExactSpelling:=True, _
                  EntryPoint:="SetFilePointerEx", SetLastError:=True)> _
               Private Shared Function SetFilePointerEx(ByVal hDevice As IntPtr, _
     ByVal ToMove As Long, ByRef lpnewBuffer As IntPtr, ByVal MoveMethode As Long) As Boolean
    End Function

#End Region


    <DllImport("kernel32", CharSet:=CharSet.Ansi, ExactSpelling:=True, _
                  EntryPoint:="Sleep", SetLastError:=True)> _
               Private Shared Sub Sleep(ByVal dwMilliseconds As Long)
    End Sub

    <DllImport("ref01.dll", CharSet:=CharSet.Ansi, EntryPoint:="SetFilePath")> _
            Private Shared Function SetFilePath(ByVal pfad As String) As Int32
    End Function
    <DllImport("ref01.dll", CharSet:=CharSet.Ansi, EntryPoint:="CreateStructure")> _
           Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Int32
    End Function
    Private Declare Ansi Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Int32, ByVal port As Int32) As Int32
    <DllImport("oem_usb_support.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, _
                 EntryPoint:="Get_USB_Information2", SetLastError:=True)> _
               Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    End Function
    <DllImport("oem_usb_support.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, _
                 EntryPoint:="Get_PDI", SetLastError:=True)> _
               Private Shared Function Get_PDI(ByVal laufwerk As Int32, ByRef a As Int32, ByRef b As Int32, ByRef c As Int32, ByRef d As Int32) As Boolean
    End Function
    Private Declare Ansi Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Int32, ByVal laufwerk As Int32, ByVal a As Int32, ByVal b As Int32, ByVal c As String) As Boolean
    Private Declare Ansi Function Write_DI Lib "oem_usb_support.dll" (ByVal stick As Int32, ByVal laufwerk As Int32, ByVal sektorgrösse As Int32, ByVal sektoranzahl As Int32, ByVal quelle As String) As Boolean
    <DllImport("oem_usb_support.dll", CharSet:=CharSet.Ansi, EntryPoint:="CheckFilesEqual")> _
    Private Shared Function CheckFilesEqual(port As Int32, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Int32
    End Function
    ''' <summary>
    ''' Declared with the Fortschritt delegate type so that AddressOf Fortschrittsanzeige can be
    ''' passed as the progress routine. pbcancel is passed by reference because Windows polls it
    ''' during the copy to see whether the copy should stop.
    ''' </summary>
    Private Declare Ansi Function CopyFileEx Lib "kernel32.dll" Alias "CopyFileExA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As Fortschritt, ByVal lpData As Integer, ByRef pbcancel As Long, ByVal dwCopyFlags As Integer) As Integer
    Public Declare Ansi Function SetVolumeLabel Lib "kernel32.dll" Alias "SetVolumeLabelA" (ByVal lpRootPathName As String, ByVal lpVolumeName As String) As Long
#End Region

    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const OPEN_EXISTING As Integer = &H3
    ''' <summary>
    ''' Filled from the 100-byte image header by img_schreiben and by img_verify. Each call
    ''' overwrites them, so they always hold the values of the image opened last.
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

    Public dir1_ As DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String

    Public ph_drive_2 As Int32
    ''' <summary>
    ''' Running count of files copied or checked. p1 resets it before the copy and again before the
    ''' verify, so the refresh_9 counts start again at 1.
    ''' </summary>
    Public zähler As Int64
    Public lic_meldung As String
    Public master_ As String


    ''' <summary>
    ''' A value of 1 makes p1 format the target before copying.
    ''' </summary>
    Public lösch As Int64
    ''' <summary>
    ''' During a copy this holds the start timestamp from timer(). Afterwards it holds the elapsed
    ''' milliseconds, and the done events report it.
    ''' </summary>
    Public rate As Int64
    ''' <summary>
    ''' When True, p1 runs a verification pass after a successful copy.
    ''' </summary>
    Public verivy As Boolean

    ''' <summary>
    ''' Result of the last stage. An empty string means success; any other text makes p1 end the job
    ''' with the failure text sprachdatei(25).
    ''' </summary>
    Public fehler_ As String

    ''' <summary>
    ''' Passed by reference to CopyFileEx as its cancel flag. Nothing in this class sets it, so
    ''' copies are never stopped through it.
    ''' </summary>
    Dim pbcancel As Long
    Dim nresult As Long
    ''' <summary>
    ''' Tells CopyFileEx to track its progress in the target file so that an interrupted copy can be
    ''' restarted.
    ''' </summary>
    Const COPY_FILE_RESTARTABLE = &H2
    'copy create file for the copy process: 

    Private Delegate Function Fortschritt(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
    ''' <summary>
    ''' File number for log.txt. LOGprint takes a fresh one from FreeFile on each call.
    ''' </summary>
    Public FileNR As Int32


    Public Event refresh_9(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    Public Event refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Int32)
    Public Event verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String)


    ''' <summary>
    ''' Of the done_N events, only done_9 is raised in this class. p1 raises it with either the
    ''' success text sprachdatei(26) or the failure text sprachdatei(25).
    ''' </summary>
    Public Event done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Int32)
    Public Event done_2(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Int32)
    Public Event done_3(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Int32)
    Public Event done_4(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Int32)
    Public Event done_5(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Int32)
    Public Event done_6(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Int32)
    Public Event done_7(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Int32)
    Public Event done_8(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Int32)
    Public Event done_9(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Int32)
    Public Event done_10(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Int32)

    Public Event verify_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String)

    ''' <summary>
    ''' ist is the number of bytes compared so far and soll is the total size computed from the
    ''' image header.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Int64, ByVal soll As Int64, ByVal status As String, ByVal rate As Int32)

    Public Event done(ByVal obj As Object, ByVal result As String, ByVal ii As String)


#Region "Datenkopie  with Dir Info "
    ''' <summary>
    ''' Any error that the called routines do not handle themselves jumps to L1, for example one
    ''' from FileSystem.FileCopy inside suche. L1 logs the error and raises the failure done_9.
    ''' </summary>
    Sub p1()
        On Error GoTo L1
        Dim dir1 As DirectoryInfo
        dir1 = dir1_
        ' stick_ is a string that is converted to an integer here. A non-numeric value raises an
        ' error, which goes to L1.
        Dim ii As Int32 : ii = stick_
        Dim laufwerk As String
        laufwerk = laufwerk_
        zähler = 0
        Dim lösch As Int64
        Dim quellpfad As String
        quellpfad = quellpfad_
        ' This local lösch hides the field of the same name. The field is read once here, so
        ' changing it while a job runs has no effect.
        lösch = Me.lösch
        fehler_ = ""
        Dim format_ergebnis As String
        Dim lic_meldung As String

        ' Checked before formatting, so a write-protected stick is never formatted. This path
        ' raises done_9, like every other outcome.
        If schreibtest(laufwerk) = False Then LOGprint(" - Stick " & ii & " Kopie fehlerhaft : Der Zugriff auf den Datenträger ist nicht möglich - write protect") : RaiseEvent done_9(Me, sprachdatei(25), ii, rate) : Exit Sub

        ' Formatting runs before the copy timer starts, so rate excludes it. A "format error" from
        ' Formatieren ends the job here, before any copy starts.
        If lösch = 1 Then löschen_1()
        If Not fehler_ = "" Then LOGprint(" - Stick " & ii & " Kopie fehlerhaft : " & fehler_) : RaiseEvent done_9(Me, sprachdatei(25), ii, rate) : Exit Sub
        ' Start timestamp in milliseconds since midnight. It is turned into an elapsed time after
        ' the copy.
        rate = timer()

        Debug.WriteLine("7. " & ph_drive_2)


        ' Image mode needs both files. If only one of them exists, the job falls through to the
        ' file copy, which copies ucb.img like any other file.
        If File.Exists(quellpfad + "ucb.img") And File.Exists(quellpfad + "ucb.info") = True Then
            'Imagekopie
            LOGprint(" - Stick " & ii & " Imagekopie " & quellpfad)
            img_schreiben(laufwerk, quellpfad + "ucb.img", ii)
            ' Example: a start of 3,600,000 (01:00:00.000) and an end of 3,660,500 give 60,500 ms.
            ' Because timer() restarts at midnight, a run that crosses midnight comes out
            ' negative, so the value is clamped to 0.
            rate = timer() - rate
            If rate < 0 Then rate = 0
            If verivy = True Then
                zähler = 0
                ' Compares the raw volume with the image block by block. Whatever fehler_ holds
                ' afterwards decides the outcome at the 666 label.
                img_verify(laufwerk, quellpfad + "ucb.img", ii)
            End If

        Else
            'Img Image nicht gefunden Rest copy 
            If freier_speicher(laufwerk) <= masterspeicher Then  ' Maxspeicher check 
                fehler_ = " Memory error"
                RaiseEvent done_9(Me, sprachdatei(25), ii, rate)
                LOGprint(" - Fehler beim Kopieren :  Zielspeicher zu gering!") : Exit Sub
            End If
            LOGprint(" - Stick 9 Dateikopie " & quellpfad)
            ' Mirrors the source tree onto laufwerk. On a copy failure or a cancel, it leaves text
            ' in fehler_.
            suche(dir1, ii, laufwerk, quellpfad)
            ' Jumping straight to the result skips the volume label and the verify. Setting
            ' "cancel" makes the job report a failure.
            If copystop = 1 Then fehler_ = "cancel" : GoTo 666
            Dim l As String
            ' The return value of SetVolumeLabel is not checked, so a label that cannot be set
            ' does not change the outcome.
            l = SetVolumeLabel(laufwerk, VolumeName)
            rate = timer() - rate
            If rate < 0 Then rate = 0
            ' Verification runs only after a clean copy. prüfen clears fehler_ and sets it again
            ' at the first missing or differing file.
            If verivy = True And fehler_ = "" Then
                'Daten Verivy
                zähler = 0
                prüfen(dir1, ii, laufwerk, quellpfad)
            End If

        End If

666:    If fehler_ = "" Then
            ' Success is logged for any stick number, but done_9 is raised only when ii is 9.
            LOGprint(" - Stick 9 Kopie fehlerfrei abgeschlossen")
            If ii = 9 Then RaiseEvent done_9(Me, sprachdatei(26), ii, rate)
        Else
            If ii = 9 Then
                RaiseEvent done_9(Me, sprachdatei(25), ii, rate)
            End If
        End If
        Exit Sub

' Every error that reaches this point is reported with the failure text.
L1:     LOGprint(" - Fehler beim Kopieren : " + Err.Description)
        RaiseEvent done_9(Me, sprachdatei(25), ii, rate)

    End Sub


    ''' <summary>
    ''' Copies recursively: first the files of this folder, then each subfolder with a call to
    ''' itself. Target paths are made by cutting the length of the field quellpfad_ off each source
    ''' path; the quellpfad parameter is not used for this.
    ''' </summary>
    Public Sub suche(ByVal dir As DirectoryInfo, ByVal ii As Int32, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        Dim i As Integer
        Dim Di As DirectoryInfo
        Dim DateiInfo As FileInfo
        Dim Fi As String
        For Each DateiInfo In dir.GetFiles()

            ' Cancellation is checked before each file, so a cancel takes effect between files,
            ' not in the middle of one.
            If copystop = 1 Then fehler_ = "cancel" : Exit Sub

            ' Example: with quellpfad_ "D:\src\" (7 characters), "D:\src\a\b.txt" gives "a\b.txt",
            ' and the target becomes laufwerk + "a\b.txt", such as "E:\a\b.txt".
            Fi = Microsoft.VisualBasic.Right(DateiInfo.FullName, Microsoft.VisualBasic.Len(DateiInfo.FullName) - Microsoft.VisualBasic.Len(quellpfad_))
            ' Setting only Archive replaces all the attributes, which clears ReadOnly and Hidden
            ' on an existing target so that it can be overwritten.
            If File.Exists(laufwerk + Fi) = True Then File.SetAttributes(laufwerk + Fi, System.IO.FileAttributes.Archive)
            i = 0
' Retry loop. With copy_anzahl_vorgabe = 3, attempts 1 to 3 fail and jump back, and attempt 4
' fails with i = 4 > 3. That makes four tries before "Copy error".
restart:
            i = i + 1
            If copyformat = 1 Then
                nresult = CopyFileEx(DateiInfo.FullName, laufwerk + Fi, AddressOf Fortschrittsanzeige, 0, pbcancel, COPY_FILE_RESTARTABLE)
                If nresult = 0 Then
                    If i > copy_anzahl_vorgabe Then fehler_ = "Copy error" : Exit Sub
                    GoTo restart
                End If
            Else
                ' This path has no retry. An error here leaves suche and is handled by p1's L1.
                FileSystem.FileCopy(DateiInfo.FullName, laufwerk + Fi)
            End If

            'File Attribute
            Dim attribute_info As System.IO.FileInfo = New System.IO.FileInfo(DateiInfo.FullName)
            Dim attribute_new As System.IO.FileInfo = New System.IO.FileInfo(laufwerk + Fi)

            ' And on the attribute flags gives a non-zero value when the flag is set, and that
            ' value counts as True in the If.
            If attribute_info.Attributes And System.IO.FileAttributes.Hidden Then attribute_new.Attributes = attribute_new.Attributes Or System.IO.FileAttributes.Hidden
            If attribute_info.Attributes And System.IO.FileAttributes.ReadOnly Then attribute_new.Attributes = attribute_new.Attributes Or System.IO.FileAttributes.ReadOnly

            zähler = zähler + 1
            ' Progress is reported only for stick number 9.
            If ii = 9 Then RaiseEvent refresh_9(Me, zähler, DateiInfo.Name, ii, sprachdatei(24))
        Next

        ' Folders
        For Each Di In dir.GetDirectories()
            Fi = Microsoft.VisualBasic.Right(Di.FullName, Microsoft.VisualBasic.Len(Di.FullName) - Microsoft.VisualBasic.Len(quellpfad_))
            ' Target folders are created only when they are missing. Attributes are copied only in
            ' that case, so a folder that already exists keeps its own.
            If Not Directory.Exists(laufwerk + Fi) = True Then
                Directory.CreateDirectory(laufwerk + Fi)
                Dim attribute_info As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(Di.FullName)
                Dim attribute_new As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(laufwerk + Fi)

                If (attribute_info.Attributes) And System.IO.FileAttributes.Hidden Then attribute_new.Attributes = attribute_new.Attributes Or System.IO.FileAttributes.Hidden
                If (attribute_info.Attributes) And System.IO.FileAttributes.ReadOnly Then attribute_new.Attributes = attribute_new.Attributes Or System.IO.FileAttributes.ReadOnly
            End If
            ' Every call to suche begins by clearing fehler_. This check therefore carries an
            ' error from one subtree over to its siblings and stops before the next descent.
            If Not fehler_ = "" Then Exit Sub
            suche(Di, ii, laufwerk, quellpfad)
        Next
    End Sub

    ''' <summary>
    ''' Formats the drive in laufwerk_. An error raised by Formatieren, such as format.com failing
    ''' to start, becomes "format error". Formatieren itself also sets "format error" when the file
    ''' system does not match afterwards.
    ''' </summary>
    Sub löschen_1()
        On Error GoTo L0
        Dim ii As Int32 : ii = stick_
        Dim laufwerk As String
        laufwerk = laufwerk_
        Formatieren(laufwerk)
        Exit Sub
L0:     fehler_ = "format error" : Exit Sub
    End Sub

    ''' <summary>
    ''' Follows the same tree walk as suche, but compares instead of copying. The counter goes up
    ''' before each file is checked. The walk stops at the first missing or differing file. Target
    ''' folders are not checked on their own, so a missing folder shows up as its first missing
    ''' file, and an empty folder is never checked.
    ''' </summary>
    Public Sub prüfen(ByVal dir As DirectoryInfo, ByVal ii As Int32, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        Dim Di As DirectoryInfo
        Dim DateiInfo As FileInfo
        Dim meldung As String
        Dim quelle_DATEI As String
        Dim ziel_datei As String
        Dim quelle_hash As String
        Dim ziel_hash As String
        Dim ziel_Verzeichnis As String

        For Each DateiInfo In dir.GetFiles()
            If copystop = 1 Then fehler_ = "cancel" : Exit Sub
            zähler = zähler + 1
            RaiseEvent refresh_9(Me, zähler, DateiInfo.Name, ii, sprachdatei(53))
            quelle_DATEI = Microsoft.VisualBasic.Right(DateiInfo.FullName, Microsoft.VisualBasic.Len(DateiInfo.FullName) - Microsoft.VisualBasic.Len(quellpfad_))
            ' A missing target file ends the verify with a readable message that names the stick.
            If Not File.Exists(laufwerk + quelle_DATEI) = True Then
                meldung = Replace(sprachdatei(31), "&ii&", " " & ii, 1, -1, CompareMethod.Binary)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!"
                Exit Sub
            End If

            ' Both sides are hashed in full. Because the target was checked for existence first,
            ' the "not found" text of getHash cannot match by accident here.
            quelle_hash = getHash(DateiInfo.FullName)
            ziel_hash = getHash(laufwerk + quelle_DATEI)

            If Not quelle_hash = ziel_hash Then
                ' A hash mismatch is reported as the text "-1", which p1 treats as a failure like
                ' any other non-empty value.
                fehler_ = "-1"
                Exit Sub
            End If

        Next

        ' Folders
        For Each Di In dir.GetDirectories()

            quelle_DATEI = Microsoft.VisualBasic.Right(Di.FullName, Microsoft.VisualBasic.Len(Di.FullName) - Microsoft.VisualBasic.Len(quellpfad_))
            ' Stops before descending once a file in this folder or an earlier sibling has failed.
            If Not fehler_ = "" Then Exit Sub
            prüfen(Di, ii, laufwerk, quellpfad)
        Next


    End Sub
    ''' <summary>
    ''' Returns the SHA-512 of the file as a 128-character uppercase hex string, or an error text
    ''' when the file is missing or cannot be read.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo L0
        If Not File.Exists(input2) Then Return "Datei nicht gefunden"
        ' Only the FileStream buffer size. ComputeHash still reads the whole file.
        Dim bufferSize As Integer = 8192     '1024*8
        Dim rawHashedBytes As Byte()
        Dim sTemp As String = ""
        Dim filesize As Int64
        filesize = FileSystem.FileLen(input2)
        Dim inputStream As FileStream
        Dim hash = ""
        inputStream = New FileStream(input2, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read, bufferSize)
        Dim sHA512 As New System.Security.Cryptography.SHA512Managed()
        rawHashedBytes = sHA512.ComputeHash(inputStream)
        inputStream.Close()

        For i As Integer = 0 To (rawHashedBytes.Length - 1)
            ' Hex drops leading zeros, so a byte of 0x0A gives "A" and is padded to "0A". This
            ' keeps every byte at two characters and the whole string at 64 × 2 = 128.
            sTemp = Hex(rawHashedBytes(i))
            If Len(sTemp) = 1 Then sTemp = "0" + sTemp
            hash = hash + sTemp
        Next i
        Return hash
' Adding a fresh Guid makes every read error text unique, so two files that both fail to read
' never count as equal.
L0:     If inputStream IsNot Nothing Then inputStream.Close()
        Return "Lesefehler " & Guid.NewGuid().ToString()
    End Function

    ''' <summary>
    ''' CopyFileEx calls this progress routine while a file is copied. It passes the transferred and
    ''' total byte counts on through refresh_22.
    ''' </summary>
    Function Fortschrittsanzeige(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
        Dim b As Int32
        ' During the copy, rate still holds the start timestamp, not an elapsed time.
        RaiseEvent refresh_22(Me, Fix(TotalBytesTransferred), TotalFileSize, rate)
        ' b is never assigned, so the function returns 0, which tells CopyFileEx to carry on
        ' copying.
        Fortschrittsanzeige = b
    End Function

    ''' <summary>
    ''' Milliseconds since midnight. Example: 01:02:03.004 gives (3600 + 120 + 3) × 1000 + 4 =
    ''' 3,723,004. The value drops back to 0 at midnight.
    ''' </summary>
    Public Function timer() As Int64
        Dim systime As New DateTime
        systime = Now()
        Return (systime.Hour * 3600 + systime.Minute * 60 + systime.Second) * 1000 + systime.Millisecond
    End Function
#End Region

#Region "Img auf Ziel schreiben "
    ''' <summary>
    ''' Reads ucb.dat from the source folder, checks that the drive's reported size value equals the
    ''' block start stored there, and then hands the whole image write to Write_DI. File number 16
    ''' is fixed, and L0 closes it on error.
    ''' </summary>
    Public Function img_kopie(ByVal laufwerk As String, ByVal quelle As String, ByVal ii As String)
        On Error GoTo L0
        Dim fehler As Int64 = 0
        Dim zusatzinfo As String
        Dim block_start As Int64
        Dim block_max As Int64

        zusatzinfo = "Open File.."
        FileOpen(16, quelle + "ucb.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        Dim quellext As String




        quellext = LineInput(16)
        Dim quellinfo_växtor As String
        quellinfo_växtor = LineInput(16)
        Dim send202 As String
        send202 = LineInput(16)
        Dim block_start_txt As String
        block_start_txt = LineInput(16)
        Dim info As String

        info = LineInput(16)
        info = LineInput(16)
        info = LineInput(16)
        Dim zraw As String
        zraw = LineInput(16)
        Dim volume_info As String
        volume_info = LineInput(16)
        Dim block_max_txt As String
        Dim block_start_volume As String
        block_max_txt = LineInput(16)
        block_start_volume = LineInput(16)

        Dim z1() As String
        Dim format_ergebnis As String
        Dim ext As Boolean
        Dim a, b, c, d As String
        FileClose(16)

        ' The value is the text after the "=". For example, "name=2048" gives 2048. A line without
        ' "=" raises an index error, which goes to L0.
        z1 = Split(block_start_txt, "=", , CompareMethod.Binary)
        block_start = CType(z1(1), Long)
        z1 = Split(block_max_txt, "=", , CompareMethod.Binary)
        block_max = CType(z1(1), Long)

        zusatzinfo = "Grösse Ziellaufwerk ermitteln ....."
        ' Drive letter to index: "A" gives 0 and "E" gives 4. The second value that Get_PDI
        ' returns must equal block_start exactly.
        ext = Get_PDI(Asc(laufwerk) - 65, a, b, c, d)
        If Not Val(b) = block_start Then fehler_ = "Falsches Zielformat  / Stick 7 : " & block_start & " -> " & b : LOGprint(" - Stick 7 : " + fehler_) : Exit Function

        ' Drive index 0 is refused outright before anything is written.
        If ph_drive_2 = 0 Then fehler_ = "Schreibversuch auf Laufwerk 0 - Abbruch " : Exit Function

        Dim block_kopie As Int64 = 0

        ' Write_DI is tried at most twice. The first failure loops again, and a second failure
        ' sets "Schreibfehler".
        Do
            zusatzinfo = "Image schreiben....." & block_kopie & "\2"
            block_kopie = block_kopie + 1
            ext = Write_DI(ii, ph_drive_2, block_start, block_max, quelle & "ucb.img")
            If ext = False Then
                If block_kopie < 2 Then Continue Do
                fehler_ = "Schreibfehler"
            End If
            Exit Do
        Loop


        Exit Function
L0:     fehler_ = Err.Description
        FileClose(16)
        LOGprint(" - Stick 7 IMG Schreibfehler : " & fehler_ & Chr(13) & "Zusatzinfo : " & zusatzinfo)
        Exit Function
    End Function
#End Region


#Region "Verify Ziel mit Referenzdatei "
    ''' <summary>
    ''' Builds a fresh reference structure from the target drive in a temp folder for this stick. It
    ''' then compares the Result.Txt and SD_REF.2 files found there with the ones in the source
    ''' folder, leaving an error text in fehler_ on failure.
    ''' </summary>
    Public Function prüfen_img_ref(ByVal ii As Int32, ByVal ziel As String, ByVal quelle As String) As Int32
        On Error GoTo L0
        fehler_ = ""
        ' The stick's temp folder is deleted and created again, so files left over from an earlier
        ' run are never compared.
        If Not Directory.Exists(Application.StartupPath & "\temp") Then Directory.CreateDirectory(Application.StartupPath & "\Temp")
        If Not Directory.Exists(Application.StartupPath & "\temp\stick" & ii) Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If

        Dim b As Boolean
        ' If SetFilePath returns 0, Struktur returns -1, which is True as a Boolean, and the job
        ' goes on. Any other value gives 0, which is False, and ends in the REF1 error.
        b = Struktur(Application.StartupPath & "\temp\stick" & ii)
        If b Then
            ' The character code of the drive letter is passed, for example "E" gives 69.
            b = struktur2(Asc(Microsoft.VisualBasic.Left(ziel, 1)))
            If b = False Then fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & b : Exit Function
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & b : Exit Function
        End If


        ' The Int32 result is stored as text. Only 0 or 1 counts as a pass; any other code is kept
        ' in the error message.
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\Result.Txt", quelle & "Result.Txt", True)
        If fehler_ = "0" Or fehler_ = "1" Then fehler_ = "" Else fehler_ = "Result.txt error - verify Fehler " & fehler_ : Exit Function

        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\SD_REF.2", quelle & "SD_REF.2", True)
        If fehler_ = "0" Or fehler_ = "1" Then fehler_ = "" Else fehler_ = "REF2 error - verify Fehler  " & fehler_ : Exit Function

        Exit Function
L0:     fehler_ = "Systemfehler : " + Err.Description
    End Function

    ''' <summary>
    ''' Returns -1 when SetFilePath reports 0 and returns 0 otherwise.
    ''' </summary>
    Public Function Struktur(ByVal f As String) As Int32
        Dim b As Int32
        b = SetFilePath(f)
        If b = 0 Then Return -1
        Return 0
    End Function
    ''' <summary>
    ''' True only when CreateStructure returns 0.
    ''' </summary>
    Public Function struktur2(ByVal f As Byte) As Boolean
        Dim b As Int32
        b = CreateStructure(f)
        If b = 0 Then Return True Else Return False
    End Function
    ''' <summary>
    ''' Appends the timestamp followed directly by the message to log.txt in the program folder. No
    ''' separator is added, so the messages bring their own leading " - ".
    ''' </summary>
    Public Function LOGprint(ByVal message As String)
        Dim errorc As Int64 = 0
        On Error GoTo L1
L0:     FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now() & message)
        FileClose(FileNR)
        Exit Function

' On an error the file is closed and the write is tried again. The sixth failure makes errorc 6 >
' 5, so there are at most six attempts, after which the message is dropped.
L1:     FileClose(FileNR)
        errorc = errorc + 1
        If errorc > 5 Then Exit Function
        Resume L0
    End Function
#End Region

#Region "verify Ziel mit Img File (reine Img kopie ) "
    ''' <summary>
    ''' Compares the image with the physical drive ph_drive_2 through DirectCompare. Only a negative
    ''' result counts as a failure.
    ''' </summary>
    Public Function prüfen_img(ByVal ii As Int32, ByVal quelle As String, ByVal ziel As String) As Int32
        On Error GoTo L0
        fehler_ = ""
        Dim ergebnis As Int32
        RaiseEvent verify_done_1(Me, sprachdatei(53), ii)
        ergebnis = DirectCompare(ziel + "ucb.img", ph_drive_2, ii)
        If ergebnis < 0 Then fehler_ = "verify Fehler : " & ergebnis : Exit Function
        fehler_ = ""
        Exit Function
L0:     fehler_ = "Systemfehler : " + Err.Description
    End Function
#End Region


#Region "UCB Licence - Stickauswertung  "
    Public Function LicProtector(ByVal ii As String)
    End Function





#End Region

#Region "Format"

#Region "Win Format"
    ''' <summary>
    ''' Runs format.com on the drive and waits for it to finish. Example: "E:\" with FAT32, quick
    ''' on, cluster "standard" and Volumename_flag "0" gives "E: /FS:FAT32 /Q /V:  /Y". /Y answers
    ''' the confirmation so the tool does not wait for input.
    ''' </summary>
    Public Sub Formatieren(ByVal laufwerk_ As String)
        Dim format_argument As String
        RaiseEvent refresh_9(Me, 1, "", 1, sprachdatei(79))
        format_argument = ""
        format_argument = Microsoft.VisualBasic.Left(laufwerk_, 2)
        format_argument = format_argument + " /FS:" + DriveFormat_system
        If Not DriveFormat_Quick = False Then format_argument = format_argument + " /Q"
        ' The /A switch is added only when a cluster size other than "standard" is set.
        If Not DriveFormat_Cluster = "standard" Then format_argument = format_argument + " /A:" + DriveFormat_Cluster

        ' Quotes and slashes are removed from the label so they cannot break the argument string.
        ' With the flag at "0", an empty /V: is passed.
        If Volumename_flag = "0" Then format_argument = format_argument + " /V: " Else format_argument = format_argument + " /V:" + Replace(Replace(VolumeName, """", ""), "/", "")
        format_argument = format_argument + " /Y"
        ' programm start und übergabe 
        Dim StartInfo As New ProcessStartInfo("format.com", format_argument)
        ' Hiding the window needs UseShellExecute off as well, which is why both are set together.
        If formatfenster = False Then 'Fenster sind unsichtbar
            StartInfo.UseShellExecute = False : StartInfo.CreateNoWindow = True
        End If
        Dim myproc As New Process
        myproc.StartInfo = StartInfo
        myproc.Start()
        ' Blocks until format.com exits. Its exit code is ignored, and the result is judged only
        ' by format_check.
        myproc.WaitForExit()

        ' The format counts as failed when the drive's file system does not match
        ' DriveFormat_system afterwards.
        If Not format_check(Microsoft.VisualBasic.Left(laufwerk_, 2)) = True Then fehler_ = "format error"
    End Sub

    ''' <summary>
    ''' Compares the drive's current file system name with DriveFormat_system, ignoring case. Any
    ''' error, such as a drive that is not ready, returns False.
    ''' </summary>
    Private Function format_check(ByVal drv As String) As Boolean
        On Error GoTo L0
        Dim str1 As String

        Dim drivetype As String
        Dim dinfo As IO.DriveInfo
        dinfo = New IO.DriveInfo(drv)
        str1 = dinfo.DriveFormat
        drivetype = dinfo.DriveType

        If UCase(DriveFormat_system) = UCase(str1) Then Return True Else Return False
L0:     Return False
    End Function

#End Region
#Region "Img kopie"
    ''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub img_schreiben(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        ' Writes a raw image to the target volume. It opens and locks the volume, reads the
        ' geometry from the 100-byte header, copies one cylinder-sized block per cylinder, then
        ' copies the remaining bytes. Finally it flushes, dismounts and unlocks the volume. Each
        ' failure leaves its own short code in fehler_ and closes the handles.
        On Error GoTo L0
        Dim fehler As Int64 = 0
        Dim brückenbyte As Boolean
        Dim lrückenbyte As Long
        Dim lrückenbyte1 As Long

        Dim sourceigittext As String
        Dim destinationigittext As String
        Dim regiontext As String
        Dim destinationRegionname As String
        Dim source As String
        Dim handle_ziel As Long
        Dim handle_quelle As Long
        Dim destination As String
        Dim region As Long
        Dim hSource_grösse_ziel As Long
        Dim hSource_grösse_quelle As Long
        Dim j As Long
        Dim wert As Int64
        Dim gesamt_block As Long
        Dim img As Boolean

        Dim drv As String
        Dim pflag As Int64
        Dim psoll As Int64
        Dim skip As Int32
        Dim slektor As Int64
        Dim zlinder As Int64
        Dim vgeometry As Int64
        Dim gesamt_img As Int64
        Dim zeit_start, send11l, zeit_jetzt As Single
        Dim bytekopie As Int64 = 0
        fehler_ = ""
        Dim quellfile As String
        quellfile = quelle
        ' The first two characters of the target, such as "E:", become "\\.\E:", which opens the
        ' volume itself rather than its files.
        destinationigittext = "\\.\" & Microsoft.VisualBasic.Left(ziel, 2)
        sourceigittext = quellfile
        regiontext = quellfile
        Dim regioneingang As IntPtr
        regioneingang = 0
        handle_ziel = CreateFile(destinationigittext, GENERIC_WRITE Or GENERIC_READ, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If handle_ziel = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG Write Error : can not read destination handle")
            CloseHandle(handle_ziel)
            Exit Sub
        End If

        Dim i As Long = 0

        ' Locking is tried up to 10 times and each failure is logged. The tenth failure sets "01".
        Do
            If LockVolume2(handle_ziel) = False Then
                LOGprint("Port " & port & " - IMG Write Error : can not protect destination drive")
                i = i + 1
                If i < 10 Then
                    Continue Do
                Else
                    fehler_ = "01"
                    CloseHandle(handle_ziel)
                    Exit Sub
                End If
            End If
            Exit Do
        Loop

        handle_quelle = CreateFile(quellfile, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If handle_quelle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG Write Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(handle_ziel)

            Exit Sub
        End If


        Dim oBuffer As Byte() = New Byte(99) {}
        hSource_grösse_ziel = 0
        ' The first 100 bytes are the header. Reading them also moves the source position to the
        ' start of the image data.
        brückenbyte = ReadFile(handle_quelle, oBuffer, 100, hSource_grösse_ziel, IntPtr.Zero)

        j = 0
        ' Each field is 10 bytes whose decimal texts are joined and then parsed. Bytes
        ' 0,0,0,0,0,0,0,0,1,2 give "0000000012", which is 12. This works as expected only when
        ' each byte holds a single digit 0 to 9.
        geometry_zlinder = CType(System.Convert.ToString(oBuffer(j + 0)) + System.Convert.ToString(oBuffer(j + 1)) + System.Convert.ToString(oBuffer(j + 2)) + System.Convert.ToString(oBuffer(j + 3)) + System.Convert.ToString(oBuffer(j + 4)) + System.Convert.ToString(oBuffer(j + 5)) + System.Convert.ToString(oBuffer(j + 6)) + System.Convert.ToString(oBuffer(j + 7)) + System.Convert.ToString(oBuffer(j + 8)) + System.Convert.ToString(oBuffer(j + 9)), Integer)
        j = 10
        geometry_trackzylinder = CType(System.Convert.ToString(oBuffer(j + 0)) + System.Convert.ToString(oBuffer(j + 1)) + System.Convert.ToString(oBuffer(j + 2)) + System.Convert.ToString(oBuffer(j + 3)) + System.Convert.ToString(oBuffer(j + 4)) + System.Convert.ToString(oBuffer(j + 5)) + System.Convert.ToString(oBuffer(j + 6)) + System.Convert.ToString(oBuffer(j + 7)) + System.Convert.ToString(oBuffer(j + 8)) + System.Convert.ToString(oBuffer(j + 9)), Integer)

        j = 20
        geometry_sekttorencylinder = CType(System.Convert.ToString(oBuffer(j + 0)) + System.Convert.ToString(oBuffer(j + 1)) + System.Convert.ToString(oBuffer(j + 2)) + System.Convert.ToString(oBuffer(j + 3)) + System.Convert.ToString(oBuffer(j + 4)) + System.Convert.ToString(oBuffer(j + 5)) + System.Convert.ToString(oBuffer(j + 6)) + System.Convert.ToString(oBuffer(j + 7)) + System.Convert.ToString(oBuffer(j + 8)) + System.Convert.ToString(oBuffer(j + 9)), Integer)
        j = 30
        geometry_bytesektoren = CType(System.Convert.ToString(oBuffer(j + 0)) + System.Convert.ToString(oBuffer(j + 1)) + System.Convert.ToString(oBuffer(j + 2)) + System.Convert.ToString(oBuffer(j + 3)) + System.Convert.ToString(oBuffer(j + 4)) + System.Convert.ToString(oBuffer(j + 5)) + System.Convert.ToString(oBuffer(j + 6)) + System.Convert.ToString(oBuffer(j + 7)) + System.Convert.ToString(oBuffer(j + 8)) + System.Convert.ToString(oBuffer(j + 9)), Integer)

        region = geometry_zlinder
        Dim sektorblock As Int64
        ' Bytes per cylinder. Example: 255 tracks × 63 sectors × 512 bytes = 8,225,280. With 1,000
        ' cylinders the expected total in lrückenbyte1 is 8,225,280,000.
        sektorblock = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        lrückenbyte1 = geometry_zlinder * sektorblock
        ' New Byte(n) has n + 1 elements, so the buffer is one byte larger than the n bytes read
        ' into it.
        oBuffer = New Byte(sektorblock) {}
        RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(24))

        zeit_start = timer()
        ' Counts down from the number of cylinders to 1, so the loop runs once per cylinder.
        For region = region To 1 Step -1
            Debug.WriteLine(region)
            If copystop = 1 Then LOGprint("Port " & port & " - IMG Write canceled") : fehler_ = "08" : CloseHandle(handle_ziel) : CloseHandle(handle_quelle) : Exit Sub
            brückenbyte = ReadFile(handle_quelle, oBuffer, sektorblock, hSource_grösse_ziel, IntPtr.Zero)
            ' A read of zero bytes means the source ended early and is treated as a read error.
            If brückenbyte = True And Not hSource_grösse_ziel = 0 Then
                brückenbyte = WriteFile(handle_ziel, oBuffer, hSource_grösse_ziel, hSource_grösse_quelle, IntPtr.Zero)
                zeit_jetzt = timer()
                If brückenbyte = False And Not hSource_grösse_ziel = hSource_grösse_quelle Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write all data from numblock: " & geometry_zlinder - region & "/" & geometry_sekttorencylinder)
                    fehler_ = "03"
                    CloseHandle(handle_ziel)
                    CloseHandle(handle_quelle)

                    Exit Sub
                End If

                bytekopie = bytekopie + hSource_grösse_ziel
                ' refresh_22 carries the bytes written so far, the expected total and the start
                ' timestamp.
                If Not zeit_jetzt - zeit_start = 0 Then RaiseEvent refresh_22(Form1, bytekopie, CType(lrückenbyte1, String), CInt(zeit_start))

                RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(24))
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read all Data : numblck: " & geometry_zlinder - region & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(handle_ziel)
                CloseHandle(handle_quelle)

                Exit Sub
            End If

        Next


        ' Example: a 3,000,350-byte file holds 100 header bytes plus 3,000,250 bytes of data.
        ' After 3 blocks of 1,000,000 bytes, 250 bytes are left for this final block.
        If bytekopie < FileSystem.FileLen(quelle) - 100 Then
            sektorblock = FileSystem.FileLen(quelle) - bytekopie - 100
            oBuffer = New Byte(sektorblock) {}
            Debug.WriteLine("Restblock: " & sektorblock)
            zeit_start = timer()
            brückenbyte = ReadFile(handle_quelle, oBuffer, sektorblock, hSource_grösse_ziel, IntPtr.Zero)
            zeit_jetzt = timer()
            If brückenbyte = True And Not hSource_grösse_ziel = 0 Then
                zeit_start = timer()
                brückenbyte = WriteFile(handle_ziel, oBuffer, hSource_grösse_ziel, hSource_grösse_quelle, IntPtr.Zero)
                zeit_jetzt = timer()
                If brückenbyte = False And Not hSource_grösse_ziel = hSource_grösse_quelle Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write last sector")
                    fehler_ = "05"
                    CloseHandle(handle_ziel)

                    CloseHandle(handle_quelle)
                    Exit Sub
                End If
                bytekopie = bytekopie + hSource_grösse_ziel
                ' Here the rate is given in MB/s. For example, 2 MiB written in 500 ms gives 2 /
                ' 0.5 = 4.
                If Not zeit_jetzt - zeit_start = 0 Then RaiseEvent refresh_22(Form1, bytekopie, CType(lrückenbyte1, String), CInt((hSource_grösse_ziel / 1024 / 1024) / ((zeit_jetzt - zeit_start) / 1000)))

            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(handle_ziel)

                CloseHandle(handle_quelle)
                Exit Sub
            End If
        End If
        ' Buffers are flushed before the dismount so that all the data reaches the drive before
        ' the volume is released.
        brückenbyte = FlushFileBuffers(handle_ziel)
        DismountVolume(handle_ziel)
        UnlockVolume(handle_ziel)
        CloseHandle(handle_ziel)
        CloseHandle(handle_quelle)

        RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(20))
        Exit Sub

' Any other error ends with code "09". Progress listeners also get the byte count and the error
' text.
L0:     LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "09"
        CloseHandle(handle_ziel)
        CloseHandle(handle_quelle)
        RaiseEvent refresh_9(Me, 0, CType(bytekopie, String), 0, "err=" & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Reads the image and the target volume block by block and compares them. It uses the same
    ''' header, geometry and remainder rules as img_schreiben, so both cover the same bytes.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        On Error GoTo L0
        Dim fehler As Int64 = 0
        Dim brückenbyte As Boolean
        Dim lrückenbyte As Long
        Dim lrückenbyte1 As Long

        Dim sourceigittext As String
        Dim destinationigittext As String
        Dim regiontext As String
        Dim destinationRegionname As String
        Dim source As String
        Dim handle_ziel As Long
        Dim handle_quelle As Long
        Dim destination As String
        Dim region As Long
        Dim hSource_grösse As Long

        Dim hSource_grösse_quelle As Long
        Dim j As Long
        Dim wert As Int64
        Dim gesamt_block As Long
        Dim img As Boolean

        Dim drv As String
        Dim pflag As Int64
        Dim psoll As Int64
        Dim skip As Int32
        Dim slektor As Int64
        Dim zlinder As Int64
        Dim vgeometry As Int64
        Dim gesamt_img As Int64
        Dim zeit_start, send11l, zeit_jetzt As Single
        Dim bytekopie As Int64 = 0
        fehler_ = ""
        Dim quellfile As String
        quellfile = quelle
        destinationigittext = "\\.\" & Microsoft.VisualBasic.Left(ziel, 2)
        sourceigittext = quellfile
        regiontext = quellfile
        Dim regioneingang As IntPtr
        regioneingang = 0
        handle_ziel = CreateFile(destinationigittext, GENERIC_WRITE Or GENERIC_READ, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)

        If handle_ziel = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")

            CloseHandle(handle_ziel)
            Exit Sub
        End If

        ' Unlike the write, locking is tried only once here.
        If LockVolume2(handle_ziel) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(handle_ziel)
            Exit Sub
        End If


        handle_quelle = CreateFile(quellfile, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        If handle_quelle = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(handle_ziel)

            Exit Sub
        End If


        '*****************************************


        '*****************************************
        Dim oBuffer As Byte() = New Byte(99) {}
        hSource_grösse = 0
        brückenbyte = ReadFile(handle_quelle, oBuffer, 100, hSource_grösse, IntPtr.Zero)

        j = 0
        geometry_zlinder = CType(System.Convert.ToString(oBuffer(j + 0)) + System.Convert.ToString(oBuffer(j + 1)) + System.Convert.ToString(oBuffer(j + 2)) + System.Convert.ToString(oBuffer(j + 3)) + System.Convert.ToString(oBuffer(j + 4)) + System.Convert.ToString(oBuffer(j + 5)) + System.Convert.ToString(oBuffer(j + 6)) + System.Convert.ToString(oBuffer(j + 7)) + System.Convert.ToString(oBuffer(j + 8)) + System.Convert.ToString(oBuffer(j + 9)), Integer)
        j = 10
        geometry_trackzylinder = CType(System.Convert.ToString(oBuffer(j + 0)) + System.Convert.ToString(oBuffer(j + 1)) + System.Convert.ToString(oBuffer(j + 2)) + System.Convert.ToString(oBuffer(j + 3)) + System.Convert.ToString(oBuffer(j + 4)) + System.Convert.ToString(oBuffer(j + 5)) + System.Convert.ToString(oBuffer(j + 6)) + System.Convert.ToString(oBuffer(j + 7)) + System.Convert.ToString(oBuffer(j + 8)) + System.Convert.ToString(oBuffer(j + 9)), Integer)

        j = 20
        geometry_sekttorencylinder = CType(System.Convert.ToString(oBuffer(j + 0)) + System.Convert.ToString(oBuffer(j + 1)) + System.Convert.ToString(oBuffer(j + 2)) + System.Convert.ToString(oBuffer(j + 3)) + System.Convert.ToString(oBuffer(j + 4)) + System.Convert.ToString(oBuffer(j + 5)) + System.Convert.ToString(oBuffer(j + 6)) + System.Convert.ToString(oBuffer(j + 7)) + System.Convert.ToString(oBuffer(j + 8)) + System.Convert.ToString(oBuffer(j + 9)), Integer)
        j = 30
        geometry_bytesektoren = CType(System.Convert.ToString(oBuffer(j + 0)) + System.Convert.ToString(oBuffer(j + 1)) + System.Convert.ToString(oBuffer(j + 2)) + System.Convert.ToString(oBuffer(j + 3)) + System.Convert.ToString(oBuffer(j + 4)) + System.Convert.ToString(oBuffer(j + 5)) + System.Convert.ToString(oBuffer(j + 6)) + System.Convert.ToString(oBuffer(j + 7)) + System.Convert.ToString(oBuffer(j + 8)) + System.Convert.ToString(oBuffer(j + 9)), Integer)

        region = geometry_zlinder
        Dim sektorblock As Int64
        sektorblock = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        lrückenbyte1 = geometry_zlinder * sektorblock
        oBuffer = New Byte(sektorblock) {}
        ' Both buffers get the same bound, so vergleichen sees arrays of equal length.
        Dim oBuffer1 As Byte() = New Byte(sektorblock) {}
        RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(16))

        zeit_start = timer()
        For region = region To 1 Step -1
            Debug.WriteLine(region)
            If copystop = 1 Then LOGprint("Port " & port & " - IMG verify canceled") : fehler_ = "09" : CloseHandle(handle_ziel) : CloseHandle(handle_quelle) : Exit Sub
            brückenbyte = ReadFile(handle_quelle, oBuffer, sektorblock, hSource_grösse, IntPtr.Zero)
            If brückenbyte = True And Not hSource_grösse = 0 Then
                ' Reads from the target exactly as many bytes as the source delivered for this
                ' block.
                brückenbyte = ReadFile(handle_ziel, oBuffer1, hSource_grösse, hSource_grösse_quelle, IntPtr.Zero)
                zeit_jetzt = timer()
                ' Either a failed read or a shorter read of the target ends the verify.
                If brückenbyte = False Or Not hSource_grösse = hSource_grösse_quelle Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - region & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    CloseHandle(handle_ziel)

                    CloseHandle(handle_quelle)

                    Exit Sub
                End If
                ' The first differing byte fails the whole verify with "033".
                If vergleichen(oBuffer, oBuffer1) = False Then

                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - region & "/" & geometry_sekttorencylinder)
                    fehler_ = "033"
                    CloseHandle(handle_ziel)
                    CloseHandle(handle_quelle)
                    Exit Sub
                End If

                bytekopie = bytekopie + hSource_grösse
                ' img_verify_response1 carries the bytes compared so far and the expected total.
                If Not zeit_jetzt - zeit_start = 0 Then RaiseEvent img_verify_response1(Form1, port, bytekopie, lrückenbyte1, sprachdatei(53), CInt(zeit_start))

            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - region & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(handle_ziel)
                CloseHandle(handle_quelle)
                Exit Sub
            End If

        Next

        'resdaten kopieren
        If bytekopie < FileSystem.FileLen(quelle) - 100 Then
            ' Same remainder rule as in the write: file length minus the 100 header bytes minus
            ' the bytes already compared.
            sektorblock = FileSystem.FileLen(quelle) - bytekopie - 100
            Debug.WriteLine("Restblock: " & sektorblock)
            oBuffer = New Byte(sektorblock) {}
            oBuffer1 = New Byte(sektorblock) {}

            zeit_start = timer()
            brückenbyte = ReadFile(handle_quelle, oBuffer, sektorblock, hSource_grösse, IntPtr.Zero)
            zeit_jetzt = timer()
            If brückenbyte = True And Not hSource_grösse = 0 Then
                zeit_start = timer()
                brückenbyte = ReadFile(handle_ziel, oBuffer1, hSource_grösse, hSource_grösse_quelle, IntPtr.Zero)
                zeit_jetzt = timer()
                If brückenbyte = False Or Not hSource_grösse = hSource_grösse_quelle Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(handle_ziel)
                    CloseHandle(handle_quelle)

                    Exit Sub
                End If
                If vergleichen(oBuffer, oBuffer1) = False Then

                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    CloseHandle(handle_ziel)
                    CloseHandle(handle_quelle)
                    Exit Sub
                End If
                bytekopie = bytekopie + hSource_grösse
                If Not zeit_jetzt - zeit_start = 0 Then RaiseEvent img_verify_response1(Form1, port, bytekopie, lrückenbyte1, sprachdatei(53), CInt(zeit_start))
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(handle_ziel)
                CloseHandle(handle_quelle)
                Exit Sub
            End If
        End If
        ' Nothing was written, so no flush is done before the volume is dismounted and unlocked.
        DismountVolume(handle_ziel)
        UnlockVolume(handle_ziel)
        CloseHandle(handle_ziel)
        CloseHandle(handle_quelle)

        RaiseEvent refresh_9(Me, 0, 0, 0, sprachdatei(20))
        Exit Sub
L0:     LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "09"
        CloseHandle(handle_ziel)
        CloseHandle(handle_quelle)
        RaiseEvent refresh_9(Me, 0, CType(bytekopie, String), 0, "err=" & Err.Description)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Compares byte by byte and returns at the first difference. Arrays of different length are
    ''' unequal at once.
    ''' </summary>
    Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean
        If Not array01.Length = array02.Length Then Return False
        Dim o As Integer
        For o = 0 To array01.Length - 1
            If Not array01(o) = array02(o) Then Return False
        Next
        Return True
    End Function

#End Region

#End Region

End Class
