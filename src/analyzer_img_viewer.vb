' A Windows Forms tool for inspecting and copying a drive at the raw level. A timer picks up the
' drive letter and unlocks the buttons. The handlers open the volume with CreateFile, read its
' geometry through DeviceIoControl, and then do one of several jobs: copy the volume to test.img
' or back, save or restore the boot sector through temp\temp_b.img, decode the FAT boot sector and
' list the root directory, or browse, search and probe single sectors. Long image and verify jobs
' run on a background thread in a RAWmode_Port1 instance, whose events are marshalled back to the
' form. The geometry fields are shared and are refreshed by each operation, and later steps rely
' on their last values.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.Win32.SafeHandles
Imports System.Text
Public Class analyzer_img_viewer
    ''' <summary>
    ''' Public flag that Button6 sets to 1; no method in this class reads or resets it.
    ''' </summary>
    Public img_schreiben_status As Int32 = 0
    ''' <summary>
    ''' Cancel flag for sektorsuchen. Button11 and Button12 set it True before a search, and
    ''' Button13 clears it. The search loop checks it once per sector, so a stop takes effect at the
    ''' next sector.
    ''' </summary>
    Dim suchstatus As Boolean = True

    ''' <summary>
    ''' Win32 share, access and open values for CreateFile. Handles are kept in Long variables, so a
    ''' failed open is found by comparing the handle with INVALID_HANDLE_VALUE (-1).
    ''' </summary>
    Const FILE_SHARE_WRITE As Int32 = &H2
    Const FILE_SHARE_READ As Int32 = &H1
    Const GENERIC_WRITE As Int32 = &H40000000
    Const GENERIC_READ As Int32 = &H80000000
    Const OPEN_EXISTING As Int32 = 3
    Const INVALID_HANDLE_VALUE As Int32 = -1
    ''' <summary>
    ''' Standard FSCTL control codes for locking and dismounting a volume, with a lock timeout and a
    ''' retry count.
    ''' </summary>
    Const FSCTL_LOCK_VOLUME As Int32 = &H90018
    Const FSCTL_DISMOUNT_VOLUME As Int32 = &H90020
    Const LOCK_TIMEOUT As Int32 = 10000        ' Zeit in msk = 10 sec.
    Const LOCK_RETRIES As Int32 = 20

    ''' <summary>
    ''' Standard storage IOCTL codes for media removal, eject and load.
    ''' </summary>
    Const IOCTL_STORAGE_MEDIA_REMOVAL As Int32 = &H2D4804
    Const IOCTL_STORAGE_EJECT_MEDIA As Int32 = &H2D4808
    Const IOCTL_STORAGE_LOAD_MEDIA As Int32 = &H2D480C

    ''' <summary>
    ''' Further Win32 values for file creation, device type, IOCTL method/access and memory
    ''' allocation, kept as Int64.
    ''' </summary>
    Const CREATE_ALWAYS As Int64 = 2
    Const FILE_DEVICE_FILE_SYSTEM As Int64 = &H9
    Const METHOD_BUFFERED As Int64 = 0
    Const FILE_ANY_ACCESS As Int64 = 0
    Const MEM_COMMIT As Int64 = &H1000
    Const PAGE_READWRITE As Int64 = &H4
    Const CREATE_NEW As Int64 = 1
    Const LMEM_ZEROINIT As Int64 = &H40
    Const FILE_READ_ACCESS As Int64 = (&H1) ' file & pipe
    Const FILE_WRITE_ACCESS As Int64 = (&H2) ' file & pipe

    ''' <summary>
    ''' Copy of analycer_drive that Timer1_Tick keeps; it is set to an empty string when no drive is
    ''' connected.
    ''' </summary>
    Private prüflaufwerk As String
    Private prüflaufwerk2 As String
    ''' <summary>
    ''' Capacity of the drive from memorycheck_sub: first in bytes, then overwritten with whole
    ''' megabytes.
    ''' </summary>
    Private speicher As Int64
    ''' <summary>
    ''' Set once memorycheck_sub has run, so Timer1_Tick computes the capacity only on the first
    ''' tick that sees a drive.
    ''' </summary>
    Private memorycheck As Boolean = False
    ''' <summary>
    ''' Physical drive text and number from pysical_infos, plus the Get_PDI result and the four
    ''' cluster figures that memorycheck_sub multiplies.
    ''' </summary>
    Private P_drive As String
    Private ph_drive As Int32
    Private p_pdi As Boolean
    Private p_sektorenprocluster As Int64
    Private p_bytesprosektor As Int64
    Private p_freiecluster As Int64
    Private p_maxcluster As Int64
    Private sektor_copy As Int64

    ''' <summary>
    ''' Last geometry written by Get_Disk_Geometry. Every disk handler refreshes these, and
    ''' Button3_Click reads geometry_bytesektoren without refreshing it first.
    ''' </summary>
    Private geometry_zlinder As Int64
    Private geometry_trackzylinder As Int64
    Private geometry_sekttorencylinder As Int64
    Private geometry_bytesektoren As Int64
    Private analycer_drive As String

    ''' <summary>
    ''' Worker for image, write and verify jobs. Because it is WithEvents, assigning a new instance
    ''' moves the refresh_1 and refresh_4 handlers to that instance; the old one no longer reaches
    ''' this form.
    ''' </summary>
    Public WithEvents RAWimage1 As RAWmode_Port1
    ''' <summary>
    ''' The most recent background thread; IMG_schreiben_Tick polls its IsAlive to know when to
    ''' stop.
    ''' </summary>
    Dim mythread As System.Threading.Thread
    ''' <summary>
    ''' Takes a port number; IMG_schreiben_Tick multiplies the returned count by the bytes per
    ''' sector to show bytes written.
    ''' </summary>
    Private Declare Function GetWriteProgress Lib "oem_usb_support.dll" (ByVal Port As Int32) As Int32

    ''' <summary>
    ''' Standard IOCTL_DISK_GET_DRIVE_GEOMETRY (0x70000); its output is the DISK_GEOMETRY structure.
    ''' </summary>
    Const IOCTL_DISK_GET_DRIVE_GEOMETRY As Int32 = 458752

    ''' <summary>
    ''' Two SetupDiGetClassDevs overloads are declared; VB picks between them by argument type,
    ''' String or IntPtr for the enumerator.
    ''' </summary>
    Private Declare Function SetupDiGetClassDevs Lib "setupapi.dll" (ByRef classguid As System.Guid, ByVal enumerator As String, ByVal hwndparent As Int32, ByVal flag As Int32) As IntPtr

    <DllImport("oem_usb_support.dll", CharSet:=CharSet.Ansi)> _
    Private Shared Function Get_USB_Information2(ByVal update As Boolean, ByVal kommando As Int32, ByVal extra As Int32) As String
    End Function

    <DllImport("hid.dll", SetLastError:=True)> _
    Private Shared Sub HidD_GetHidGuid(ByRef HidGuid As System.Guid)
    End Sub

    Public Declare Function GetLastError Lib "kernel32" () As Int32

    <DllImport("hid.dll", SetLastError:=True)> _
    Private Shared Function HidD_GetNumInputBuffers(ByVal HidDeviceObject As SafeFileHandle, ByRef NumberBuffers As Int32) As Boolean
    End Function

    <DllImport("setupapi.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SetupDiGetClassDevs(ByRef ClassGuid As System.Guid, ByVal Enumerator As IntPtr, ByVal hwndParent As IntPtr, ByVal Flags As Int32) As IntPtr
    End Function

    ''' <summary>
    ''' The output buffer is declared ByRef as DISK_GEOMETRY, so the driver writes straight into the
    ''' structure. Get_Disk_Geometry passes Marshal.SizeOf of that structure as the buffer size.
    ''' </summary>
    Private Declare Function DeviceIoControl Lib "kernel32" (ByVal hDevice As Int32, ByVal dwIoControlCode As Int32, ByRef lpInBuffer As IntPtr, ByVal nInBufferSize As Int32, ByRef lpOutBuffer As DISK_GEOMETRY, ByVal nOutBufferSize As Int32, ByRef lpBytesReturned As Int32, ByVal lpOverlapped As IntPtr) As Int32

    ''' <summary>
    ''' Standard access-right bits for CreateFile.
    ''' </summary>
    Public Enum FILE_ACCESS_RIGHTS As Int32
        GENERIC_READ = &H80000000    'Read access
        GENERIC_WRITE = &H40000000   'Write access
    End Enum

    ''' <summary>
    ''' Standard CreateFile flag bits; these may be ORed together.
    ''' </summary>
    Public Enum FILE_FLAGS As Int32
        WriteThrough = &H80000000
        Overlapped = &H40000000
        NoBuffering = &H20000000
        RandomAccess = &H10000000
        SequentialScan = &H8000000
        DeleteOnClose = &H4000000
        BackupSemantics = &H2000000
        PosixSemantics = &H1000000
        OpenReparsePoint = &H200000
        OpenNoRecall = &H100000
    End Enum
    ''' <summary>
    ''' Runs on every Timer1 tick and keeps the UI in step with whether a drive letter is present.
    ''' The connected branch does not enable Button1 or Button3; those are enabled by the boot
    ''' sector steps (Button2, then Button3).
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim startzeit As Double
        Dim endzeit As Double
        startzeit = 0
        ' analycer_drive is the one source every disk routine in this form reads, so it is
        ' refreshed here on every tick.
        analycer_drive = anylycer_drive

        If analycer_drive <> "" Then
            TextBox1.Text = "connected : " & analycer_drive
            prüflaufwerk = analycer_drive

            Label11.Text = "Standby"
            Label11.ForeColor = Color.Green
            Label11.BackColor = Color.White

            Label19.Text = "Standby"
            Label19.ForeColor = Color.Green
            Label19.BackColor = Color.White
            Button2.Enabled = True
            TextBox1.Text = "connected : " & analycer_drive
            ' Capacity is read only once. memorycheck is not reset in the disconnected branch, so
            ' the figures stay from the first drive seen.
            If memorycheck = False Then
                memorycheck_sub()
            End If
            Button10.Enabled = True
            Button9.Enabled = True

            Button8.Enabled = True
            Button16.Enabled = True
            Button13.Enabled = True
            Button11.Enabled = True

            Button12.Enabled = True
        Else

            ' With no drive, every action button that touches the drive is disabled, so the
            ' handlers below are not reached with an empty analycer_drive.
            TextBox1.Text = "not connected"
            prüflaufwerk = ""
            Button7.Enabled = False
            Label11.Text = "No Drive"
            Label9.Text = "not connected"
            Label11.ForeColor = Color.Red
            Label11.BackColor = Color.White

            Label19.Text = "No Drive"
            Label9.Text = "not connected"
            Label19.ForeColor = Color.Red
            Label19.BackColor = Color.White
            Button1.Enabled = False
            Button5.Enabled = False

            Button3.Enabled = False

            Button2.Enabled = False
            Button10.Enabled = False
            Button9.Enabled = False

            Button8.Enabled = False

            Button16.Enabled = False
            Button13.Enabled = False
            Button11.Enabled = False

            Button12.Enabled = False
        End If


    End Sub
    ''' <summary>
    ''' Multiplies the cluster figures set by pysical_infos into bytes. Example: 8 sectors/cluster ×
    ''' 512 bytes × 1,000,000 clusters = 4,096,000,000 bytes, shown in TextBox11.
    ''' </summary>
    Private Sub memorycheck_sub()
        pysical_infos(analycer_drive)

        speicher = p_sektorenprocluster * p_bytesprosektor * p_maxcluster
        TextBox11.Text = speicher
        ' speicher is Int64, so the megabyte value is rounded to a whole number: 4,096,000,000 /
        ' 1024 / 1024 = 3906.25 is stored as 3906 and shown as "3906.00".
        speicher = speicher / 1024 / 1024
        TextBox12.Text = Format(speicher, "0.00")

        TextBox3.Text = p_bytesprosektor
        memorycheck = True

    End Sub
    ''' <summary>
    ''' Finds the physical drive number and cluster geometry for a drive letter. Any runtime error,
    ''' such as a non-numeric drive text, jumps to L0 and only shows a message, leaving the fields
    ''' as they were.
    ''' </summary>
    Private Sub pysical_infos(ByVal pfad As String)

        On Error GoTo L0

        ' Asc of the first character minus 65 turns an upper-case letter into an index: "E:" gives
        ' 69 − 65 = 4. The returned text is treated as a device path.
        P_drive = Get_USB_Information2(True, 6, Asc(pfad) - 65)
        ' Strips the device prefix so CInt sees only the number: "\\.\PhysicalDrive2" becomes "2",
        ' so ph_drive = 2.
        P_drive = Replace(P_drive, "\\.\PhysicalDrive", "")
        ph_drive = CInt(P_drive)

        ' Get_PDI receives the same letter index and the four p_ fields; memorycheck_sub
        ' multiplies those fields right after this returns.
        p_pdi = Get_PDI(Asc(pfad) - 65, p_sektorenprocluster, p_bytesprosektor, p_freiecluster, p_maxcluster)

        Exit Sub
