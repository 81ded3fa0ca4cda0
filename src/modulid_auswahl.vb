' Dialog that lets the user pick a module ID and hands the choice back through modul_id_auswahl_.
' Loading clears that value and lists module_id(1) to module_id(module_z). OK stores the selected
' entry, or warns if none is selected. Cancel leaves the value empty.
Partial Public Class modulid_auswahl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        modul_id_auswahl_ = ""
        Me.Close()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Me.ListBox1.SelectedIndex < 0 Then
            MsgBox("Es wurde keine ID gewählt")
        Else
            modul_id_auswahl_ = Me.ListBox1.Items(Me.ListBox1.SelectedIndex)
            Me.Close()
        End If

    End Sub

    Private Sub modulid_auswahl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        modul_id_auswahl_ = ""

        Me.ListBox1.Items.Clear()
        For i = 1 To module_z
            Me.ListBox1.Items.Add(module_id(i))
        Next

    End Sub
End Class
