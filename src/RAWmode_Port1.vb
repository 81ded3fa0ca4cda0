' Copies raw disk volumes between a drive and an image file one cylinder at a time, and compares
' two drives byte by byte, reporting progress through events. IMG_lesen locks a drive, gets its
' geometry through Get_Disk_Geometry, writes a 100-byte geometry header and then appends one
' cylinder per read. img_schreiben reads that header back and writes the image onto a drive in
' blocks of the same size. DirektVerify opens two drives, compares their geometry, reads both in
' step and raises refresh_4 for every byte that differs. The geometry fields are shared state
' filled by whichever method runs, and LOGprint appends failures to a log file.
Imports System.Runtime.InteropServices

Public Class RAWmode_Port1
    Public Declare Function GetLastError Lib "kernel32" () As Integer
    'Beim Imagebrennen soll darauf geachtet werden, daß das Laufwerk in Cluster eingeteilt werden und dann 
    'entsprechend der Cluster mit ihren Sektoren gelesen werden.
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const OPEN_EXISTING As Integer = 3

    ''' <summary>
    ''' Geometry of the drive or image being processed: cylinders, tracks per cylinder, sectors per
    ''' track and bytes per sector. Get_Disk_Geometry fills them in IMG_lesen and DirektVerify, and
    ''' the image header fills them in img_schreiben. The product of the last three is one cylinder
    ''' in bytes, and that times the cylinder count is the expected total.
    ''' </summary>
    Private geometry_zlinder As Long
    Private geometry_trackzylinder As Long
    Private geometry_sekttorencylinder As Long
    Private geometry_bytesektoren As Long
    ''' <summary>
    ''' Second geometry set, filled only by DirektVerify for the drive named by quelle2 and compared
    ''' field by field with the first set.
    ''' </summary>
    Private geometry_zlinder2 As Long
    Private geometry_trackzylinder2 As Long
    Private geometry_sekttorencylinder2 As Long
    Private geometry_bytesektoren2 As Long
    ''' <summary>
    ''' The output parameter is typed as the geometry structure, so the IOCTL result is marshalled
    ''' straight into it; no input buffer is passed (IntPtr.Zero, size 0).
    ''' </summary>
    Private Declare Function DeviceIoControl Lib "kernel32" ( _
ByVal hDevice As Integer, _
ByVal dwIoControlCode As Integer, _
ByRef lpInBuffer As IntPtr, _
ByVal nInBufferSize As Integer, _
ByRef lpOutBuffer As DISK_GEOMETRY, _
ByVal nOutBufferSize As Integer, _
ByRef lpBytesReturned As Integer, _
ByVal lpOverlapped As IntPtr) As Integer
    Private Declare Function SetFilePointerEx Lib "kernel32" ( _
 ByVal hDevice As IntPtr, _
 ByVal ToMove As Long, _
 ByRef lpnewBuffer As IntPtr, _
 ByVal MoveMethode As Long) As Boolean
    Private Const IOCTL_DISK_GET_DRIVE_GEOMETRY As Integer = &H70000
    ''' <summary>
    ''' The roles of ziel and quelle swap between methods. img_schreiben treats quelle as the image
    ''' file and ziel as the drive. IMG_lesen treats quelle as the drive and ziel as the image file.
    ''' DirektVerify uses quelle1 and quelle2 as the two drives. Only the first two characters of a
    ''' drive string are used.
    ''' </summary>
    Public ziel As String
    Public port As String
    Public buffer() As Byte
    Public quelle As String
    Public quelle1 As String
    Public quelle2 As String
    ''' <summary>
    ''' ist and soll are bytes done and bytes expected. IMG_lesen and DirektVerify pass -2 as speed
    ''' for finished, canceled or write-error states and -3 after a runtime error, so handlers can
    ''' tell these apart from a real rate.
    ''' </summary>
    Public Event refresh_1(ByVal obj As Object, ByVal ist As Long, ByVal soll As Long, ByVal speed As Double, ByVal status As String)
    ''' <summary>
    ''' Raised only by img_schreiben, with Form1 as sender, bytes written so far, the expected
    ''' total, the rounded rate and the port field passed through unchanged.
    ''' </summary>
    Public Event refresh_22(ByVal obj As Object, ByVal wert As String, ByVal wertmax As String, ByVal rate As Integer, ByVal port As String)
    ''' <summary>
    ''' Raised by DirektVerify: with sector 0 and count 0 for each differing geometry field, and
    ''' with the sector number, both byte values and the running mismatch count for each differing
    ''' byte.
    ''' </summary>
    Public Event refresh_4(ByVal obj As Object, ByVal Sektor As Long, ByVal Wert_Port1 As String, ByVal Wert_Port2 As String, ByVal statustext As String, ByVal fehleranzahl As Long)

    Public quellpfad_ As String

    'Das Image-Brennmode Imagedaten von Datei auf CD brennen
    Public Sub img_schreiben()
        ' Zu Beginn einmal die öffentlichen Deklarationen ansehen.
        Const INVALID_HANDLE_VALUE = -1
        Const OPEN_EXISTING = 3
        Dim Handle_Quelle, Handle_Ziel As Long
        Dim Antwort As Long
        Dim zaehler As Long = 0
        Dim BytesRead As Long
        Dim BytesWritten As Long
        Dim rueckgabe As Boolean
        Dim qlaufwerk As String
        Dim zlaufwerk As String
        Dim q_pfad As String
        Dim z_pfad As String
        Dim sektoren As Long
        Dim buffsize As Long
        Dim BUFFER() As Byte
        Dim ploop As Long
        Dim LoopStart As Long
        Dim ret As Long
        ' Laufwerksnamen kopieren.

        On Error GoTo err_handler

        Dim data_read As Long = 0

        q_pfad = (quelle)
        ' A device path is built from the drive letter, e.g. ziel "F:\data" gives "\\.\F:"; q_pfad
        ' and z_pfad both hold the image file path from quelle.
        zlaufwerk = "\\.\" + Left(ziel, 2)
        z_pfad = (quelle)
        ' Handle_Quelle holds the target drive here, opened for read and write; Handle_Ziel holds
        ' the image file, opened read-only.
        Handle_Quelle = CreateFile(zlaufwerk, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        ' Für Quelle: Handle ermitteln.
        If Handle_Quelle = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für ziel konnte nicht ermittelt werden")
            CloseHandle(Handle_Quelle)
            Exit Sub
        End If
        ' The drive is locked before the image file is opened, so on failure only the drive handle
        ' has to be closed.
        If LockVolume2(Handle_Quelle) = False Then
            MsgBox("Konnte Laufwerk nicht sperren")
            CloseHandle(Handle_Quelle)
            Exit Sub
        End If
        Handle_Ziel = CreateFile(z_pfad, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        ' Für Ziel: Handle ermitteln.
        If Handle_Ziel = INVALID_HANDLE_VALUE Then
            Debug.Print("Handle für img konnte nicht ermittelt werden")
            CloseHandle(Handle_Quelle)
            Exit Sub
        End If

        ' Reading exactly the 100 header bytes yields the geometry and also leaves the file
        ' position at offset 100, where the image data starts. The main loop relies on this.
        ReDim BUFFER(99)

        rueckgabe = ReadFile(Handle_Ziel, BUFFER, 100, BytesRead, IntPtr.Zero)

        LoopStart = 0

        ' Each 10-byte field holds one decimal digit per byte, and the digits are concatenated as
        ' text. For example, bytes 0,0,0,0,0,1,6,3,8,3 become "0000016383", which CInt turns into
        ' 16383 cylinders.
        geometry_zlinder = CInt(BUFFER(LoopStart + 0) & BUFFER(LoopStart + 1) & BUFFER(LoopStart + 2) & BUFFER(LoopStart + 3) & BUFFER(LoopStart + 4) & BUFFER(LoopStart + 5) & BUFFER(LoopStart + 6) & BUFFER(LoopStart + 7) & BUFFER(LoopStart + 8) & BUFFER(LoopStart + 9))
        LoopStart = 10
        geometry_trackzylinder = CInt(BUFFER(LoopStart + 0) & BUFFER(LoopStart + 1) & BUFFER(LoopStart + 2) & BUFFER(LoopStart + 3) & BUFFER(LoopStart + 4) & BUFFER(LoopStart + 5) & BUFFER(LoopStart + 6) & BUFFER(LoopStart + 7) & BUFFER(LoopStart + 8) & BUFFER(LoopStart + 9))
        LoopStart = 20
        geometry_sekttorencylinder = CInt(BUFFER(LoopStart + 0) & BUFFER(LoopStart + 1) & BUFFER(LoopStart + 2) & BUFFER(LoopStart + 3) & BUFFER(LoopStart + 4) & BUFFER(LoopStart + 5) & BUFFER(LoopStart + 6) & BUFFER(LoopStart + 7) & BUFFER(LoopStart + 8) & BUFFER(LoopStart + 9))
        LoopStart = 30
        geometry_bytesektoren = CInt(BUFFER(LoopStart + 0) & BUFFER(LoopStart + 1) & BUFFER(LoopStart + 2) & BUFFER(LoopStart + 3) & BUFFER(LoopStart + 4) & BUFFER(LoopStart + 5) & BUFFER(LoopStart + 6) & BUFFER(LoopStart + 7) & BUFFER(LoopStart + 8) & BUFFER(LoopStart + 9))

        ploop = geometry_zlinder

        'jetzt noch den main-Loop

        buffsize = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        Dim data_max As Long = geometry_zlinder * buffsize

        ' ReDim takes an upper bound, so the array has buffsize + 1 elements; only buffsize bytes
        ' are requested per read.
        ReDim BUFFER(geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren)

        'Cluster ploop werden zuerst kopiert
        '1 Cluster = track/cyliner * sectors/track * bytes/sektor
        ploop = ploop

        RaiseEvent refresh_1(Me, 0, 0, 0, "copy Data")


        ' Runs once per cylinder recorded in the header, counting ploop down to 1.
        Do While ploop >= 1
            Debug.WriteLine(ploop)
            Dim t1 As Single
            Dim t2 As Single
            t1 = timer()
            rueckgabe = ReadFile(Handle_Ziel, BUFFER, buffsize, BytesRead, IntPtr.Zero)
            t2 = timer()

            ' A read that fails or returns zero bytes before the header's count is used up ends
            ' the copy through the "Fehler beim schreiben 2" message.
            If rueckgabe = True And BytesRead <> 0 Then
                'now write the managed buffer
                t1 = timer()
                rueckgabe = WriteFile(Handle_Quelle, BUFFER, BytesRead, BytesWritten, IntPtr.Zero)
                t2 = timer()
                ' The run aborts only when WriteFile returns False and the written count also
                ' differs from the read count; a short write that still reports success is counted
                ' as done.
                If rueckgabe = False And BytesRead <> BytesWritten Then
                    MsgBox("Fehler beim schreiben 1" & vbNewLine & "BytesRead=" & BytesRead & vbNewLine & "BytesWritten=" & BytesWritten & vbNewLine & "Writefile rückmeldung= " & rueckgabe & vbNewLine & "Handle=" & Handle_Quelle & vbNewLine & "DLL ErrorCode= " & GetLastError())
                    CloseHandle(Handle_Quelle)
                    CloseHandle(Handle_Ziel)
                    Exit Sub
                Else
                    data_read += BytesRead
                    ' The rate is MB of this block over (t2 - t1) / 1000. For example, 8,225,280
                    ' bytes (about 7.84 MB) over a difference of 500 gives about 15.7. Zero
                    ' elapsed time skips the event to avoid dividing by zero.
                    If (t2 - t1) <> 0 Then
                        RaiseEvent refresh_22(Form1, data_read, data_max, CInt((BytesRead / 1024 / 1024 / ((t2 - t1) / 1000))), port)
                    End If

                End If
            Else
                MsgBox("Fehler beim schreiben 2" & vbNewLine & "BytesRead=" & BytesRead & vbNewLine & "BytesWritten=" & BytesWritten & vbNewLine & "Writefile rückmeldung= " & rueckgabe & vbNewLine & "Handle=" & Handle_Quelle & vbNewLine & "DLL ErrorCode= " & GetLastError())
                CloseHandle(Handle_Quelle)
                CloseHandle(Handle_Ziel)
                Exit Sub
            End If
            ploop = ploop - 1
        Loop
        ' The volume is dismounted and unlocked only after every cylinder has been written, and
        ' before its handle is closed.
        DismountVolume(Handle_Quelle)
        UnlockVolume(Handle_Quelle)
        CloseHandle(Handle_Quelle)
        CloseHandle(Handle_Ziel)
        RaiseEvent refresh_1(Me, 0, data_read, 0, "Finished")
        Exit Sub

' Any runtime error closes both handles and reports the error text through refresh_1, with the
' bytes written so far.
err_handler:
        CloseHandle(Handle_Quelle)
        CloseHandle(Handle_Ziel)
        RaiseEvent refresh_1(Me, 0, data_read, 0, "err=" & Err.Description)
    End Sub

    ''' <summary>
    ''' Opens nothing itself. It converts the handle passed as text back with CInt, asks the device
    ''' for its geometry and copies four fields into the ByRef outputs. The outputs are zeroed
    ''' first, so a failed IOCTL leaves cylinder = 0, which every caller checks.
    ''' </summary>
    Function Get_Disk_Geometry(ByVal h As String, ByRef cylinder As Long, ByRef trackszylinder As Long, ByRef sektorencylinder As Long, ByRef bytesektoren As Long)
        cylinder = 0
        trackszylinder = 0
        sektorencylinder = 0
        bytesektoren = 0

        Dim BytesReturned As Integer = 0
        Dim DriveGeometry As DISK_GEOMETRY = Nothing

        If DeviceIoControl(CInt(h), IOCTL_DISK_GET_DRIVE_GEOMETRY, IntPtr.Zero, 0, DriveGeometry, Marshal.SizeOf(DriveGeometry), BytesReturned, IntPtr.Zero) Then

            cylinder = DriveGeometry.Cylinders
            trackszylinder = DriveGeometry.TracksPerCylinder
            sektorencylinder = DriveGeometry.SectorsPerTrack
            bytesektoren = DriveGeometry.BytesPerSector
        End If
    End Function

    Sub IMG_lesen()
        ' Zu Beginn einmal die öffentlichen Deklarationen ansehen.
        Const INVALID_HANDLE_VALUE = -1
        Const OPEN_EXISTING = 3
        Dim Handle_Quelle, Handle_Ziel As Long
        Dim Antwort As Long
        Dim zaehler As Long = 0
        Dim BytesRead As Long
        Dim BytesWritten As Long
        Dim rueckgabe As Boolean
        Dim qlaufwerk As String
        Dim zlaufwerk As String
        Dim q_pfad As String
        Dim z_pfad As String
        Dim sektoren As Long
        Dim buffsize As Long
        Dim BUFFER() As Byte
        Dim ploop As Long
        Dim LoopStart As Long
        Dim ret As Long
        Dim data_read As Long = 0


        ' Laufwerksnamen kopieren.

        On Error GoTo err_handler


        LoopStart = 0
        buffsize = 0
        ret = 0
        q_pfad = (quelle)
        ' The drive path comes from quelle here, e.g. "E:\" gives "\\.\E:", and ziel is the image
        ' file.
        zlaufwerk = "\\.\" + Left(quelle, 2)
        z_pfad = (ziel)
        ReDim BUFFER(99)

        Handle_Quelle = CreateFile(zlaufwerk, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        ' Für Quelle: Handle ermitteln.
        If Handle_Quelle = INVALID_HANDLE_VALUE Then
            LOGprint("IMG Data Read Error: can not find Drive Handle")
            CloseHandle(Handle_Quelle)
            Exit Sub
        End If

        If LockVolume2(Handle_Quelle) = False Then
            LOGprint("IMG Data Read Error: can not protect Drive ")
            CloseHandle(Handle_Quelle)
            Exit Sub
        End If

        RaiseEvent refresh_1(Me, 0, 1, 0, "Analyce Drive")
        ' The handle is passed where a string is expected and converted back inside
        ' Get_Disk_Geometry. A zero cylinder count means the geometry query failed.
        Get_Disk_Geometry(Handle_Quelle, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)
        If geometry_zlinder = 0 Then
            LOGprint("IMG Data Read Error: can not read Drive Geometry")
            CloseHandle(Handle_Quelle)
            Exit Sub
        End If

        ' Any old image is deleted first because the file is then created with disposition 1
        ' (CREATE_NEW), which fails if the file exists.
        If IO.File.Exists(z_pfad) = True Then IO.File.Delete(z_pfad)

        ' Lade Handle des Zielimages.
        Handle_Ziel = CreateFile(z_pfad, GENERIC_WRITE, FILE_SHARE_WRITE, IntPtr.Zero, 1, 0, IntPtr.Zero)
        If Handle_Ziel = INVALID_HANDLE_VALUE Then
            LOGprint("IMG Data Read Error: can not find handle for destination drive")
            CloseHandle(Handle_Quelle)
            Exit Sub

        End If

        'wenn das Image neu ins imgpfad geschrieben werden soll, erst die headerdatei überschreiben
        'Die Headerdatei wurde als ersten 100 Bytes geschrieben
        For zaehler = 0 To 99
            BUFFER(zaehler) = 0
        Next zaehler
        ' Each field is written right-aligned inside its 10 bytes, last digit first, one digit
        ' value 0 to 9 per byte. For example, 16383 fills bytes 5 to 9 with 1,6,3,8,3 and leaves
        ' bytes 0 to 4 zero. A value must fit in 10 digits to stay inside its field.
        LoopStart = 9
        For zaehler = Len(geometry_zlinder.ToString()) To 1 Step -1
            BUFFER(LoopStart) = CByte(Mid(geometry_zlinder.ToString(), zaehler, 1))
            LoopStart = LoopStart - 1
        Next zaehler
        LoopStart = 19
        For zaehler = Len(geometry_trackzylinder.ToString()) To 1 Step -1
            BUFFER(LoopStart) = CByte(Mid(geometry_trackzylinder.ToString(), zaehler, 1))
            LoopStart = LoopStart - 1
        Next zaehler
        LoopStart = 29
        For zaehler = Len(geometry_sekttorencylinder.ToString()) To 1 Step -1
            BUFFER(LoopStart) = CByte(Mid(geometry_sekttorencylinder.ToString(), zaehler, 1))
            LoopStart = LoopStart - 1
        Next zaehler
        LoopStart = 39
        For zaehler = Len(geometry_bytesektoren.ToString()) To 1 Step -1
            BUFFER(LoopStart) = CByte(Mid(geometry_bytesektoren.ToString(), zaehler, 1))
            LoopStart = LoopStart - 1
        Next zaehler
        ' The header goes out before any data, so image data starts at offset 100, which is where
        ' img_schreiben expects it.
        rueckgabe = WriteFile(Handle_Ziel, BUFFER, BUFFER.Length, BytesWritten, IntPtr.Zero)

        ploop = geometry_zlinder
        buffsize = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        ' Expected total, e.g. 8,225,280 bytes per cylinder × 1000 cylinders = 8,225,280,000
        ' bytes. The variable is Long, so the product is not limited to 32 bits.
        Dim data_max As Long = buffsize * ploop
        ReDim BUFFER(geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren)
        'loop now the data/ cluster read

        'Cluster ploop werden zuerst kopiert.
        '1 Cluster = track/cyliner * sectors/track * bytes/sektor
        'jeweils einen ganzen Cluster kopieren.
        Dim rate As Single
        ' rate holds the start time, so each reported speed is the average over the whole run so
        ' far, not just the last block.
        rate = timer()
        ploop = ploop
        Do While ploop >= 1
            ' Cancellation is polled once per cylinder. img_stop = -1 unlocks and releases the
            ' drive and closes both files, leaving a partial image with the placeholder header.
            If img_stop = -1 Then
                DismountVolume(Handle_Quelle)
                UnlockVolume(Handle_Quelle)
                CloseHandle(Handle_Quelle)
                CloseHandle(Handle_Ziel)
                RaiseEvent refresh_1(Me, data_max, data_max, -2, "canceled")
                Exit Sub
            End If
            rueckgabe = ReadFile(Handle_Quelle, BUFFER, buffsize, BytesRead, IntPtr.Zero)

            ' A read that returns no bytes is treated as the end of readable data rather than an
            ' error, which lets drives shorter than their reported geometry still produce an
            ' image.
            If BytesRead > 0 Then
                rueckgabe = WriteFile(Handle_Ziel, BUFFER, BytesRead, BytesWritten, IntPtr.Zero)
                Dim rate2 As Single
                rate2 = timer()
                data_read = data_read + BytesRead
                If rate2 - rate <> 0 Then
                    ' Speed is total MB read over (now - start) / 1000, and the status text comes
                    ' from sprachdatei(80).
                    RaiseEvent refresh_1(Me, data_read, data_max, data_read / 1024 / 1024 / ((rate2 - rate) / 1000), sprachdatei(80))
                End If

                ' Aborts only when WriteFile returns False and the counts also differ.
                If rueckgabe = False And BytesRead <> BytesWritten Then
                    LOGprint("IMG Data Read Error: can not write all Data to destination drive")
                    RaiseEvent refresh_1(Me, data_max, data_max, -2, "error")
                    CloseHandle(Handle_Quelle)
                    CloseHandle(Handle_Ziel)

                    Exit Sub
                End If
            Else
                ' End-of-data branch. Both native handles are closed first so that the FileStream
                ' below can open the image file for writing without a sharing conflict.
                CloseHandle(Handle_Quelle)
                CloseHandle(Handle_Ziel)
                Handle_Quelle = 0
                Handle_Ziel = 0

                For zaehler = 0 To 99
                    BUFFER(zaehler) = 0
                Next zaehler

                ' The header is rewritten with geometry_zlinder - ploop, the cylinders read, as the
                ' cylinder count, so img_schreiben's loop runs over fewer cylinders than the drive
                ' reported.
                LoopStart = 9
                For zaehler = Len((geometry_zlinder - ploop).ToString()) To 1 Step -1
                    BUFFER(LoopStart) = CByte(Mid((geometry_zlinder - ploop).ToString(), zaehler, 1))
                    LoopStart = LoopStart - 1
                Next zaehler
                LoopStart = 19
                For zaehler = Len(geometry_trackzylinder.ToString()) To 1 Step -1
                    BUFFER(LoopStart) = CByte(Mid(geometry_trackzylinder.ToString(), zaehler, 1))
                    LoopStart = LoopStart - 1
                Next zaehler
                LoopStart = 29
                For zaehler = Len(geometry_sekttorencylinder.ToString()) To 1 Step -1
                    BUFFER(LoopStart) = CByte(Mid(geometry_sekttorencylinder.ToString(), zaehler, 1))
                    LoopStart = LoopStart - 1
                Next zaehler
                LoopStart = 39
                For zaehler = Len(geometry_bytesektoren.ToString()) To 1 Step -1
                    BUFFER(LoopStart) = CByte(Mid(geometry_bytesektoren.ToString(), zaehler, 1))
                    LoopStart = LoopStart - 1
                Next zaehler

                ' Opens the finished image, seeks to offset 0 and overwrites only the 100 header
                ' bytes, leaving the data after them untouched.
                Using fs As New System.IO.FileStream(z_pfad, IO.FileMode.Open)
                    fs.Seek(0, IO.SeekOrigin.Begin)
                    For zaehler = 0 To 99
                        fs.WriteByte(BUFFER(zaehler))
                    Next zaehler
                End Using
                ' Appends a plain-text summary of the geometry, the cylinders read and the byte
                ' totals to ucb.info under the Masterdaten folder. FreeFile supplies an unused
                ' file number.
                Dim ucb As Integer = FreeFile()
                FileOpen(ucb, contentpfad + "\Masterdaten\" + masterpfad + "ucb.info", OpenMode.Append)
                PrintLine(ucb, "cluster=" & CStr(geometry_zlinder))
                PrintLine(ucb, "tracks_cluster=" & CStr(geometry_trackzylinder))
                PrintLine(ucb, "sector_track=" & CStr(geometry_sekttorencylinder))
                PrintLine(ucb, "byte_sector=" & CStr(geometry_bytesektoren))
                PrintLine(ucb, "cluster_read=" & CStr(geometry_zlinder - ploop))
                PrintLine(ucb, "max data=" & CStr(data_max))
                PrintLine(ucb, "read data=" & CStr(data_read))
                FileClose(ucb)
                RaiseEvent refresh_1(Me, data_max, data_max, -2, "finished")
                Exit Sub
            End If
            ploop = ploop - 1
        Loop
        ' Normal completion: ploop has reached 0 here, so cluster_read equals the full cylinder
        ' count and the header written at the start stays valid.
        Dim ucb2 As Integer = FreeFile()
        FileOpen(ucb2, contentpfad + "\Masterdaten\" + masterpfad + "ucb.info", OpenMode.Append)
        PrintLine(ucb2, "cluster=" & CStr(geometry_zlinder))
        PrintLine(ucb2, "tracks_cluster=" & CStr(geometry_trackzylinder))
        PrintLine(ucb2, "sector_track=" & CStr(geometry_sekttorencylinder))
        PrintLine(ucb2, "byte_sector=" & CStr(geometry_bytesektoren))
        PrintLine(ucb2, "cluster_read=" & CStr(geometry_zlinder - ploop))
        PrintLine(ucb2, "max data=" & CStr(data_max))
        PrintLine(ucb2, "read data=" & CStr(data_read))
        FileClose(ucb2)
        RaiseEvent refresh_1(Me, data_max, data_max, -2, "finished")
        DismountVolume(Handle_Quelle)
        UnlockVolume(Handle_Quelle)
        CloseHandle(Handle_Quelle)
        CloseHandle(Handle_Ziel)
        Exit Sub

' Runtime errors close both handles, log the text and raise refresh_1 with -3 as speed.
err_handler:
        CloseHandle(Handle_Quelle)
        CloseHandle(Handle_Ziel)
        LOGprint("IMG Data Read Error: " + Err.Description)
        RaiseEvent refresh_1(Me, data_read, data_max, -3, "read error : " & Err.Description)
        'Beim Image-Brennmode vom Laufwerk/Diskette Imagedaten lesen und auf Datei sichern
    End Sub

    Public Sub stream_vorbereiten()
    End Sub

    Public Sub byte_schreiben()
    End Sub

    Public Sub DirektVerify()
        ' Zu Beginn einmal die öffentlichen Deklarationen ansehen.
        Const INVALID_HANDLE_VALUE = -1
        Const OPEN_EXISTING = 3
        Dim Handle_Quelle1, Handle_Quelle2 As Long
        Dim Antwort As Long
        Dim zaehler As Long = 0
        Dim bytesread1 As Long
        Dim bytesread2 As Long
        Dim BytesWritten1 As Long
        Dim BytesWritten2 As Long
        Dim rueckgabe1 As Boolean
        Dim rueckgabe2 As Boolean
        Dim qlaufwerk1 As String
        Dim qlaufwerk2 As String
        Dim q_pfad1 As String
        Dim q_pfad2 As String
        Dim t_bytesektoren As Long
        Dim t_geometry_zlinder As Long
        Dim t_geometry_trackzylinder As Long
        Dim t_geometry_sekttorencylinder As Long
        Dim buffsize1 As Long
        Dim buffsize2 As Long
        Dim BUFFER1() As Byte
        Dim BUFFER2() As Byte
        Dim ploop As Long
        Dim LoopStart As Long
        Dim g_data1 As Long
        Dim m_data1 As Long
        Dim g_data2 As Long
        Dim m_data2 As Long
        Dim m_sektor As Long
        Dim m_sektoren As Long
        Dim g_sektor As Long
        Dim fehlercount As Long = 0


        ' Laufwerksnamen kopieren.
        On Error GoTo err_handler
        Dim data_read As Long = 0
        ' Each drive path is built from the first two characters of quelle1 and quelle2, e.g.
        ' "G:\" gives "\\.\G:".
        qlaufwerk1 = "\\.\" + Left(quelle1, 2)
        q_pfad1 = (quelle1)
        qlaufwerk2 = "\\.\" + Left(quelle2, 2)
        q_pfad2 = (quelle2)

        ReDim BUFFER1(99)

        ' DirektVerify
        Handle_Quelle1 = CreateFile(qlaufwerk1, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        ' Für Quelle: Handle ermitteln.
        If Handle_Quelle1 = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für Quelle1 konnte nicht ermittelt werden")
            CloseHandle(Handle_Quelle1)
            Exit Sub
        End If

        If LockVolume2(Handle_Quelle1) = False Then
            MsgBox("Konnte Laufwerk1 nicht sperren")
            CloseHandle(Handle_Quelle1)
            Exit Sub
        End If
        ' The first drive's geometry goes into the shared primary fields and drives the loop count
        ' and block size below.
        Get_Disk_Geometry(Handle_Quelle1, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)
        If geometry_zlinder = 0 Then
            MsgBox("Geometrie1 konnte nicht ermittelt werden")
            CloseHandle(Handle_Quelle1)
            Exit Sub
        End If

        ReDim BUFFER2(99)

        ' DirektVerify
        Handle_Quelle2 = CreateFile(qlaufwerk2, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero)
        ' Für Quelle: Handle ermitteln.
        If Handle_Quelle2 = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für Quelle2 konnte nicht ermittelt werden")
            CloseHandle(Handle_Quelle1)
            CloseHandle(Handle_Quelle2)
            Exit Sub
        End If

        If LockVolume2(Handle_Quelle2) = False Then
            MsgBox("Konnte Laufwerk2 nicht sperren")
            CloseHandle(Handle_Quelle1)
            CloseHandle(Handle_Quelle2)
            Exit Sub
        End If
        Get_Disk_Geometry(Handle_Quelle2, geometry_zlinder2, geometry_trackzylinder2, geometry_sekttorencylinder2, geometry_bytesektoren2)
        If geometry_zlinder2 = 0 Then
            MsgBox("Geometrie2 konnte nicht ermittelt werden")
            CloseHandle(Handle_Quelle1)
            CloseHandle(Handle_Quelle2)
            Exit Sub
        End If
        'die Geometrieeigenschaften vergleichen
        If geometry_zlinder2 <> geometry_zlinder Then RaiseEvent refresh_4(Me, 0, CStr(geometry_zlinder), CStr(geometry_zlinder2), "Different Cylinder Geometry", 0)
        If geometry_trackzylinder2 <> geometry_trackzylinder Then RaiseEvent refresh_4(Me, 0, CStr(geometry_trackzylinder), CStr(geometry_trackzylinder2), "Different Track/Cylinder", 0)
        If geometry_sekttorencylinder2 <> geometry_sekttorencylinder Then RaiseEvent refresh_4(Me, 0, CStr(geometry_sekttorencylinder), CStr(geometry_sekttorencylinder2), "Different Sektor/Cylinder", 0)
        If geometry_bytesektoren2 <> geometry_bytesektoren Then RaiseEvent refresh_4(Me, 0, CStr(geometry_bytesektoren), CStr(geometry_bytesektoren2), "Different Byte/Sektor", 0)



        ' ploop and buffsize1 come from drive 1, and g_data1 is the progress total. Drive 2's
        ' block size and total are computed here but not used by the read loop.
        ploop = geometry_zlinder
        buffsize1 = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        g_data1 = buffsize1 * ploop
        ReDim BUFFER1(buffsize1)
        m_data1 = geometry_zlinder2
        buffsize2 = geometry_trackzylinder2 * geometry_sekttorencylinder2 * geometry_bytesektoren2
        g_data2 = buffsize2 * m_data1
        ReDim BUFFER2(buffsize2)

        ' Kopiervorbereitungen abgeschlossen, Kopieren :

        ' Daten lesen
        Dim i As Long
        'loop now the data/ cluster read
        ploop = ploop
        Do While ploop >= 1
            g_sektor = g_sektor + 1
            Dim t1 As Single
            Dim t2 As Single
            t1 = timer()
            rueckgabe1 = ReadFile(Handle_Quelle1, BUFFER1, buffsize1, bytesread1, IntPtr.Zero)
            ' Both reads request buffsize1 bytes, so byte i of each buffer refers to the same
            ' offset on both drives.
            rueckgabe2 = ReadFile(Handle_Quelle2, BUFFER2, buffsize1, bytesread2, IntPtr.Zero)

            ' Both reads must succeed and return data; otherwise the run stops with "Fehler beim
            ' lesen 2".
            If rueckgabe1 = True And bytesread1 <> 0 And rueckgabe2 = True And bytesread2 <> 0 Then
                t2 = timer()

                data_read = data_read + bytesread1
                If t2 - t1 <> 0 Then
                    RaiseEvent refresh_1(Me, data_read, g_data1, bytesread1 / 1024 / 1024 / ((t2 - t1) / 1000), "Read Data")
                End If
                'die BUFFER1-Bits mit den BUFFER2 vergleichen
                For i = 0 To buffsize1 - 1
                    ' The sector number is the absolute byte offset divided by the sector size.
                    ' For example, with 8,225,280-byte blocks and 512-byte sectors, byte i = 1000
                    ' of block g_sektor = 2 lies at offset 8,226,280, which is sector 16066.
                    If BUFFER1(i) <> BUFFER2(i) Then
                        fehlercount = fehlercount + 1
                        RaiseEvent refresh_4(Me, ((g_sektor - 1) * buffsize1 + i) \ geometry_bytesektoren, CStr(BUFFER1(i)), CStr(BUFFER2(i)), "Different Byte " & Chr(BUFFER1(i)) & " - " & Chr(BUFFER2(i)), fehlercount)
                    End If
                    ' The stop flag is checked after every byte, so a cancel takes effect within
                    ' the current block; both volumes are dismounted, unlocked and closed before
                    ' leaving.
                    If Modul_anabmeldung.threadstop = True Then ' wenn die Endetaste gedrückt wurde.
                        RaiseEvent refresh_1(Me, g_data1, g_data1, -2, "canceled")
                        DismountVolume(Handle_Quelle1)
                        UnlockVolume(Handle_Quelle1)
                        CloseHandle(Handle_Quelle1)
                        DismountVolume(Handle_Quelle2)
                        UnlockVolume(Handle_Quelle2)
                        CloseHandle(Handle_Quelle2)
                        Exit Sub
                    End If
                Next
                If rueckgabe1 = False And bytesread1 <> m_sektoren Then
                    MsgBox("Fehler beim lesen 1")
                    CloseHandle(Handle_Quelle1)
                    CloseHandle(Handle_Quelle2)
                    Exit Sub
                End If
            Else
                MsgBox("Fehler beim lesen 2")
                CloseHandle(Handle_Quelle1)
                CloseHandle(Handle_Quelle2)
                Exit Sub
            End If
            ploop = ploop - 1
        Loop
        DismountVolume(Handle_Quelle1)
        UnlockVolume(Handle_Quelle1)
        CloseHandle(Handle_Quelle1)
        DismountVolume(Handle_Quelle2)
        UnlockVolume(Handle_Quelle2)
        CloseHandle(Handle_Quelle2)

        ' Reported only after every cylinder of drive 1 has been compared; mismatches were already
        ' sent one by one through refresh_4.
        RaiseEvent refresh_1(Me, g_data1, g_data1, -2, "finished")
        Exit Sub
' Runtime errors close both drive handles, log the text and raise refresh_1 with -3 as speed.
err_handler:
        CloseHandle(Handle_Quelle1)
        CloseHandle(Handle_Quelle2)
        LOGprint("IMG Data Read Error: " + Err.Description)
        RaiseEvent refresh_1(Me, data_read, g_data1, -3, "read error : " & Err.Description)

    End Sub

    Public Function LOGprint(ByVal message As String)
        Dim loopover As Long = 0
        Dim x As Long

        On Error GoTo err_handler
' Appends the current timestamp followed directly by the message to log.txt in the startup folder,
' opened with shared access so other writers can append at the same time.
nochmal:
        x = FreeFile()
        FileOpen(x, Application.StartupPath + "\log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        PrintLine(x, Now & message)
        FileClose(x)
        Exit Function
' Each failure closes the file number and jumps back to nochmal. Giving up once loopover exceeds 5
' allows six attempts in all, after which the message is silently dropped.
err_handler:
        FileClose(x)
        loopover = loopover + 1
        If loopover > 5 Then Exit Function
        Resume nochmal
    End Function




End Class