L0:
        MsgBox("Überprüfen Sie Ihre Laufwerksauswahl")

    End Sub
    Private Sub analyzer_img_viewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    ''' <summary>
    ''' Clears ListBox1 and images analycer_drive into test.img in the working directory through
    ''' DiskImage1.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ListBox1.Items.Clear()
        DiskImage1(analycer_drive, "test.img")

    End Sub

    ''' <summary>
    ''' Copies a whole volume into a file. The file starts with a geometry header, followed by the
    ''' raw volume read one cylinder at a time. Only the first two characters of Source are used.
    ''' Errors raised at run time go to L0.
    ''' </summary>
    Public Sub DiskImage1(ByVal Source As String, ByVal Destination As String)
        Dim retval As Boolean
        Dim zieloffset As Integer
        Dim gesamtgeschrieben As Long
        gesamtgeschrieben = 0
        On Error GoTo L0

        Dim sp As Integer = 0

        Dim zielhandle As Long
        Dim ziellw As String
        Dim quellhandle As Long
        Dim quellw As String

        ' Keeps the drive letter and colon, e.g. "E:\" becomes "E:", giving the device path
        ' "\\.\E:".
        Source = Strings.Left(Source, 2)
        quellw = "\\.\" & Source

        ziellw = Source
        ziellw = Destination
        Dim geometrie As Byte()
        ReDim geometrie(0 To 99)
        ' Opens the volume for read and write with read/write sharing; the write access is needed
        ' for the lock that follows.
        quellhandle = CreateFile(quellw, GENERIC_READ Or GENERIC_WRITE, _
         FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, _
         OPEN_EXISTING, 0, 0)

        If quellhandle = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für Quelle konnte nicht ermittelt werden")

            CloseHandle(quellhandle)
            Exit Sub
        End If
        ' The copy proceeds only with the volume locked. On failure the handle is closed and
        ' nothing is written.
        If LockVolume2(quellhandle) = False Then
            MsgBox("Konnte Laufwerk nicht sperren")

            CloseHandle(quellhandle)
            Exit Sub

        End If

        ' Get_Disk_Geometry leaves cylinder at 0 when the IOCTL fails, so zero is the failure
        ' signal checked here.
        Get_Disk_Geometry(quellhandle, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)
        If geometry_zlinder = 0 Then
            MsgBox("Geometrie konnte nicht ermittelt werden")

            CloseHandle(quellhandle)

            Exit Sub
        End If

        ' An existing image is deleted first, because CREATE_NEW refuses to open a file that
        ' already exists.
        If File.Exists(ziellw) = True Then
            File.Delete(ziellw)
        End If
        zielhandle = CreateFile(ziellw, GENERIC_WRITE, FILE_SHARE_WRITE, 0, _
           CREATE_NEW, 0, 0)
        Dim bytesread As Long
        Dim byteswritten As Long
        If zielhandle = INVALID_HANDLE_VALUE Then
            Debug.Print("Handle für ziellaufwerk konnte nicht ermittelt werden")
            CloseHandle(quellhandle)
            Exit Sub
        End If

        Dim anzahl_geometrie As Int64
        Dim geo_auswertung As Long
        ' Clears the header so unused digit positions hold 0.
        For anzahl_geometrie = 0 To 99
            geometrie(anzahl_geometrie) = 0
        Next
        ' Each geometry value is written as decimal digits, right-aligned in a ten-byte field
        ' ending at index 9, 19, 29 or 39. Each byte holds the digit's value, not its character
        ' code. Example: 1020 cylinders gives bytes 6..9 = 1, 0, 2, 0.
        geo_auswertung = 9
        For anzahl_geometrie = Len(geometry_zlinder.ToString) To 1 Step -1


            geometrie(geo_auswertung) = Mid(geometry_zlinder.ToString, anzahl_geometrie, 1)
            geo_auswertung = geo_auswertung - 1

        Next
        geo_auswertung = 19
        For anzahl_geometrie = Len(geometry_trackzylinder.ToString) To 1 Step -1


            geometrie(geo_auswertung) = Mid(geometry_trackzylinder.ToString, anzahl_geometrie, 1)
            geo_auswertung = geo_auswertung - 1

        Next

        geo_auswertung = 29
        For anzahl_geometrie = Len(geometry_sekttorencylinder.ToString) To 1 Step -1


            geometrie(geo_auswertung) = Mid(geometry_sekttorencylinder.ToString, anzahl_geometrie, 1)
            geo_auswertung = geo_auswertung - 1

        Next

        geo_auswertung = 39
        For anzahl_geometrie = Len(geometry_bytesektoren.ToString) To 1 Step -1


            geometrie(geo_auswertung) = Mid(geometry_bytesektoren.ToString, anzahl_geometrie, 1)
            geo_auswertung = geo_auswertung - 1

        Next

        ' The count passed is UBound(geometrie) = 99, so the header takes the first 99 bytes of
        ' the file, and the volume data starts at offset 99.
        retval = WriteFile(zielhandle, geometrie, UBound(geometrie), byteswritten, IntPtr.Zero)

        Dim anzahl_zylinder As Int64
        anzahl_zylinder = geometry_zlinder
        Dim timer_exact As Single
        Dim timer_exact2 As Single

        Dim byte_pro_zylinder As Int64
        Dim zylinderarray As Byte()

        ' One read per cylinder. Example: 255 tracks × 63 sectors × 512 bytes = 8,225,280 bytes
        ' per read.
        byte_pro_zylinder = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
        ReDim zylinderarray(0 To byte_pro_zylinder)

        ' Counts down from the cylinder count, so the number of reads equals the number of
        ' cylinders. Each ReadFile continues at the current position of the volume handle.
        For anzahl_zylinder = anzahl_zylinder To 1 Step -1

            timer_exact = timer()
            retval = ReadFile(quellhandle, zylinderarray, byte_pro_zylinder, bytesread, IntPtr.Zero)
            If retval = True And bytesread <> 0 Then
                retval = WriteFile(zielhandle, zylinderarray, bytesread, byteswritten, IntPtr.Zero)



                timer_exact2 = timer()

                gesamtgeschrieben = gesamtgeschrieben + bytesread
                ' The time difference is divided by 1000 before dividing the megabytes by it.
                ' Example: 8,225,280 bytes ≈ 7.84 MB and a difference of 500 give 7.84 / 0.5 =
                ' 15.69 "MB/s". A zero difference is skipped to avoid dividing by zero.
                If timer_exact2 - timer_exact <> 0 Then

                    TextBox8.Text = Format(bytesread / 1024 / 1024 / ((timer_exact2 - timer_exact) / 1000), "0.00") & " MB/s schreiben"
                    TextBox8.Refresh()
                    TextBox9.Text = gesamtgeschrieben.ToString
                    TextBox9.Refresh()
                End If
                ' The copy is aborted only when WriteFile returned False and the byte counts also
                ' differ.
                If retval = False And bytesread <> byteswritten Then

                    MsgBox("Fehler beim lesen 1")
                    CloseHandle(quellhandle)
                    CloseHandle(zielhandle)
                    Exit Sub

                End If

            Else

                MsgBox("Fehler beim lesen 2")
                CloseHandle(quellhandle)
                CloseHandle(zielhandle)
                Exit Sub

            End If

        Next

        ' Dismounts while still holding the lock, then unlocks and closes, so the file system is
        ' remounted fresh on next access.
        DismountVolume(quellhandle)

        UnlockVolume(quellhandle)
        CloseHandle(quellhandle)
        CloseHandle(zielhandle)
        MsgBox("IMG Fertig")

        Exit Sub
