Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles
Namespace Iso_Modul
Class Win32
    <DllImportAttribute("kernel32.dll", EntryPoint:="CreateFile", SetLastError:=True)> _
    private Shared Function CreateFile(lpFileName As string, dwDesiredAccess As UInteger, dwShareMode As UInteger, lpSecurityAttributes As IntPtr, dwCreationDisposition As UInteger, dwFlagsAndAttributes As UInteger, hTemplateFile As IntPtr) As IntPtr
    End function

    private shared GENERIC_READ As UInteger = &h80000000UI
    private shared FILE_SHARE_READ As UInteger = &h00000001UI
    private shared FILE_SHARE_WRITE As UInteger = &h00000002UI
    private shared OPEN_EXISTING As UInteger = 3
    private shared FILE_ATTRIBUTE_NORMAL As UInteger = &h80

    Public Shared Function CreateFile(device As string) As SafeFileHandle
        Dim hCreateFile As IntPtr
        ' The trailing backslash is dropped so that "E:\" opens as "\\.\E:", which is the raw
        ' volume and not its root folder. A mounted volume is held open for writing by the
        ' system, so write sharing is needed as well.
        Dim devClean As String = if(device.EndsWith("\"), device.Substring(0,device.Length - 1), device)
        hCreateFile  = CreateFile(String.Format("\\.\{0}", devClean), GENERIC_READ, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, IntPtr.Zero)
        ' True makes the SafeFileHandle own the handle, so disposing it closes the handle.
        Return new Microsoft.Win32.SafeHandles.SafeFileHandle(hCreateFile, true)
    End Function
End Class
End Namespace
