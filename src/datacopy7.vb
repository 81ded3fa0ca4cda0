' Copies a master data set onto one removable target drive, optionally verifies it, and reports
' progress and outcome through events. p1 is the entry point: callers fill the public fields
' (source directory and path, target drive, stick number, format and verify flags) and then call
' it. If the source folder holds both ucb.img and ucb.info, the image is written block by block
' onto the raw volume with img_schreiben and read back with img_verify. Otherwise the folder tree
' is copied with suche and checked with prüfen. Every step reports failure by putting text into
' the shared fehler_ field, where an empty string means success, and a global copystop value of 1
' cancels loops between files or blocks.
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Public Class datacopy7
    Public WithEvents RAWimage1 As RAWmode_Port1
#Region "deklarationen"
#Region " CONSTANTS & API_FUNCTIONS "

    ' APIS
    Declare Function GetLastError Lib "kernel32" () As Integer
    Private Declare Function SetFilePointerEx Lib "kernel32" _
    (ByVal hDevice As IntPtr, ByVal ToMove As Long, ByRef lpnewBuffer As IntPtr, ByVal MoveMethode As Long) As Boolean
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' SetFilePath and CreateStructure come from ref01.dll. Struktur and struktur2 wrap them:
    ''' SetFilePath returning 0 counts as success for Struktur, and CreateStructure returning 0
    ''' counts as success for struktur2.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)> _
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function
    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)> _
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function

    ''' <summary>
    ''' DirectCompare backs prüfen_img, where a negative result is treated as failure. Get_PDI and
    ''' Write_DI back img_kopie, which passes a zero-based drive index to Get_PDI and the physical
    ''' drive number to Write_DI.
    ''' </summary>
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer
    Private Declare Ansi Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    Private Declare Ansi Function Get_PDI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Ansi Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    Private Declare Ansi Function Write_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal sektorgrösse As Integer, ByVal sektoranzahl As Integer, ByVal quelle As String) As Boolean
    ''' <summary>
    ''' CheckFilesEqual returns an Integer, but callers assign it to the String field fehler_, which
    ''' turns it into decimal text. They then accept "0" and "1" and treat every other value as a
    ''' verify failure.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)> _
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function

    ''' <summary>
    ''' ANSI CopyFileEx. The Fortschritt callback receives the byte counts of the running copy, and
    ''' pbcancel is passed by reference as the cancel flag the API polls; nothing in this file sets
    ''' it.
    ''' </summary>
    Private Declare Function CopyFileEx Lib "kernel32.dll" Alias "CopyFileExA" (ByVal lpExistingFileName As String, _
 ByVal lpNewFileName As String, ByVal lpProgressRoutine As Fortschritt, ByVal lpData As Integer, ByRef pbcancel As Integer, _
 ByVal dwCopyFlags As Integer) As Integer
    ''' <summary>
    ''' p1 calls this after a file copy with the shared VolumeName; its return value has no effect
    ''' on fehler_.
    ''' </summary>
    Public Declare Ansi Function SetVolumeLabel Lib "kernel32.dll" Alias "SetVolumeLabelA" (ByVal lpRootPathName As String, _
 ByVal lpVolumeName As String) As Long

    Private nresult As Long  'Returnwert der API
    ''' <summary>
    ''' Win32 flag that makes CopyFileEx record progress in the target so an interrupted copy can be
    ''' restarted; suche passes it on every CopyFileEx call.
    ''' </summary>
    Private Const COPY_FILE_RESTARTABLE = 2

    ' Module Scope Variables
    Private geometry_zlinder As Long
    ''' <summary>
    ''' Filled from the first 40 bytes of the image header by img_schreiben and img_verify. Because
    ''' they are class fields, each call overwrites them, and the block size and total size are
    ''' derived from all four.
    ''' </summary>
    Private geometry_trackzylinder As Long
    Private geometry_sekttorencylinder As Long
    Private geometry_bytesektoren As Long

    Private geometry_zlinder2 As Long
    Private geometry_trackzylinder2 As Long
    Private geometry_sekttorencylinder2 As Long
    Private geometry_bytesektoren2 As Long

    ' CreateFile() constants
    Private Const GENERIC_READ As Int32 = &H80000000
    ''' <summary>
    ''' Access and sharing constants for CreateFile. Both image routines open the volume for read
    ''' and write with read and write sharing, and open the image file for reading only.
    ''' </summary>
    Private Const GENERIC_WRITE As Int32 = &H40000000
    Private Const FILE_SHARE_READ As Int32 = &H1
    Private Const FILE_SHARE_WRITE As Int32 = &H2
    ''' <summary>
    ''' CreateFile returns -1 on failure, which the image routines compare against the Long handle
    ''' they store.
    ''' </summary>
    Private Const INVALID_HANDLE_VALUE As Int32 = -&H1
    Private Const OPEN_EXISTING As Int32 = 3

    Private Const IOCTL_DISK_GET_DRIVE_GEOMETRY As Int32 = &H70000

#End Region


#End Region

    ''' <summary>
    ''' Matches the Win32 copy progress routine signature; its return value tells CopyFileEx whether
    ''' to go on, and 0 means continue.
    ''' </summary>
    Private Delegate Function Fortschritt(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer

    ''' <summary>
    ''' Inputs the caller fills before p1. dir1_ is the source directory to walk and quellpfad_ its
    ''' path with a trailing separator; that prefix is cut from every source path to build the
    ''' target path. laufwerk_ is the target root, such as "E:\", and stick_ is a numeric string
    ''' that becomes the port number ii.
    ''' </summary>
    Public dir1_ As DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String
    ''' <summary>
    ''' Physical drive number used by img_kopie and prüfen_img; img_kopie refuses 0.
    ''' </summary>
    Public ph_drive_2 As Integer
    ''' <summary>
    ''' Counts files copied or verified; refresh_7 carries it, and p1 resets it before each pass.
    ''' </summary>
    Public zähler As Long
    Public lic_meldung As String
    Public master_ As String
    ''' <summary>
    ''' lösch = 1 formats the target before copying. During a run rate holds the start time in
    ''' milliseconds, and afterwards the elapsed milliseconds. verivy enables the read-back check.
    ''' </summary>
    Public lösch As Long
    Public rate As Long
    Public verivy As Boolean
    ''' <summary>
    ''' Shared error channel: each routine clears it at the start and writes text or a code on
    ''' failure, and p1 chooses the final event from whether it is empty.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' File number taken from FreeFile by LOGprint for each log append.
    ''' </summary>
    Public FileNR As Integer


    ''' <summary>
    ''' refresh_7 sends a short status: counter, file name, port and a text from sprachdatei. The
    ''' image routines mostly send zeros with a status text. refresh_22 carries bytes done, total
    ''' bytes and a rate or timestamp value.
    ''' </summary>
    Public Event refresh_7(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String) ' Kurzstatus senden
    Public Event refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer)
    Public Event verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String)

    ''' <summary>
    ''' done_7 is the one completion event this class raises. result is a sprachdatei text for
    ''' success or failure, ii the port, and rate the elapsed milliseconds.
    ''' </summary>
    Public Event done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) 'WG Status  'kein Error
    Public Event done_2(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) 'WG Status
    Public Event done_3(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) 'WG Status
    Public Event done_4(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) 'WG Status
    Public Event done_5(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) 'WG Status
    Public Event done_6(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) 'WG Status
    Public Event done_7(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) 'WG Status
    Public Event done_8(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) 'WG Status
    Public Event done_9(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) 'WG Status
    Public Event done_10(ByVal obj As Object, ByVal result As String, ByVal ii As String, ByVal rate As Integer) 'WG Status

    Public Event verify_done_1(ByVal obj As Object, ByVal result As String, ByVal ii As String) 'Imagecopy is Verifying 

    ''' <summary>
    ''' Progress of img_verify: bytes compared so far against the total from the image header, plus
    ''' a status text and the start timestamp as rate.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, _
                                      ByVal status As String, ByVal rate As Integer)
    Public Event done(ByVal obj As Object, ByVal result As String, ByVal ii As String)
    Private pbcancel As Long


    ''' <summary>
    ''' Runs a whole job for one target. The write test and the optional format come first, and
    ''' timing starts only after them, so format time is not counted in rate. Verification runs only
    ''' after the copy. Early exits raise done_7 whatever the stick number, while the two closing
    ''' branches raise it only when ii is 7.
    ''' </summary>
    Public Sub p1()
        ' Any runtime error here, or in a called routine without its own handler, jumps to
        ' fehler1, which logs Err.Description and reports failure.
        On Error GoTo fehler1

        Dim dir As IO.DirectoryInfo
        dir = dir1_
        Dim ii As Integer
        ' CInt fails for a non-numeric stick_. That failure lands in fehler1 before ii is set, so
        ' the failure event then carries "0".
        ii = CInt(stick_)
        Dim laufwerk As String
        laufwerk = laufwerk_
        zähler = 0
        Dim quellpfad As String : quellpfad = quellpfad_
        Dim lösch As Long ' Speicher löschen
        lösch = Me.lösch
        fehler_ = ""

        ' schreibtest is checked first, so a write-protected target fails before anything is
        ' formatted or copied.
        If schreibtest(laufwerk) = False Then
            LOGprint(" - Stick " & ii & " Kopie fehlerhaft : Der Zugriff auf den Datenträger ist nicht möglich - write protect")
            RaiseEvent done_7(Me, sprachdatei(25), CStr(ii), rate)
            Exit Sub
        End If

        ' Formatting wipes the target. löschen_1 reports only through fehler_, so that field is
        ' tested right after it.
        If lösch = 1 Then    ' Führt einen Reset  / löscht den Stick
            löschen_1()
            If fehler_ <> "" Then
                LOGprint(" - Stick " & ii & " Kopie fehlerhaft : " & fehler_)
                RaiseEvent done_7(Me, sprachdatei(25), CStr(ii), rate)
                Exit Sub
            End If
        End If
        ' timer returns milliseconds since midnight, and the difference taken after the copy is
        ' the elapsed time. A run that crosses midnight gives a negative difference, which is
        ' clamped to 0.
        rate = timer() 'zeittacker 
        Debug.WriteLine("7. " & ph_drive_2)
     

        ' Image mode needs both ucb.img and ucb.info in the source folder; if either is missing,
        ' the folder is copied file by file.
        If IO.File.Exists(quellpfad & "ucb.img") And IO.File.Exists(quellpfad & "ucb.info") Then

            LOGprint(" - Stick " & ii & " Imagekopie " & quellpfad)
            img_schreiben(laufwerk, quellpfad & "ucb.img", CStr(ii))
            rate = timer() - rate 'Zeit für Kopie?
            If rate < 0 Then rate = 0

            ' The read-back check of the raw image; zähler is reset so its count starts fresh.
            If verivy = True Then
                zähler = 0
                img_verify(laufwerk, quellpfad & "ucb.img", CStr(ii))

            End If

        Else 'Standard Copy 

            ' Free space on the target must exceed masterspeicher; equal counts as too little.
            If freier_speicher(laufwerk) <= masterspeicher Then
                fehler_ = " Memory error"
                RaiseEvent done_7(Me, sprachdatei(25), CStr(ii), rate)
                LOGprint(" - Fehler beim Kopieren :  Zielspeicher zu gering!")
                Exit Sub
            End If
            LOGprint(" - Stick 7 Dateikopie " & quellpfad)
            ' suche recurses through the whole source tree. It leaves fehler_ empty on success,
            ' "cancel" on copystop, or "Copy error" once its retries run out.
            suche(dir, ii, laufwerk, quellpfad)

            'Abschlussarbeiten
            If copystop = 1 Then
                fehler_ = "cancel"

            Else
                Dim result1 As String
                ' The label is set only when the copy was not cancelled, using the shared
                ' VolumeName.
                result1 = SetVolumeLabel(laufwerk, VolumeName)

                rate = timer() - rate 'Zeit für Kopie?
                If rate < 0 Then rate = 0

                ' Verification runs only when the copy itself left fehler_ empty; prüfen walks the
                ' same tree again.
                If verivy = True And fehler_ = "" Then 'Verifizierung?
                    zähler = 0
                    prüfen(dir, ii, laufwerk, quellpfad)
                End If
            End If
        End If
        ' The image branch and the file branch meet here, and fehler_ alone decides the reported
        ' outcome.
        If fehler_ = "" Then
            LOGprint(" - Stick 7 Kopie fehlerfrei abgeschlossen")
            If ii = 7 Then RaiseEvent done_7(Me, sprachdatei(26), CStr(ii), rate)
        Else
            If ii = 7 Then RaiseEvent done_7(Me, sprachdatei(25), CStr(ii), rate)
        
        End If
        Exit Sub
' File copy errors thrown by FileCopy inside suche also end here, because suche has no handler of
' its own.
fehler1:
        LOGprint(" - Fehler beim Kopieren : " & Err.Description)

        RaiseEvent done_7(Me, sprachdatei(25), CStr(ii), rate)


    End Sub

   ''' <summary>
   ''' Copies one directory level recursively: all files first, then each subdirectory, creating it
   ''' on the target before recursing. Target paths come from cutting the length of quellpfad_ off
   ''' the front of each source path. With quellpfad_ "C:\master\" and laufwerk "E:\",
   ''' "C:\master\docs\a.txt" becomes "docs\a.txt" and is copied to "E:\docs\a.txt". The
   ''' concatenation inserts no separator, so both paths must end with one.
   ''' </summary>
   Sub suche(ByVal dir As System.IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)

        'dir stick
        fehler_ = ""

        Dim dirfilename As IO.DirectoryInfo

        Dim file_info As FileInfo
        ' copystop is checked before each file, so a cancel takes effect between files, not inside
        ' a running copy.
        For Each file_info In dir.GetFiles
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            Dim zudatei As String
            ' The cut uses the field quellpfad_ rather than the parameter and works by length
            ' only, so every file must lie under that root.
            zudatei = Microsoft.VisualBasic.Right(file_info.FullName, Len(file_info.FullName) - Len(quellpfad_))
            ' An existing target file is reset to Archive only, which clears ReadOnly and Hidden
            ' so it can be overwritten.
            If IO.File.Exists(laufwerk & zudatei) Then
                IO.File.SetAttributes(laufwerk & zudatei, FileAttributes.Archive)
            End If
            ' Counts attempts for this file. With copy_anzahl_vorgabe = 3 the copy is tried up to
            ' four times, and "Copy error" is set after the fourth failure.
            Dim counter As Integer = 0