L0:

        MsgBox("Error : " & Err.Description)

    End Sub

    ''' <summary>
    ''' Fills the four ByRef outputs from IOCTL_DISK_GET_DRIVE_GEOMETRY and mirrors them into
    ''' TextBox5, 6, 7 and 3. On failure all four stay 0, which callers test through cylinder.
    ''' </summary>
    Public Function Get_Disk_Geometry(ByVal h As String, ByRef cylinder As Int64, ByRef trackszylinder As Int64, ByRef sektorencylinder As Int64, ByRef bytesektoren As Int64)
        cylinder = 0
        trackszylinder = 0
        sektorencylinder = 0
        bytesektoren = 0
        Dim handle As IntPtr
        Dim hDevice As Int32
        Dim nullPtr As IntPtr = IntPtr.Zero
        Dim retLen As Int32 = 0
        Dim geometry As DISK_GEOMETRY
        geometry = New DISK_GEOMETRY()
        ' Callers pass a Long handle, which reaches this method as text and is converted back
        ' here: a handle 1234 becomes "1234" and then 1234 as Int32.
        hDevice = CType(h, Int32)
        ' A nonzero return means success; only then are the outputs and text boxes updated.
        If DeviceIoControl(hDevice, IOCTL_DISK_GET_DRIVE_GEOMETRY, nullPtr, 0, geometry, Marshal.SizeOf(geometry), retLen, IntPtr.Zero) <> 0 Then

            cylinder = geometry.Cylinders
            trackszylinder = geometry.TracksPerCylinder
            sektorencylinder = geometry.SectorsPerTrack
            bytesektoren = geometry.BytesPerSector

            TextBox5.Text = cylinder
            TextBox6.Text = trackszylinder
            TextBox7.Text = sektorencylinder
            TextBox3.Text = bytesektoren
        End If
    End Function


    ''' <summary>
    ''' Reads the start of the volume and lists the BIOS parameter block fields in ListBox1. If the
    ''' type text says FAT32, it also lists the FAT32 extended fields in ListBox2 and shows the
    ''' first root directory sector in ListBox4.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim quellw As String
        Dim analycer_drive_zweizeichen As String = Strings.Left(analycer_drive, 2)
        Dim bytesread As Long
        Dim adressbuch As Int64
        Dim retval As Boolean
        Dim quellhandle As Long
        Dim zieloffset As Int64
        quellhandle = 0
        adressbuch = 0
        Dim oem_flag As String = ""

        ListBox1.Items.Clear()
        ListBox2.Items.Clear()

        ' The volume is opened without a lock, since this path only reads.
        quellw = "\\.\" & analycer_drive_zweizeichen
        Dim ziellw As String
        ziellw = analycer_drive_zweizeichen
        quellhandle = CreateFile(quellw, GENERIC_READ Or GENERIC_WRITE, _
             FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, _
             OPEN_EXISTING, 0, 0)

        If quellhandle = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für Quelle konnte nicht ermittelt werden")

            CloseHandle(quellhandle)
        Else

            ' Stores the geometry in the shared fields. Button3_Click later reuses
            ' geometry_bytesektoren from here.
            Get_Disk_Geometry(quellhandle, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)

            If geometry_zlinder = 0 Then
                MsgBox("geometrie konnte nicht ermittelt werden")
                CloseHandle(quellhandle)

            Else

                Dim zielhandle As Long
                If zielhandle = INVALID_HANDLE_VALUE Then
                    Debug.Print("Handle für ziellaufwerk konnte nicht ermittelt werden")

                    CloseHandle(quellhandle)

                Else

                    Dim anzahl_zylinder As Int64
                    anzahl_zylinder = geometry_zlinder

                    Dim byte_pro_zylinder As Int64
                    Dim zylinderarray As Byte()

                    ' The read is one cylinder long, which covers the boot sector at offset 0 and
                    ' everything the offsets below index.
                    byte_pro_zylinder = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
                    ReDim zylinderarray(0 To byte_pro_zylinder)


                    ' Each branch inside the loop leaves it (Exit For or Exit Sub), so only the
                    ' first cylinder is ever read.
                    For anzahl_zylinder = anzahl_zylinder To 1 Step -1

                        retval = ReadFile(quellhandle, zylinderarray, byte_pro_zylinder, bytesread, IntPtr.Zero)
                        If retval = True And bytesread <> 0 Then
                            ListBox1.Items.Add("Read Bootsektor")

                            ListBox1.Items.Add(" ")
                            ' Each line shows the field name, its offset in hex (offset 11 is
                            ' shown as "B") and its raw bytes in file order.
                            adressbuch = 0

                            'x86 Code
                            ListBox1.Items.Add("x86 Code  " & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)) & " " & Hex(zylinderarray(adressbuch + 2)))
                            'OEM Name
                            adressbuch = 3

                            ListBox1.Items.Add("OEM Name  " & vbTab & Hex(adressbuch) & "  - " & Chr(zylinderarray(adressbuch)) & " " & Chr(zylinderarray(adressbuch + 1)) & " " & Chr(zylinderarray(adressbuch + 2)) & " " & Chr(zylinderarray(adressbuch + 3)) & " " & Chr(zylinderarray(adressbuch + 4)) & " " & Chr(zylinderarray(adressbuch + 5)) & " " & Chr(zylinderarray(adressbuch + 6)) & " " & Chr(zylinderarray(adressbuch + 7)))
                            adressbuch = 11
                            ListBox1.Items.Add("Bytes/Sekt." & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))
                            'Sektoren pro Cluster
                            adressbuch = 13
                            ListBox1.Items.Add("Sekt./Cluster" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)))
                            Dim sekt_p_cluster As Int64
                            ' A text of "&H" followed by hex digits converts to a number on
                            ' assignment, so byte 0x08 becomes 8 sectors per cluster.
                            sekt_p_cluster = "&H" & Hex(zylinderarray(adressbuch))
                            'reserved sektoren
                            adressbuch = 14
                            ListBox1.Items.Add("Reserved Sektors" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))
                            Dim reserved_sektoren As Int64
                            ' The two bytes are little-endian, so the high byte comes first in the
                            ' hex text. Padding keeps each byte at two digits: bytes 0x06, 0x01
                            ' give "&H0106" = 262, whereas "&H16" would give 22.
                            reserved_sektoren = "&H" & Hex(zylinderarray(adressbuch + 1)).PadLeft(2, "0"c) & Hex(zylinderarray(adressbuch)).PadLeft(2, "0"c)
                            'fat-kopien
                            adressbuch = 16
                            ListBox1.Items.Add("FAT Copies" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)))
                            Dim fatkopien As Int64
                            fatkopien = "&H" & Hex(zylinderarray(adressbuch))
                            'Direktories
                            adressbuch = 17
                            ListBox1.Items.Add("Directories" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))
                            'max Schektoren
                            adressbuch = 19
                            ListBox1.Items.Add("Max Sektors" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))
                            'media desr.
                            adressbuch = 21
                            ListBox1.Items.Add("Media Descriptor" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)))
                            'sektoren/Fat
                            adressbuch = 22
                            ListBox1.Items.Add("Sekt./FAT" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))

                            'sektoren/Track
                            adressbuch = 24
                            ListBox1.Items.Add("Sekt./Track" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))
                            'heads
                            adressbuch = 26
                            ListBox1.Items.Add("Heads       " & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))

                            'hidden sektoren
                            adressbuch = 28
                            ListBox1.Items.Add("Hidden Sektors" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)) & " " & Hex(zylinderarray(adressbuch + 2)) & " " & Hex(zylinderarray(adressbuch + 3)))
                            'large Sektoren
                            adressbuch = 32
                            ListBox1.Items.Add("max Sektors" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)) & " " & Hex(zylinderarray(adressbuch + 2)) & " " & Hex(zylinderarray(adressbuch + 3)))
                            'OEM Flag

                            adressbuch = 82
                            ' FAT32 boot sectors carry their type text at offset 82; the five
                            ' characters are compared with "FAT32" exactly.
                            If Chr(zylinderarray(adressbuch)) & "" & Chr(zylinderarray(adressbuch + 1)) & "" & Chr(zylinderarray(adressbuch + 2)) & "" & Chr(zylinderarray(adressbuch + 3)) & "" & Chr(zylinderarray(adressbuch + 4)) = "FAT32" Then
                                ListBox2.Items.Add("FAT32 Partition found")
                                ListBox2.Items.Add(" ")
                                oem_flag = "FAT32"
                            End If
                            If oem_flag = "" Then

                                ' FAT12 and FAT16 keep their type text at offset 54.
                                adressbuch = 54
                                If Chr(zylinderarray(adressbuch)) & "" & Chr(zylinderarray(adressbuch + 1)) & "" & Chr(zylinderarray(adressbuch + 2)) = "FAT" Then

                                    ListBox2.Items.Add(Chr(zylinderarray(adressbuch)) & " " & Chr(zylinderarray(adressbuch + 1)) & " " & Chr(zylinderarray(adressbuch + 2)) & " " & Chr(zylinderarray(adressbuch + 3)) & " " & Chr(zylinderarray(adressbuch + 4)) & " " & Chr(zylinderarray(adressbuch + 5)) & " " & Chr(zylinderarray(adressbuch + 6)) & " " & Chr(zylinderarray(adressbuch + 7)) & " Partition found")
                                    ListBox2.Items.Add(" ")
                                    oem_flag = "FAT"

                                End If

                            End If

                            ' Three outcomes: an unknown format stops here; FAT32 shows the
                            ' extended fields and the root directory; FAT12/16 shows only the line
                            ' already added.
                            If oem_flag = "" Then
                                ListBox2.Items.Add("Unknown Partition Format")
                                Exit For
                            ElseIf oem_flag = "FAT32" Then

                                'sektoren/Fat
                                adressbuch = 36
                                ListBox2.Items.Add("Sektors/FAT" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)) & " " & Hex(zylinderarray(adressbuch + 2)) & " " & Hex(zylinderarray(adressbuch + 3)))
                                Dim sektoren_pro_fat As Int64
                                ' Four little-endian bytes are joined high byte first: bytes 0xB0,
                                ' 0x1D, 0x00, 0x00 give "&H00001DB0" = 7600 sectors per FAT.
                                sektoren_pro_fat = "&H" & Hex(zylinderarray(adressbuch + 3)).PadLeft(2, "0"c) & Hex(zylinderarray(adressbuch + 2)).PadLeft(2, "0"c) & Hex(zylinderarray(adressbuch + 1)).PadLeft(2, "0"c) & Hex(zylinderarray(adressbuch + 0)).PadLeft(2, "0"c)
                                'FAT Flag
                                adressbuch = 40
                                ListBox2.Items.Add("FAT Falg    " & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))
                                'FAT version
                                adressbuch = 42
                                ListBox2.Items.Add("FAT Version" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))
                                'Root cluster
                                adressbuch = 44
                                ListBox2.Items.Add("Root Cluster" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)) & " " & Hex(zylinderarray(adressbuch + 2)) & " " & Hex(zylinderarray(adressbuch + 3)))
                                'FSInformation sektor
                                adressbuch = 48
                                ListBox2.Items.Add("FS Sektor" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))
                                'Sektor der Bootkopie
                                adressbuch = 50
                                ListBox2.Items.Add("Sekt Bootcopy" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))
                                'reserved
                                adressbuch = 52

                                ListBox2.Items.Add("Reserved")

                                'Physical BIOS Drive
                                adressbuch = 64
                                ListBox2.Items.Add("Phys.BIOS Drive" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)))
                                'Reserved 
                                adressbuch = 65
                                ListBox2.Items.Add("Reserved")
                                'Bootsignatur im folgenden sektor
                                adressbuch = 66
                                ListBox2.Items.Add("Bootsignatur" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)))

                                'System ID
                                adressbuch = 67
                                ListBox2.Items.Add("System ID" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)) & " " & Hex(zylinderarray(adressbuch + 2)) & " " & Hex(zylinderarray(adressbuch + 3)))
                                ' Shows the four serial bytes again in reverse order as two hex
                                ' groups, high pair first.
                                ListBox2.Items.Add("System ID  lesbar:       " & Hex(zylinderarray(adressbuch + 3)) & Hex(zylinderarray(adressbuch + 2)) & " - " & Hex(zylinderarray(adressbuch + 1)) & Hex(zylinderarray(adressbuch)))
                                'System Name
                                adressbuch = 71
                                ListBox2.Items.Add("Systemname" & vbTab & Hex(adressbuch) & "  - " & Chr(zylinderarray(adressbuch)) & " " & Chr(zylinderarray(adressbuch + 1)) & " " & Chr(zylinderarray(adressbuch + 2)) & " " & Chr(zylinderarray(adressbuch + 3)) & " " & Chr(zylinderarray(adressbuch + 4)) & " " & Chr(zylinderarray(adressbuch + 5)) & " " & Chr(zylinderarray(adressbuch + 6)) & " " & Chr(zylinderarray(adressbuch + 7)) & " " & Chr(zylinderarray(adressbuch + 8)) & " " & Chr(zylinderarray(adressbuch + 9)) & " " & Chr(zylinderarray(adressbuch + 10)))
                                'FAT version
                                adressbuch = 82
                                ListBox2.Items.Add("FAT Version" & vbTab & Hex(adressbuch) & "  - " & Chr(zylinderarray(adressbuch)) & " " & Chr(zylinderarray(adressbuch + 1)) & " " & Chr(zylinderarray(adressbuch + 2)) & " " & Chr(zylinderarray(adressbuch + 3)) & " " & Chr(zylinderarray(adressbuch + 4)) & " " & Chr(zylinderarray(adressbuch + 5)) & " " & Chr(zylinderarray(adressbuch + 6)) & " " & Chr(zylinderarray(adressbuch + 7)))
                                'x86 Code
                                adressbuch = 90
                                ListBox2.Items.Add("x86 Code   ")

                                'Boot Signatur
                                adressbuch = 510
                                ListBox2.Items.Add("Boot Signatur" & vbTab & Hex(adressbuch) & "  - " & Hex(zylinderarray(adressbuch)) & " " & Hex(zylinderarray(adressbuch + 1)))

                                Dim position As Long
                                ' The first sector after the reserved area and all FAT copies.
                                ' Example: 7600 × 2 + 32 = 15,232. This is where the FAT32 data
                                ' region, and so cluster 2, begins.
                                position = sektoren_pro_fat * fatkopien + reserved_sektoren

                                stammverzeichnis_anzeigen(position)
                            Else

                            End If
                            ' Enabled for both FAT and FAT32 results, so the boot sector can then
                            ' be saved with Button3.
                            Button3.Enabled = True
                            Exit For
                        Else

                            MsgBox("Fehler beim lesen 2")
                            CloseHandle(quellhandle)

                            Exit Sub
                        End If
                    Next


                    DismountVolume(quellhandle)

                    CloseHandle(quellhandle)
                    Debug.Print("Fertig")


                End If

            End If


        End If


    End Sub

    ''' <summary>
    ''' Writes test.img onto the volume one cylinder-sized chunk at a time. The volume is locked
    ''' before writing, then dismounted and unlocked afterwards. Runtime errors jump to L0.
    ''' </summary>
    Private Sub Button32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Dim retval As Boolean
        Dim zieloffset As Integer

        On Error GoTo L0

        Dim sp As Integer = 0

        Dim zielhandle As Long
        Dim ziellw As String = "test.img"
        Dim quellhandle As Long
        Dim quellw As String
        quellw = "\\.\" & Strings.Left(analycer_drive, 2)

        ' The volume is the destination here, so its handle is kept in zielhandle.
        zielhandle = CreateFile(quellw, GENERIC_READ Or GENERIC_WRITE, _
         FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, _
         OPEN_EXISTING, 0, 0)

        quellw = ziellw

        If zielhandle = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für ziel konnte nicht ermittelt werden")

            CloseHandle(zielhandle)
            Exit Sub
        End If
        ' Writing raw sectors needs the volume locked; without the lock the handle is closed and
        ' nothing is written.
        If LockVolume2(zielhandle) = False Then
            MsgBox("Konnte Laufwerk nicht sperren")

            CloseHandle(zielhandle)
            Exit Sub

        End If


        Get_Disk_Geometry(zielhandle, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)
        If geometry_zlinder = 0 Then
            MsgBox("Geometrie konnte nicht ermittelt werden")

            CloseHandle(zielhandle)

            Exit Sub
        End If

        ' With no test.img present, only a message is shown and the volume handle stays open.
        If File.Exists(ziellw) = False Then
            MsgBox("Kein IMG vorhanden")

        Else
            quellhandle = CreateFile(ziellw, GENERIC_READ, _
                        FILE_SHARE_READ, 0, _
                        OPEN_EXISTING, 0, 0)
            Dim bytesread As Long
            Dim byteswritten As Long
            If quellhandle = INVALID_HANDLE_VALUE Then
                Debug.Print("Handle für img konnte nicht ermittelt werden")

                CloseHandle(zielhandle)
                Exit Sub
            End If
            Dim anzahl_zylinder As Int64
            anzahl_zylinder = geometry_zlinder
            Dim timer_exact As Single
            Dim timer_exact2 As Single
            Dim gesamtgeschrieben As Long
            gesamtgeschrieben = 0
            Dim byte_pro_zylinder As Int64
            Dim zylinderarray As Byte()

            byte_pro_zylinder = geometry_trackzylinder * geometry_sekttorencylinder * geometry_bytesektoren
            ReDim zylinderarray(0 To byte_pro_zylinder)


            ' The number of chunks is the cylinder count of the target volume. Each chunk read
            ' from the image is written back with the count actually read.
            For anzahl_zylinder = anzahl_zylinder To 1 Step -1

                timer_exact = timer()
                retval = ReadFile(quellhandle, zylinderarray, byte_pro_zylinder, bytesread, IntPtr.Zero)
                timer_exact2 = timer()
                If retval = True And bytesread <> 0 Then
                    ' The timer is restarted after the read, so the speed shown covers only the
                    ' write.
                    timer_exact = timer()
                    retval = WriteFile(zielhandle, zylinderarray, bytesread, byteswritten, IntPtr.Zero)

                    timer_exact2 = timer()
                    gesamtgeschrieben = gesamtgeschrieben + bytesread
                    If timer_exact2 - timer_exact <> 0 Then

                        TextBox8.Text = Format(bytesread / 1024 / 1024 / ((timer_exact2 - timer_exact) / 1000), "0.00") & " MB/s schreiben"
                        TextBox8.Refresh()
                        TextBox9.Text = gesamtgeschrieben.ToString
                        TextBox9.Refresh()
                    End If
                    ' The write is aborted only when WriteFile returned False and the byte counts
                    ' also differ. The message includes the counts, the handle and GetLastError.
                    If retval = False And bytesread <> byteswritten Then

                        MsgBox("Fehler beim schreiben 1" & vbCrLf & "BytesRead=" & bytesread & vbCrLf & "BytesWritten=" & byteswritten & vbCrLf & "Writefile rückmeldung= " & CStr(retval) & vbCrLf & "Handle=" & zielhandle & vbCrLf & "DLL ErrorCode= " & GetLastError())
                        CloseHandle(zielhandle)

                        CloseHandle(quellhandle)
                        Exit Sub

                    End If

                Else

                    MsgBox("Fehler beim schreiben 2" & vbCrLf & "BytesRead=" & bytesread & vbCrLf & "BytesWritten=" & byteswritten & vbCrLf & "Writefile rückmeldung= " & CStr(retval) & vbCrLf & "Handle=" & zielhandle & vbCrLf & "DLL ErrorCode= " & GetLastError())
                    CloseHandle(zielhandle)


                    CloseHandle(quellhandle)
                    Exit Sub

                End If

            Next

            ' Dismounts before unlocking, so the file system rereads the new contents on next
            ' access.
            DismountVolume(zielhandle)

            UnlockVolume(zielhandle)
            CloseHandle(zielhandle)

            CloseHandle(quellhandle)
            MsgBox("IMG Fertig")

        End If



        Exit Sub
