Imports System.IO
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public WithEvents img_prog As IMG_Write_Progress

    ''' <summary>
    ''' Manuelle Prüfung: "alle" startet einen Verify-Thread für jeden Port mit Stick, sonst nur
    ''' für den Port in port.
    ''' </summary>
    Private Sub prüfen2(ByVal auswahl As String, ByVal meldung As String, ByVal port As String)
        If prüfport(1, auswahl, port, laufwerk1.Text) Then calcV1 = New datavery1 : verify_start(calcV1, 1, laufwerk1.Text, PictureBox5, quellpfad)
        If prüfport(2, auswahl, port, TextBox5.Text) Then calcV2 = New datavery2 : verify_start(calcV2, 2, TextBox5.Text, PictureBox9, quellpfad)
        If prüfport(3, auswahl, port, TextBox8.Text) Then calcV3 = New datavery3 : verify_start(calcV3, 3, TextBox8.Text, PictureBox10, quellpfad)
        If prüfport(4, auswahl, port, TextBox11.Text) Then calcV4 = New datavery4 : verify_start(calcV4, 4, TextBox11.Text, PictureBox11, quellpfad)
        If prüfport(5, auswahl, port, TextBox35.Text) Then calcV5 = New datavery5 : verify_start(calcV5, 5, TextBox35.Text, PictureBox12, quellpfad)
        If prüfport(6, auswahl, port, TextBox32.Text) Then calcV6 = New datavery6 : verify_start(calcV6, 6, TextBox32.Text, PictureBox13, quellpfad)
        If prüfport(7, auswahl, port, TextBox29.Text) Then calcV7 = New datavery7 : verify_start(calcV7, 7, TextBox29.Text, PictureBox14, quellpfad)
    End Sub

    ''' <summary>
    ''' Ein V2+ Hub wurde gefunden: das 10-Port-Fenster übernimmt, die eigene Erkennung endet.
    ''' </summary>
    Private Sub copybox_10port()
        Timer2.Enabled = False
        Timer3.Enabled = False
        Me.Hide()
        My.Forms.Form1_10_Port.Show()
    End Sub

    ''' <summary>
    ''' Laufwerksdaten eines Ports für die USB-Info.
    ''' </summary>
    Private Function ld(ByVal port As String, ByVal pfad As String) As String
        Return "Port " & port & ": " & pfad & " \ " & physical_drive(CInt(port)) & " \ " & freier_speicher(pfad) & " Bytes frei" & vbNewLine
    End Function

End Class
