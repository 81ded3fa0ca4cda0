Imports System.IO

Public Class konfiguration

    ' Die Schlüssel von copybox.ini in der Reihenfolge von TextBox1 bis TextBox19. Form1 liest
    ' LAUFWERK 1 bis 7 und überspringt 8 bis 10, Form1_10_Port liest alle zehn.
    Private schluessel() As String = {"MASTERPFAD", "PROG_ID", "CONTENTPFAD", "CONTENT", "FORMAT", "DEBUG", "ONLINE", "FV", "FF", _
        "LAUFWERK 1", "LAUFWERK 2", "LAUFWERK 3", "LAUFWERK 4", "LAUFWERK 5", "LAUFWERK 6", "LAUFWERK 7", "LAUFWERK 8", "LAUFWERK 9", "LAUFWERK 10"}
    Private felder() As TextBox
    ' Alle Zeilen der Datei, damit Schlüssel ohne Feld beim Schreiben erhalten bleiben.
    Private zeilen As New List(Of String)

    Private Sub konfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dateinr As Integer
        Dim zeile As String
        Dim teile() As String
        Dim i As Integer

        Me.Text = sprachdatei(2)
        felder = New TextBox() {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8, TextBox9, _
            TextBox10, TextBox11, TextBox12, TextBox13, TextBox14, TextBox15, TextBox16, TextBox17, TextBox18, TextBox19}

        zeilen.Clear()
        If File.Exists(Application.StartupPath & "\copybox.ini") Then
            dateinr = FreeFile()
            FileOpen(dateinr, Application.StartupPath & "\copybox.ini", OpenMode.Input)
            Do While Not EOF(dateinr)
                zeile = LineInput(dateinr)
                zeilen.Add(zeile)
                ' Wie beim Lesen in Form1: Schlüssel getrimmt und groß, Wert zwischen erstem und
                ' zweitem "=", bei doppelten Schlüsseln gilt der letzte.
                teile = Split(zeile, "=")
                For i = 0 To UBound(schluessel)
                    If UCase(Trim(teile(0))) = schluessel(i) And UBound(teile) > 0 Then felder(i).Text = Trim(teile(1))
                Next
            Loop
            FileClose(dateinr)
        End If
    End Sub

    ' OK schreibt copybox.ini neu: Zeilen mit einem gezeigten Schlüssel bekommen den Wert aus dem
    ' Feld, alle anderen Zeilen bleiben, wie sie waren. Abbruch (Button2) schließt ohne zu schreiben.
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dateinr As Integer
        Dim teile() As String
        Dim gefunden() As Boolean
        Dim i, z As Integer

        ReDim gefunden(UBound(schluessel))
        For z = 0 To zeilen.Count - 1
            teile = Split(zeilen(z), "=")
            For i = 0 To UBound(schluessel)
                If UCase(Trim(teile(0))) = schluessel(i) Then
                    zeilen(z) = schluessel(i) & "=" & Trim(felder(i).Text)
                    gefunden(i) = True
                End If
            Next
        Next
        ' Schlüssel, die noch nicht in der Datei stehen, kommen ans Ende, aber nur mit einem Wert.
        For i = 0 To UBound(schluessel)
            If gefunden(i) = False And Trim(felder(i).Text) <> "" Then zeilen.Add(schluessel(i) & "=" & Trim(felder(i).Text))
        Next

        dateinr = FreeFile()
        FileOpen(dateinr, Application.StartupPath & "\copybox.ini", OpenMode.Output)
        For z = 0 To zeilen.Count - 1
            PrintLine(dateinr, zeilen(z))
        Next
        FileClose(dateinr)
        Me.Close()
    End Sub

End Class