L0:

        MsgBox("Error : " & Err.Description)
    End Sub

    ''' <summary>
    ''' Saves the first sector of the volume to temp\temp_b.img. Get_Disk_Geometry is not called
    ''' here, so the sector size comes from the last geometry read; Button3 is enabled only after
    ''' Button2_Click has read it.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim retval As Boolean
        Dim zieloffset As Integer

        On Error GoTo L0
        Dim ziel As String
        ziel = analycer_drive

        ' The temp folder is relative to the working directory and is created on first use.
        If System.IO.Directory.Exists("temp") = False Then


            System.IO.Directory.CreateDirectory("temp")
        End If
        Dim ziellw As String
        ziellw = "temp\temp_b.img"

        Dim sp As Integer = 0

        Dim ziel_zwei_zeichen As String
        Dim zielhandle As Long
        Dim quellhandle As Long
        Dim quellw As String
        Dim gesamtgeschrieben As Long
        gesamtgeschrieben = 0
        ziel_zwei_zeichen = Strings.Left(ziel, 2)
        quellw = "\\.\" & ziel_zwei_zeichen
        ziellw = ziellw
        quellhandle = CreateFile(quellw, GENERIC_READ Or GENERIC_WRITE, _
                 FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, _
                 OPEN_EXISTING, 0, 0)

        If quellhandle = INVALID_HANDLE_VALUE Then

            MsgBox("Handle für Quelle konnte nicht ermittelt werden")

            CloseHandle(quellhandle)
            Exit Sub

        End If
        ' Deletes any earlier save because CREATE_NEW fails if the file exists.
        If File.Exists(ziellw) = True Then
            File.Delete(ziellw)
        End If
        zielhandle = CreateFile(ziellw, GENERIC_WRITE, FILE_SHARE_WRITE, 0, _
               CREATE_NEW, 0, 0)


        If zielhandle = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für ziellaufwerk konnte nicht ermittelt werden")


            CloseHandle(quellhandle)
            Exit Sub


        End If
        Dim bytesread As Long
        Dim byteswritten As Long
        Dim bytes_pro_sektor As Int64

        bytes_pro_sektor = geometry_bytesektoren

        Dim anzahl_sektoren As Int64
        Dim sektorenarray As Byte()

        ' The buffer has one element more than the sector size; the read fills exactly
        ' bytes_pro_sektor, e.g. 512 bytes.
        ReDim sektorenarray(0 To bytes_pro_sektor)


        Dim anzahl_zylinder2 As Int64



        ' 1 To 1 runs once, so exactly one sector from offset 0 is copied.
        For anzahl_zylinder2 = 1 To 1 Step -1

            retval = ReadFile(quellhandle, sektorenarray, bytes_pro_sektor, bytesread, IntPtr.Zero)

            If retval = True And bytesread <> 0 Then

                retval = WriteFile(zielhandle, sektorenarray, bytesread, byteswritten, IntPtr.Zero)


                gesamtgeschrieben = gesamtgeschrieben + bytesread
                If retval = False And bytesread <> byteswritten Then

                    MsgBox("Fehler beim lesen 1")
                    CloseHandle(quellhandle)

                    CloseHandle(zielhandle)
                    Exit Sub

                End If


            Else

                MsgBox("Fehler beim lesen 2")
                CloseHandle(quellhandle)

                CloseHandle(zielhandle)
                Exit Sub

            End If

        Next

        DismountVolume(quellhandle)
        CloseHandle(quellhandle)
        CloseHandle(zielhandle)
        MsgBox("Boot Sector was read")
        ' Unlocks the restore button now that temp\temp_b.img exists.
        Button1.Enabled = True


        Exit Sub
