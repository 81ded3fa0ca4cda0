Public Class sprache_wählen

    ' OK sets sprache1 to the chosen language file. sprachversion then reads sprache1.
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If RadioButton1.Checked = True Then
            sprache1 = "german1.dat"
        Else
            sprache1 = "english1.dat"
        End If
        FileOpen(1, Application.StartupPath & "\language.dat", OpenMode.Output)
        PrintLine(1, sprache1)
        FileClose(1)
        Me.Close()
    End Sub

End Class
