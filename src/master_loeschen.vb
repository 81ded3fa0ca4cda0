Imports System.IO

Public Class master_loeschen

    ' Lists the masters, i.e. the folders under contentpfad\Masterdaten.
    Private Sub master_loeschen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ordner As DirectoryInfo

        Me.Text = sprachdatei(73)
        Label1.Text = sprachdatei(12)
        ListBox1.Items.Clear()
        For Each ordner In New DirectoryInfo(contentpfad & "\Masterdaten").GetDirectories()
            ListBox1.Items.Add(ordner.Name)
        Next
    End Sub

    ' OK deletes the chosen master's folder with all its content. Read-only files and
    ' folders are released first. If it was the current master, the caller then takes Temp\.
    ' Cancel (Button2) deletes nothing.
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