L0:

        MsgBox("Error : " & Err.Description)
    End Sub
    ''' <summary>
    ''' Progress event from the worker thread: sets the status text, a progress bar in MB, and the
    ''' speed.
    ''' </summary>
    Private Sub RAWimage1_refresh_1(ByVal obj As Object, ByVal ist As Long, ByVal soll As Long, ByVal speed As Double, ByVal status As String) Handles RAWimage1.refresh_1
        ' Events come from the worker thread, so the handler re-invokes itself on the UI thread
        ' before touching controls.
        If InvokeRequired Then Invoke(New RAWmode_Port1.refresh_1EventHandler(AddressOf RAWimage1_refresh_1), obj, ist, soll, speed, status) : Exit Sub
        TextBox9.Text = status


        ' Both values are in bytes and are scaled to MB. Example: ist 52,428,800 of soll
        ' 104,857,600 gives 50 of 100. Maximum is set before Value so Value never exceeds the old
        ' Maximum. When ist reaches soll the bar is left as it was.
        If ist < soll Then

            ProgressBar1.Maximum = soll / 1024 / 1024
            ProgressBar1.Value = ist / 1024 / 1024

        End If
        ' A speed of -1 or below leaves the last speed shown.
        If speed > -1 Then
            TextBox8.Text = Format(speed, "0.00")
        End If
    End Sub


    ''' <summary>
    ''' Only raises the public flag; the thread is not touched here.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        img_schreiben_status = 1
    End Sub

    ''' <summary>
    ''' Read RAW IMG: reads the volume of the drive at port 1 with RAWimage1.IMG_lesen into test.img.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Clears img_stop before the worker starts, so a stop left over from an earlier run does
        ' not end this one.
        img_stop = 0
        ' Each click creates a fresh worker. Any earlier thread keeps running, but its events no
        ' longer reach this form.
        RAWimage1 = New RAWmode_Port1
        RAWimage1.quelle = analycer_drive
        RAWimage1.ziel = "test.img"
        mythread = New System.Threading.Thread(AddressOf RAWimage1.IMG_lesen)
        mythread.Start()
    End Sub

    ''' <summary>
    ''' Write RAW IMG: writes test.img with RAWimage1.img_schreiben onto the volume at port 1;
    ''' IMG_schreiben shows the progress.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The same fields as Button7 but with source and target swapped. Port "1" tells the worker
        ' which port to write to.
        RAWimage1 = New RAWmode_Port1
        RAWimage1.quelle = "test.img"
        RAWimage1.ziel = analycer_drive
        RAWimage1.port = "1"
        mythread = New System.Threading.Thread(AddressOf RAWimage1.img_schreiben)
        mythread.Start()
        ' Starts polling progress; IMG_schreiben_Tick turns itself off when the thread ends.
        IMG_schreiben.Enabled = True
    End Sub

    Private Sub IMG_schreiben_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IMG_schreiben.Tick
        ' The bytes written to port 1, until img_schreiben is done.
        If mythread.IsAlive = True Then
            ' The count from port 1 is multiplied by p_bytesprosektor from memorycheck_sub.
            ' Example: 20,000 × 512 = 10,240,000 bytes. p_bytesprosektor is 0 until
            ' memorycheck_sub has run.
            TextBox9.Text = CLng(GetWriteProgress(1)) * p_bytesprosektor
        Else
            IMG_schreiben.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Verify start: compares the volumes at port 1 and port 2 with RAWimage1.DirektVerify;
    ''' each difference comes through refresh_4 into ListBox5; cancel (Button15) sets threadstop.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        ' Clears the previous results and count; the worker fills them again through refresh_4.
        ListBox5.Items.Clear()
        Label25.Text = "--"
        ' Resets the shared stop flag that Button15 sets, so a cancel from an earlier run does not
        ' stop this one.
        threadstop = False
        RAWimage1 = New RAWmode_Port1
        RAWimage1.quelle1 = analycer_drive
        ' The second volume comes from a text box on another form.
        RAWimage1.quelle2 = Form1_10_Port.TextBox5.Text
        mythread = New System.Threading.Thread(AddressOf RAWimage1.DirektVerify)
        mythread.Start()
    End Sub

    ''' <summary>
    ''' Also handles Button3.Click alongside Button3_Click; it has no effect.
    ''' </summary>
    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

    End Sub

    ''' <summary>
    ''' Writes the saved boot sector from temp\temp_b.img back to offset 0 of the volume. The volume
    ''' is locked first, then dismounted and unlocked. Runtime errors go to L0.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim retval As Boolean
        Dim zieloffset As Integer

        On Error GoTo L0
        Dim ziel As String = analycer_drive
        ' Without a saved file, it stops before opening the volume.
        If File.Exists("temp\temp_b.img") = False Then
            MsgBox("No Bootsector saved to write")

            Exit Sub

        End If
        Dim ziellw As String = "temp\temp_b.img"

        Dim sp As Integer = 0

        Dim ziel_zwei_zeichen As String
        Dim zielhandle As Long
        Dim quellhandle As Long
        Dim quellw As String
        Dim gesamtgeschrieben As Long
        gesamtgeschrieben = 0
        ziel_zwei_zeichen = Strings.Left(ziel, 2)
        quellw = "\\.\" & ziel_zwei_zeichen
        ziellw = ziellw

        zielhandle = CreateFile(quellw, GENERIC_READ Or GENERIC_WRITE, _
         FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, _
         OPEN_EXISTING, 0, 0)

        If zielhandle = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für ziel konnte nicht ermittelt werden")

            CloseHandle(zielhandle)
            Exit Sub
        End If
        ' Raw writes need the volume locked; otherwise the handle is closed and nothing is
        ' written.
        If LockVolume2(zielhandle) = False Then
            MsgBox("Konnte Laufwerk nicht sperren")

            CloseHandle(zielhandle)

            Exit Sub

        End If


        ' Refreshes the shared geometry; the sector size for the write is taken from it.
        Get_Disk_Geometry(zielhandle, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)


        quellhandle = CreateFile(ziellw, GENERIC_READ, _
         FILE_SHARE_READ, 0, _
         OPEN_EXISTING, 0, 0)


        If quellhandle = INVALID_HANDLE_VALUE Then
            Debug.Print("Handle für img konnte nicht ermittelt werden")

            CloseHandle(zielhandle)
            Exit Sub
        End If

        Dim bytesread As Long
        Dim byteswritten As Long
        Dim bytes_pro_sektor As Int64

        bytes_pro_sektor = geometry_bytesektoren

        Dim anzahl_sektoren As Int64
        Dim sektorenarray As Byte()

        ReDim sektorenarray(0 To bytes_pro_sektor)


        Dim anzahl_zylinder2 As Int64



        ' Runs once, so only the first sector of the file is written, at the volume's start.
        For anzahl_zylinder2 = 1 To 1 Step -1

            retval = ReadFile(quellhandle, sektorenarray, bytes_pro_sektor, bytesread, IntPtr.Zero)

            If retval = True And bytesread <> 0 Then

                retval = WriteFile(zielhandle, sektorenarray, bytesread, byteswritten, IntPtr.Zero)


                If retval = False And bytesread <> byteswritten Then

                    MsgBox("Fehler beim schreiben, es wurden nicht alle Bytes geschrieben" & vbCrLf & "BytesRead=" & bytesread & vbCrLf & "BytesWritten=" & byteswritten & vbCrLf & "Writefile rückmeldung= " & CStr(retval) & vbCrLf & "Handle=" & zielhandle & vbCrLf & "DLL ErrorCode= " & GetLastError())

                    CloseHandle(zielhandle)

                    CloseHandle(quellhandle)
                    Exit Sub

                End If


            Else

                MsgBox("Fehler beim schreiben, es konnten nicht alle Bytes vom Masterfiole gelesen werden" & vbCrLf & "BytesRead=" & bytesread & vbCrLf & "BytesWritten=" & byteswritten & vbCrLf & "Writefile rückmeldung= " & CStr(retval) & vbCrLf & "Handle=" & zielhandle & vbCrLf & "DLL ErrorCode= " & GetLastError())
                CloseHandle(zielhandle)

                CloseHandle(quellhandle)

                Exit Sub

            End If

        Next

        ' Dismounting makes the file system reread the new boot sector on next access.
        DismountVolume(zielhandle)

        UnlockVolume(zielhandle)
        CloseHandle(zielhandle)
        CloseHandle(quellhandle)
        MsgBox("Bootsector was successfully written")


        Exit Sub
