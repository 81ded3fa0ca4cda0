Imports System.IO

Public Class master_loeschen

    ' Listet die Master, also die Ordner unter contentpfad\Masterdaten.
    Private Sub master_loeschen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ordner As DirectoryInfo

        Me.Text = sprachdatei(73)
        Label1.Text = sprachdatei(12)
        ListBox1.Items.Clear()
        For Each ordner In New DirectoryInfo(contentpfad & "\Masterdaten").GetDirectories()
            ListBox1.Items.Add(ordner.Name)
        Next
    End Sub

    ' OK löscht den Ordner des gewählten Masters mit allem Inhalt. Schreibgeschützte Dateien und
    ' Ordner werden vorher freigegeben. War es der aktuelle Master, nimmt der Aufrufer danach Temp\.
    ' Abbruch (Button2) löscht nichts.
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ordner As DirectoryInfo
        Dim eintrag As FileSystemInfo

        On Error GoTo fehler
        If ListBox1.SelectedIndex >= 0 Then
            ordner = New DirectoryInfo(contentpfad & "\Masterdaten\" & ListBox1.SelectedItem)
            For Each eintrag In ordner.GetFileSystemInfos("*", SearchOption.AllDirectories)
                eintrag.Attributes = FileAttributes.Normal
            Next
            ordner.Attributes = FileAttributes.Normal
            ordner.Delete(True)
        End If
        Me.Close()
        Exit Sub
fehler:
        MsgBox(sprachdatei(27) & Err.Description)
    End Sub

End Class
