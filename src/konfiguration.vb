Imports System.IO

Public Class konfiguration

    ' The keys of copybox.ini in the order of TextBox1 to TextBox19. Form1 reads
    ' LAUFWERK 1 to 7 and skips 8 to 10, Form1_10_Port reads all ten.
    Private schluessel() As String = {"MASTERPFAD", "PROG_ID", "CONTENTPFAD", "CONTENT", "FORMAT", "DEBUG", "ONLINE", "FV", "FF", _
        "LAUFWERK 1", "LAUFWERK 2", "LAUFWERK 3", "LAUFWERK 4", "LAUFWERK 5", "LAUFWERK 6", "LAUFWERK 7", "LAUFWERK 8", "LAUFWERK 9", "LAUFWERK 10"}
    Private felder() As TextBox
    ' All lines of the file, so that keys without a box are kept when writing.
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
                ' As Form1 reads it: key trimmed and upper case, value between the first and
                ' second "="; with duplicate keys the last one counts.
                teile = Split(zeile, "=")
                For i = 0 To UBound(schluessel)
                    If UCase(Trim(teile(0))) = schluessel(i) And UBound(teile) > 0 Then felder(i).Text = Trim(teile(1))
                Next
            Loop
            FileClose(dateinr)
        End If
    End Sub

    ' OK writes copybox.ini anew: lines with a shown key get the value from the
    ' box, all other lines stay as they were. Cancel (Button2) closes without writing.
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
        ' Keys not yet in the file go at the end, but only with a value.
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
