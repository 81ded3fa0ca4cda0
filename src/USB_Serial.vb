Imports System.Text
Imports System.Runtime.InteropServices

''' <summary>
''' Finds a drive's USB serial in hops: drive letter to storage device number, the disk
''' interface with the same number, that disk's parent USB device and grandparent hub, then the
''' hub port whose driver key leads back to that USB device. Each hub query opens and closes its
''' own handle, and the class keeps no state between calls.
''' </summary>
Public Class USB_Serial

#Region "API's"
    ' Constants needed to get the serial number
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const OPEN_EXISTING As Integer = &H3
    Private Const INVALID_HANDLE_VALUE As Integer = (-1)
    ''' <summary>
    ''' Descriptor type codes go in the high byte of the setup packet's wValue, and the
    ''' descriptor index goes in the low byte.
    ''' </summary>
    Private Const USB_DEVICE_DESCRIPTOR_TYPE As Integer = &H1
    Private Const USB_STRING_DESCRIPTOR_TYPE As Integer = &H3
    ''' <summary>
    ''' These IOCTLs are sent to hub handles. IOCTL_STORAGE_GET_DEVICE_NUMBER is the exception:
    ''' it goes to volume and disk handles.
    ''' </summary>
    Private Const IOCTL_USB_GET_DESCRIPTOR_FROM_NODE_CONNECTION As Integer = 2229264
    Private Const IOCTL_STORAGE_GET_DEVICE_NUMBER As Integer = &H2D1080
    Private Const IOCTL_USB_GET_NODE_CONNECTION_DRIVERKEY_NAME As Integer = 2229280
    Private Const IOCTL_USB_GET_NODE_INFORMATION As Integer = 2229256
    Private Const IOCTL_USB_GET_NODE_CONNECTION_INFORMATION_EX As Integer = 2229320
    ''' <summary>
    ''' Interface class that disk devices register under; FindDiskDevice enumerates it to find
    ''' the disk behind a volume.
    ''' </summary>
    Private Const GUID_DEVINTERFACE_DISK As String = "53f56307-b6bf-11d0-94f2-00a0c91efb8b"
    ''' <summary>
    ''' Appended to a hub's device instance ID to form a path that CreateFile can open as the
    ''' hub.
    ''' </summary>
    Private Const GUID_DEVINTERFACE_USB_HUB As String = "f18a0e88-c30c-11d0-8815-00a0c906bed8"
    ''' <summary>
    ''' The driver key read here is compared with the name the hub reports for a port.
    ''' </summary>
    Private Const SPDRP_DRIVER As Integer = 9
    Private Const SPDRP_DEVICEDESC As Integer = 0
    Private Const REG_SZ As Integer = 1
    ''' <summary>
    ''' With DIGCF_ALLCLASSES the class GUID argument is ignored, so only the "USB" enumerator
    ''' filters the set.
    ''' </summary>
    Private Const DIGCF_ALLCLASSES As Integer = 4
    Private Const DIGCF_PRESENT As Integer = 2
    Private Const DIGCF_DEVICEINTERFACE As Integer = 16
    Private Const REGSTR_KEY_USB As String = "USB"

    ' These consts are based...
    ' on usb100.h from the DDK
    Private Const MAXIMUM_USB_STRING_LENGTH As Integer = 255
    ''' <summary>
    ''' Used both as the byte size of unmanaged buffers and as the character capacity of fixed
    ''' string fields.
    ''' </summary>
    Private Const BUFFER_SIZE As Integer = 2048

    <DllImport("setupapi.dll", SetLastError:=True, _
        CharSet:=CharSet.Auto)> _
    Private Shared Function CM_Get_Parent( _
        ByRef pdnDevInst As IntPtr, _
        ByVal dnDevInst As IntPtr, _
        ByVal ulFlags As Integer) _
        As Integer
    End Function

    <DllImport("setupapi.dll", SetLastError:=True, _
        CharSet:=CharSet.Auto)> _
    Private Shared Function CM_Get_Device_ID( _
        ByVal pdnDevInst As IntPtr, _
        ByVal Buffer As IntPtr, _
        ByVal BufferLen As Integer, _
        ByVal ulFlags As Integer) _
        As Integer
    End Function


    ' function to open the handle for the drive
    <DllImport("kernel32", SetLastError:=True, _
        CharSet:=CharSet.Auto)> _
    Private Shared Function CreateFile( _
        ByVal lpFileName As String, _
        ByVal dwDesiredAccess As Integer, _
        ByVal dwShareMode As Integer, _
        ByVal lpSecurityAttributes As IntPtr, _
        ByVal dwCreationDisposition As Integer, _
        ByVal dwFlagsAndAttributes As Integer, _
        ByVal hTemplateFile As IntPtr) _
        As IntPtr
    End Function

    ' function to close a handle (use once completed with it)
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function CloseHandle( _
        ByVal hObject As IntPtr) _
        As Boolean
    End Function

    ' function to send a control message to the device
    <DllImport("kernel32", SetLastError:=True)> _
    Private Shared Function DeviceIoControl( _
        ByVal hDevice As IntPtr, _
        ByVal dwIoControlCode As Integer, _
        ByVal lpInBuffer As IntPtr, _
        ByVal nInBufferSize As Integer, _
        ByVal lpOutBuffer As IntPtr, _
        ByVal nOutBufferSize As Integer, _
        ByRef lpBytesReturned As Integer, _
        ByVal lpOverlapped As IntPtr) _
        As Boolean
    End Function

    <DllImport("setupapi.dll", SetLastError:=True, _
        CharSet:=CharSet.Auto)> _
    Private Shared Function SetupDiGetClassDevs( _
        ByRef ClassGuid As System.Guid, _
        ByVal Enumerator As Integer, _
        ByVal hwndParent As IntPtr, _
        ByVal Flags As Integer) _
        As IntPtr
    End Function

    ''' <summary>
    ''' Overload for enumerating by enumerator name; ClassGuid is passed as 0 together with
    ''' DIGCF_ALLCLASSES.
    ''' </summary>
    <DllImport("setupapi.dll", SetLastError:=True, _
        CharSet:=CharSet.Auto)> _
    Private Shared Function SetupDiGetClassDevs( _
        ByRef ClassGuid As Integer, _
        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef Enumerator As System.String, _
        ByVal hwndParent As IntPtr, _
        ByVal Flags As Integer) _
        As IntPtr
    End Function

    <DllImport("setupapi.dll", SetLastError:=True, _
        CharSet:=CharSet.Auto)> _
    Private Shared Function SetupDiEnumDeviceInterfaces( _
        ByVal DeviceInfoSet As IntPtr, _
        ByVal DeviceInfoData As IntPtr, _
        ByRef InterfaceClassGuid As System.Guid, _
        ByVal MemberIndex As Integer, _
        ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA) _
        As Boolean
    End Function

    <DllImport("setupapi.dll", SetLastError:=True, _
        CharSet:=CharSet.Auto)> _
    Private Shared Function SetupDiGetDeviceInterfaceDetail( _
        ByVal DeviceInfoSet As IntPtr, _
        ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, _
        ByRef DeviceInterfaceDetailData As SP_DEVICE_INTERFACE_DETAIL_DATA, _
        ByVal DeviceInterfaceDetailDataSize As Integer, _
        ByRef RequiredSize As Integer, _
        ByRef DeviceInfoData As SP_DEVINFO_DATA) _
        As Boolean
    End Function

    <DllImport("setupapi.dll", SetLastError:=True, _
        CharSet:=CharSet.Auto)> _
    Private Shared Function SetupDiGetDeviceInstanceId( _
        ByVal DeviceInfoSet As IntPtr, _
        ByRef DeviceInfoData As SP_DEVINFO_DATA, _
        ByVal DeviceInstanceId As StringBuilder, _
        ByVal DeviceInstanceIdSize As Integer, _
        ByRef RequiredSize As Integer) _
        As Boolean
    End Function

    <DllImport("setupapi.dll", SetLastError:=True, _
        CharSet:=CharSet.Auto)> _
    Private Shared Function SetupDiEnumDeviceInfo( _
        ByVal DeviceInfoSet As IntPtr, _
        ByVal MemberIndex As Integer, _
        ByRef DeviceInfoData As SP_DEVINFO_DATA) _
        As Boolean
    End Function

    <DllImport("setupapi.dll", SetLastError:=True, _
        CharSet:=CharSet.Auto)> _
    Private Shared Function SetupDiGetDeviceRegistryProperty( _
        ByVal DeviceInfoSet As IntPtr, _
        ByRef DeviceInfoData As SP_DEVINFO_DATA, _
        ByVal iProperty As Integer, _
        ByRef PropertyRegDataType As Integer, _
        ByVal PropertyBuffer As IntPtr, _
        ByVal PropertyBufferSize As Integer, _
        ByRef RequiredSize As Integer) _
        As Boolean
    End Function

    <DllImport("setupapi.dll", SetLastError:=True)> _
    Private Shared Function SetupDiDestroyDeviceInfoList( _
        ByVal DeviceInfoSet As IntPtr) _
        As Boolean
    End Function

    ' 2. Structures I need

    Private Structure SP_DEVICE_INTERFACE_DATA
        ''' <summary>
        ''' cbSize must be set to the marshaled size before each enumeration call;
        ''' FindDiskDevice resets it on every iteration.
        ''' </summary>
        Public cbSize As Integer
        Public InterfaceClassGuid As Guid
        Public Flags As Integer
        Public Reserved As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential, _
        CharSet:=CharSet.Auto)> _
    Private Structure SP_DEVICE_INTERFACE_DETAIL_DATA
        ''' <summary>
        ''' cbSize is the header size the API expects, not the size of the whole structure: 4 +
        ''' 2 = 6 when strings are Unicode.
        ''' </summary>
        Public cbSize As Integer
        <MarshalAs(UnmanagedType.ByValTStr, _
            SizeConst:=BUFFER_SIZE)> _
        Public DevicePath As String
    End Structure

    Private Structure SP_DEVINFO_DATA
        ''' <summary>
        ''' DevInst is the device node handed to CM_Get_Parent to climb from the disk to its USB
        ''' device.
        ''' </summary>
        Public cbSize As Integer
        Public ClassGuid As Guid
        Public DevInst As IntPtr
        Public Reserved As Integer
    End Structure

    ''' <summary>
    ''' GetDeviceNumber combines DeviceType and DeviceNumber and leaves out PartitionNumber.
    ''' Because of that, a volume and the disk holding it produce the same value.
    ''' </summary>
    Private Structure STORAGE_DEVICE_NUMBER
        Public DeviceType As Integer
        Public DeviceNumber As Integer
        Public PartitionNumber As Integer
    End Structure

    ''' <summary>
    ''' Only DeviceConnected is acted on; a port in any other state yields an empty driver key.
    ''' </summary>
    Private Enum USB_CONNECTION_STATUS As Integer
        NoDeviceConnected = 0
        DeviceConnected = 1
        DeviceFailedEnumeration = 2
        DeviceGeneralFailure = 3
        DeviceCausedOvercurrent = 4
        DeviceNotEnoughPower = 5
        DeviceNotEnoughBandwidth = 6
        DeviceHubNestedTooDeeply = 7
        DeviceInLegacyHub = 8
    End Enum

    ''' <summary>
    ''' Pack:=1 keeps fields at their byte offsets with no padding: a 7-byte header plus 64 mask
    ''' bytes, 71 in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Private Structure USB_HUB_DESCRIPTOR
        Public bDescriptorLength As Byte
        Public bDescriptorType As Byte
        Public bNumberOfPorts As Byte
        Public wHubCharacteristics As Short
        Public bPowerOnToPowerGood As Byte
        Public bHubControlCurrent As Byte
        <MarshalAs(UnmanagedType.ByValArray, _
            sizeConst:=64)> _
            Public bRemoveAndPowerMask() As Byte
    End Structure

    ''' <summary>
    ''' Two bytes followed by three shorts give the 8-byte setup packet with no padding.
    ''' </summary>
    Private Structure USB_SETUP_PACKET
        Public bmRequest As Byte
        Public bRequest As Byte
        Public wValue As Short
        Public wIndex As Short
        Public wLength As Short
    End Structure

    ''' <summary>
    ''' Marshals to 12 bytes (4 + 8). The hub driver writes the descriptor directly after these
    ''' 12 bytes in the same buffer.
    ''' </summary>
    Private Structure USB_DESCRIPTOR_REQUEST
        Public ConnectionIndex As Integer
        Public SetupPacket As USB_SETUP_PACKET
    End Structure

    ''' <summary>
    ''' Packed to 18 bytes, the standard device descriptor length. Without Pack:=1 the shorts
    ''' would be realigned.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Private Structure USB_DEVICE_DESCRIPTOR
        Public bLength As Byte
        Public bDescriptorType As Byte
        Public bcdUSB As Short
        Public bDeviceClass As Byte
        Public bDeviceSubClass As Byte
        Public bDeviceProtocol As Byte
        Public bMaxPacketSize0 As Byte
        Public idVendor As Short
        Public idProduct As Short
        Public bcdDevice As Short
        Public iManufacturer As Byte
        Public iProduct As Byte
        ''' <summary>
        ''' 0 means the device has no serial string; GetSerialNumber then leaves the serial
        ''' empty.
        ''' </summary>
        Public iSerialNumber As Byte
        Public bNumConfigurations As Byte
    End Structure

    Private Structure USB_HUB_INFORMATION
        Public HubDescriptor As USB_HUB_DESCRIPTOR
        Public HubIsBusPowered As Byte
    End Structure

    Private Enum USB_HUB_NODE As Integer
        UsbHub = 0
        UsbMIParent = 1
    End Enum

    ''' <summary>
    ''' NodeType is filled in before the call because the same buffer is both input and output.
    ''' </summary>
    Private Structure USB_NODE_INFORMATION
        Public NodeType As Integer
        Public HubInformation As USB_HUB_INFORMATION
    End Structure
