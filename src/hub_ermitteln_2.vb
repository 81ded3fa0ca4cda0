' Fetches USB information from a native library and passes the returned text to subscribers
' through the done_hubermitteln event.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public Class hub_ermitteln_2
    '  port = ziellaufwerk und quell_pfad

    <DllImport("oem_usb_support.dll", CharSet:=CharSet.Ansi)>
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function

    Private Declare Ansi Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String

    Public Event done_hubermitteln(ByVal obj As Object, ByVal result As String)

    Sub p1()
        ' On any error the sub ends at fehler without raising the event, so subscribers get no
        ' result.
        On Error GoTo fehler
        Dim erg As String = Get_USB_Information2(True, 3, 0)

        RaiseEvent done_hubermitteln(Me, erg)
        Exit Sub
fehler:

    End Sub


End Class
