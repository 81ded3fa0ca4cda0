' Copies a master source onto one target drive, optionally formatting it first and verifying it
' afterwards, and reports progress and the result through events and a log file. p1 is the entry
' point and reads the public fields that the caller sets beforehand. It then chooses one of two
' paths. If the source holds ucb.img and ucb.info, img_schreiben writes the image straight to the
' volume device and img_verify reads it back. Otherwise suche copies the directory tree file by
' file and prüfen compares SHA-512 hashes. The field fehler_ is the shared error channel: each
' step sets it to a non-empty text or code on failure, and the caller checks it after each call
' before going on. The field zähler counts processed files, and done_10 carries the final outcome.
#Region "Imports"

Imports System.ComponentModel
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography


#End Region

Public Class datacopy10

#Region "Declarations"

    Public WithEvents RAWimage1 As RAWmode_Port1 ' Instanz der new tread file
    ''' <summary>
    ''' Access, share and creation flags passed to CreateFile by img_schreiben and img_verify, which
    ''' compare each returned handle with INVALID_HANDLE_VALUE (-1) to detect a failed open.
    ''' </summary>
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const OPEN_EXISTING As Integer = 3

    ' structuren für die GEOMETRY
    Private geometry_zlinder As Long
    ''' <summary>
    ''' Together with geometry_zlinder, these hold the four values parsed from the 100-byte header
    ''' at the start of the image file. The header is read again by both img_schreiben and
    ''' img_verify, so these fields are overwritten on each call.
    ''' </summary>
    Private geometry_trackzylinder As Long
    Private geometry_sekttorencylinder As Long
    Private geometry_bytesektoren As Long
    Private geometry_zlinder2 As Long
    Private geometry_trackzylinder2 As Long
    Private geometry_sekttorencylinder2 As Long
    Private geometry_bytesektoren2 As Long




    Private Const IOCTL_DISK_GET_DRIVE_GEOMETRY As Integer = &H70000


    ''' <summary>
    ''' Caller-supplied inputs for p1. dir1_ is the source tree and quellpfad_ its root path with a
    ''' trailing separator, because relative paths are cut from each FullName by its length.
    ''' laufwerk_ is the target root such as "E:\", and stick_ is the slot number.
    ''' </summary>
    Public dir1_ As DirectoryInfo
    Public quellpfad_ As String
    Public laufwerk_ As String
    Public stick_ As String
    ''' <summary>
    ''' Physical drive number passed to Write_DI and DirectCompare; img_kopie refuses to write when
    ''' it is 0.
    ''' </summary>
    Public ph_drive_2 As Integer
    ''' <summary>
    ''' Running count of files handled, reset by p1 before the copy pass and before the verify pass
    ''' and sent as text in refresh_10.
    ''' </summary>
    Public zähler As Long
    Public lic_meldung As String
    Public master_ As String
    ''' <summary>
    ''' Set to 1 to have p1 format the target before copying; any other value skips formatting.
    ''' </summary>
    Public lösch As Long
    ''' <summary>
    ''' In p1 it first holds the start time from timer() and then the elapsed milliseconds of the
    ''' copy phase, which done_10 reports. Fortschrittsanzeige forwards its current value during
    ''' CopyFileEx.
    ''' </summary>
    Public rate As Long
    Public verivy As Boolean
    ''' <summary>
    ''' Empty means success. Otherwise it holds either a message or a short code; img_schreiben and
    ''' img_verify use codes "001", "01" through "08", "032", "033" and "055" to tell the failing
    ''' stage apart.
    ''' </summary>
    Public fehler_ As String
    ''' <summary>
    ''' File number obtained from FreeFile by the latest LOGprint attempt, kept so the error path
    ''' can close it.
    ''' </summary>
    Public FileNR As Integer

    ''' <summary>
    ''' Per-file progress: running count, file name, slot number and a status text from sprachdatei.
    ''' The image methods raise it with zeros to update only the status text.
    ''' </summary>
    Public Event refresh_10(ByVal obj As Object, ByVal zähler As String, ByVal datei As String, ByVal ii As String, ByVal status As String)
    ''' <summary>
    ''' Byte progress: bytes done, total bytes and a rate or timing value, whose meaning differs by
    ''' caller as described where it is raised.
    ''' </summary>
    Public Event refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer)
    Public Event verivy_11(ByVal obj As Object, ByVal port As String, ByVal meldung As String)
    ''' <summary>
    ''' Of these done events, the shown code raises only done_10.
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
    ''' <summary>
    ''' Image verify progress with bytes checked (ist) against the total (soll), a status text and a
    ''' timing value.
    ''' </summary>
    Public Event img_verify_response1(ByVal obj As Object, ByVal port As String, ByVal ist As Long, ByVal soll As Long, ByVal status As String, ByVal rate As Integer)
    Public Event done(ByVal obj As Object, ByVal result As String, ByVal ii As String)

#End Region

#Region "Befehle die in diesem Modul verwendet werden"

    Public Declare Function GetLastError Lib "kernel32" () As Integer

    ''' <summary>
    ''' ToMove is a 64-bit offset and MoveMethode selects the origin, following the Win32
    ''' SetFilePointerEx signature as declared here.
    ''' </summary>
    Private Declare Function SetFilePointerEx Lib "kernel32" (ByVal hDevice As IntPtr, ByVal ToMove As Long, ByRef lpnewBuffer As IntPtr, ByVal MoveMethode As Long) As Boolean

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' Native helpers wrapped by Struktur and struktur2. SetFilePath takes a folder path and
    ''' CreateStructure takes a drive letter's character code.
    ''' </summary>
    <DllImport("ref01.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
    Private Shared Function SetFilePath(ByVal pfad As String) As Integer
    End Function

    <DllImport("ref01.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
    Private Shared Function CreateStructure(ByVal laufwerk As Byte) As Integer
    End Function


    ''' <summary>
    ''' Used by prüfen_img; the comment there lists the result codes.
    ''' </summary>
    Private Declare Function DirectCompare Lib "oem_usb_support.dll" (ByVal quelldatei As String, ByVal laufwerk As Integer, ByVal port As Integer) As Integer

    Private Declare Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String

    ''' <summary>
    ''' Fills its four ByRef arguments with the target's geometry. img_kopie compares the value
    ''' returned in the third argument (cylinder) with the sector count from ucb.dat.
    ''' </summary>
    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean

    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean

    Private Declare Function Write_DI Lib "oem_usb_support.dll" (ByVal stick As Integer, ByVal laufwerk As Integer, ByVal sektorgrösse As Integer, ByVal sektoranzahl As Integer, ByVal quelle As String) As Boolean

    ''' <summary>
    ''' prüfen_img_ref treats a return value of 0 or 1 as acceptable and any other value as a verify
    ''' failure.
    ''' </summary>
    <DllImport("oem_usb_support.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function


    ''' <summary>
    ''' Signature matching the CopyFileEx progress routine, so Fortschrittsanzeige can be passed
    ''' with AddressOf.
    ''' </summary>
    Private Delegate Function Fortschritt(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
    ''' <summary>
    ''' ANSI variant of CopyFileEx; a return value of 0 means the copy failed, which drives the
    ''' retry loop in suche.
    ''' </summary>
    Private Declare Function CopyFileEx Lib "kernel32.dll" Alias "CopyFileExA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As Fortschritt, ByVal lpData As Integer, ByRef pbcancel As Long, ByVal dwCopyFlags As Integer) As Integer

    Public Declare Function SetVolumeLabel Lib "kernel32.dll" Alias "SetVolumeLabelA" (ByVal lpRootPathName As String, ByVal lpVolumeName As String) As Long

    ''' <summary>
    ''' Cancel flag handed to CopyFileEx by reference; this class leaves it at 0.
    ''' </summary>
    Dim pbcancel As Long
    Dim nresult As Long

    ''' <summary>
    ''' Flag passed to CopyFileEx in suche.
    ''' </summary>
    Const COPY_FILE_RESTARTABLE As Integer = 2

#End Region

    ''' <summary>
    ''' Runs one complete job in a fixed order: write test, optional format, copy (image or files),
    ''' optional verify, then the result event. Each later stage runs only when fehler_ is still
    ''' empty where the code checks it. Any runtime error, including ones raised inside suche or
    ''' prüfen, lands in fehler_hand001.
    ''' </summary>
    Public Sub p1()

        On Error GoTo fehler_hand001
        Dim dir As DirectoryInfo = dir1_
        ' stick_ is a String converted implicitly to Integer; a non-numeric value raises an error
        ' that goes to the handler.
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        zähler = 0
        Dim quellpfad As String = quellpfad_
        Dim lösch_ As Long = lösch
        ' Cleared so an error left from a previous job does not fail this one.
        fehler_ = ""
        ' formatierung und schreibtest

        If schreibtest(laufwerk) = False Then

            'schreiben protected
            LOGprint(" - Stick " & ii & " Kopie fehlerhaft : Der Zugriff auf den Datenträger ist nicht möglich - write protect")
            ' A write-protected target is reported at once, before any formatting or copying is
            ' attempted.
            RaiseEvent done_10(Me, sprachdatei(25), ii, rate)
            Exit Sub
        End If


        ' Formatieren reports failure only through fehler_, so the check that follows is what
        ' stops the job after a failed format.
        If lösch_ = 1 Then löschen_1()
        If fehler_ <> "" Then
            LOGprint(" - Stick " & ii & " Kopie fehlerhaft : " & fehler_)
            RaiseEvent done_10(Me, sprachdatei(25), ii, rate)
            Exit Sub
        End If

        ' Start time in milliseconds since midnight; it is turned into a duration after the copy.
        rate = timer()
        Debug.WriteLine("10. " & ph_drive_2)
        ' Image mode needs both files present in the source root; if either is missing, the plain
        ' file copy path is used.
        If File.Exists(quellpfad & "ucb.img") And File.Exists(quellpfad & "ucb.info") Then
            ' print und kopie image

            LOGprint(" - Stick " & ii & " Imagekopie " & quellpfad)
            img_schreiben(laufwerk, quellpfad & "ucb.img", ii)
            rate = timer() - rate
            ' timer() restarts at 0 at midnight, so a run that crosses it gives a negative
            ' difference. For example, a start of 86,399,000 and an end of 1,000 gives
            ' -86,398,000, which is clamped to 0.
            If rate < 0 Then rate = 0
            ' zähler is reset so the verify pass counts from zero. img_verify sets fehler_ on any
            ' read or compare problem.
            If verivy Then
                zähler = 0
                img_verify(laufwerk, quellpfad & "ucb.img", ii)
            End If
        Else
            ' The target's free space must be strictly greater than masterspeicher; equal counts
            ' as too small.
            If freier_speicher(laufwerk) <= masterspeicher Then
                fehler_ = (" Memory error")
                RaiseEvent done_10(Me, sprachdatei(25), ii, rate)
                LOGprint(" - Fehler beim Kopieren :  Zielspeicher zu gering!")
                Exit Sub
            End If

            LOGprint(" - Stick 7 Dateikopie " & quellpfad)
            ' Copies recursively. On failure fehler_ holds "Copy error" or "cancel"; errors from
            ' FileCopy propagate into this method's handler.
            suche(dir, ii, laufwerk, quellpfad)
            ' A cancel returns without raising done_10.
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            Dim result As String
            ' The Long returned by SetVolumeLabel is stored as text and not examined further.
            result = SetVolumeLabel(laufwerk, VolumeName)
            rate = timer() - rate
            If rate < 0 Then rate = 0
            ' Hash verification runs only when the copy finished without error.
            If verivy And fehler_ = "" Then
                zähler = 0
                prüfen(dir, ii, laufwerk, quellpfad)

            End If

        End If
        ' The result event is raised only for slot 10, with sprachdatei(26) on success and
        ' sprachdatei(25) on failure, together with the elapsed rate.
        If fehler_ = "" Then

            LOGprint(" - Stick 10 Kopie fehlerfrei abgeschlossen")
            If ii = 10 Then
                RaiseEvent done_10(Me, sprachdatei(26), ii, rate)
            End If
        Else
            If ii = 10 Then
                RaiseEvent done_10(Me, sprachdatei(25), ii, rate)
            End If
        End If

        Exit Sub
' Any runtime error in p1 or the methods it calls without their own handler ends here as a failed
' copy.
fehler_hand001:
        LOGprint(" - Fehler beim Kopieren : " & Err.Description)
        RaiseEvent done_10(Me, sprachdatei(25), ii, rate)
    End Sub       '--------- file Kopie

    ''' <summary>
    ''' Copies every file in dir, then recreates each subdirectory and recurses into it. Target
    ''' paths are the source FullName with the quellpfad_ prefix removed and laufwerk prepended. For
    ''' example, with quellpfad_ "C:\M\" (5 characters), "C:\M\a\b.txt" becomes "a\b.txt" and then
    ''' "E:\a\b.txt". The quellpfad parameter itself is not used for this.
    ''' </summary>
    Sub suche(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)
        Dim r As Integer
        ' Each recursive call clears fehler_ on entry. This loses nothing, because the caller only
        ' recurses while fehler_ is empty.
        fehler_ = ""
        For Each i As FileInfo In dir.GetFiles
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If
            Dim result = Right(i.FullName, Len(i.FullName) - Len(quellpfad_))
            ' An existing target file has its attributes reset to Archive only, which drops
            ' ReadOnly and Hidden so it can be overwritten.
            If (File.Exists(laufwerk & result)) Then
                File.SetAttributes(laufwerk & result, FileAttributes.Archive)
            End If

            r = 0

            ' With copyformat = 1 the copy is retried until it succeeds or r exceeds
            ' copy_anzahl_vorgabe. With a setting of 2, attempts 1, 2 and 3 are made and the third
            ' failure sets "Copy error". Any other copyformat makes one FileCopy attempt, and its
            ' errors are raised instead of retried.
            Do


                r += 1
                If copyformat = 1 Then

                    ' Die Kopie starten
                    nresult = CopyFileEx(i.FullName, laufwerk & result, AddressOf Fortschrittsanzeige, 0, pbcancel, COPY_FILE_RESTARTABLE)
                    If nresult = 0 Then
                        If r > copy_anzahl_vorgabe Then
                            fehler_ = "Copy error"
                            Exit Sub
                        End If
                    Else
                        Exit Do ' kein Fehler die Kopie ist ok
                    End If
                Else
                    FileCopy(i.FullName, laufwerk & result)
                    Exit Do
                End If
            Loop

            ' Only the Hidden and ReadOnly flags of the source are carried over to the copy; they
            ' are added on top of whatever the copy already has.
            Dim fOrig As New FileInfo(i.FullName)
            Dim fCopy As New FileInfo(laufwerk & result)

            ' Parameter des Kopie-Elements (Datei) einstellen
            If (fOrig.Attributes And FileAttributes.Hidden) <> 0 Then
                fCopy.Attributes = fCopy.Attributes Or FileAttributes.Hidden
            End If

            If (fOrig.Attributes And FileAttributes.ReadOnly) <> 0 Then
                fCopy.Attributes = fCopy.Attributes Or FileAttributes.ReadOnly
            End If

            ' Every copied file is counted, but the progress event is raised only for slot 10.
            zähler += 1
            If ii = 10 Then
                RaiseEvent refresh_10(Me, CType(zähler, String), i.Name, CType(ii, String), sprachdatei(24))
            End If
        Next i

        ' A directory that already exists on the target keeps its attributes; only newly created
        ' ones receive Hidden or ReadOnly from the source.
        For Each i As DirectoryInfo In dir.GetDirectories

            Dim result = Right(i.FullName, Len(i.FullName) - Len(quellpfad_))

            If System.IO.Directory.Exists(laufwerk & result) = False Then
                System.IO.Directory.CreateDirectory(laufwerk & result)
                '###############################################################

                Dim rOrig As New DirectoryInfo(i.FullName)
                Dim rCopy As New DirectoryInfo(laufwerk & result)

                ' Parameter des Kopie-Elements (Verzeichnis) einstellen
                If (rOrig.Attributes And FileAttributes.Hidden) <> 0 Then
                    rCopy.Attributes = rCopy.Attributes Or FileAttributes.Hidden
                End If

                If (rOrig.Attributes And FileAttributes.ReadOnly) <> 0 Then
                    rCopy.Attributes = rCopy.Attributes Or FileAttributes.ReadOnly
                End If

            End If
            ' Stops before descending further once any error has been recorded, so the first
            ' failure ends the whole tree walk.
            If fehler_ <> "" Then
                Exit Sub
            End If

            suche(i, ii, laufwerk, quellpfad)
        Next i


    End Sub

    ''' <summary>
    ''' Formats the target through Formatieren; runtime errors in it are reported the same way as a
    ''' failed format check.
    ''' </summary>
    Sub löschen_1()

        On Error GoTo fehler_hand001
        Dim ii As Integer = stick_
        Dim laufwerk As String = laufwerk_
        Formatieren(laufwerk)

        Exit Sub
' Errors in formatting are reported through fehler_ as a format error, like a failed check in Formatieren.
fehler_hand001:
        fehler_ = "format error"
    End Sub       '--------- file Löschen

    ''' <summary>
    ''' Walks the tree in the same order as suche. For each source file it requires the target file
    ''' to exist and its SHA-512 hash to match, stopping at the first missing file (message text) or
    ''' mismatch ("-1"). Unlike suche, the progress event is raised for every slot.
    ''' </summary>
    Sub prüfen(ByVal dir As DirectoryInfo, ByVal ii As Integer, ByVal laufwerk As String, ByVal quellpfad As String)

        fehler_ = ""
        For Each i As FileInfo In dir.GetFiles
            If copystop = 1 Then
                fehler_ = "cancel"
                Exit Sub
            End If


            zähler += 1
            RaiseEvent refresh_10(Me, CType(zähler, String), i.Name, CType(ii, String), sprachdatei(53))

            Dim result = Right(i.FullName, Len(i.FullName) - Len(quellpfad_))
            If File.Exists(laufwerk & result) = False Then
                Dim a As String = Replace(sprachdatei(31), "&ii&", " " & (CType(ii, String)))
                fehler_ = "Achtung : bei Stick " & CType(ii, String) & " wurden nicht alle Daten kopiert!"
                Exit Sub
            End If
            ' Datei öffnen und auf Hash prüfen
            '  Zielpfad
            Dim hash1 As String = getHash(i.FullName)
            Dim hash2 As String = getHash(laufwerk & result)
            If hash1 <> hash2 Then
                fehler_ = "-1"
                Exit Sub
            End If

        Next i

        For Each i As DirectoryInfo In dir.GetDirectories
            Dim result = Right(i.FullName, Len(i.FullName) - Len(quellpfad_))
            ' Checked before each recursion so a failure in an earlier subtree stops the remaining
            ' ones.
            If fehler_ <> "" Then
                Exit Sub
            End If
            prüfen(i, ii, laufwerk, quellpfad)
        Next i
    End Sub '--------- file Kopie


    ''' <summary>
    ''' Returns the SHA-512 of the file as uppercase hex, 128 characters for 64 bytes. Hex drops
    ''' leading zeros, so each byte is padded to two digits; for example, byte 10 gives "A", which
    ''' becomes "0A". A missing file returns a fixed text instead of a hash.
    ''' </summary>
    Public Function getHash(ByVal input2 As String) As String
        On Error GoTo fehler
        If System.IO.File.Exists(input2) = False Then Return "Datei nicht gefunden"
        Dim dateigrösse As Long = FileLen(input2)
        Dim ret As String = ""
        Dim hash As String = ""
        Dim inputStream As System.IO.FileStream = New System.IO.FileStream(input2, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read, 8192)
        Dim sha512check As SHA512Managed = New SHA512Managed()
        Dim Hash512 As Byte() = sha512check.ComputeHash(inputStream)
        inputStream.Close()
        For i As Integer = 0 To Hash512.Length - 1
            hash = Hex(Hash512(i))
            If Len(hash) = 1 Then hash = "0" & hash
            ret += hash
        Next
        Return ret
' The random GUID makes every read failure produce a different string, so two failed reads can
' never compare equal.
fehler:
        If inputStream IsNot Nothing Then inputStream.Close()
        Return "Lesefehler " & Guid.NewGuid().ToString()
    End Function


    ''' <summary>
    ''' Progress routine for CopyFileEx; it passes bytes copied and file size to refresh_22 together
    ''' with the current rate field. No return value is assigned, so it returns 0, which tells
    ''' CopyFileEx to continue.
    ''' </summary>
    Public Function Fortschrittsanzeige(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer

        RaiseEvent refresh_22(Me, CType(Fix(TotalBytesTransferred), String), CType(TotalFileSize, String), CType(rate, Integer))
    End Function


    ''' <summary>
    ''' Milliseconds since local midnight, from 0 to 86,399,999. For example, 01:02:03.004 gives
    ''' (3600 + 120 + 3) × 1000 + 4 = 3,723,004.
    ''' </summary>
    Public Function timer() As Long

        Dim currentDateTime As New System.DateTime
        currentDateTime = Now()
        timer = ((((currentDateTime.Hour * 3600) + (currentDateTime.Minute * 60) + (currentDateTime.Second)) * 1000) + currentDateTime.Millisecond)
    End Function


    ''' <summary>
    ''' Reads the sector count and sector size from ucb.dat in the source folder, checks them
    ''' against the target reported by Get_PDI and then has Write_DI write ucb.img to the physical
    ''' drive. The variable t records the current stage for the error log.
    ''' </summary>
    Function img_kopie(ByVal laufwerk As String, ByVal quelle As String, ByVal ii As String)
        '###############################################################################################################################################
        '### info datei auslesen und anzeigen
        Dim puffer As String
        Dim b As Boolean
        Dim I_sektorgrösse As Long
        Dim I_sektoranzahl As Long
        Dim k As Long = 0
        Dim t As String = "Open File.."

        On Error GoTo fehler
        '### ucb.dat auslesen
        FileOpen(16, quelle & "ucb.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        puffer = LineInput(16)
        puffer = LineInput(16)
        puffer = LineInput(16)
        Dim format As String = LineInput(16)
        Dim image_format_datum As String = LineInput(16)
        Dim sektoren As String = LineInput(16)
        Dim sektoren_datum As String = LineInput(16)
        Dim bytes_pro_sektor As String = LineInput(16)
        Dim bytes_pro_sektor_datum As String = LineInput(16)
        Dim Laufwerksgroesse As String = LineInput(16)
        Dim Laufwerksgroesse_datum As String = LineInput(16)
        Dim lizenz_stick1 As String = LineInput(16)
        Dim lizenz_stick2 As String = LineInput(16)
        FileClose(16)

        ' Values are stored as "name=value", and the part after the first "=" is used; a line
        ' without "=" raises an index error that goes to the handler.
        Dim demotext() As String = Split(sektoren, "=")
        I_sektoranzahl = CType(demotext(1), Long)

        demotext = Split(bytes_pro_sektor, "=")
        I_sektorgrösse = CType(demotext(1), Long)

        '### Geometrie ermitteln
        t = "Grösse Ziellaufwerk ermitteln ....."
        Dim heads As Integer
        Dim cylinder As Integer
        Dim sektoren_track As Integer
        Dim bytes_sektor As Integer
        ' Converts the drive letter to a zero-based index, so "A" gives 0 and "E" gives 4.
        b = Get_PDI(Asc(laufwerk) - Asc("A"), heads, cylinder, sektoren_track, bytes_sektor)

        '### ermitteln ob die ziellaufwerksgrösse passt
        If Val(cylinder) <> I_sektoranzahl Then
            fehler_ = "Falsches Zielformat  / Stick 7 : " & (CType(I_sektoranzahl, String)) & " -> " & cylinder
            LOGprint(" - Stick 7 : " & fehler_)
            Exit Function
        End If


        '###############################################################################################################################################
        '### img schreiben ###
        '###


        If ph_drive_2 = 0 Then
            fehler_ = "Schreibversuch auf Laufwerk 0 - Abbruch "
            Exit Function
        End If
        ' ----------------------------------------------------------------------------------

        Do
label_retry_write_DI:
            t = "Image schreiben....." & (CType(k, String)) & "\" & "2"
            k += 1
            b = Write_DI(ii, ph_drive_2, I_sektorgrösse, I_sektoranzahl, (quelle & "ucb.img"))
            If b = False Then
                If k < 2 Then
                    GoTo label_retry_write_DI
                Else
                    fehler_ = ("Schreibfehler")
                End If

            End If
            Exit Do
        Loop

        Exit Function

' Logs the error with t, so the log shows which stage was reached.
fehler:
        fehler_ = (Err.Description)
        LOGprint(" - Stick 7 IMG Schreibfehler : " & fehler_ & (Chr(13)) & "Zusatzinfo : " & t)
        Exit Function

    End Function

    ''' <summary>
    ''' Rebuilds the folder temp\stickN under the program folder, has the native helpers generate
    ''' reference files into it for the target drive, then compares Result.Txt and SD_REF.2 there
    ''' with the copies in quelle. fehler_ is empty on success.
    ''' </summary>
    Function prüfen_img_ref(ByVal ii As Integer, ByVal ziel As String, ByVal quelle As String) As Integer

        On Error GoTo fehler_handler30
        fehler_ = ""

        ' Directory names are not case-sensitive on Windows, so "temp" and "Temp" refer to the
        ' same folder.
        If Not Directory.Exists(Application.StartupPath & "\temp") Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If

        If Not Directory.Exists(Application.StartupPath & "\temp\stick" & (CType(ii, String))) Then
            Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & (CType(ii, String)))
        Else
            ' An existing slot folder is deleted with its contents and recreated, so files from an
            ' earlier run cannot take part in the comparison.
            System.IO.Directory.Delete(Application.StartupPath & "\Temp\stick" & (CType(ii, String)), True)
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp\stick" & (CType(ii, String)))
        End If


        Dim result2 As Boolean
        ' Struktur returns nonzero only when SetFilePath reported 0, so result2 is True when that
        ' call succeeded by this code's convention.
        result2 = (Struktur(Application.StartupPath & "\temp\stick" & (CType(ii, String))) <> 0)
        If result2 Then
            ' Passes the character code of the target's drive letter, for example 69 for "E:\".
            result2 = struktur2(Asc(Left(ziel, 1)))
            If result2 = False Then
                fehler_ = "Strukturfehler beim Erzeugen der temp REF2=" & CType(result2, String)
                Exit Function
            End If
        Else
            fehler_ = "Strukturfehler beim erzeugen der temp REF1=" & CType(result2, String)
            Exit Function
        End If

        ' The integer result is stored as text in fehler_; "0" and "1" are both accepted and
        ' cleared to empty.
        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & (CType(ii, String)) & "\Result.Txt", quelle & "Result.Txt", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "Result.txt error - verify Fehler " & fehler_
            Exit Function
        End If

        fehler_ = CheckFilesEqual(ii, Application.StartupPath & "\temp\stick" & (CType(ii, String)) & "\SD_REF.2", quelle & "SD_REF.2", True)
        If fehler_ = "0" Or fehler_ = "1" Then
            fehler_ = ""
        Else
            fehler_ = "REF2 error - verify Fehler  " & fehler_
            Exit Function
        End If


        Exit Function

fehler_handler30:
        fehler_ = "Systemfehler : " & Err.Description
        Exit Function
    End Function
    '### result : 0=ok ; 1=fehler ; 5=existiert nicht

    Public Function Struktur(ByVal f As String) As Integer
        ' Inverts the library's status: 0 from SetFilePath becomes -1, any other value becomes 0.
        Dim result As Integer
        result = SetFilePath(f)
        If result = 0 Then
            Return -1
        Else
            Return 0
        End If

    End Function

    Public Function struktur2(ByVal f As Byte) As Boolean
        ' True only when CreateStructure returns 0.
        Dim result As Integer
        result = CreateStructure(f)
        If result = 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    Function LOGprint(ByVal message As String)
        ' Counts failed attempts to open or write the log file.
        Dim fehlerzähler As Long = 0
        On Error GoTo fehler
nochmal:
        FileNR = FreeFile()

        FileOpen(FileNR, Application.StartupPath & "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        ' The timestamp and message are joined without a separator; callers start their messages
        ' with " - " or "Port".
        PrintLine(FileNR, Now() & message)
        FileClose(FileNR)
        Exit Function
fehler:
        FileClose(FileNR)
        fehlerzähler += 1
        If fehlerzähler > 5 Then
            Exit Function
        End If
        ' Errors retry the open from nochmal; after six failed attempts the line is dropped
        ' silently.
        Resume nochmal

    End Function

    '##############################################################################################################
    '############### verify #### Image
    '##############################################################################################################

    Function prüfen_img(ByVal ii As Integer, ByVal quelle As String, ByVal ziel As String) As Integer
        ' Raises verify_done_1 before starting, then compares ziel & "ucb.img" against the
        ' physical drive through DirectCompare. Any nonzero result becomes a verify error that
        ' includes the code; a runtime error becomes a system error text.
        On Error GoTo fehler
        Dim ret As Integer
        fehler_ = ""


        RaiseEvent verify_done_1(Me, sprachdatei(53), ii)
        ret = DirectCompare(ziel & "ucb.img", ph_drive_2, ii)
        '### result : -1=kein  Meldung  0 = gleich ; 1 = ungleich
        If ret <> 0 Then
            fehler_ = "verify Fehler : " & (CType(ret, String))
            Exit Function
        Else
            fehler_ = ""
        End If

        Exit Function

fehler:
        fehler_ = "Systemfehler : " & Err.Description
        Exit Function
    End Function

    Function LicProtector(ByVal ii As String)
    End Function

    Public Sub Formatieren(ByVal laufwerk_ As String)
        ' Shows the formatting status through refresh_10 before the tool starts.
        RaiseEvent refresh_10(Me, CType(1, String), "", CType(1, String), sprachdatei(79))
        Dim result As String = ""

        ' Builds the arguments for format.com. For "E:\" with FAT32, quick format, cluster size
        ' 4096 and label MASTER, the result is "E: /FS:FAT32 /Q /A:4096 /V:MASTER /Y". With
        ' Volumename_flag "0" the label switch is left empty.
        result = Left(laufwerk_, 2)

        result = result & " /FS:" & DriveFormat_system
        If DriveFormat_Quick = True Then result = result & " /Q"
        If DriveFormat_Cluster <> "standard" Then result = result & " /A:" & DriveFormat_Cluster
        If Volumename_flag = "0" Then
            result = result & " /V: "
        Else
            result = result & " /V:" & VolumeName
        End If
        result = result & " /Y"
        Dim startinfo As New ProcessStartInfo("format.com", result)
        ' CreateNoWindow only takes effect when UseShellExecute is False, so both are set together
        ' to hide the console.
        If formatfenster = False Then
            startinfo.UseShellExecute = False
            startinfo.CreateNoWindow = True
        End If
        Dim formatproc As New Process
        formatproc.StartInfo = startinfo
        formatproc.Start()
        ' The exit code of format.com is not read; success is judged only by format_check
        ' afterwards.
        formatproc.WaitForExit() ' Wait until user closes the program

        If format_check(Left(laufwerk_, 2)) = False Then
            fehler_ = "format error"
        End If

    End Sub


    ' test auf korrekte high level formatierung (Dateisystem)

    Private Function format_check(ByVal drv As String) As Boolean
        On Error GoTo fehler1
        Dim drive As DriveInfo = New DriveInfo(drv)
        Dim DT As String

        ' DriveFormat throws when the drive is not ready or not formatted, and the handler turns
        ' that into False. Otherwise the file system name must match DriveFormat_system, compared
        ' case-insensitively.
        Dim DriveFormat As String = drive.DriveFormat
        DT = drive.DriveType
        'DT = 2 - Wechselmedien
        'DT = 3 - Festplatte
        If UCase(DriveFormat_system) <> UCase(DriveFormat) Then Return False

        Return True

fehler1:
        ' Fehlerbehandlung 
        Return False
    End Function


#Region "master_kopie_IMG"

    ''' <summary>
    ''' Writes the image to the raw volume. It opens "\\.\X:", locks the volume, opens the image
    ''' file and reads its 100-byte header. It then copies one block per cylinder, then any
    ''' remainder, and finally flushes, dismounts, unlocks and closes. Each failure point closes the
    ''' handles it opened and sets its own code in fehler_ before leaving.
    ''' </summary>
    Public Sub img_schreiben(ByVal ziel As String, ByVal quelle As String, ByVal port As String)

        On Error GoTo fehler_handler31
        Dim k As Long = 0
        Dim b_result As Boolean
        Dim bytes_to_read As Long
        Dim bytes_transferred_read As Long
        Dim bytes_to_Write As Long
        Dim bytes_transferred_Write As Long
        Dim file As String
        Dim laufwerk As String
        Dim loop_ As Long
        Dim copystart As Single
        Dim copyende As Single
        Dim inputbuffer() As Byte
        Dim bytesToRead As Long
        Dim BytesWritten As Long
        Dim hDestinationFile As Long
        Dim hSourceFile As Long
        Dim dvd_group As IntPtr
        Dim nummern_block As Long
        Dim size As Long
        Dim gesamtwert As Long
        Dim gesamt_geschrieben As Long = 0

        fehler_ = ""

        file = quelle
        ' Takes the first two characters of the target, so "E:\" becomes the volume device path
        ' "\\.\E:".
        laufwerk = "\\.\" & Left(ziel, 2)
        Dim src_image As String = file
        Dim dst_disk As String = laufwerk
        Dim debug_name As String = file

        Dim stop_copy As IntPtr = 0
        hDestinationFile = CreateFile(dst_disk, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, dvd_group, OPEN_EXISTING, 0, 0)
        If hDestinationFile = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG Write Error : can not read destination handle")
            CloseHandle(hDestinationFile)
            Exit Sub
        End If
        '----------------
        '----------------------------------
        ' anfang änderung

        Dim trys As Long = 0
Next_Versuch_Protect_Drive:

        ' Locking is attempted up to 10 times in a row with no pause; after the tenth failure "01"
        ' is set and the device handle is closed.
        If LockVolume2(hDestinationFile) = False Then
            LOGprint("Port " & port & " - IMG Write Error : can not protect destination drive")
            trys += 1
            If trys < 10 Then GoTo Next_Versuch_Protect_Drive
            fehler_ = "01"
            CloseHandle(hDestinationFile)
            Exit Sub

        End If
        '  Hier endet die Änderung
        '---------------------------------
        hSourceFile = CreateFile(src_image, GENERIC_READ, FILE_SHARE_READ, dvd_group, OPEN_EXISTING, 0, 0)
        If hSourceFile = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG Write Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(hDestinationFile)
            Exit Sub
        End If
        '        ' image infos auslesen
        '----------------
        ReDim inputbuffer(99)
        ' Reading the header leaves the file position at offset 100, so the block reads below
        ' start with the image data.
        b_result = ReadFile(hSourceFile, inputbuffer, 100, bytesToRead, 0)
        Dim anfang As Long = 0

        ' zeil zylinder auslesen
        loop_ = 0
        ' Each field is 10 bytes whose decimal values are joined as text and converted to Long.
        ' For example, bytes 0,0,0,0,0,0,0,0,1,5 give "0000000015", which is 15.
        geometry_zlinder = (inputbuffer(0 + loop_) & inputbuffer(1 + loop_) & inputbuffer(2 + loop_) & inputbuffer(3 + loop_) & inputbuffer(4 + loop_) & inputbuffer(5 + loop_) & inputbuffer(6 + loop_) & inputbuffer(7 + loop_) & inputbuffer(8 + loop_) & inputbuffer(9 + loop_))

        anfang = 10
        geometry_trackzylinder = (inputbuffer(0 + anfang) & inputbuffer(1 + anfang) & inputbuffer(2 + anfang) & inputbuffer(3 + anfang) & inputbuffer(4 + anfang) & inputbuffer(5 + anfang) & inputbuffer(6 + anfang) & inputbuffer(7 + anfang) & inputbuffer(8 + anfang) & inputbuffer(9 + anfang))
        anfang += 10
        geometry_sekttorencylinder = (inputbuffer(0 + anfang) & inputbuffer(1 + anfang) & inputbuffer(2 + anfang) & inputbuffer(3 + anfang) & inputbuffer(4 + anfang) & inputbuffer(5 + anfang) & inputbuffer(6 + anfang) & inputbuffer(7 + anfang) & inputbuffer(8 + anfang) & inputbuffer(9 + anfang))
        anfang += 10
        geometry_bytesektoren = (inputbuffer(0 + anfang) & inputbuffer(1 + anfang) & inputbuffer(2 + anfang) & inputbuffer(3 + anfang) & inputbuffer(4 + anfang) & inputbuffer(5 + anfang) & inputbuffer(6 + anfang) & inputbuffer(7 + anfang) & inputbuffer(8 + anfang) & inputbuffer(9 + anfang))

        '###########################################################
        '#################### read image schleife


        ' 4. Blockgrösse ermitteln 
        ' Sektorengrösse herausfinden 
        'image infos auslesen



        nummern_block = geometry_zlinder

        ' Block size is the bytes in one cylinder: tracks × sectors × bytes per sector. For
        ' example, 255 × 63 × 512 = 8,225,280. The expected total is that size times the cylinder
        ' count.
        size = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        gesamtwert = geometry_zlinder * size

        '---- schreiben 
        ReDim inputbuffer(size)
        RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(24))
        copystart = timer()
        ' Runs once per cylinder, counting down from the header's cylinder count to 1.
        While (nummern_block >= 1)
            Debug.WriteLine(nummern_block)
            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG Write canceled")
                fehler_ = "08"
                CloseHandle(hDestinationFile)
                CloseHandle(hSourceFile)
                Exit Sub
            End If
            b_result = ReadFile(hSourceFile, inputbuffer, size, bytes_transferred_read, 0)
            ' Länge der Daten auslesen

            If b_result = True And bytes_transferred_read <> 0 Then

                b_result = WriteFile(hDestinationFile, inputbuffer, bytes_transferred_read, bytes_transferred_Write, IntPtr.Zero)
                copyende = timer()
                If b_result = False And bytes_transferred_read <> bytes_transferred_Write Then
                    ' geometry_zlinder - nummern_block is the zero-based index of the block that
                    ' failed.
                    LOGprint("Port " & port & " - IMG Write Error:  could not write all data from numblock: " & geometry_zlinder - nummern_block & "/" & geometry_sekttorencylinder)
                    fehler_ = "03"
                    CloseHandle(hDestinationFile)
                    CloseHandle(hSourceFile)
                    Exit Sub
                End If
                gesamt_geschrieben += bytes_transferred_read
                ' Progress is only raised once timer() has moved on. The start time copystart is
                ' sent; the window's handler takes timer() minus it as the elapsed time.
                If (copyende - copystart) <> 0 Then RaiseEvent refresh_22(Form1, CType((gesamt_geschrieben), String), CType((gesamtwert), String), CType(copystart, Integer))

                RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(24))

            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read all Data : numblck: " & geometry_zlinder - nummern_block & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(hDestinationFile)
                CloseHandle(hSourceFile)
                Exit Sub
            End If

            nummern_block -= 1
        End While
        ' Restblock
        '8-----------------------------------
        If gesamt_geschrieben < FileLen(quelle) - 100 Then
            size = FileLen(quelle) - gesamt_geschrieben - 100
            ReDim inputbuffer(size)
            Debug.WriteLine("Restblock: " & CType(size, String))
            copystart = timer()
            b_result = ReadFile(hSourceFile, inputbuffer, size, bytes_transferred_read, 0)
            copyende = timer()
            If b_result = True And bytes_transferred_read <> 0 Then
                copystart = timer()
                b_result = WriteFile(hDestinationFile, inputbuffer, bytes_transferred_read, bytes_transferred_Write, IntPtr.Zero)
                copyende = timer()
                If b_result = False And bytes_transferred_read <> bytes_transferred_Write Then
                    LOGprint("Port " & port & " - IMG Write Error:  could not write last sector")
                    fehler_ = "05"
                    CloseHandle(hDestinationFile)
                    CloseHandle(hSourceFile)
                    Exit Sub
                End If
                gesamt_geschrieben += bytes_transferred_read
                ' Here the rate is megabytes per second; 8 MiB in 2000 ms gives 8 / 2 = 4. In the
                ' block loop the last argument is the start time instead.
                If (copyende - copystart) <> 0 Then RaiseEvent refresh_22(Form1, CType((gesamt_geschrieben), String), CType((gesamtwert), String), CType((bytes_transferred_read / 1024 / 1024 / ((copyende - copystart) / 1000)), Integer))
            Else
                LOGprint("Port " & port & " - IMG Write Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(hDestinationFile)
                CloseHandle(hSourceFile)
                Exit Sub

            End If
        End If

        ' dismount-------------------------------------------

        b_result = FlushFileBuffers(hDestinationFile)

        DismountVolume(hDestinationFile)
        UnlockVolume(hDestinationFile)
        CloseHandle(hDestinationFile)
        CloseHandle(hSourceFile)
        RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(20))


        Exit Sub
' Closes only handles that were assigned, then reports "07" and sends the byte count reached with
' the error text.
fehler_handler31:
        If hSourceFile <> 0 Then CloseHandle(hSourceFile)
        If hDestinationFile <> 0 Then CloseHandle(hDestinationFile)
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        RaiseEvent refresh_10(Me, 0, (CType(gesamt_geschrieben, String)), 0, "err=" & Err.Description)

    End Sub


    ''' <summary>
    ''' Reads the device back and compares it with the image, using the same header parsing and
    ''' block layout as img_schreiben. Each block is read from the file and from the device and
    ''' compared with vergleichen; the first difference or short read ends the check with its own
    ''' code.
    ''' </summary>
    Public Sub img_verify(ByVal ziel As String, ByVal quelle As String, ByVal port As String)

        On Error GoTo fehler_handler36
        Dim k As Long = 0
        Dim b_result As Boolean
        Dim bytes_to_read As Long
        Dim bytes_transferred_read As Long
        Dim bytes_to_Write As Long
        Dim bytes_transferred_Write As Long
        Dim file As String
        Dim laufwerk As String
        Dim loop_ As Long
        Dim copystart As Single
        Dim copyende As Single
        Dim inputbuffer() As Byte
        Dim bytesToRead As Long
        Dim BytesWritten As Long
        Dim hDestinationFile As Long
        Dim hSourceFile As Long
        Dim dvd_group As IntPtr
        Dim nummern_block As Long
        Dim Buffer_zu_schreiben() As Byte
        Dim Buffer_zum_vergleich() As Byte
        Dim size As Long
        Dim gesamtwert As Long


        Dim gesamt_geschrieben As Long = 0

        fehler_ = ""

        file = quelle
        laufwerk = "\\.\" & Left(ziel, 2)
        Dim src_image As String = file
        Dim dst_disk As String = laufwerk
        Dim debug_name As String = file

        Dim stop_copy As IntPtr = 0
        hDestinationFile = CreateFile(dst_disk, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, dvd_group, OPEN_EXISTING, 0, 0)
        If hDestinationFile = INVALID_HANDLE_VALUE Then
            fehler_ = "001"
            LOGprint("Port " & port & " - IMG verify Error : can not read destination handle")
            CloseHandle(hDestinationFile)
            Exit Sub
        End If
        ' Unlike img_schreiben, the lock is tried only once here.
        If LockVolume2(hDestinationFile) = False Then
            LOGprint("Port " & port & " - IMG verify Error : can not protect destination drive")
            fehler_ = "01"
            CloseHandle(hDestinationFile)
            Exit Sub
        End If

        hSourceFile = CreateFile(src_image, GENERIC_READ, FILE_SHARE_READ, dvd_group, OPEN_EXISTING, 0, 0)
        If hSourceFile = INVALID_HANDLE_VALUE Then
            LOGprint("Port " & port & " - IMG verify Error : can not read source handle")
            fehler_ = "02"
            CloseHandle(hDestinationFile)
            Exit Sub
        End If
        ' image infos auslesen
        ReDim inputbuffer(99)
        b_result = ReadFile(hSourceFile, inputbuffer, 100, bytesToRead, 0)
        Dim anfang As Long = 0

        ' zeil zylinder auslesen
        loop_ = 0
        geometry_zlinder = (inputbuffer(0 + loop_) & inputbuffer(1 + loop_) & inputbuffer(2 + loop_) & inputbuffer(3 + loop_) & inputbuffer(4 + loop_) & inputbuffer(5 + loop_) & inputbuffer(6 + loop_) & inputbuffer(7 + loop_) & inputbuffer(8 + loop_) & inputbuffer(9 + loop_))

        anfang = 10
        geometry_trackzylinder = (inputbuffer(0 + anfang) & inputbuffer(1 + anfang) & inputbuffer(2 + anfang) & inputbuffer(3 + anfang) & inputbuffer(4 + anfang) & inputbuffer(5 + anfang) & inputbuffer(6 + anfang) & inputbuffer(7 + anfang) & inputbuffer(8 + anfang) & inputbuffer(9 + anfang))
        anfang += 10
        geometry_sekttorencylinder = (inputbuffer(0 + anfang) & inputbuffer(1 + anfang) & inputbuffer(2 + anfang) & inputbuffer(3 + anfang) & inputbuffer(4 + anfang) & inputbuffer(5 + anfang) & inputbuffer(6 + anfang) & inputbuffer(7 + anfang) & inputbuffer(8 + anfang) & inputbuffer(9 + anfang))
        anfang += 10
        geometry_bytesektoren = (inputbuffer(0 + anfang) & inputbuffer(1 + anfang) & inputbuffer(2 + anfang) & inputbuffer(3 + anfang) & inputbuffer(4 + anfang) & inputbuffer(5 + anfang) & inputbuffer(6 + anfang) & inputbuffer(7 + anfang) & inputbuffer(8 + anfang) & inputbuffer(9 + anfang))

        '###########################################################
        '#################### read image schleife


        ' 4. Blockgrösse ermitteln 
        ' Sektorengrösse herausfinden 
        'image infos auslesen



        nummern_block = geometry_zlinder

        size = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        gesamtwert = geometry_zlinder * size

        '---- schreiben 
        ReDim Buffer_zu_schreiben(size)
        ReDim Buffer_zum_vergleich(size)

        RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(16))
        copystart = timer()
        While (nummern_block >= 1)
            Debug.WriteLine(nummern_block)

            If copystop = 1 Then
                LOGprint("Port " & port & " - IMG verify canceled")
                fehler_ = "08"
                CloseHandle(hDestinationFile)
                CloseHandle(hSourceFile)
                Exit Sub
            End If
            b_result = ReadFile(hSourceFile, Buffer_zu_schreiben, size, bytes_transferred_read, 0)

            ' Länge der Daten auslesen

            If b_result = True And bytes_transferred_read <> 0 Then
                ' The device read asks for exactly the byte count just read from the file; a
                ' failed or shorter read gives "032".
                b_result = ReadFile(hDestinationFile, Buffer_zum_vergleich, bytes_transferred_read, bytes_transferred_Write, IntPtr.Zero)
                copyende = timer()
                If b_result = False Or bytes_transferred_read <> bytes_transferred_Write Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read all data from Flash numblock: " & geometry_zlinder - nummern_block & "/" & geometry_sekttorencylinder)
                    fehler_ = "032"
                    CloseHandle(hDestinationFile)
                    CloseHandle(hSourceFile)
                    Exit Sub
                End If
                ' vergleichen compares the whole buffers, not only the bytes read in this step.
                If vergleichen(Buffer_zu_schreiben, Buffer_zum_vergleich) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on numblock: " & geometry_zlinder - nummern_block & "/" & geometry_sekttorencylinder)
                    fehler_ = "033"
                    CloseHandle(hDestinationFile)
                    CloseHandle(hSourceFile)
                    Exit Sub
                End If
                gesamt_geschrieben += bytes_transferred_read
                ' As in the write loop, the start time is sent as the last argument.
                If (copyende - copystart) <> 0 Then RaiseEvent img_verify_response1(Form1, port, gesamt_geschrieben, gesamtwert, sprachdatei(53), CType(copystart, Integer))

            Else
                LOGprint("Port " & port & " - IMG verify Error :  can not be read all Data : numblck: " & geometry_zlinder - nummern_block & "/" & geometry_sekttorencylinder)
                fehler_ = "04"
                CloseHandle(hDestinationFile)
                CloseHandle(hSourceFile)
                Exit Sub
            End If

            nummern_block -= 1

        End While
        ' Restblock
        '8-----------------------------------
        If gesamt_geschrieben < FileLen(quelle) - 100 Then
            ' Same remainder calculation as in img_schreiben: file length minus 100 header bytes
            ' minus bytes already checked.
            size = FileLen(quelle) - gesamt_geschrieben - 100
            Debug.WriteLine("Restblock: " & CType(size, String))
            ReDim Buffer_zu_schreiben(size)
            ReDim Buffer_zum_vergleich(size)
            copystart = timer()
            b_result = ReadFile(hSourceFile, Buffer_zu_schreiben, size, bytes_transferred_read, 0)
            copyende = timer()
            If b_result = True And bytes_transferred_read <> 0 Then
                copystart = timer()
                b_result = ReadFile(hDestinationFile, Buffer_zum_vergleich, bytes_transferred_read, bytes_transferred_Write, IntPtr.Zero)
                copyende = timer()
                If b_result = False Or bytes_transferred_read <> bytes_transferred_Write Then
                    LOGprint("Port " & port & " - IMG verify Error:  could not read last sector")
                    fehler_ = "05"
                    CloseHandle(hDestinationFile)
                    CloseHandle(hSourceFile)
                    Exit Sub
                End If
                If vergleichen(Buffer_zu_schreiben, Buffer_zum_vergleich) = False Then
                    LOGprint("Port " & port & " - IMG verify Error:  bad data on last sector ")
                    fehler_ = "055"
                    CloseHandle(hDestinationFile)
                    CloseHandle(hSourceFile)
                    Exit Sub
                End If
                gesamt_geschrieben += bytes_transferred_read
                ' Here the last argument is the elapsed milliseconds of the remainder read.
                If (copyende - copystart) <> 0 Then RaiseEvent img_verify_response1(Form1, port, gesamt_geschrieben, gesamtwert, sprachdatei(53), CType((copyende - copystart), Integer))
            Else
                LOGprint("Port " & port & " - Verify Error :  can not be read last sector")
                fehler_ = "06"
                CloseHandle(hDestinationFile)
                CloseHandle(hSourceFile)
                Exit Sub

            End If
        End If

        ' dismount-------------------------------------------
        DismountVolume(hDestinationFile)
        UnlockVolume(hDestinationFile)
        CloseHandle(hDestinationFile)
        CloseHandle(hSourceFile)
        RaiseEvent refresh_10(Me, 0, 0, 0, sprachdatei(20))

        Exit Sub
fehler_handler36:
        If hSourceFile <> 0 Then CloseHandle(hSourceFile)
        If hDestinationFile <> 0 Then CloseHandle(hDestinationFile)
        LOGprint("Port " & port & " - IMG Write Error: " & Err.Description)
        fehler_ = "07"
        RaiseEvent refresh_10(Me, 0, (CType(gesamt_geschrieben, String)), 0, "err=" & Err.Description)

    End Sub


    ''' <summary>
    ''' True when both arrays have the same length and every byte matches; different lengths give
    ''' False, and two empty arrays give True.
    ''' </summary>
    Function vergleichen(ByVal array01() As Byte, ByVal array02() As Byte) As Boolean

        Dim i As Integer
        If array01.Length = array02.Length Then
            For i = 0 To array01.Length - 1
                If array01(i) <> array02(i) Then Return False
            Next i
        Else
            Return False
        End If
        Return True
    End Function

#End Region

End Class