#End Region

    ' These types directly represent structures from
    ' the MS api's and include variables and names
    ' directly from the API's
    <StructLayout(LayoutKind.Sequential, _
        CharSet:=CharSet.Auto)> _
        Private Structure USB_NODE_CONNECTION_DRIVERKEY_NAME
        ''' <summary>
        ''' ConnectionIndex is the 1-based hub port, written before the call.
        ''' </summary>
        Public ConnectionIndex As Integer
        Public ActualLength As Integer
        ''' <summary>
        ''' Read up to the first null; ActualLength is not consulted.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, _
            sizeConst:=BUFFER_SIZE)> _
        Public DriverKeyName As String
    End Structure

    ''' <summary>
    ''' Packed size is 35 bytes: 4 + 18 + 3 + 2 + 4 + 4.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Private Structure USB_NODE_CONNECTION_INFORMATION_EX
        Public ConnectionIndex As Integer
        Public DeviceDescriptor As USB_DEVICE_DESCRIPTOR
        Public CurrentConfigurationValue As Byte
        Public Speed As Byte
        Public DeviceIsHub As Byte
        Public DeviceAddress As Short
        Public NumberOfOpenPipes As Integer
        Public ConnectionStatus As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, _
        CharSet:=CharSet.Auto)> _
        Private Structure USB_STRING_DESCRIPTOR
        ''' <summary>
        ''' bLength counts the two header bytes plus the text. The text itself carries no
        ''' terminator.
        ''' </summary>
        Public bLength As Byte
        Public bDescriptorType As Byte
        <MarshalAs(UnmanagedType.ByValTStr, _
            sizeConst:=MAXIMUM_USB_STRING_LENGTH)> _
        Public bString As String
    End Structure


    ''' <summary>
    ''' DriveLetter may be "E:" or "E:\". Throws ApplicationException when the disk can't be
    ''' found, isn't USB, or its hub reports no ports. Returns "" when no port matches, or when
    ''' the matching device has no serial index.
    ''' </summary>
    Public Function GetSerialNumber(ByVal DriveLetter As String) As String
        Dim serial As String

        Dim instanceID As String
        Dim devicePath As String
        Dim descriptor As USB_DEVICE_DESCRIPTOR
        Dim portCount As Integer

        serial = ""
        instanceID = ""
        devicePath = ""

        ' Both ByRef outputs are filled only when this returns True.
        If (FindDiskDevice(DriveLetter, devicePath, instanceID) = False) Then
            Throw New ApplicationException("Can't find the device instance")
        End If

        ' instanceID belongs to the disk's parent node. A "USB\" prefix means that node was
        ' enumerated by the USB bus.
        If (instanceID.StartsWith("USB\") = False) Then
            Throw New ApplicationException("This drive doesn't appear to be a USB device")
        End If

        ' devicePath here is the hub's path, not the disk's.
        portCount = GetPortCount(devicePath)
        If (portCount = 0) Then
            Throw New ApplicationException("Can't get the number of ports on the hub")
        End If

        ' Hub ports are numbered from 1. The loop stops at the first matching port that has a
        ' serial index.
        For index As Integer = 1 To portCount
            ' Every call reopens the hub. An empty or failed port yields "", which then goes
            ' through the instance ID lookup like any other key.
            If (FindInstanceIDByKeyName( _
                GetDriverKeyName(devicePath, index)) = _
                instanceID) Then
                descriptor = _
                    GetDeviceDescriptor(devicePath, index)
                ' A matching port whose device has no serial index does not stop the loop.
                ' serial stays "" unless a later port matches.
                If (descriptor.iSerialNumber > 0) Then
                    serial = GetStringDescriptor( _
                        devicePath, index, _
                        descriptor.iSerialNumber)
                    Exit For
                End If
            End If
        Next

        Return serial
    End Function


    ''' <summary>
    ''' Accepts either a volume path or a disk interface path. Returns -1 when the open or the
    ''' query fails.
    ''' </summary>
    Private Function GetDeviceNumber( _
       ByVal DevicePath As String) As Integer

        ' FindDiskDevice reads any negative value as not found. The trailing backslash is
        ' trimmed because "\\.\E:\" names the root directory rather than the volume. Access 0
        ' asks for no read or write rights.
        Dim deviceNumber As Integer = -1
        ' get a file handle to the device
        Dim hDevice As IntPtr = _
            CreateFile(DevicePath.TrimEnd("\"c), _
            0, _
            0, _
            IntPtr.Zero, _
            OPEN_EXISTING, _
            0, IntPtr.Zero)

        ' if we successfully got a handle
        If (hDevice.ToInt32 <> INVALID_HANDLE_VALUE) Then

            ' whether call to DeviceIoControl() succeeded
            Dim success As Boolean

            ' the returned info from DeviceIoControl()
            Dim sdn As STORAGE_DEVICE_NUMBER
            ' the length of data returned by DeviceIoControl()
            Dim bytesReturned As Integer
            ' pointer to unmanaged allocated memory
            ' that contains returned data from DeviceIoControl
            Dim pHandle As IntPtr
            ' length of memory buffer
            Dim len As Integer

            bytesReturned = 0
            sdn = New STORAGE_DEVICE_NUMBER
            ' Output size is three Integers, 12 bytes.
            len = Marshal.SizeOf(sdn)

            ' allocate memory to store returned data
            pHandle = Marshal.AllocHGlobal(len)

            success = DeviceIoControl( _
                hDevice, _
                IOCTL_STORAGE_GET_DEVICE_NUMBER, _
                IntPtr.Zero, _
                0, _
                pHandle, _
                Marshal.SizeOf(sdn), _
                bytesReturned, _
                IntPtr.Zero)

            ' if DeviceIoControl() succeeded
            If (success = True) Then
                ' marshal the data returned into the STORAGE_DEVICE_NUMBER
                sdn = _
                    CType(Marshal.PtrToStructure(pHandle, GetType(STORAGE_DEVICE_NUMBER)), _
                    STORAGE_DEVICE_NUMBER)
                ' Example: DeviceType 2, DeviceNumber 3 gives 2 * 256 + 3 = 515.
                ' PartitionNumber is left out so the volume and its disk compare equal.
                deviceNumber = (sdn.DeviceType << 8) + sdn.DeviceNumber
            End If

            ' free off unmanaged memory
            Marshal.FreeHGlobal(pHandle)

            ' free off the handle
            CloseHandle(hDevice)

        End If

        Return deviceNumber
    End Function


    ''' <summary>
    ''' Matches the drive's device number against every present disk interface. On a match,
    ''' returns the disk's parent instance ID and a path to the grandparent hub.
    ''' </summary>
    Private Function FindDiskDevice( _
        ByVal DriveLetter As String, _
        ByRef HubDevicePath As String, _
        ByRef InstanceID As String) As Boolean

        Dim retVal As Boolean = False
        Dim deviceNumber As Integer

        ' "E:" or "E:\" becomes "\\.\E:".
        deviceNumber = GetDeviceNumber( _
            "\\.\" & DriveLetter.TrimEnd("\"c))

        If (deviceNumber < 0) Then
            Return retVal
        End If

        ' Storage devices register by Disk Guid
        Dim diskClassGuid As Guid = _
                    New Guid(GUID_DEVINTERFACE_DISK)

        ' Get all disk device present
        Dim diskClassDevices As IntPtr = _
            SetupDiGetClassDevs( _
                diskClassGuid, _
                0, _
                IntPtr.Zero, _
                DIGCF_PRESENT Or _
                DIGCF_DEVICEINTERFACE)
        If (diskClassDevices.ToInt32() <> INVALID_HANDLE_VALUE) Then
            '/// I will fill this information in later
            Dim deviceInterfaceData As SP_DEVICE_INTERFACE_DATA

            Dim success As Boolean
            Dim memberIndex As Integer
            ' the structure uses a global pointer to a buffer 
            ' to store the device path returned
            Dim deviceInterfaceDetailData As SP_DEVICE_INTERFACE_DETAIL_DATA
            ' length of data returned
            Dim length As Integer
            Dim requiredLength As Integer
            Dim deviceInfoData As SP_DEVINFO_DATA
            ' pointer to storage pcdInstNode as DeviceInstance
            Dim pcdInstNode, pcdNextNode As IntPtr
            ' pointer to storage as DeviceID
            Dim pDeviceInstance As IntPtr
            ' stores device path
            Dim device As String

            ' The loop ends when enumeration reports no more items, or earlier on a match.
            memberIndex = 0
            Do
                deviceInterfaceData = _
                    New SP_DEVICE_INTERFACE_DATA
                deviceInterfaceData.cbSize = _
                    Marshal.SizeOf(deviceInterfaceData)
                success = SetupDiEnumDeviceInterfaces( _
                    diskClassDevices, _
                    IntPtr.Zero, _
                    diskClassGuid, _
                    memberIndex, _
                    deviceInterfaceData)
                If (success = True) Then
                    deviceInfoData = New SP_DEVINFO_DATA
                    deviceInfoData.cbSize = _
                        Marshal.SizeOf(deviceInfoData)
                    deviceInterfaceDetailData = _
                        New SP_DEVICE_INTERFACE_DETAIL_DATA
                    ' Must be reset on each pass, because the marshaler copies the structure
                    ' back after every call.
                    deviceInterfaceDetailData.cbSize = _
                        4 + Marshal.SystemDefaultCharSize
                    ' length serves first as the detail size and later as the size of the
                    ' instance ID buffer.
                    length = BUFFER_SIZE
                    requiredLength = 0

                    If SetupDiGetDeviceInterfaceDetail( _
                        diskClassDevices, _
                        deviceInterfaceData, _
                        deviceInterfaceDetailData, _
                        length, _
                        requiredLength, _
                        deviceInfoData) Then
                        ' Guess what ! I have to check whether
                        ' this is the device containing the drive
                        If (GetDeviceNumber( _
                            deviceInterfaceDetailData.DevicePath) _
                            = deviceNumber) Then

                            ' ok, now I need to get the 
                            ' InstanceID, this was what I need
                            ' in the end !
                            CM_Get_Parent(pcdInstNode, _
                                deviceInfoData.DevInst, _
                                0)
                            ' One buffer holds both IDs in turn. Each ID is copied into a
                            ' string before the next CM_Get_Device_ID overwrites it, and the
                            ' buffer is freed before the path is built.
                            pDeviceInstance = _
                                Marshal.AllocHGlobal(length)
                            CM_Get_Device_ID(pcdInstNode, _
                                pDeviceInstance, _
                                length, _
                                0)
                            ' The disk's parent: the USB device whose serial is wanted.
                            InstanceID = Marshal.PtrToStringAuto( _
                                pDeviceInstance)

                            ' Go up one level in the tree 
                            ' and do the same
                            CM_Get_Parent(pcdNextNode, _
                                pcdInstNode, _
                                0)
                            ' One more level up is the hub the USB device is plugged into.
                            CM_Get_Device_ID(pcdNextNode, _
                                pDeviceInstance, _
                                length, _
                                0)
                            device = Marshal.PtrToStringAuto( _
                                pDeviceInstance)
                            Marshal.FreeHGlobal(pDeviceInstance)

                            ' Example: hub ID "USB\ROOT_HUB\1" becomes
                            ' "\\.\USB#ROOT_HUB#1#{f18a0e88-c30c-11d0-8815-00a0c906bed8}".
                            HubDevicePath = "\\.\" & _
                                device.Replace("\", "#") + _
                                "#{" & _
                                GUID_DEVINTERFACE_USB_HUB & _
                                "}"
                            retVal = True
                            Exit Do
                        End If
                    End If
                End If
                memberIndex = memberIndex + 1
            Loop While success = True

        End If

        ' Free off memory and return
        SetupDiDestroyDeviceInfoList(diskClassDevices)
        Return retVal
    End Function


    ''' <summary>
    ''' Returns "" when the hub can't be opened, the port is not connected, or either query
    ''' fails.
    ''' </summary>
    Private Function GetDriverKeyName( _
        ByVal HubPath As String, _
        ByVal PortNumber As Integer) _
        As String
        Dim driverKey As String = ""

        Dim handleToHub As IntPtr = _
            CreateFile(HubPath, _
                GENERIC_WRITE, _
                FILE_SHARE_WRITE, _
                IntPtr.Zero, _
                OPEN_EXISTING, _
                0, _
                IntPtr.Zero)

        ' if we successfully got a handle
        If (handleToHub.ToInt32 <> INVALID_HANDLE_VALUE) Then

            ' whether call to DeviceIoControl() succeeded
            Dim success As Boolean

            ' the length of data returned by DeviceIoControl()
            Dim nBytes As Integer
            ' the size of buffer required by DeviceIoControl()
            Dim nBytesReturned As Integer
            ' the information returned from DeviceIoControl()
            Dim connectionInfoEx As _
                USB_NODE_CONNECTION_INFORMATION_EX
            ' pointer to unmanaged allocated memory
            ' that contains returned data from DeviceIoControl
            Dim pDevInfoEx As IntPtr
            Dim nameConnection As _
                USB_NODE_CONNECTION_DRIVERKEY_NAME
            Dim pNameDevInfoEx As IntPtr

            ' 35 bytes, the packed size of USB_NODE_CONNECTION_INFORMATION_EX.
            nBytes = Marshal.SizeOf( _
                GetType(USB_NODE_CONNECTION_INFORMATION_EX))
            pDevInfoEx = Marshal.AllocHGlobal(nBytes)
            connectionInfoEx = _
                New USB_NODE_CONNECTION_INFORMATION_EX
            ' The port number must be in the buffer before the call, because the driver reads
            ' its input from the same memory it writes to.
            connectionInfoEx.ConnectionIndex = PortNumber
            Marshal.StructureToPtr( _
                connectionInfoEx, _
                pDevInfoEx, _
                True)

            ' call DeviceIoControl to get the actual data
            ' see API for details,
            ' passing pDevInfoEx as lpInBuffer and as lpOutBuffer
            success = _
                DeviceIoControl( _
                    handleToHub, _
                    IOCTL_USB_GET_NODE_CONNECTION_INFORMATION_EX, _
                    pDevInfoEx, _
                    nBytes, _
                    pDevInfoEx, _
                    nBytes, _
                    nBytesReturned, _
                    IntPtr.Zero)

            ' if first call to DeviceIoControl() succeeded
            If (success = True) Then
                ' copy first call data 
                ' into our connectionInfoEx structure
                connectionInfoEx = CType( _
                    Marshal.PtrToStructure( _
                        pDevInfoEx, _
                        GetType(USB_NODE_CONNECTION_INFORMATION_EX)), _
                    USB_NODE_CONNECTION_INFORMATION_EX)

                ' ensure the current port status is connected
                If (connectionInfoEx.ConnectionStatus = USB_CONNECTION_STATUS.DeviceConnected) Then
                    ' The driver key query is sent only for connected ports.
                    nameConnection = _
                        New USB_NODE_CONNECTION_DRIVERKEY_NAME
                    nameConnection.ConnectionIndex = PortNumber

                    ' 4 + 4 + 2048 * 2 = 4104 bytes when strings are Unicode.
                    nBytes = _
                        Marshal.SizeOf(nameConnection)
                    pNameDevInfoEx = _
                        Marshal.AllocHGlobal(nBytes)

                    Marshal.StructureToPtr( _
                        nameConnection, _
                        pNameDevInfoEx, _
                        True)

                    success = _
                        DeviceIoControl( _
                        handleToHub, _
                        IOCTL_USB_GET_NODE_CONNECTION_DRIVERKEY_NAME, _
                        pNameDevInfoEx, _
                        nBytes, _
                        pNameDevInfoEx, _
                        nBytes, _
                        nBytesReturned, _
                        IntPtr.Zero)

                    If (success = True) Then
                        nameConnection = CType( _
                            Marshal.PtrToStructure( _
                            pNameDevInfoEx, _
                            GetType(USB_NODE_CONNECTION_DRIVERKEY_NAME)), _
                            USB_NODE_CONNECTION_DRIVERKEY_NAME)
                        driverKey = _
                            nameConnection.DriverKeyName
                    End If

                    ' Freed here because it exists only inside the connected branch.
                    ' pDevInfoEx is freed on every path below.
                    Marshal.FreeHGlobal( _
                        pNameDevInfoEx)
                End If
            End If

            ' free off memory
            Marshal.FreeHGlobal( _
                pDevInfoEx)

            ' free off the handle on the hub
            CloseHandle( _
                handleToHub)

        End If

        Return driverKey
    End Function


    ''' <summary>
    ''' Returns 0 when the hub can't be opened or the query fails; GetSerialNumber treats 0 as
    ''' an error. bNumberOfPorts is a byte, so the result is at most 255.
    ''' </summary>
    Private Function GetPortCount( _
       ByVal HubDevicePath As String) As Integer

        Dim nPorts As Integer = 0
        ' get a file handle to the connected device
        Dim handleToHub As IntPtr = _
            CreateFile(HubDevicePath, _
            GENERIC_WRITE, _
            FILE_SHARE_WRITE, _
            IntPtr.Zero, _
            OPEN_EXISTING, _
            0, _
            IntPtr.Zero)

        ' if we successfully got a handle
        If (handleToHub.ToInt32 <> INVALID_HANDLE_VALUE) Then

            ' whether call to DeviceIoControl() succeeded
            Dim success As Boolean
            ' the size of buffer required by DeviceIoControl()
            Dim nBytesReturned As Integer
            ' the information returned by DeviceIoControl()
            Dim nodeInfo As USB_NODE_INFORMATION
            ' the length of data returned by DeviceIoControl()
            Dim nBytes As Integer
            ' pointer to unmanaged allocated memory
            ' that contains returned data from DeviceIoControl
            Dim pNodeInfo As IntPtr

            nBytesReturned = 0
            nodeInfo = New USB_NODE_INFORMATION

            '/// As per MSDN documentation
            ' [The IOCTL_USB_GET_NODE_INFORMATION request. 
            ' This request must be sent to a USB hub
            ' device. If the device object is
            ' not a USB hub, 
            ' the IOCTL_USB_GET_NODE_INFORMATION request will
            ' fallover in the bus driver ]

            nodeInfo.NodeType = _
                USB_HUB_NODE.UsbHub

            ' calculate the size of the returned data
            nBytes = _
                Marshal.SizeOf(nodeInfo)

            ' allocate the memory required
            pNodeInfo = _
                Marshal.AllocHGlobal(nBytes)

            ' copy the managed structure to the block of
            ' unmanaged memory allocated to the pointer
            Marshal.StructureToPtr( _
                nodeInfo, _
                pNodeInfo, _
                True)
            ' call DeviceIoControl to get the actual data
            ' see API for details,
            ' passing pNodeInfo as lpOutBuffer
            success = DeviceIoControl( _
                handleToHub, _
                IOCTL_USB_GET_NODE_INFORMATION, _
                pNodeInfo, _
                nBytes, _
                pNodeInfo, _
                nBytes, _
                nBytesReturned, _
                IntPtr.Zero)

            ' if DeviceIoControl() succeeded
            If (success = True) Then

                ' get the data back into our structure 
                nodeInfo = CType( _
                    Marshal.PtrToStructure( _
                    pNodeInfo, _
                    GetType(USB_NODE_INFORMATION)), _
                    USB_NODE_INFORMATION)

                ' get the information we need from the returned data
                nPorts = _
                    nodeInfo.HubInformation.HubDescriptor.bNumberOfPorts
            End If

            ' free off unmanaged memory
            Marshal.FreeHGlobal(pNodeInfo)

            ' close the file handle
            CloseHandle(handleToHub)

        End If

        Return nPorts
    End Function


    ''' <summary>
    ''' Finds the present USB-enumerated device whose driver key equals DriverKeyName. Returns
    ''' "" when none does; the first match wins.
    ''' </summary>
    Private Function FindInstanceIDByKeyName( _
        ByVal DriverKeyName As String) As String

        Dim instanceID As String = ""

        ' Universal Serial Bus controllers registered by serial
        Dim usbClass As String = REGSTR_KEY_USB
        ' ClassGuid 0 goes with DIGCF_ALLCLASSES, so only the "USB" enumerator narrows the
        ' set.
        Dim usbClassDevices As IntPtr = _
            SetupDiGetClassDevs( _
                0, _
                usbClass, _
                IntPtr.Zero, _
                (DIGCF_PRESENT Or DIGCF_ALLCLASSES))
        If (usbClassDevices.ToInt32() <> INVALID_HANDLE_VALUE) Then
            Dim success As Boolean
            Dim memberIndex As Integer
            Dim deviceInfoData As SP_DEVINFO_DATA
            Dim requiredLength As Integer
            Dim valueLength As Integer
            Dim valueType As Integer
            Dim pValue As IntPtr
            Dim buffer As String

            ' One value buffer serves every device and is freed once after the loop.
            pValue = Marshal.AllocHGlobal(BUFFER_SIZE)
            memberIndex = 0
            Do
                deviceInfoData = New SP_DEVINFO_DATA
                deviceInfoData.cbSize = _
                    Marshal.SizeOf(deviceInfoData)
                success = SetupDiEnumDeviceInfo( _
                    usbClassDevices, _
                    memberIndex, _
                    deviceInfoData)
                If (success = True) Then
                    requiredLength = 0
                    ' valueType is overwritten by the call with the property's actual type.
                    valueType = 1
                    ' Reset on each pass so that a failed property read never compares the
                    ' previous device's key.
                    buffer = ""

                    If SetupDiGetDeviceRegistryProperty( _
                        usbClassDevices, _
                        deviceInfoData, _
                        SPDRP_DRIVER, _
                        valueType, _
                        pValue, _
                        BUFFER_SIZE, _
                        requiredLength) Then
                        buffer = Marshal.PtrToStringAuto( _
                            pValue)
                    End If

                    If (buffer = DriverKeyName) Then
                        valueLength = BUFFER_SIZE
                        Dim stringBuilder As _
                            New StringBuilder(valueLength)
                        ' The StringBuilder capacity and the size passed to the call are the
                        ' same value.
                        SetupDiGetDeviceInstanceId( _
                            usbClassDevices, _
                            deviceInfoData, _
                            stringBuilder, _
                            valueLength, _
                            requiredLength)
                        instanceID = stringBuilder.ToString()
                        Exit Do
                    End If
                End If
                memberIndex = memberIndex + 1
            Loop While (success = True)
            Marshal.FreeHGlobal(pValue)
            SetupDiDestroyDeviceInfoList( _
                usbClassDevices)
        End If
        Return instanceID
    End Function


    ''' <summary>
    ''' Returns an all-zero descriptor when the hub can't be opened or the query fails. Its
    ''' iSerialNumber is then 0, which the caller treats as no serial.
    ''' </summary>
    Private Function GetDeviceDescriptor( _
        ByVal HubPath As String, _
        ByVal PortNumber As Integer) _
        As USB_DEVICE_DESCRIPTOR

        Dim devDesc As New USB_DEVICE_DESCRIPTOR
        Dim request As New USB_DESCRIPTOR_REQUEST
        Dim response As New USB_DEVICE_DESCRIPTOR
        Dim handleToHub As IntPtr =
            CreateFile(HubPath, _
                GENERIC_WRITE, _
                FILE_SHARE_WRITE, _
                IntPtr.Zero, _
                OPEN_EXISTING, _
                0, _
                IntPtr.Zero)

        ' if we successfully got a handle
        If (handleToHub.ToInt32 <> INVALID_HANDLE_VALUE) Then

            ' whether call to DeviceIoControl() succeeded
            Dim success As Boolean
            ' the size of buffer required by DeviceIoControl()
            Dim nBytesReturned As Integer
            ' the length of data returned by DeviceIoControl()
            Dim nBytes As Integer
            ' pointer to unmanaged allocated memory
            ' that contains returned data from DeviceIoControl
            Dim pResponse As IntPtr
            Dim pNode As IntPtr

            ' length of buffer required
            nBytes = BUFFER_SIZE
            nBytesReturned = New Integer

            request = New USB_DESCRIPTOR_REQUEST
            request.ConnectionIndex = PortNumber
            ' wValue = 1 << 8 = 256: device descriptor type, index 0. wLength below is 2048 -
            ' 12 = 2036, the room left after the request header.
            request.SetupPacket.wValue = CType( _
                (USB_DEVICE_DESCRIPTOR_TYPE << 8), Short)
            ' needed length of USB_DESCRIPTOR_REQUEST
            request.SetupPacket.wLength = CType((nBytes - Marshal.SizeOf(request)), Short)

            ' allocate the required memory for a 
            ' USB_DESCRIPTOR_REQUEST structure
            pResponse = Marshal.AllocHGlobal( _
                BUFFER_SIZE)

            ' and put the structure into the allocated space
            Marshal.StructureToPtr( _
                request, _
                pResponse, _
                True)

            ' call DeviceIoControl to get the actual data
            ' see API for details,
            ' passing pResponse as lpInBuffer and as lpOutBuffer
            success = DeviceIoControl( _
                handleToHub, _
                IOCTL_USB_GET_DESCRIPTOR_FROM_NODE_CONNECTION, _
                pResponse, _
                nBytes, _
                pResponse, _
                nBytes, _
                nBytesReturned, _
                IntPtr.Zero)

            ' if DeviceIoControl() succeeded
            If (success = True) Then
                ' the "bytes" returned are
                ' contained in the structure
                ' after the request, therefore we need to offset 
                ' the Data pointer by the length of 
                ' a UsbDescriptorRequest when marshaling it as
                ' a USB_DEVICE_DESCRIPTOR
                pNode = New IntPtr( _
                    pResponse.ToInt32 + Marshal.SizeOf(request))
                ' The descriptor starts 12 bytes in, right after the request header.
                response = CType(Marshal.PtrToStructure( _
                    pNode, _
                    GetType(USB_DEVICE_DESCRIPTOR)), _
                    USB_DEVICE_DESCRIPTOR)
                devDesc = response
            End If

            ' free off memory
            Marshal.FreeHGlobal( _
                pResponse)

            ' close handle to hub
            CloseHandle( _
                handleToHub)

        End If

        Return devDesc
    End Function


    ''' <summary>
    ''' Reads string descriptor Index from the device on PortNumber. Returns "" on any failure.
    ''' </summary>
    Private Function GetStringDescriptor( _
        ByVal HubPath As String, _
        ByVal PortNumber As Integer, _
        ByVal Index As Integer) As String

        Dim descriptor As String = ""

        Dim request As New USB_DESCRIPTOR_REQUEST
        Dim handleToHub As IntPtr = _
            CreateFile(HubPath, _
                    GENERIC_WRITE, _
                    FILE_SHARE_WRITE, _
                    IntPtr.Zero, _
                    OPEN_EXISTING, _
                    0, _
                    IntPtr.Zero)

        ' if we successfully got a handle
        If (handleToHub.ToInt32 <> INVALID_HANDLE_VALUE) Then

            ' whether call to DeviceIoControl() succeeded
            Dim success As Boolean
            ' the size of buffer required by DeviceIoControl()
            Dim nBytesReturned As Integer
            ' the length of data returned by DeviceIoControl()
            Dim nBytes As Integer
            ' pointer to unmanaged allocated memory
            ' that contains returned data from DeviceIoControl
            Dim pRequest As IntPtr
            Dim pNode As IntPtr
            Dim stringDescriptor As New USB_STRING_DESCRIPTOR

            ' length of buffer required
            nBytes = BUFFER_SIZE
            nBytesReturned = 0

            request = New USB_DESCRIPTOR_REQUEST
            request.ConnectionIndex = PortNumber
            ' Example: Index 3 gives (3 << 8) + 3 = 771.
            request.SetupPacket.wValue = CType((USB_STRING_DESCRIPTOR_TYPE << 8) + Index, Short)
            ' needed length of USB_DESCRIPTOR_REQUEST
            request.SetupPacket.wLength = CType((nBytes - Marshal.SizeOf(request)), Short)
            ' For string requests, wIndex carries the language ID.
            request.SetupPacket.wIndex = &H409

            Dim buf As String
            ' With 2-byte chars this is 1024 null chars, so the buffer is 2048 zero bytes plus
            ' a terminator. The zero fill leaves a null right after the returned text, which
            ' is where bString stops reading.
            buf = New String(CChar(vbNullChar), BUFFER_SIZE \ Marshal.SystemDefaultCharSize)
            ' allocate the required memory for a UsbDescriptorRequest structure
            pRequest = Marshal.StringToHGlobalAuto(buf)
            ' The request header overwrites the start of the zeroed buffer; the driver writes
            ' the reply after it.
            Marshal.StructureToPtr( _
                request, pRequest, True)

            ' call DeviceIoControl to get the actual data
            ' see API for details,
            ' passing pRequest as lpInBuffer and as lpOutBuffer
            success = _
                DeviceIoControl( _
                    handleToHub, _
                    IOCTL_USB_GET_DESCRIPTOR_FROM_NODE_CONNECTION, _
                    pRequest, _
                    nBytes, _
                    pRequest, _
                    nBytes, _
                    nBytesReturned, _
                    IntPtr.Zero)

            ' if DeviceIoControl() succeeded
            If (success = True) Then
                ' the "bytes" returned are
                ' contained in the structure
                ' after the request, therefore we need to offset 
                ' the Data pointer by the length of 
                ' a UsbDescriptorRequest when marshalling it as
                ' a UsbStringDescriptor
                pNode = New IntPtr( _
                    pRequest.ToInt32 + Marshal.SizeOf(request))
                ' bString is read as at most 255 characters, ending at the first null.
                stringDescriptor = _
                    CType(Marshal.PtrToStructure( _
                    pNode, _
                    GetType(USB_STRING_DESCRIPTOR)), _
                    USB_STRING_DESCRIPTOR)
                descriptor = _
                    stringDescriptor.bString
            End If

            ' free off memory
            Marshal.FreeHGlobal( _
                pRequest)

            ' close handle to hub
            CloseHandle( _
                handleToHub)

        End If

        ' pRequest came from StringToHGlobalAuto, whose memory FreeHGlobal releases.
        Return descriptor
    End Function
End Class
