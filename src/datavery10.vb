' Checks that data written to a USB stick matches its source, in one of two ways: as a raw disk
' image compared block by block against the drive's volume, or as a folder tree compared file by
' file. p1 is the entry point. It reads its inputs from public fields, takes the image path when
' the source folder holds ucb.img and otherwise walks the tree with suche, then reports through
' done_very. Each check writes its outcome to the shared fehler_ text, where an empty string means
' success. Progress leaves through the done1, refresh_10 and img_verify_response1 events, and
' steps are logged to log.txt in the application's startup folder.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO
Imports System.Drawing
Imports System.Net.Sockets
Imports System.Security.Permissions
Imports System.Runtime.InteropServices.Marshal
Imports System.ComponentModel
Imports System.Security.Cryptography

Public Class datavery10
    Public WithEvents RAWimage1 As RAWmode_Port1

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' Access flags, share flags and the open mode passed to CreateFile in img_verify;
    ''' INVALID_HANDLE_VALUE is what each returned handle is tested against.
    ''' </summary>
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ = &H1
    Private Const FILE_SHARE_WRITE = &H2
    Private Const INVALID_HANDLE_VALUE = &HFFFFFFFF
    Private Const OPEN_EXISTING = 3
    ''' <summary>
    ''' Drive geometry that img_verify parses from the first 100 bytes of the image; the product of
    ''' the last three sets the size of each compared block.
    ''' </summary>
    Dim geometry_zlinder As Long
    Dim geometry_trackzylinder As Long
    Dim geometry_sekttorencylinder As Long
    Dim geometry_bytesektoren As Long

#Region " DLL Calls "

    ''' <summary>
    ''' Native entry points wrapped by Struktur and struktur2, which prüfen_img_ref uses to build
    ''' reference files in a temp folder.
    ''' </summary>
    <DllImport("ref01.dll", EntryPoint:="SetFilePath", CharSet:=CharSet.Ansi)>
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function

    <DllImport("ref01.dll", EntryPoint:="CreateStructure", CharSet:=CharSet.Ansi)>
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function

    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean

    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean

    ''' <summary>
    ''' Called by prüfen_img, where a negative result counts as a verify failure.
    ''' </summary>
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer

    <DllImport("oem_usb_support.dll", EntryPoint:="Get_USB_Information2", CharSet:=CharSet.Ansi)>
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    End Function

    ''' <summary>
    ''' Used by suche and prüfen_img_ref, which both accept only a result of 0 or 1 and treat any
    ''' other value as a mismatch.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function

#End Region


    ''' <summary>
    ''' Progress for image verification: bytes confirmed so far and total bytes expected, raised
    ''' after each matching block.
    ''' </summary>
    Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Long)
    Event refresh_10(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)

    ''' <summary>
    ''' Inputs for p1. They must be set before it runs, because p1 takes no parameters and copies
    ''' them into locals at its start. zähler counts the files handled by suche.
    ''' </summary>
    Public dir1_ As DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String
    Public zähler As Long

    ''' <summary>
    ''' Runs one manual check for one stick and raises done_very once with a success or failure
    ''' text. An unexpected runtime error jumps to fehler and raises done_very with a third text.
    ''' </summary>
    Sub p1()

        On Error GoTo fehler
        Dim dir1 As DirectoryInfo = dir1_
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        zähler = 0
        Dim quellpfad As String = quellpfad_

        LOGprint(" - Stick " & ii & " manuelle Überprüfung gestartet")

        ' A source folder holding ucb.img is treated as a raw image to compare sector by sector;
        ' otherwise the folder tree is compared file by file.
        If File.Exists(quellpfad & "ucb.img") And File.Exists(quellpfad & "ucb.img") Then
            img_verify(laufwerk, quellpfad & "ucb.img", ii)
        Else
            suche(dir1, ii, laufwerk, quellpfad)
        End If

        ' Both paths leave their result in fehler_. It is cleared after a failure is reported, so
        ' the next run starts empty.
        If fehler_ = "" Then
            LOGprint(" - Stick " & ii & " manuelle Überprüfung erfolgreich")
            RaiseEvent done_very(Me, sprachdatei(26), ii)
        Else
            LOGprint(" - Stick " & ii & " manuelle Überprüfung fehlerhaft : " & fehler_)
            RaiseEvent done_very(Me, sprachdatei(33), ii)
            fehler_ = ""
        End If

        Exit Sub

