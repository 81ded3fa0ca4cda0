Imports System.Runtime.InteropServices

Partial Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Public proxy_activ As Boolean = False
    Public proxyip As String = ""
    Public proxyport As String = ""
    Public proxy_benutzer As String = ""
    Public proxy_paswort As String = ""
    Dim status(11) As String
    Dim USB_SN(0) As String
    Public verify_marker(11) As Long
    Dim port_1(7) As Integer

End Class