L0:

        MsgBox("Error : " & Err.Description)
    End Sub

    ''' <summary>
    ''' Shows the sector whose number is in TextBox2.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        sektorlesen()

    End Sub
    ''' <summary>
    ''' Reads the one sector named in TextBox2 and lists each byte as address, decimal value and
    ''' character. Non-numeric input raises an error that jumps to L0.
    ''' </summary>
    Private Sub sektorlesen()

        Dim retval As Boolean
        Dim zieloffset As Int64

        On Error GoTo L0
        Dim ziel As String
        ziel = analycer_drive

        If System.IO.Directory.Exists("temp") = False Then


            System.IO.Directory.CreateDirectory("temp")
        End If
        Dim ziellw As String
        ziellw = "temp\temp_b.img"

        Dim sp As Integer = 0

        Dim ziel_zwei_zeichen As String
        Dim zielhandle As Long
        Dim quellhandle As Long
        Dim quellw As String
        Dim gesamtgeschrieben As Long
        gesamtgeschrieben = 0
        ziel_zwei_zeichen = Strings.Left(ziel, 2)
        quellw = "\\.\" & ziel_zwei_zeichen
        ziellw = ziellw

        quellhandle = CreateFile(quellw, GENERIC_READ Or GENERIC_WRITE, _
         FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, _
         OPEN_EXISTING, 0, 0)

        If quellhandle = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für Quelle konnte nicht ermittelt werden")

            CloseHandle(quellhandle)
            Exit Sub
        End If
        Get_Disk_Geometry(quellhandle, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)





        Dim bytesread As Long
        Dim byteswritten As Long
        Dim bytes_pro_sektor As Int64

        bytes_pro_sektor = geometry_bytesektoren

        Dim anzahl_sektoren As Int64
        Dim sektorenarray As Byte()

        ReDim sektorenarray(0 To bytes_pro_sektor)


        Dim zielseektorbyte As Int64
        ' Moves from the volume start to sector × sector size: sector 3 with 512 bytes gives
        ' offset 1536.
        zielseektorbyte = SetFilePointer(quellhandle, CType(TextBox2.Text, Int64) * geometry_bytesektoren, 0, 0)
        retval = ReadFile(quellhandle, sektorenarray, bytes_pro_sektor, bytesread, IntPtr.Zero)

        If retval = True And bytesread <> 0 Then
            ListBox3.Items.Clear()
            ListBox3.Items.Add("Adr/Bin" & vbTab & "Val./Bin" & vbTab & "Val./ASCII")
            ' Lists one line per byte read. The address column is the absolute byte offset, e.g.
            ' sector 3 starts at "1536". Format pads it to at least four digits.
            For anzahl_sektoren = 0 To UBound(sektorenarray) - 1
                ListBox3.Items.Add(Format(CType(TextBox2.Text, Int64) * geometry_bytesektoren + anzahl_sektoren, "0000") & vbTab & sektorenarray(anzahl_sektoren) & vbTab & Chr(sektorenarray(anzahl_sektoren)))


            Next


        Else

            MsgBox("Fehler beim lesen 2")
            CloseHandle(quellhandle)

            CloseHandle(zielhandle)
            Exit Sub

        End If

        ' Dismounts the volume after reading, as the other single-sector readers do.
        DismountVolume(quellhandle)

        CloseHandle(quellhandle)

        Exit Sub