fehler:
        RaiseEvent done_very(Me, sprachdatei(25), ii)

    End Sub

    Public Event done_very(ByVal obj As Object, ByVal result As String, ByVal ii As String)

    ''' <summary>
    ''' Shared result text: empty means the last check passed, anything else is the error text or
    ''' code that the failing step set.
    ''' </summary>
    Public fehler_ As String
    Public FileNR As Integer

    Public ph_drive As Integer

    ''' <summary>
    ''' Recursive tree compare. Files of the current folder are checked first, each raising done1
    ''' with the running count. Each subfolder is then entered only while fehler_ is empty, so the
    ''' first missing or differing file stops the whole walk.
    ''' </summary>
    Sub suche(ByVal dir As IO.DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        Dim quell_d As DirectoryInfo
        Dim quell_f As FileInfo
        Dim hash1 As String
        Dim vergleich_hash2 As String
        Dim ziel As String
        Dim ziel1 As String


        fehler_ = ""
        For Each quell_f In dir.GetFiles
            zähler = zähler + 1
            RaiseEvent done1(Me, zähler, quell_f.Name, ii)
            ' Cuts the source root from the full path to get the relative path. For example, with
            ' quellpfad_ "C:\src\" and file "C:\src\a\b.txt" this gives "a\b.txt", which is
            ' appended to the drive string. It uses the field quellpfad_ rather than the
            ' parameter.
            ziel1 = Right(quell_f.FullName, Len(quell_f.FullName) - Len(quellpfad_))
            If Not (IO.File.Exists(laufwerk & ziel1)) Then
                ziel = Replace(sprachdatei(31), "&ii&", " " & ii, , , vbBinaryCompare)
                fehler_ = "Achtung : bei Stick " & ii & " wurden nicht alle Daten kopiert!  " & laufwerk & ziel1
                Exit Sub
            End If
            ' The numeric result is stored in the text field. 0 and 1 pass and clear fehler_; any
            ' other value is kept with the file path appended, and the walk stops.
            fehler_ = CheckFilesEqual(ii, quell_f.FullName, laufwerk & ziel1, True)
            If (fehler_ <> 0 And fehler_ <> 1) Then
                fehler_ = fehler_ & "//  File : " & quell_f.FullName
                Exit Sub
            Else
                fehler_ = ""
                vergleich_hash2 = ""
                hash1 = ""
            End If
        Next
        For Each quell_d In dir.GetDirectories
            If (fehler_ <> "") Then
                Exit Sub
            End If
            suche(quell_d, ii, laufwerk, quellpfad)
        Next quell_d

    End Sub

    ''' <summary>
    ''' Returns the SHA-512 of a file as uppercase hex, where 64 bytes give 128 characters, or a
    ''' fixed German text when the file does not exist. The file is opened read-only with read
    ''' sharing and closed after hashing or in the error handler.
    ''' </summary>
    Function getHash(ByVal input2 As String) As String
        On Error GoTo fehler
        Dim hash As Byte()
        If Not File.Exists(input2) Then
            getHash = "Datei nicht gefunden"
            Exit Function
        End If
        Dim fs As System.IO.FileStream
        Dim str As String
        Dim DateiLen As Long

        DateiLen = FileLen(input2)

        getHash = ""
        str = ""

        fs = New FileStream(input2, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)


        Dim sha2 As New Security.Cryptography.SHA512Managed

        hash = sha2.ComputeHash(fs) ' Dateistream für die Bildung des Hashfingerabdrucks übergeben


        fs.Close()  ' Dateizugriff schließen

        Dim i As Integer
        For i = 0 To hash.Length - 1

            str = Hex(hash(i)) ' Der Befehl Hex(Zahl) liefert den Text des Hexwertes der Zahl 

            If Len(str) = 1 Then str = "0" & str ' Die Ausgabe muss immer aus zwei Ziffern bestehen

            getHash = getHash & str ' Textsumme für Ausgabe bilden
        Next i


        Exit Function

