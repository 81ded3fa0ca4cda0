Public Class info

    ' Name and version come from the assembly, as versions_nr does in Form1_Load.
    Private Sub info_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = sprachdatei(4)
        Label1.Text = My.Application.Info.ProductName
        Label2.Text = "Version " & My.Application.Info.Version.ToString
    End Sub

End Class