L0:

        MsgBox("Error : " & Err.Description)
    End Sub

    ''' <summary>
    ''' Steps one sector forward and shows it.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        TextBox2.Text = CLng(TextBox2.Text) + 1
        sektorlesen()
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' Steps back but not below 0: from "0" the text becomes -1 and is reset to 0.
        TextBox2.Text = CLng(TextBox2.Text) - 1
        If CLng(TextBox2.Text) < 0 Then
            TextBox2.Text = 0
        End If
        sektorlesen()
    End Sub

    ''' <summary>
    ''' Starts a new search at sector 0.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        suchstatus = True
        TextBox2.Text = 0
        sektorsuchen()
    End Sub

    ''' <summary>
    ''' Resumes searching after the last hit; TextBox2 holds the sector where the previous search
    ''' stopped.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        suchstatus = True
        TextBox2.Text = CLng(TextBox2.Text) + 1
        sektorsuchen()
    End Sub
    ''' <summary>
    ''' Searches sectors from the number in TextBox2 to the last sector for the text in TextBox4,
    ''' and shows the first sector that contains it. There is no On Error here, so runtime errors
    ''' reach the calling click handler.
    ''' </summary>
    Private Sub sektorsuchen()

        Dim retval As Boolean
        Dim zieloffset As Int64

        Dim ziel As String
        ziel = analycer_drive

        If System.IO.Directory.Exists("temp") = False Then


            System.IO.Directory.CreateDirectory("temp")
        End If
        Dim ziellw As String
        ziellw = "temp\temp_b.img"

        Dim sp As Integer = 0

        Dim such_suchbyte As Int64

        Dim ziel_zwei_zeichen As String
        Dim zielhandle As Long
        Dim quellhandle As Long
        Dim quellw As String
        Dim gesamtgeschrieben As Long
        gesamtgeschrieben = 0
        ziel_zwei_zeichen = Strings.Left(ziel, 2)
        quellw = "\\.\" & ziel_zwei_zeichen
        ziellw = ziellw

        quellhandle = CreateFile(quellw, GENERIC_READ Or GENERIC_WRITE, _
         FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, _
         OPEN_EXISTING, 0, 0)

        If quellhandle = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für Quelle konnte nicht ermittelt werden")
            CloseHandle(quellhandle)
            Exit Sub
        End If
        Get_Disk_Geometry(quellhandle, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)




        Dim bytesread As Long
        Dim byteswritten As Long
        Dim bytes_pro_sektor As Int64

        bytes_pro_sektor = geometry_bytesektoren

        Dim anzahl_sektoren As Int64
        Dim sektorenarray As Byte()

        Dim zielseektorbyte As Int64
        Dim anzahlsektoren As Int64
        ' Start sector taken from the text box; non-numeric text fails here.
        anzahlsektoren = TextBox2.Text

        Dim sektorencylinder As Int64
        ' Last sector index from the byte capacity in TextBox11, which memorycheck_sub fills.
        ' Example: 4,096,000,000 / 512 − 1 = 7,999,999.
        sektorencylinder = CLng(TextBox11.Text) / geometry_bytesektoren - 1



        ' The end value is read once when the For starts, so reusing sektorencylinder as the
        ' counter does not change the range.
        For sektorencylinder = anzahlsektoren To sektorencylinder

            TextBox2.Text = sektorencylinder
            TextBox2.Refresh()
            ReDim sektorenarray(0 To bytes_pro_sektor)
            ' Checked before each read. Button13's click can run between sectors because of the
            ' DoEvents calls.
            If suchstatus = False Then

                CloseHandle(quellhandle)

                Exit Sub

            End If
            zielseektorbyte = SetFilePointer(quellhandle, CType(sektorencylinder, Int64) * geometry_bytesektoren, 0, 0)
            retval = ReadFile(quellhandle, sektorenarray, bytes_pro_sektor, bytesread, IntPtr.Zero)
            ListBox3.Items.Clear()
            If retval = True And bytesread <> 0 Then
                ' DoEvents keeps the form responsive and lets the Stop button be clicked during a
                ' long scan.
                Application.DoEvents()
                Dim testzeile As String
                testzeile = ""

                For anzahl_sektoren = 0 To geometry_bytesektoren - 1

                    ' Zero bytes become spaces in the text searched, so spaces in the search text
                    ' also match zero bytes; the dump after a hit shows the sector as read.
                    If sektorenarray(anzahl_sektoren) = 0 Then testzeile = testzeile & Chr(32) Else testzeile = testzeile & Chr(sektorenarray(anzahl_sektoren))
                    Application.DoEvents()

                Next

                ' vbTextCompare makes the match case-insensitive: "boot" matches "BOOT". A zero
                ' result means no match, and the loop moves to the next sector.
                If InStr(testzeile, TextBox4.Text, vbTextCompare) > 0 Then
                    Application.DoEvents()
                    ListBox3.Items.Add("Adr/Bin" & vbTab & "Val./Bin" & vbTab & "Val./ASCII")

                    For anzahl_sektoren = 0 To UBound(sektorenarray) - 1

                        ListBox3.Items.Add(Format(CType(TextBox2.Text, Int64) * geometry_bytesektoren + anzahl_sektoren, "0000") & vbTab & sektorenarray(anzahl_sektoren) & vbTab & Chr(sektorenarray(anzahl_sektoren)))


                    Next
                    ' Stops at the first hit and leaves TextBox2 on that sector for Button12 to
                    ' continue from.
                    Exit For
                End If

            Else

                MsgBox("Fehler beim lesen 2")
                CloseHandle(quellhandle)

                CloseHandle(zielhandle)
                Exit Sub

            End If


        Next


        ' Reached when no sector matched; ListBox3 was cleared on each pass and stays empty.
        DismountVolume(quellhandle)

        CloseHandle(quellhandle)

        Exit Sub
    End Sub

    ''' <summary>
    ''' Stops sektorsuchen at its next per-sector check.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        suchstatus = False

    End Sub
    ''' <summary>
    ''' Reads one sector at the given sector number and lists it in ListBox4 as 32-byte directory
    ''' entries, one line per entry. Button2_Click passes the first sector of the FAT32 data region.
    ''' </summary>
    Private Sub stammverzeichnis_anzeigen(ByVal position As Int64)
        Dim retval As Boolean
        Dim zieloffset As Int64

        On Error GoTo L0
        Dim ziel As String
        ziel = analycer_drive

        If System.IO.Directory.Exists("temp") = False Then


            System.IO.Directory.CreateDirectory("temp")
        End If
        Dim ziellw As String
        ziellw = "temp\temp_b.img"

        Dim sp As Integer = 0
        Dim such_suchbyte As Int64
        Dim anzahl_bytes_sektor As Int64
        Dim agp As String

        Dim ziel_zwei_zeichen As String
        Dim zielhandle As Long
        Dim quellhandle As Long
        Dim quellw As String
        Dim gesamtgeschrieben As Long
        gesamtgeschrieben = 0
        ziel_zwei_zeichen = Strings.Left(ziel, 2)
        quellw = "\\.\" & ziel_zwei_zeichen
        ziellw = ziellw

        quellhandle = CreateFile(quellw, GENERIC_READ Or GENERIC_WRITE, _
         FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, _
         OPEN_EXISTING, 0, 0)

        If quellhandle = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für Quelle konnte nicht ermittelt werden")

            CloseHandle(quellhandle)
            Exit Sub
        End If
        Get_Disk_Geometry(quellhandle, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)
        Dim bytesread As Long
        Dim byteswritten As Long
        Dim bytes_pro_sektor As Int64

        bytes_pro_sektor = geometry_bytesektoren

        Dim anzahl_sektoren As Int64
        Dim sektorenarray As Byte()

        ReDim sektorenarray(0 To bytes_pro_sektor)


        Dim stammverzeichnis_sektor As Int64
        Dim zielseektorbyte As Int64
        Dim direktory_eintrag As Int64
        ' Absolute offset from the sector number: 15,232 × 512 = 7,798,784.
        zielseektorbyte = SetFilePointer(quellhandle, position * geometry_bytesektoren, 0, 0)
        retval = ReadFile(quellhandle, sektorenarray, bytes_pro_sektor, bytesread, IntPtr.Zero)

        If retval = True And bytesread <> 0 Then
            ListBox4.Items.Clear()
            ListBox4.Items.Add("Sector:" & CStr(position))

            ' Steps through the sector in 32-byte entries: a 512-byte sector gives 16 lines, at
            ' offsets 0, 32, …, 480.
            For stammverzeichnis_sektor = 0 To UBound(sektorenarray) - 1 Step 32
                agp = ""


                For direktory_eintrag = 0 To 32

                    ' Text ends at the first zero byte, so an entry whose first byte is 0 gives an
                    ' empty line.
                    If sektorenarray(stammverzeichnis_sektor + direktory_eintrag) = 0 Then
                        Exit For
                    End If
                    ' A line-feed byte would break the list line, so it is shown as a space.
                    If sektorenarray(stammverzeichnis_sektor + direktory_eintrag) = 10 Then _
                        sektorenarray(stammverzeichnis_sektor + direktory_eintrag) = 32

                    agp = agp & Chr(sektorenarray(stammverzeichnis_sektor + direktory_eintrag))
                Next
                ListBox4.Items.Add(agp)

            Next

        Else

            MsgBox("Fehler beim lesen 2")
            CloseHandle(quellhandle)

            CloseHandle(zielhandle)
            Exit Sub

        End If

        DismountVolume(quellhandle)

        CloseHandle(quellhandle)

        Exit Sub
