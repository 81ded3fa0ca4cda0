Imports System.IO
Imports System.Runtime.InteropServices

' FileSystemObject.vb - stand-in for the COM class Scripting.FileSystemObject (Windows Script Runtime)
' that master_erfassen and Module1.volume_name2 create with CreateObject("Scripting.FileSystemObject")
' to read a drive's volume label. There is no COM under Mono: its CreateObject makes the class of the
' loaded assemblies whose ProgId fits, this one. Built into the program (src/USBCopy.vbproj).
' Only the members called: GetAbsolutePathName, GetDriveName, GetDrive and the drive's VolumeName.
' Drives as in stubs/win32.c: "E:" is the stick E, whose label is the text of <drives>/E.label
' (<drives> = $USBCOPY_DRIVES; written by SetVolumeLabelA; no file = no label). Any other path lies on
' the Linux root "/", which has no label.
<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    ''' <summary>"E:" becomes "E:\", a path with a drive letter stays, any other becomes absolute.</summary>
    Public Function GetAbsolutePathName(ByVal pfad As String) As String
        If pfad Like "[A-Za-z]:" Then Return pfad & "\"
        If pfad Like "[A-Za-z]:*" Then Return pfad
        Return Path.GetFullPath(pfad)
    End Function

    ''' <summary>"E:\folder" gives "E:", "/tmp/x" gives "/", a path without a root "".</summary>
    Public Function GetDriveName(ByVal pfad As String) As String
        If pfad Like "[A-Za-z]:*" Then Return Strings.Left(pfad, 2)
        Return Path.GetPathRoot(pfad)
    End Function

    Public Function GetDrive(ByVal laufwerk As String) As Drive
        Return New Drive(laufwerk)
    End Function

    Public Class Drive
        Private ReadOnly laufwerk As String

        Public Sub New(ByVal laufwerk As String)
            Me.laufwerk = laufwerk
        End Sub

        Public ReadOnly Property VolumeName As String
            Get
                Dim datei As String = Environment.GetEnvironmentVariable("USBCOPY_DRIVES") & "/" & UCase(Strings.Left(laufwerk, 1)) & ".label"
                If laufwerk Like "[A-Za-z]:*" AndAlso File.Exists(datei) Then
                    Return File.ReadAllText(datei).TrimEnd(ControlChars.Cr, ControlChars.Lf)
                End If
                Return ""
            End Get
        End Property
    End Class

End Class