fehler:
        If fs IsNot Nothing Then fs.Close()
    End Function

    ''' <summary>
    ''' Compares the stick's ucb.img through DirectCompare using ph_drive and the port number. The
    ''' outcome is only in fehler_, since the function's return value is never assigned and stays 0.
    ''' </summary>
    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        On Error GoTo fehler

        fehler_ = ""

        Dim i As Integer

        i = DirectCompare(ziel & "ucb.img", ph_drive, ii)
        If i < 0 Then
            fehler_ = "verify Fehler : " & i
            Exit Function
        End If

        fehler_ = ""
        Exit Function
fehler:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    ''' <summary>
    ''' Rebuilds reference files for stick ii and compares them with those in quelle. The folder
    ''' temp\stickN under the startup path is deleted and recreated first, so no files from an
    ''' earlier run take part. Result.Txt and SD_REF.2 are then compared in turn, and the first
    ''' mismatch stops with its text in fehler_.
    ''' </summary>
    Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer
        On Error GoTo fehler
        fehler_ = ""

        'erzeuge temp verz.
        If Not Directory.Exists(Application.StartupPath & "\temp") Then Directory.CreateDirectory(Application.StartupPath & "\Temp")

        If Not Directory.Exists(Application.StartupPath & "\temp\stick" & ii) Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        Else
            Directory.Delete(Application.StartupPath & "\Temp\stick" & ii, True)
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & ii)
        End If

        ' Struktur returns -1 or 0, which becomes True or False here, so this is True only when
        ' SetFilePath returned 0.
        Dim strukturOk As Boolean = Struktur(Application.StartupPath & "\temp\stick" & ii)
        If strukturOk Then
            ' Passes the character code of the first character of ziel, for example 69 for "E:\".
            strukturOk = struktur2(Asc(Left(ziel, 1)))
            If Not strukturOk Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & strukturOk
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & strukturOk
            Exit Function
        End If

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
            fehler_ = "REF2 error - verify Fehler " & fehler_
            Exit Function
        End If

        Exit Function

fehler:
        fehler_ = "Systemfehler : " & Err.Description
    End Function

    ''' <summary>
    ''' Maps the native result to -1 when SetFilePath returns 0 and to 0 otherwise, so a caller
    ''' converting to Boolean gets True for a zero result.
    ''' </summary>
    Function Struktur(ByVal f As String) As Integer
        Dim i As Integer
        i = SetFilePath(f)
        If i = 0 Then
            Return -1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' True only when CreateStructure returns 0.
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
    ''' Appends one line to log.txt in the startup folder: the current date and time followed
    ''' directly by the message. The file is opened shared and closed on each call, so other writers
    ''' can use it between lines.
    ''' </summary>
    Function LOGprint(ByVal message As String)
        Dim counter As Long = 0
        On Error GoTo fehler
nochmal:
        FileNR = FreeFile()
        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FileNR, Now() & message)  'Text wird geschrieben
        FileClose(FileNR)

        Exit Function