copyagain:  ''Kopie 
                counter += 1
            ' copyformat = 1 selects CopyFileEx with progress callbacks and retries. Otherwise
            ' FileCopy is used; it throws on failure, and that error reaches p1's handler.
            If copyformat = 1 Then
                nresult = CopyFileEx(file_info.FullName, laufwerk & zudatei, New Fortschritt(AddressOf Fortschrittsanzeige), 0&, pbcancel, COPY_FILE_RESTARTABLE) 'großen Dateien
                If nresult = 0 Then
                    If counter > copy_anzahl_vorgabe Then
                        fehler_ = "Copy error"
                        Exit Sub
                    End If
                    GoTo copyagain
                End If
            Else
                FileCopy(file_info.FullName, laufwerk & zudatei) 'normale Kopie

            End If
            'attribute feststellen
            Dim fi1 As New FileInfo(file_info.FullName)  'Attribute für versteckt/Archiv...erhalten
            Dim fi2 As New FileInfo(laufwerk & zudatei)

            ' Hidden and ReadOnly are OR-ed into the target's attributes after the copy, so a
            ' ReadOnly flag cannot block the copy itself.
            If CBool(fi1.Attributes And FileAttributes.Hidden) Then
                fi2.Attributes = fi2.Attributes Or FileAttributes.Hidden
            End If

            If CBool(fi1.Attributes And FileAttributes.ReadOnly) Then
                fi2.Attributes = fi2.Attributes Or FileAttributes.ReadOnly
            End If
            ' zähler is a field, so it counts files across the whole recursion; refresh_7 is
            ' raised only for stick 7.
            zähler = zähler + 1
            If ii = 7 Then RaiseEvent refresh_7(Me, zähler, file_info.Name, ii, sprachdatei(24)) 'WG Status 


        Next file_info
        Dim dirfile As IO.DirectoryInfo

        ' Subdirectory attributes are copied only when the directory is created here; an existing
        ' target directory keeps its own.
        For Each dirfile In dir.GetDirectories
            Dim zudatei As String
            zudatei = Microsoft.VisualBasic.Right(dirfile.FullName, Len(dirfile.FullName) - Len(quellpfad_))
            If Not System.IO.Directory.Exists(laufwerk & zudatei) Then ' ordner erstellen
                System.IO.Directory.CreateDirectory(laufwerk & zudatei) 'ordner erstellen
                ''attribute feststellen
                Dim fi1 As New DirectoryInfo(dirfile.FullName)  'Attribute für versteckt/Archiv...erhalten
                Dim fi2 As New DirectoryInfo(laufwerk & zudatei)

                If CBool(fi1.Attributes And FileAttributes.Hidden) Then
                    fi2.Attributes = fi2.Attributes Or FileAttributes.Hidden
                End If

                If CBool(fi1.Attributes And FileAttributes.ReadOnly) Then
                    fi2.Attributes = fi2.Attributes Or FileAttributes.ReadOnly
                End If
            End If


            ' Checked before each recursion, so an error or cancel in one subtree stops the walk
            ' at the next subdirectory.
            If fehler_ <> "" Then Exit Sub
            suche(dirfile, ii, laufwerk, quellpfad)
        Next dirfile

    End Sub

    ''' <summary>
    ''' Formats the stick. Errors here are not raised, and the result shows only through fehler_.
    ''' </summary>
    Sub löschen_1()
        On Error GoTo fehler1


        Dim ii As Integer
        ii = CInt(stick_)
        Dim laufwerk As String
        laufwerk = laufwerk_

        Formatieren(laufwerk)

        Exit Sub
fehler1:
        fehler_ = "format error"
    End Sub

    ''' <summary>
    ''' Verifies the copy with the same recursive walk and path mapping as suche. Each source file
    ''' must exist on the target. With copyformat = 1 its content is also compared through
    ''' CheckFilesEqual; otherwise existence alone is checked. The first failure leaves a message or
    ''' result code in fehler_ and returns.
    ''' </summary>
    Sub prüfen(ByVal dir As System.IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        fehler_ = ""
        Dim meldung As String
        Dim dirfile As System.IO.DirectoryInfo
        Dim zudatei As String
        Dim file_info As IO.FileInfo

        ' Counting continues from zähler, which p1 resets to 0 before calling.
        For Each file_info In dir.GetFiles

            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            zähler = zähler + 1
            RaiseEvent refresh_7(Me, zähler, file_info.Name, ii, sprachdatei(53)) 'WG Status
            zudatei = Microsoft.VisualBasic.Right(file_info.FullName, Len(file_info.FullName) - Len(quellpfad_))

            ' A missing file fails at once, with a message naming the stick number.
            If IO.File.Exists(laufwerk & zudatei) = False Then
                meldung = Replace(sprachdatei(31), "&ii&", " " & ii)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!"
                Exit Sub
            End If


            If copyformat = 1 Then
                fehler_ = CheckFilesEqual(ii, file_info.FullName, laufwerk & zudatei, True)  '' verify 
                ' Results "0" and "1" both count as a match; any other number stays in fehler_ as
                ' the error.
                If (fehler_ <> "0") And (fehler_ <> "1") Then
                    Exit Sub
                Else
                    fehler_ = ""
                End If
            Else
                If File.Exists(laufwerk & zudatei) = False Then
                    fehler_ = "-1"
                    Exit Sub
                End If
            End If
        Next file_info

        For Each dirfile In dir.GetDirectories
            zudatei = Microsoft.VisualBasic.Right(dirfile.FullName, Len(dirfile.FullName) - Len(quellpfad_))

            ' Same early stop as in suche: once fehler_ holds text, the remaining subdirectories
            ' are skipped.
            If fehler_ <> "" Then Exit Sub
            prüfen(dirfile, ii, laufwerk, quellpfad)
        Next dirfile

    End Sub

    ''' <summary>
    ''' Returns the SHA-512 hash of a file as 128 uppercase hex characters, two per byte, or the
    ''' text "Datei nicht gefunden" if the file does not exist. Hex drops leading zeros, so a byte
    ''' 0x0A gives "A", which is padded to "0A".
    ''' </summary>
    Function getHash(ByVal input2 As String) As String
        On Error GoTo pfehler
        If IO.File.Exists(input2) = False Then
            getHash = "Datei nicht gefunden"
            Exit Function
        End If
        Dim lng As Long = FileLen(input2)

        Dim hash As Byte()
        Dim sDD As String = ""
        Dim sHex As String = ""

        Dim FS As New IO.FileStream(input2, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)
        Dim SHA As New Security.Cryptography.SHA512Managed
        hash = SHA.ComputeHash(FS)
        FS.Close()

        For i As Integer = 0 To hash.Length - 1
            sHex = Hex(hash(i))
            If Len(sHex) = 1 Then
                sHex = "0" & sHex
            End If
            sDD = sDD & sHex
        Next

        Return sDD