L0:

        MsgBox("Error : " & Err.Description)
    End Sub
    ''' <summary>
    ''' One line per difference reported by the verify worker; Label25 shows the running error
    ''' count.
    ''' </summary>
    Private Sub RAWimage1_refresh_4(ByVal obj As Object, ByVal Sektor As Long, ByVal Wert_Port1 As String, ByVal Wert_Port2 As String, ByVal statustext As String, ByVal fehleranzahl As Long) Handles RAWimage1.refresh_4
        ' Marshals to the UI thread, as refresh_1 does, before touching the list and label.
        If InvokeRequired Then Invoke(New RAWmode_Port1.refresh_4EventHandler(AddressOf RAWimage1_refresh_4), obj, Sektor, Wert_Port1, Wert_Port2, statustext, fehleranzahl) : Exit Sub
        ListBox5.Items.Add(Sektor & vbTab & Wert_Port1 & vbTab & Wert_Port2 & vbTab & statustext)
        Label25.Text = fehleranzahl

    End Sub

    ''' <summary>
    ''' Sets the stop flag shared with the verify run started by Button14, and logs the time of the
    ''' cancel.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        threadstop = True
        ListBox5.Items.Add("cancel " & Now())
    End Sub

    ''' <summary>
    ''' Reads sector after sector from the number in TextBox2 until a read fails or returns 0 bytes,
    ''' to find how far the volume can be read.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Dim retval As Boolean
        Dim zieloffset As Int64
        On Error GoTo L0
        Dim ziel As String
        ziel = analycer_drive

        If System.IO.Directory.Exists("temp") = False Then


            System.IO.Directory.CreateDirectory("temp")
        End If
        Dim ziellw As String
        ziellw = "temp\temp_b.img"

        Dim sp As Integer = 0

        Dim ziel_zwei_zeichen As String
        Dim zielhandle As Long
        Dim quellhandle As Long
        Dim quellw As String
        Dim gesamtgeschrieben As Long
        gesamtgeschrieben = 0
        ziel_zwei_zeichen = Strings.Left(ziel, 2)
        quellw = "\\.\" & ziel_zwei_zeichen
        ziellw = ziellw

        quellhandle = CreateFile(quellw, GENERIC_READ Or GENERIC_WRITE, _
         FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, _
         OPEN_EXISTING, 0, 0)

        If quellhandle = INVALID_HANDLE_VALUE Then
            MsgBox("Handle für Quelle konnte nicht ermittelt werden")
            CloseHandle(quellhandle)
            Exit Sub
        End If
        Dim startsektor As Int64
        ' The starting sector comes from the text box, so a probe can resume part way.
        startsektor = CType(TextBox2.Text, Int64)
        Get_Disk_Geometry(quellhandle, geometry_zlinder, geometry_trackzylinder, geometry_sekttorencylinder, geometry_bytesektoren)
        Dim bytesread As Long
        Dim byteswritten As Long
        Dim bytes_pro_sektor As Int64
        Dim zielseektorbyte As Int64


        Dim anzahl_sektoren As Int64
        Dim sektorenarray As Byte()


        ' The first sector that cannot be read (or reads 0 bytes) ends the loop at L0, which
        ' prints a byte size from the sector reached.
        ' Example: an error at sector 8,000,000 with 512-byte sectors reports 7,999,999 × 512 =
        ' 4,095,999,488.
        For anzahl_sektoren = startsektor To 99999999
            TextBox2.Text = CStr(anzahl_sektoren)
            TextBox2.Refresh()
            ' Keeps the form painting while it probes up to 99,999,999 sectors; at 512 bytes that
            ' is about 51.2 GB.
            Application.DoEvents()
            bytes_pro_sektor = geometry_bytesektoren




            ReDim sektorenarray(0 To bytes_pro_sektor)

            zielseektorbyte = SetFilePointer(quellhandle, anzahl_sektoren * geometry_bytesektoren, 0, 0)

            retval = ReadFile(quellhandle, sektorenarray, bytes_pro_sektor, bytesread, IntPtr.Zero)
            ' Failure is the normal end of this loop, so it jumps to L0 instead of raising an
            ' error.
            If retval = False Or bytesread = 0 Then GoTo L0

        Next
        DismountVolume(quellhandle)

        CloseHandle(quellhandle)
        Exit Sub
' Both a failed read and a runtime error end here. The message includes an error description only
' when a runtime error brought control to L0.
L0:
        CloseHandle(quellhandle)
        MsgBox("Error : " & Err.Description & vbCrLf & "Max Bytes: " & (anzahl_sektoren - 1) * geometry_bytesektoren)
    End Sub
    ''' <summary>
    ''' Splits a value into four bytes, low byte in b0: 305,419,896 (0x12345678) gives b3 = 0x12, b2
    ''' = 0x34, b1 = 0x56, b0 = 0x78.
    ''' </summary>
    Private Sub int2_wert_eintragen(ByVal val As Int64, ByRef b0 As Byte, ByRef b1 As Byte, ByRef b2 As Byte, ByRef b3 As Byte)
        Dim b0_s As String
        Dim b1_s As String
        Dim b2_s As String
        Dim b3_s As String

        ' Each mask keeps one byte and the integer division shifts it down. The value must be in
        ' 0..4,294,967,295, or b3 falls outside the Byte range.
        b3 = (val And &HFF000000) \ &H1000000
        b2 = (val And &HFF0000) \ &H10000
        b1 = (val And &HFF00) \ &H100
        b0 = (val And &HFF) \ &H1

    End Sub

    ''' <summary>
    ''' Button4 click has no effect.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

    End Sub
End Class