' On any error the file is closed and the write retried. counter reaches 6 after the sixth
' failure, so at most six attempts are made before the message is dropped without notice.
fehler:
        FileClose(FileNR)
        counter = counter + 1
        If counter > 5 Then Exit Function
        Resume nochmal

    End Function

    ''' <summary>
    ''' Compares the image file quelle with the raw volume of drive ziel. The destination volume is
    ''' opened and locked, and the image is opened for reading. Its 100-byte header gives the
    ''' geometry; then each pass reads and compares one cylinder's worth of bytes from both sides,
    ''' followed by a final shorter block. Each failure sets its own code in fehler_, logs, closes
    ''' both handles and returns.
    ''' </summary>
    Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)
        Dim aaa As Long = 0

        On Error GoTo ERROR_VERIFY
        Dim x() As Byte
        Dim y() As Byte
        Dim i As Long
        Dim o As Long
        Dim s As Long

        Dim a2 As Boolean
        Dim laenge As Long
        Dim gelesen As Long
        Dim quelllaufwerk As String
        Dim z0 As Single
        Dim z2 As Single

        fehler_ = ""

        quelllaufwerk = quelle

        '##################################################################################

        Dim pfad_Flashallo As String

        Dim ziel_c As String
        Dim quelle_c As String

        ' Builds the raw device path from the first two characters, e.g. "E:\" becomes "\\.\E:".
        ziel_c = "\\.\" & Left(ziel, 2)

        quelle_c = quelllaufwerk
        pfad_Flashallo = quelllaufwerk

        o = CreateFile(ziel_c, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, OPEN_EXISTING, 0, 0)
        If o = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(o)
            Exit Sub
        End If

        ' A zero result from LockVolume2 aborts with code "01". The volume is dismounted and
        ' unlocked only after a full pass at the end.
        If (LockVolume2(o) = 0) Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(o)
            Exit Sub
        End If

        i = CreateFile(quelllaufwerk, GENERIC_READ, FILE_SHARE_READ, 0, OPEN_EXISTING, 0, 0)
        If i = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(o)
            Exit Sub
        End If

        '##################################################################################

        'Zuweisen der Variablen   NUMBER_OF_CYLINDERS As Double  
        '                         TRACKS_PER_CYLINDER As Long   
        '                         SECTORS_PER_TRACK   As Long    
        '                         BYTES_PER_SECTOR    As Long    

        '##################################################################################

        'flashdisk-geometry auslesen
        ReDim x(99)

        ' The first 100 bytes of the image are the header; reading them also moves the source
        ' position so later reads start at the data. Each 10-byte field becomes a number by
        ' joining the decimal text of its bytes: bytes 0,0,0,0,0,0,0,0,1,2 give "0000000012", so
        ' 12. A byte above 9 adds two or three digits.
        a2 = ReadFile(i, x, 100, laenge, IntPtr.Zero)
        s = 0
        geometry_zlinder = CInt(x(s + 0) & x(s + 1) & x(s + 2) & x(s + 3) & x(s + 4) & x(s + 5) & x(s + 6) & x(s + 7) & x(s + 8) & x(s + 9))
        s = 10

        geometry_trackzylinder = CInt(x(s + 0) & x(s + 1) & x(s + 2) & x(s + 3) & x(s + 4) & x(s + 5) & x(s + 6) & x(s + 7) & x(s + 8) & x(s + 9))
        s = 20

        geometry_sekttorencylinder = CInt(x(s + 0) & x(s + 1) & x(s + 2) & x(s + 3) & x(s + 4) & x(s + 5) & x(s + 6) & x(s + 7) & x(s + 8) & x(s + 9))
        s = 30
        geometry_bytesektoren = CInt(x(s + 0) & x(s + 1) & x(s + 2) & x(s + 3) & x(s + 4) & x(s + 5) & x(s + 6) & x(s + 7) & x(s + 8) & x(s + 9))

        '##################################################################################

        Dim zylinder As Long
        zylinder = geometry_zlinder

        Dim bytetransfer As Long
        Dim src As Long

        ' One block is one cylinder: tracks times sectors times bytes per sector, for example 255
        ' × 63 × 512 = 8,225,280 bytes. src is the total over all cylinders and is sent as the
        ' expected size in progress events.
        bytetransfer = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        src = geometry_zlinder * bytetransfer

        ' ReDim with upper bound bytetransfer gives each buffer bytetransfer + 1 elements.
        ReDim x(bytetransfer)
        ReDim y(bytetransfer)

        RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(16))

        z0 = timer()
        zylinder = zylinder
        ' Counts down from the cylinder count, so that many blocks are read unless an error or a
        ' cancel ends the loop first.
        While (zylinder >= 1)
            Debug.WriteLine(zylinder)

            ' copystop equal to 1 cancels between blocks with code "10".
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "10"
                CloseHandle(o)
                CloseHandle(i)
                RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(23))
                Exit Sub
            End If

            ' The destination read asks for exactly the byte count the image read returned; a
            ' failed or empty image read ends with "04".
            a2 = ReadFile(i, x, bytetransfer, laenge, IntPtr.Zero)
            If a2 = True And laenge <> 0 Then
                a2 = ReadFile(o, y, laenge, gelesen, IntPtr.Zero)
                z2 = timer()
                If a2 = False Or laenge <> gelesen Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - zylinder & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    CloseHandle(o)
                    CloseHandle(i)
                    RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(25))
                    Exit Sub
                Else
                    If vergleichen(x, y) = False Then
                        LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - zylinder & "/" & geometry_sekttorencylinder)
                        fehler_ = "033"
                        CloseHandle(o)
                        CloseHandle(i)
                        RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(25))
                        Exit Sub
                    Else
                        'ok
                        aaa = aaa + laenge
                        If z2 - z0 <> 0 Then RaiseEvent img_verify_response1(Me, port, aaa, src, sprachdatei(53), z0)
                    End If
                End If
            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - zylinder & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(o)
                CloseHandle(i)
                RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(25))
                Exit Sub
            End If

            zylinder = zylinder - 1
        End While


        ' The 100 header bytes are not part of the data, so the remainder is file length minus
        ' bytes already verified minus 100. For a 1,000,100-byte file with 900,000 bytes verified,
        ' this reads 100,000 more.
        If aaa < FileLen(quelle) - 100 Then
            bytetransfer = FileLen(quelle) - aaa - 100
            Debug.WriteLine("Restblock: " & bytetransfer)
            ReDim x(bytetransfer)
            ReDim y(bytetransfer)
            z0 = z2 = timer()
            a2 = ReadFile(i, x, bytetransfer, laenge, IntPtr.Zero)
            If a2 = True And laenge <> 0 Then
                z0 = timer()
                a2 = ReadFile(o, y, laenge, gelesen, IntPtr.Zero)
                z2 = timer()
                If a2 = False Or laenge <> gelesen Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(o)
                    CloseHandle(i)
                    Exit Sub
                Else
                    If vergleichen(x, y) = False Then
                        LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                        fehler_ = "055"
                        CloseHandle(o)
                        CloseHandle(i)
                        Exit Sub
                    Else
                        'ok
                        aaa = aaa + laenge
                        If z2 - z0 <> 0 Then RaiseEvent img_verify_response1(Me, port, aaa, src, sprachdatei(53), z0)
                    End If
                End If
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(o)
                CloseHandle(i)
                Exit Sub

            End If
        End If

        DismountVolume(o)
        UnlockVolume(o)
        CloseHandle(o)
        CloseHandle(i)

        RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(26))

        Exit Sub
' Any runtime error in the method ends here with code "10", closing both handles and passing the
' bytes verified so far in refresh_10.
ERROR_VERIFY:
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        CloseHandle(o)
        CloseHandle(i)
        fehler_ = "10"
        RaiseEvent refresh_10(Me, 0, aaa, 0, "err=" & Err.Description)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Equal only when both arrays have the same length and every byte matches; returns False at
    ''' the first difference.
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

    ''' <summary>
    ''' Milliseconds since midnight, e.g. 01:02:03.004 gives (3600 + 120 + 3) × 1000 + 4 =
    ''' 3,723,004. The value starts again from zero at midnight.
    ''' </summary>
    Private Function timer() As Long
        Dim jetzt As Date = Now
        timer = ((jetzt.Hour * 3600) + (jetzt.Minute * 60) + jetzt.Second) * 1000 + jetzt.Millisecond
    End Function

    Public Event done1(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String)


End Class
