Imports System.IO

Public Class master_auswaehlen

    ' Lists the masters, i.e. the folders under contentpfad\Masterdaten. The current one is preselected.
    Private Sub master_auswaehlen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ordner As DirectoryInfo

        Me.Text = sprachdatei(63)
        Label1.Text = sprachdatei(12)
        ListBox1.Items.Clear()
        For Each ordner In New DirectoryInfo(contentpfad & "\Masterdaten").GetDirectories()
            ListBox1.Items.Add(ordner.Name)
        Next
        ListBox1.SelectedItem = Replace(masterpfad, "\", "")
    End Sub

    ' OK sets masterpfad to "<name>\" and VolumeName as Form1_Load does: first line of
    ' ProjektPfad\7xCopyBox_info\<name>.dat, else fourth line of ucb.info, else empty.
    ' The caller then reads masterpfad and shows VolumeName. Cancel (Button2) changes nothing.
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim mastername As String
        Dim zeile As String
        Dim dateinr, i As Integer

        If ListBox1.SelectedIndex >= 0 Then
            mastername = ListBox1.SelectedItem
            masterpfad = mastername & "\"
            VolumeName = ""
            dateinr = FreeFile()
            If File.Exists(ProjektPfad & "\7xCopyBox_info\" & mastername & ".dat") Then
                FileOpen(dateinr, ProjektPfad & "\7xCopyBox_info\" & mastername & ".dat", OpenMode.Input)
                VolumeName = LineInput(dateinr)
                FileClose(dateinr)
            ElseIf File.Exists(contentpfad & "\Masterdaten\" & mastername & "\ucb.info") Then
                FileOpen(dateinr, contentpfad & "\Masterdaten\" & mastername & "\ucb.info", OpenMode.Input)
                i = 0
                Do While Not EOF(dateinr)
                    zeile = LineInput(dateinr)
                    i = i + 1
                    If i = 4 Then VolumeName = zeile
                Loop
                FileClose(dateinr)
            End If
        End If
        Me.Close()
    End Sub

End Class