' Errors land here and the function returns Nothing.
pfehler:

    End Function

    ''' <summary>
    ''' CopyFileEx callback that forwards bytes transferred and file size through refresh_22. It
    ''' never assigns a result, so it returns 0, the value that tells CopyFileEx to continue.
    ''' </summary>
    Function Fortschrittsanzeige(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
        'grösse Array= TotalFileSize
        'Kopiert = TotalBytesTransferred 
        RaiseEvent refresh_22(Me, Fix(TotalBytesTransferred), CStr(TotalFileSize), rate) 'WG Status
    End Function

    Function timer() As Long
        Dim jetzt As New DateTime
        jetzt = Now
        ' Milliseconds since local midnight. For 10:00:00.500 this is (36000 + 0 + 0) * 1000 + 500
        ' = 36,000,500, and the value restarts at 0 each midnight.
        timer = (jetzt.Hour * 3600 + jetzt.Minute * 60 + jetzt.Second) * 1000 + jetzt.Millisecond
    End Function

    ''' <summary>
    ''' Writes an image through the vendor library instead of raw file I/O. It reads eleven lines
    ''' from ucb.dat, takes shift from the text after "=" on the fourth line and restbyte from the
    ''' tenth line. It checks the target's reported cylinder value against shift, then calls
    ''' Write_DI with the physical drive number. Errors are logged and reported through fehler_
    ''' only.
    ''' </summary>
    Function img_kopie(ByVal laufwerk As String, ByVal quelle As String, ByVal ii As String)
        On Error GoTo img_fehler
        Dim Result As Boolean
        Dim speichergrösse As String
        Dim error_message As String
        Dim zylinder As String
        Dim track As String
        Dim sektor As String
        Dim byte_sektor As String

        Dim zaehler As Long = 0 'layer Schreibvorgänge?
        Dim mode As String = "Open File.."
        Dim shift As Long
        Dim restbyte As Long
        ' File number 16 is fixed, and the handler closes it too, so an error while reading still
        ' releases it.
        FileOpen(16, quelle & "ucb.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        Dim sprache As String = LineInput(16)
        Dim anzahl As String = LineInput(16)
        Dim format As String = LineInput(16)
        Dim restbyte_ As String = LineInput(16)
        Dim header As String = LineInput(16)
        Dim lenght As String = LineInput(16)
        Dim laufwerk_ As String = LineInput(16)
        Dim dpace As String = LineInput(16)
        Dim exept As String = LineInput(16)
        Dim shift_ As String = LineInput(16)
        Dim restByte__ As String = LineInput(16)

        FileClose(16)

        Dim liz() As String
        ' Index 1 after Split requires each of these lines to contain "="; without it the index
        ' fails and the handler runs.
        liz = Split(restbyte_, "=")
        shift = liz(1)
        liz = Split(shift_, "=")
        restbyte = liz(1)

        mode = "Grösse Ziellaufwerk ermitteln ....."
        ' The drive letter becomes a zero-based index: "E" gives 69 - 65 = 4.
        Result = Get_PDI(Asc(laufwerk) - Asc("A"), sektor, zylinder, track, byte_sektor)

        ' A target whose reported cylinder value differs from the value taken from ucb.dat is
        ' refused before anything is written.
        If Val(zylinder) <> shift Then
            fehler_ = "Falsches Zielformat  / Stick 7 : " & shift & " -> " & zylinder
            LOGprint(" - Stick 7 : " & fehler_)
            Exit Function
        End If

        ' Physical drive 0 is refused before any write.
        If ph_drive_2 = 0 Then

            fehler_ = "Schreibversuch auf Laufwerk 0 - Abbruch "
            Exit Function
        End If

' Two attempts in all: zaehler is 1 on the first call and 2 on the second, and only a second
' failure sets "Schreibfehler".
schreibcount7:
        mode = "Image schreiben....." & zaehler & "\2"
        zaehler = zaehler + 1
        Result = Write_DI(ii, ph_drive_2, shift, restbyte, quelle & "ucb.img")
        If Result = False Then
            If zaehler < 2 Then
                GoTo schreibcount7
            End If

            fehler_ = "Schreibfehler"

        End If

        Exit Function
img_fehler:
        FileClose(16)
        fehler_ = Err.Description
        LOGprint(" - Stick 7 IMG Schreibfehler : " & fehler_ & Chr(13) & "Zusatzinfo : " & mode)
    End Function

    ''' <summary>
    ''' Checks a target through two reference files. It recreates an empty temp\stickN folder under
    ''' the program directory and points ref01.dll at it with SetFilePath. It then calls
    ''' CreateStructure with the character code of the target's drive letter and compares the
    ''' Result.Txt and SD_REF.2 in that folder with those in quelle.
    ''' </summary>
    Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer

        On Error GoTo fehler
        fehler_ = ""

        If IO.Directory.Exists(Application.StartupPath & "\temp") = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If

        ' Deleting and recreating the folder ensures that no files left from an earlier run are
        ' compared.
        If Directory.Exists(Application.StartupPath & "\temp\stick" & ii) = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)

        Else
            System.IO.Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)

        End If

        ' Struktur returns the Integer -1 or 0, which converts to True or False, so SetFilePath
        ' must return 0 for struktur_ok to be True.
        Dim struktur_ok As Boolean = Struktur(Application.StartupPath & "\temp\stick" & ii)
        If struktur_ok Then
            ' Passes the drive letter's character code, e.g. "E" as 69.
            struktur_ok = struktur2(CByte(Asc(Left(ziel, 1))))
            If struktur_ok = False Then

                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & struktur_ok
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & struktur_ok
            Exit Function
        End If

        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\Result.Txt", quelle & "Result.Txt", True)

        ' Same rule as in prüfen: 0 and 1 pass, and any other code becomes the error text.
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If

        'ref2

        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & ii & "\SD_REF.2", quelle & "SD_REF.2", True)

        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler  " & fehler_
            Exit Function
        End If

        Exit Function
fehler:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    ''' <summary>
    ''' Maps SetFilePath's result so that 0 becomes -1 (True as a Boolean) and anything else becomes
    ''' 0.
    ''' </summary>
    Overloads Function Struktur(ByVal f As String) As Integer

        Dim id As Integer

        id = SetFilePath(f)

        If id = 0 Then
            Return -1
        Else
            Return (0)
        End If

    End Function

    ''' <summary>
    ''' CreateStructure returning 0 means success here.
    ''' </summary>
    Overloads Public Function struktur2(ByVal f As Byte) As Boolean

        Dim id As Integer
        id = CreateStructure(f)
        If id = 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Appends a timestamped line to log.txt in the program folder. On any error it closes the file
    ''' and resumes at nochmal; after six failed attempts it gives up silently, so logging never
    ''' raises an error to its caller.
    ''' </summary>
    Function LOGprint(ByVal message As String)
        Dim security As Long
        On Error GoTo fehler1
nochmal:
        FileNR = FreeFile()

        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now & message)
        FileClose(FileNR)
        Exit Function
fehler1:
        FileClose(FileNR)
        security += 1
        If security > 5 Then Exit Function
        Resume nochmal

    End Function

    ''' <summary>
    ''' Compares the image file ziel &amp; "ucb.img" with physical drive ph_drive_2 through
    ''' DirectCompare. A negative result becomes the error text, and zero or positive clears
    ''' fehler_.
    ''' </summary>
    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo fehler
        fehler_ = ""
        Dim id As Integer

        RaiseEvent verify_done_1(Me, sprachdatei(53), CStr(ii))
        id = DirectCompare(ziel & "ucb.img", ph_drive_2, ii)
        If id < 0 Then
            fehler_ = "verify Fehler : " & id
            Exit Function
        Else
            fehler_ = ""
        End If
        Exit Function
fehler:
        fehler_ = "Systemfehler : " & Err.Description
    End Function
    Function LicProtector(ByVal ii As String)

    End Function
    ''' <summary>
    ''' Formats the target by running format.com with switches built from shared settings, then
    ''' waits for it to finish. Success is judged afterwards by format_check, which reads the
    ''' drive's file system name. For example, laufwerk_ "E:\", DriveFormat_system "FAT32", quick
    ''' on, cluster "standard" and Volumename_flag "0" give the arguments "E: /FS:FAT32 /Q /V:  /Y".
    ''' </summary>
    Public Sub Formatieren(ByVal laufwerk_ As String)

        RaiseEvent refresh_7(Me, 1, "", 1, sprachdatei(79)) 'WG Status
        Dim Drive As String
        Drive = ""
        ' Only the drive letter and colon are passed, e.g. "E:" from "E:\".
        Drive = Left(laufwerk_, 2)
        Drive &= " /FS:" & DriveFormat_system
        If DriveFormat_Quick = True Then Drive &= " /Q"
        If DriveFormat_Cluster <> "standard" Then Drive &= " /A:" & DriveFormat_Cluster
        If Volumename_flag = "0" Then
            Drive &= " /V: "
        Else : Drive &= " /V:" & VolumeName
        End If

        ' /Y answers format.com's confirmation prompt, so it runs without input.
        Drive &= " /Y"

        Dim pStartInfo As New ProcessStartInfo("format.com", Drive)

        'Formatierung unsichtbar machen, fenster wird dann von Programm erzeugt
        If formatfenster = False Then
            pStartInfo.UseShellExecute = False
            pStartInfo.CreateNoWindow = True
        End If

        Dim pProcess As New Process
        pProcess.StartInfo = pStartInfo
        pProcess.Start()
        ' Blocks this thread until format.com ends, so the check below sees the final state.
        pProcess.WaitForExit()
        'nochmaliger format check:
        If format_check(Left(laufwerk_, 2)) = False Then
            fehler_ = "format error"

        End If


    End Sub

    ''' <summary>
    ''' True when the drive's file system name matches DriveFormat_system, ignoring case. Any
    ''' exception, such as a drive that is not ready, reaches the fehler label and returns the
    ''' default False.
    ''' </summary>
    Private Function format_check(ByVal drv As String) As Boolean
        On Error GoTo fehler

        Dim wechsel2 As String

        Dim di1 As New IO.DriveInfo(drv)

        Dim format As String = di1.DriveFormat
        wechsel2 = CInt(di1.DriveType)

        If UCase(DriveFormat_system) <> UCase(format) Then Return False
        Return True

fehler:
    End Function
    '/////////////////////////////  Basic Routinen ///////////////////////////////
    Sub img_schreiben(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        'Schreibt ein USB-Stick-Image auf den Zielspeicher
        'allgemeine Deklarationen
        On Error GoTo fehler1:
        ' Writes a raw image onto the target volume. The image file starts with a 100-byte header
        ' whose first four 10-byte fields give a block count and three factors whose product is
        ' the block size. The body is written one block at a time, then any remainder. The volume
        ' is locked before writing, then flushed and passed to DismountVolume and UnlockVolume at
        ' the end. Every failure closes the open handles and sets its own code in fehler_.
        Dim copy_done As Boolean

        Dim zaehler As Long = 0
        Dim schritt As String = "openfile.."

        Dim Write_fehler As Boolean
        Dim bytesRead As Long
        Dim bytesWriten As Long
        Dim err_description As String

        Dim bytesresult, geometry_restbyte As Long
        Dim temp2 As Boolean

        Dim restblock_data() As Byte
        Dim restblock_error As Boolean

        Dim Wieviele As Long
        Dim wievielerblock As Long
        Dim restblock As Long
        Dim block_gage As Long
        Dim bytes_total As Long
        Dim Pfad_To_Open_img_read, Pfad_To_Open_dev_write As String
        Dim arys_bytes() As Byte
        Dim handle_source, handle_destination As Long 'Handle handle_
        Dim timer1 As Single
        Dim timer2 As Single
        Dim rate As Long

        Dim rate2 As Single
        Dim bytes_read_total As Long = 0

        fehler_ = ""

        Pfad_To_Open_img_read = quelle 'r = reader

        ' "\\.\" plus the drive letter and colon, e.g. "\\.\E:", opens the volume itself rather
        ' than a file on it.
        Pfad_To_Open_dev_write = "\\.\" & Left(ziel, 2)  'ziel w = writer
        Dim imagereader, imagewriter, line As String
        imagereader = Pfad_To_Open_img_read
        imagewriter = Pfad_To_Open_dev_write
        line = Pfad_To_Open_img_read
        '--------------------------------------------------------------

        handle_destination = CreateFile(imagewriter, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0&, IntPtr.Zero)
        If handle_destination = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG Write Error : can not read destination handle")
            CloseHandle(handle_destination)
            Exit Sub
        End If

        ' Up to ten lock attempts; each failure is logged, and the tenth sets "01".
        Wieviele = 0
lock_nochmal:
        If LockVolume2(handle_destination) = True Then

        Else
            LOGprint("Port " & port & " - IMG Write Error : can not protect destination drive")
            Wieviele += 1
            If Wieviele < 10 Then GoTo lock_nochmal
            fehler_ = "01"
            CloseHandle(handle_destination)
            Exit Sub
        End If

        'Darin enthalten cluster-groesse
        handle_source = CreateFile(imagereader, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0&, IntPtr.Zero)
        If handle_source = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG Write Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(handle_destination)
            Exit Sub
        End If
        ' Reads the 100-byte header, which leaves the file pointer at offset 100, where the block
        ' data begins.
        ReDim arys_bytes(99)
        copy_done = ReadFile(CType(handle_source, IntPtr), arys_bytes, 100, bytesRead, IntPtr.Zero)

        Wieviele = 0

        ' Each byte of the field is turned into its decimal text and the ten texts are joined
        ' before CInt. Bytes 0,0,0,0,0,0,0,0,1,2 give "0000000012" and so 12.
        geometry_zlinder = CInt(arys_bytes(Wieviele + 0) & arys_bytes(Wieviele + 1) & arys_bytes(Wieviele + 2) & arys_bytes(Wieviele + 3) & arys_bytes(Wieviele + 4) & arys_bytes(Wieviele + 5) _
        & arys_bytes(Wieviele + 6) & arys_bytes(Wieviele + 7) & arys_bytes(Wieviele + 8) & arys_bytes(Wieviele + 9))

        Wieviele = 10

        geometry_trackzylinder = CInt(arys_bytes(Wieviele + 0) & arys_bytes(Wieviele + 1) & arys_bytes(Wieviele + 2) & arys_bytes(Wieviele + 3) & arys_bytes(Wieviele + 4) & arys_bytes(Wieviele + 5) _
        & arys_bytes(Wieviele + 6) & arys_bytes(Wieviele + 7) & arys_bytes(Wieviele + 8) & arys_bytes(Wieviele + 9))

        Wieviele = 20

        geometry_sekttorencylinder = CInt(arys_bytes(Wieviele + 0) & arys_bytes(Wieviele + 1) & arys_bytes(Wieviele + 2) & arys_bytes(Wieviele + 3) & arys_bytes(Wieviele + 4) & arys_bytes(Wieviele + 5) _
    & arys_bytes(Wieviele + 6) & arys_bytes(Wieviele + 7) & arys_bytes(Wieviele + 8) & arys_bytes(Wieviele + 9))

        Wieviele = 30

        geometry_bytesektoren = CInt(arys_bytes(Wieviele + 0) & arys_bytes(Wieviele + 1) & arys_bytes(Wieviele + 2) & arys_bytes(Wieviele + 3) & arys_bytes(Wieviele + 4) & arys_bytes(Wieviele + 5) _
    & arys_bytes(Wieviele + 6) & arys_bytes(Wieviele + 7) & arys_bytes(Wieviele + 8) & arys_bytes(Wieviele + 9))

        wievielerblock = geometry_zlinder

        ' With 255, 63 and 512 in fields 2 to 4, block_gage is 255 * 63 * 512 = 8,225,280 bytes;
        ' with 2 in field 1, bytes_total is 16,450,560.
        block_gage = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        bytes_total = geometry_zlinder * block_gage

        ' ReDim takes the upper index, so the buffer holds block_gage + 1 bytes, while reads
        ' request block_gage.
        ReDim arys_bytes(block_gage)

        RaiseEvent refresh_7(Me, 0, 0, 0, sprachdatei(24))

        timer1 = timer()

        ' Counts down from the block count to 1, one block per pass; the counter only feeds the
        ' log text.
        For wievielerblock = wievielerblock To 1 Step -1
            Debug.WriteLine(wievielerblock)

            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG Write canceled")
                fehler_ = "08"
                CloseHandle(handle_destination)
                CloseHandle(handle_source)
                Exit Sub
            End If

            copy_done = ReadFile(CType(handle_source, IntPtr), arys_bytes, block_gage, bytesRead, IntPtr.Zero)

            ' A read that succeeds with 0 bytes means the image ends before the header says it
            ' should, and is reported as "04".
            If copy_done = True And bytesRead <> 0 Then 'is Sector NICHT LEER?

                copy_done = WriteFile(CType(handle_destination, IntPtr), arys_bytes, CType(bytesRead, Long), bytesWriten, IntPtr.Zero)
                timer2 = timer()

                If Not copy_done = True And bytesRead <> bytesWriten Then

                    LOGprint("Port " & port & " - IMG Write Error:  could not write all data from numblock: " & geometry_zlinder - wievielerblock & "/" & geometry_sekttorencylinder)
                    fehler_ = "03"
                    CloseHandle(handle_destination)
                    CloseHandle(handle_source)
                    Exit Sub
                End If

                bytes_read_total += bytesRead
                ' refresh_22 is skipped while no millisecond has passed since timer1; its last
                ' argument here is the start timestamp, not a speed.
                If timer2 - timer1 = 0 Then
                Else
                    RaiseEvent refresh_22(My.Forms.Form1, bytes_read_total, bytes_total, timer1)

                End If
                RaiseEvent refresh_7(Me, 0, 0, 0, sprachdatei(24))

            Else

                LOGprint("Port " & port & " - IMG Write Error :  can not be read all Data : numblck: " & geometry_zlinder - wievielerblock & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(handle_destination)
                CloseHandle(handle_source)
                Exit Sub
            End If

        Next

        ' Whatever lies beyond the full blocks and the 100-byte header is written as one remainder
        ' block. A file of 16,450,560 + 100 + 4,096 bytes leaves 4,096 bytes after the two blocks
        ' above.
        If bytes_read_total < (FileLen(quelle) - 100) Then  'prüfen ob comment vorhanden ist .. 
            'Restblock kopieren:
            block_gage = FileLen(quelle) - bytes_read_total - 100
            ReDim arys_bytes(block_gage)
            Debug.WriteLine("Restblock: " & block_gage)
            timer1 = timer()

            copy_done = ReadFile(CType(handle_source, IntPtr), arys_bytes, block_gage, bytesRead, IntPtr.Zero)
            timer2 = timer()

            If copy_done = True And bytesRead <> 0 Then 'is Sector NICHT LEER?
                timer1 = timer()
                copy_done = WriteFile(CType(handle_destination, IntPtr), arys_bytes, CType(bytesRead, Long), bytesWriten, IntPtr.Zero)
                timer2 = timer()

                If Not copy_done = True And bytesRead <> bytesWriten Then

                    LOGprint("Port " & port & " - IMG Write Error:  could not write last sector")
                    fehler_ = "05"
                    CloseHandle(handle_destination)
                    CloseHandle(handle_source)
                    Exit Sub
                End If

                bytes_read_total += bytesRead
                If timer2 - timer1 = 0 Then
                Else
                    ' Speed in MB per second: 4 MiB written in 500 ms gives 4 / 0.5 = 8. The zero
                    ' test above avoids dividing by zero.
                    RaiseEvent refresh_22(My.Forms.Form1, bytes_read_total, bytes_total, bytesRead / 1024 / 1024 / ((timer2 - timer1) / 1000))
                End If
            Else

                LOGprint("Port " & port & " - IMG Write Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(handle_destination)
                CloseHandle(handle_source)
                Exit Sub

            End If
        End If


        ' FlushFileBuffers pushes buffered writes to the device before DismountVolume and
        ' UnlockVolume run.
        copy_done = FlushFileBuffers(CType(handle_destination, IntPtr))
        DismountVolume(CType(handle_destination, IntPtr))
        UnlockVolume(handle_destination)
        CloseHandle(handle_destination)
        CloseHandle(handle_source)
        RaiseEvent refresh_7(Me, 0, 0, 0, sprachdatei(20))

        Exit Sub

fehler1:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        ' Handles are 0 when the error struck before they were opened, so only opened handles are
        ' released.
        If handle_destination <> 0 Then
            UnlockVolume(handle_destination)
            CloseHandle(handle_destination)
        End If
        If handle_source <> 0 Then CloseHandle(handle_source)


        fehler_ = "07"
        RaiseEvent refresh_7(Me, 0, bytes_read_total, 0, "err=" & Err.Description)

    End Sub

    ''' <summary>
    ''' Reads the target volume back and compares it block by block with the image body, using the
    ''' same header parsing, block sizes and remainder rule as img_schreiben. Unlike img_schreiben
    ''' it tries the lock only once. Failures set their own codes, such as "032" for a short device
    ''' read and "033" or "055" for differing data.
    ''' </summary>
    Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        'Funktion img kopieren
        On Error GoTo fehler1

        Dim copy_done As Boolean
        Dim bytesRead_, bytesWriten_, read As Long

        Dim opt As Integer
        Dim c2 As Long
        Dim zaehler As Long = 0
        Dim schritt As String = "openfile.."
        Dim scope As System.Management.ManagementScope
        Dim Write_fehler As Boolean
        Dim bytesRead As Long
        Dim bytesWriten As Long
        Dim err_description As String

        Dim bytesresult, geometry_restbyte As Long
        Dim temp2 As Boolean

        Dim restblock_data() As Byte
        Dim restblock_error As Boolean

        Dim verivy_data() As Byte
        Dim Wieviele As Long
        Dim wievielerblock As Long
        Dim restblock As Long
        Dim block_gage As Long
        Dim bytes_total, verivy_daten As Long
        Dim Pfad_To_Open_img_read, Pfad_To_Open_dev_write As String
        Dim arys_bytes() As Byte
        Dim handle_source, handle_destination As Long 'Handle handle_
        Dim timer1 As Single
        Dim timer2 As Single
        Dim rate As Long

        Dim rate2 As Single
        Dim bytes_read_total As Long = 0

        fehler_ = ""

        Pfad_To_Open_img_read = quelle 'r = reader

        Pfad_To_Open_dev_write = "\\.\" & Left(ziel, 2)  'ziel w = writer
        Dim imagereader, imagewriter, line As String
        imagereader = Pfad_To_Open_img_read
        imagewriter = Pfad_To_Open_dev_write
        line = Pfad_To_Open_img_read
        '--------------------------------------------------------------
        handle_destination = CreateFile(imagewriter, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0&, IntPtr.Zero)
        If handle_destination = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(handle_destination)
            Exit Sub
        End If

        ' A single attempt: a failed lock sets "01" at once.
        If LockVolume2(handle_destination) = True Then

        Else
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(handle_destination)

            Exit Sub
        End If

        'Darin enthalten cluster-groesse
        handle_source = CreateFile(imagereader, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0&, IntPtr.Zero)
        If handle_source = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(handle_destination)
            Exit Sub
        End If
        ReDim arys_bytes(99)
        ' A freshly opened volume handle reads from offset 0, so device block n lines up with
        ' image block n once the 100-byte header has been skipped in the file.
        copy_done = ReadFile(CType(handle_source, IntPtr), arys_bytes, 100, bytesRead, IntPtr.Zero)

        Wieviele = 0

        geometry_zlinder = CInt(arys_bytes(Wieviele + 0) & arys_bytes(Wieviele + 1) & arys_bytes(Wieviele + 2) & arys_bytes(Wieviele + 3) & arys_bytes(Wieviele + 4) & arys_bytes(Wieviele + 5) _
        & arys_bytes(Wieviele + 6) & arys_bytes(Wieviele + 7) & arys_bytes(Wieviele + 8) & arys_bytes(Wieviele + 9))

        Wieviele = 10

        geometry_trackzylinder = CInt(arys_bytes(Wieviele + 0) & arys_bytes(Wieviele + 1) & arys_bytes(Wieviele + 2) & arys_bytes(Wieviele + 3) & arys_bytes(Wieviele + 4) & arys_bytes(Wieviele + 5) _
        & arys_bytes(Wieviele + 6) & arys_bytes(Wieviele + 7) & arys_bytes(Wieviele + 8) & arys_bytes(Wieviele + 9))

        Wieviele = 20

        geometry_sekttorencylinder = CInt(arys_bytes(Wieviele + 0) & arys_bytes(Wieviele + 1) & arys_bytes(Wieviele + 2) & arys_bytes(Wieviele + 3) & arys_bytes(Wieviele + 4) & arys_bytes(Wieviele + 5) _
    & arys_bytes(Wieviele + 6) & arys_bytes(Wieviele + 7) & arys_bytes(Wieviele + 8) & arys_bytes(Wieviele + 9))

        Wieviele = 30

        geometry_bytesektoren = CInt(arys_bytes(Wieviele + 0) & arys_bytes(Wieviele + 1) & arys_bytes(Wieviele + 2) & arys_bytes(Wieviele + 3) & arys_bytes(Wieviele + 4) & arys_bytes(Wieviele + 5) _
    & arys_bytes(Wieviele + 6) & arys_bytes(Wieviele + 7) & arys_bytes(Wieviele + 8) & arys_bytes(Wieviele + 9))

        wievielerblock = geometry_zlinder

        block_gage = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        bytes_total = geometry_zlinder * block_gage

        ' Both buffers get the same size because vergleichen compares whole arrays and fails on
        ' unequal lengths.
        ReDim arys_bytes(block_gage)
        ReDim verivy_data(block_gage)

        RaiseEvent refresh_7(Me, 0, 0, 0, sprachdatei(16))
        timer1 = timer()

        For wievielerblock = wievielerblock To 1 Step -1
            Debug.WriteLine(wievielerblock)

            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")

                fehler_ = "08"
                CloseHandle(handle_destination)
                CloseHandle(handle_source)
                Exit Sub
            End If

            copy_done = ReadFile(CType(handle_source, IntPtr), arys_bytes, block_gage, bytesRead, IntPtr.Zero)

            If copy_done = True And bytesRead <> 0 Then 'is Sector NICHT LEER?

                ' The device is read for exactly as many bytes as came from the file; a shorter
                ' read is reported as "032".
                copy_done = ReadFile(CType(handle_destination, IntPtr), verivy_data, CType(bytesRead, Long), verivy_daten, IntPtr.Zero)

                timer2 = timer()
                If Not copy_done = True Or bytesRead <> verivy_daten Then

                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - wievielerblock & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    CloseHandle(handle_destination)
                    CloseHandle(handle_source)
                    Exit Sub
                End If

                ' Any differing byte in the block fails the check with "033".
                If Not vergleichen(arys_bytes, verivy_data) Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - wievielerblock & "/" & geometry_sekttorencylinder)
                    fehler_ = "033"
                    CloseHandle(handle_destination)
                    CloseHandle(handle_source)
                    Exit Sub
                End If

                bytes_read_total += bytesRead
                If timer2 - timer1 = 0 Then

                Else
                    ' Progress goes through img_verify_response1, with the start timestamp as its
                    ' rate argument.
                    RaiseEvent img_verify_response1(My.Forms.Form1, port, bytes_read_total, bytes_total, sprachdatei(53), CType(timer1, Integer))

                End If
            Else

                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - wievielerblock & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(handle_destination)
                CloseHandle(handle_source)
                Exit Sub
            End If

        Next

        ' Same remainder rule as in img_schreiben: file length minus the bytes already compared
        ' minus the 100-byte header.
        If bytes_read_total < (FileLen(quelle) - 100) Then  'prüfen ob comment vorhanden ist .. 

            'verification:
            block_gage = FileLen(quelle) - bytes_read_total - 100 'restblock
            Debug.WriteLine("Restblock: " & block_gage)

            ReDim arys_bytes(block_gage)
            ReDim verivy_data(block_gage)

            timer1 = timer()
            copy_done = ReadFile(CType(handle_source, IntPtr), arys_bytes, block_gage, bytesRead, IntPtr.Zero)
            timer2 = timer()

            If copy_done = True And bytesRead <> 0 Then 'is Sector NICHT LEER?
                timer1 = timer()
                copy_done = ReadFile(CType(handle_destination, IntPtr), verivy_data, CType(bytesRead, Long), verivy_daten, IntPtr.Zero)

                timer2 = timer()

                If Not copy_done = True Or bytesRead <> verivy_daten Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(handle_destination)
                    CloseHandle(handle_source)
                    Exit Sub
                End If
                ' Differences in the remainder are reported as "055".
                If vergleichen(arys_bytes, verivy_data) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    CloseHandle(handle_destination)
                    CloseHandle(handle_source)
                    Exit Sub
                End If


                bytes_read_total += bytesRead
                If timer2 - timer1 = 0 Then

                Else
                    RaiseEvent img_verify_response1(My.Forms.Form1, port, bytes_read_total, bytes_total, sprachdatei(53), CType(timer1, Integer))
                End If
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(handle_destination)
                CloseHandle(handle_source)
                Exit Sub

            End If
        End If


        ' No flush here, since nothing was written; the handles are released in the same order as
        ' after a write.
        DismountVolume(CType(handle_destination, IntPtr))
        UnlockVolume(handle_destination)
        CloseHandle(handle_destination)
        CloseHandle(handle_source)
        RaiseEvent refresh_7(Me, 0, 0, 0, sprachdatei(20))
        Exit Sub

' Handles are released only if they were opened, and fehler_ becomes "07".
fehler1:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        If handle_destination <> 0 Then
            UnlockVolume(handle_destination)
            CloseHandle(handle_destination)
        End If
        If handle_source <> 0 Then CloseHandle(handle_source)


        fehler_ = "07"
        RaiseEvent refresh_7(Me, 0, bytes_read_total, 0, "err=" & Err.Description)

    End Sub

    ''' <summary>
    ''' True only for arrays of equal length with equal bytes at every index; it returns False at
    ''' the first difference.
    ''' </summary>
    Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean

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
End Class
