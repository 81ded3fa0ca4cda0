' Keeps program-wide state shared by the forms and the per-port worker threads, and provides drive
' and data helpers. Most arrays are indexed by port number n, and status texts are drawn from the
' sprachdatei table. The drive helpers test whether a drive can be written, whether it is ready,
' how much space is free (through the native Get_PDI), and what its volume name and serial number
' are (through COM and WMI). A CRC-32 class checksums byte arrays. The final routines start a copy
' or verify thread for one port: they fill members of a late-bound worker object and then run its
' p1 method on a new thread.
Imports System
Imports System.Resources
Imports System.runtime.InteropServices

Module Module1

    Public versions_nr As String = "0"
    Public lizenz_nr As String = "0"
    Public lizenz_pin As String = "0"

    Public cb_key As String

    Public Ürate(10) As Double

    Public usb_version As Integer = 2
    Public schlüsselversion As String = "2"


    ' SetFilePointerEx takes the whole 64-bit offset, so sectors beyond 2 GB are reached; the new
    ' position is not asked for (lpNewFilePointer 0).
    Public Declare Function SetFilePointer Lib "kernel32.dll" Alias "SetFilePointerEx" (ByVal hFile As IntPtr, ByVal liDistanceToMove As Long, _
                                               ByVal lpNewFilePointer As IntPtr, ByVal dwMoveMethod As Integer) As Boolean

    Public Declare Function FlushFileBuffers Lib "kernel32.dll" (ByVal hFile As System.IntPtr) As Boolean

    'DLL Funtktion
    Public Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByRef Min As Integer, ByRef Sec As Integer, ByRef db As Integer, ByRef kluster As Integer) As Boolean

    Private Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Long)

    Public an_freigabe As Boolean = False 'test
    Public anylycer_drive As String = ""
    Public DriveFormat_Quick As Boolean = True
    Public DriveFormat_Cluster As String = "standard"
    Public Volumename_flag As String = "0"
    Public formatfenster As Boolean = False

    Public DriveFormat_system As String = "FAT32"


    Public copyformat As String = 1

    Public Produktionsstatus As String = "standby"

    Public contenttrue As String = "true"

    Public kopie_start As String = "off"
    Public kopie_start_nr As Integer = 0


    Public protokoll_2 As String = "off"

    Public img_stop As Integer  ' variable zur ermittlung die img datei kopiert werden soll

    Public HUB_Version As String = ""


    Public status_transfer1 As String = "", status_transfer2 As String = "", status_transfer3 As String = "", status_transfer4 As String = "", status_transfer5 As String = "", status_transfer6 As String = "", status_transfer7 As String = ""
    Public responsefile As Boolean = False


    ''' <summary>
    ''' Declared with upper bound 10, so indices 0 to 10 exist. kopie_sp and verify_start set entry
    ''' n to 1 when they start that port's thread.
    ''' </summary>
    Public portstatus(10) As Integer
    ''' <summary>
    ''' Entries are compared with, or written as, port status texts: 18 means ready in port_bereit,
    ''' 24 is set when a copy starts, and 53 when a verify starts.
    ''' </summary>
    Public sprachdatei(100) As String
    Public F_kennung(10) As String
    Public reg_kennung(10) As String
    Public stick_id_(10) As String
    ''' <summary>
    ''' kopie_sp stores Timer here, the seconds since midnight rounded into a Long, when port n
    ''' starts copying.
    ''' </summary>
    Public copytime(10) As Long
    Public copytime_(10) As Long
    Public copystop As Integer = 0
    Public copydata(10), copydata2(10), copydata3(10) As Long

    ''' <summary>
    ''' Entry n is passed through Val to the worker as ph_drive or ph_drive_2, so non-numeric text
    ''' becomes 0.
    ''' </summary>
    Public physical_drive(60) As String
    Public VolumeName As String = ""

    ''' <summary>
    ''' Result of the modulid_auswahl form: the chosen entry, or "" when nothing was chosen. That
    ''' form lists module_id(1) to module_id(module_z), so index 0 is not shown.
    ''' </summary>
    Public modul_id_auswahl_ As String = ""
    Public module_id(100) As String
    Public module_z As Integer = 0


    Public cpc_convert As Boolean = False
    Public cpc_volume As Boolean = False


    Public masterspeicher As Double 'masterspeicher übergabe
    Public masterpfad As String
    Public mastering_auswahl As String
    Public driveini As String
    Public PROG_ID As String

    Public contentpfad As String

    Public port_fix As String
    Public sprache1 As String
    Public hub_gefunden As String

    Public tasten_zeit As Long
    Public oemversion As String

    Public list_meldung_ As String  ' nur für error 
    Public hub_abfrage As Integer
    Public hub_timer As Integer

    Public oem_ As Integer  ' abfrage über die Lizenz ob oem freigegeben ist
    Public kopyformat As Long
    Public mmp_ As String
    Public ProjektPfad As String
    Public copy_anzahl_vorgabe As Integer

    Public testbyte As Integer

    ''' <summary>
    ''' Tests writability by creating drive &amp; "x.dat", writing an empty line, closing it and
    ''' deleting it. drive must end with a separator, for example "E:\" gives "E:\x.dat". Any error,
    ''' including a failed delete, returns False.
    ''' </summary>
    Public Function schreibtest(ByVal drive As String) As Boolean

        ' Tracks whether file number 1 is still open, so the error handler closes it only then.
        ' The fixed file number means this must not run while number 1 is open elsewhere.
        Dim offen As Boolean = False
        On Error GoTo der_fehler_ist
        FileOpen(1, drive & "x.dat", OpenMode.Output)
        offen = True
        Print(1, "")
        FileClose(1)
        offen = False
        System.IO.File.Delete(drive & "x.dat")
        Return True
der_fehler_ist:
        If offen Then FileClose(1)
        Return False

    End Function

    ''' <summary>
    ''' The drive index comes from the first character's code minus 65, so "E:\" gives 4. An
    ''' uppercase letter is expected, because "e" would give 36.
    ''' </summary>
    Public Function freier_speicher(ByVal pfad) As Double

        Dim SectorsPerCluster As Long = 0
        Dim BytesPerSector As Long = 0
        Dim NumberOfFreeClusters As Long = 0
        Dim TotalNumberOfClusters As Long = 0


        Dim st As String

        st = Get_PDI(Asc(pfad) - 65, SectorsPerCluster, BytesPerSector, NumberOfFreeClusters, TotalNumberOfClusters)

        ' Free bytes are the product of the first three values Get_PDI returns by reference, for
        ' example 8 * 512 * 1000 = 4,096,000. The Long product is converted to Double.
        Return SectorsPerCluster * BytesPerSector * NumberOfFreeClusters

    End Function

    ''' <summary>
    ''' Uses the late-bound Scripting.FileSystemObject, so any path on a drive resolves to that
    ''' drive.
    ''' </summary>
    Public Function volume_name2(ByVal drive2)

        Dim volume
        Dim fso, d


        ' For "" no lookup is made and volume stays unassigned, so Nothing is returned. A blank or
        ' whitespace-only label returns "".
        If drive2 <> "" Then
            fso = CreateObject("Scripting.FileSystemObject")
            d = fso.GetDrive(fso.GetDriveName(fso.GetAbsolutePathName(drive2)))

            If Trim(d.VolumeName) = "" Then
                volume = ""
            Else
                volume = d.VolumeName
            End If

        End If

        Return volume
    End Function


    ''' <summary>
    ''' Any exception returns False: an invalid drive name in the DriveInfo constructor, or a
    ''' failing label write when bcheckwriteaccess is set.
    ''' </summary>
    Public Function isdriveready(ByVal sdrive As String, Optional ByVal bcheckwriteaccess As Boolean = False) As Boolean

        Try
            Dim bresult As Boolean

            Dim softoDriveInfo As New System.IO.DriveInfo(sdrive)
            bresult = softoDriveInfo.IsReady

            If (bcheckwriteaccess) Then
                ' If IsReady returns true and the volume label is nothing, the disk is write protected.
                ' Setting the same value again resets errors like disk changed and forces an access to the drive.
                ' This works as well if Removable is set to True.
                softoDriveInfo.VolumeLabel = softoDriveInfo.VolumeLabel
            End If

            Return bresult

        Catch exp As System.Exception
            Return False

        End Try

    End Function

    Public Function GetVolSerialNo(ByVal sDrive As String) As Long
        On Error GoTo ErrHandle
        Dim objWMI, objInstance, objItems
        Dim lDummy As Long
        Dim sTmp As String
        ' Normalises the input to "X:": "e:\data" becomes "E:" and "E" becomes "E:".
        sDrive = UCase(sDrive)
        If Len(sDrive) > 2 Then
            sDrive = Left(sDrive, 2)
        End If

        If Right(sDrive, 1) <> ":" Then
            sDrive = sDrive + ":"
        End If

        Dim servername = "."

        ' Queries WMI on the local machine ("."), and only the first matching Win32_LogicalDisk is
        ' used.
        objWMI = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" + servername + "\root\cimv2")

        objItems = objWMI.ExecQuery("Select * from Win32_LogicalDisk WHERE DeviceID='" + sDrive + "'")

        For Each objInstance In objItems

            sTmp = lDummy = "&H" & objInstance.VolumeSerialNumber

            If sTmp = "" Then

                lDummy = "keine S/N"

            Else

                ' The "&H" prefix makes the hex serial text convert to the Long, for example
                ' "&H1A2B" gives 6699. If no disk matches, the result is 0.
                lDummy = "&H" & objInstance.VolumeSerialNumber

            End If

            Exit For

        Next

        On Error GoTo 0

        GetVolSerialNo = lDummy
        Exit Function
ErrHandle:
        ' Any error during the WMI access or a conversion returns "0", which converts to 0.
        GetVolSerialNo = "0"
        On Error GoTo 0
        Exit Function
    End Function

    ''' <summary>
    ''' ASCIIEncoding turns each character above 127 into "?", so the result always has one byte per
    ''' character.
    ''' </summary>
    Public Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
        Return encoding.GetBytes(str)
    End Function

    ''' <summary>
    ''' Table-driven reflected CRC-32 with polynomial 0xEDB88320, the variant used by zip. The check
    ''' string "123456789" gives 0xCBF43926.
    ''' </summary>
    Public Class Crc32

        ''' <summary>
        ''' 256 entries, one per byte value, built once by the shared constructor before the first
        ''' checksum is computed.
        ''' </summary>
        Private Shared table() As UInt32


        Shared Sub New()

            Dim poly As UInt32 = CType(&HEDB88320UI, UInt32)
            ReDim table(255)

            Dim temp As UInt32 = CType(Nothing, UInt32)
            Dim i As UInt32

            Dim bitCount As Integer

            ' For each byte value, all 8 bits are shifted out, and the polynomial is XORed in
            ' whenever the low bit was 1.
            For i = CType(0, UInt32) To CType(table.Length - 1, UInt32)
                temp = i
                For bitCount = 8 To 1 Step -1
                    If (temp And 1) = 1 Then
                        temp = CType((temp >> 1) Xor poly, UInt32)
                    Else
                        temp >>= 1
                    End If
                Next
                table(CType(i, Integer)) = temp
            Next
        End Sub


        Public Shared Function ComputeChecksum(ByVal bytes() As Byte) As UInt32
            ' The register starts at all ones, and the result is inverted at the end, as the
            ' standard variant requires.
            Dim crc As UInt32 = UInt32.MaxValue

            Dim i As Integer
            For i = 0 To CType(bytes.Length - 1, Integer)
                ' The low byte of the register XOR the data byte selects the table entry. The
                ' register is then shifted right by 8 and XORed with that entry.
                Dim index As Byte = CType(((crc And 255) Xor bytes(i)), Byte)
                crc = CType(((crc >> 8) Xor table(index)), UInt32)
            Next

            Return Not crc

        End Function


    End Class


    ''' <summary>
    ''' Returns single-character strings rather than bytes: "AB" gives {"A", "B"}. An empty string
    ''' gives the upper bound -1, which is an empty array.
    ''' </summary>
    Public Function StrToByteArray2(ByVal str As String) As String()

        Dim bytarrstr(Len(str) - 1) As String
        Dim ii As Integer

        For ii = 0 To Len(str) - 1
            bytarrstr(ii) = Mid$(str, ii + 1, 1)
        Next

        Return bytarrstr

    End Function


    ''' <summary>
    ''' Manual verify (prüfen2): port n is verified when all ports or exactly this one are chosen
    ''' and its stick is present.
    ''' </summary>
    Public Function prüfport(ByVal n As Integer, ByVal auswahl As String, ByVal port As String, ByVal pfad As String) As Boolean
        ' For example, auswahl "alle" accepts any n, while auswahl "x" with port "3" accepts only
        ' n = 3. In both cases the drive path must exist.
        Return (auswahl = "alle" Or Val(port) = n) And pfad <> "" And System.IO.Directory.Exists(pfad)
    End Function

    ''' <summary>
    ''' Starts a port's verify thread (dataveryN.p1) with its inputs.
    ''' </summary>
    Public Sub verify_start(ByVal calcV As Object, ByVal n As Integer, ByVal pfad As String, ByVal bild As System.Windows.Forms.PictureBox, ByVal quellpfad As String, ByVal status() As String)
        ' calcV is late-bound and must expose stick_, laufwerk_, quellpfad_, dir1_, ph_drive and
        ' p1. Status and portstatus are written before the thread starts, so the caller's array
        ' shows the change at once.
        status(n) = sprachdatei(53)
        portstatus(n) = 1
        bild.Visible = True
        calcV.stick_ = CStr(n)
        ' Ensures a trailing backslash, so "E:" becomes "E:\".
        calcV.laufwerk_ = IIf(pfad.EndsWith("\"), pfad, pfad & "\")
        calcV.quellpfad_ = quellpfad
        calcV.dir1_ = New System.IO.DirectoryInfo(quellpfad)
        calcV.ph_drive = Val(physical_drive(n))
        ' The thread is not joined, and by default it is a foreground thread, so it keeps the
        ' process running until p1 returns.
        Dim t As New System.Threading.Thread(Sub() calcV.p1())
        t.Start()
    End Sub

    ''' <summary>
    ''' Parallel copy: a port gets its copy thread when its stick is present and it is
    ''' ready (sprachdatei(18)).
    ''' </summary>
    Public Function port_bereit(ByVal pfad As String, ByVal status As String) As Boolean
        Return pfad <> "" And System.IO.Directory.Exists(pfad) And status = sprachdatei(18)
    End Function

    ''' <summary>
    ''' Starts a port's copy thread (datacopyN.p1) with its inputs.
    ''' </summary>
    Public Sub kopie_sp(ByVal calc As Object, ByVal n As Integer, ByVal pfad As String, ByVal bild As System.Windows.Forms.PictureBox, ByVal quellpfad As String, ByVal status() As String, ByVal lösch As Boolean, ByVal verivy As Boolean)
        ' calc must expose stick_, laufwerk_, quellpfad_, dir1_, lösch, verivy, ph_drive_2 and p1.
        ' All fields are set before the thread starts.
        status(n) = sprachdatei(24)
        portstatus(n) = 1
        copytime(n) = timer()
        bild.Visible = True
        calc.stick_ = CStr(n)
        calc.laufwerk_ = IIf(pfad.EndsWith("\"), pfad, pfad & "\")
        calc.quellpfad_ = quellpfad
        calc.dir1_ = New System.IO.DirectoryInfo(quellpfad)
        ' The worker receives lösch as the number 1 or 0, while verivy is passed as a Boolean.
        calc.lösch = IIf(lösch, 1, 0)
        calc.verivy = verivy
        calc.ph_drive_2 = Val(physical_drive(n))
        Dim t As New System.Threading.Thread(Sub() calc.p1())
        t.Start()
    End Sub

End Module
