Imports System.Runtime.InteropServices

''' <summary>
''' A drive's geometry as IOCTL_DISK_GET_DRIVE_GEOMETRY returns it (Win32 layout).
''' </summary>
<StructLayout(LayoutKind.Sequential)> _
Public Structure DISK_GEOMETRY
    ''' <summary>
    ''' With sequential layout, the 8-byte Long and four 4-byte Integers give a 24-byte structure
    ''' that matches the Win32 DISK_GEOMETRY.
    ''' </summary>
    Public Cylinders As Long
    Public MediaType As Integer
    Public TracksPerCylinder As Integer
    Public SectorsPerTrack As Integer
    Public BytesPerSector As Integer
End Structure

''' <summary>
''' Attaching and detaching drives for RAW access: handles through kernel32, locking,
''' dismounting and unlocking the volume through DeviceIoControl.
''' </summary>
Module Modul_anabmeldung

    Public threadstop As Boolean = False

    ''' <summary>
    ''' These are the standard Windows volume control codes, sent without input or output buffers
    ''' through DeviceIoControl below.
    ''' </summary>
    Private Const FSCTL_LOCK_VOLUME As Integer = &H90018
    Private Const FSCTL_DISMOUNT_VOLUME As Integer = &H90020
    Private Const FSCTL_UNLOCK_VOLUME As Integer = &H9001C

    ''' <summary>
    ''' Handles are typed Integer here, so a failed CreateFileA comes back as -1 and callers compare
    ''' against that value.
    ''' </summary>
    Public Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As Integer
    Public Declare Function ReadFile Lib "kernel32" (ByVal hFile As Integer, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    Public Declare Function WriteFile Lib "kernel32" (ByVal hFile As Integer, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Boolean
    ''' <summary>
    ''' The FSCTL calls pass a literal 0 for lpBytesReturned, so the byte count is written to a
    ''' temporary and discarded.
    ''' </summary>
    Private Declare Function DeviceIoControl Lib "kernel32" (ByVal hDevice As Integer, ByVal dwIoControlCode As Integer, ByVal lpInBuffer As IntPtr, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean

    ''' <summary>
    ''' Locking needs a handle to the volume opened with read and write access, and it returns False
    ''' while other handles still have files open on it.
    ''' </summary>
    Public Function LockVolume2(ByVal hVolume As Integer) As Boolean
        Return DeviceIoControl(hVolume, FSCTL_LOCK_VOLUME, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, IntPtr.Zero)
    End Function

    ''' <summary>
    ''' Dismounting is done on the locked handle and before UnlockVolume.
    ''' </summary>
    Public Function DismountVolume(ByVal hVolume As Integer) As Boolean
        Return DeviceIoControl(hVolume, FSCTL_DISMOUNT_VOLUME, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, IntPtr.Zero)
    End Function

    Public Function UnlockVolume(ByVal hVolume As Integer) As Boolean
        Return DeviceIoControl(hVolume, FSCTL_UNLOCK_VOLUME, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, IntPtr.Zero)
    End Function

    ''' <summary>
    ''' The arithmetic runs in Integer. The largest value is 23:59:59.999, which gives 86,399,999,
    ''' so a difference taken across midnight comes out negative.
    ''' </summary>
    Function timer() As Long
        Dim DT As DateTime = Now()
        ' Milliseconds since midnight
        Return (DT.Hour * 3600 + DT.Minute * 60 + DT.Second) * 1000 + DT.Millisecond
    End Function

End Module
