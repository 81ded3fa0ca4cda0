Imports System.Threading

''' <summary>
''' The image_lesen dialog (Form1_10_Port, MenuItem29): reads a stick's volume with
''' RAWmode_Port1.IMG_lesen into an image file (100-byte header, then the cylinders).
''' </summary>
Public Class image_lesen

    Public WithEvents RAWimage1 As RAWmode_Port1
    Dim mythread As Thread

    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" _
    (ByVal RootDir As String) As Integer

    Private Sub image_lesen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        ' Removable drives (GetDriveType = 2) from A:\ to Z:\; the last one found is preselected.
        For i = 65 To 90
            If GetDriveType(Chr(i) & ":\") = 2 Then
                ComboBox1.Items.Add(Chr(i) & ":\")
                ComboBox1.Text = Chr(i) & ":\"
            End If
        Next i
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            TextBox1.Text = SaveFileDialog1.FileName
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If ComboBox1.Text = "" Or TextBox1.Text = "" Then
            Exit Sub
        End If
        ' A cancel (img_stop = -1) from before must not end this run.
        img_stop = 0
        Button2.Enabled = False
        Button3.Enabled = True

        RAWimage1 = New RAWmode_Port1
        RAWimage1.quelle = ComboBox1.Text
        RAWimage1.ziel = TextBox1.Text
        mythread = New Thread(AddressOf RAWimage1.IMG_lesen)
        mythread.Start()
    End Sub

    ''' <summary>
    ''' img_stop = -1 ends IMG_lesen after the current cylinder.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        img_stop = -1
        Button2.Enabled = True
        Button3.Enabled = False
    End Sub

    Private Sub image_lesen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        img_stop = -1
    End Sub

    Private Sub RAWimage1_refresh_1(ByVal obj As Object, ByVal ist As Int64, ByVal soll As Int64, ByVal speed As Double, ByVal status As String) Handles RAWimage1.refresh_1
        If InvokeRequired Then Invoke(New RAWmode_Port1.refresh_1EventHandler(AddressOf RAWimage1_refresh_1), obj, ist, soll, speed, status) : Exit Sub

        On Error Resume Next

        Label3.Text = Format(ist / 1024 / 1024, "0.0") & " \ " & Format(soll / 1024 / 1024, "0.0") & " MB"
        If ist <= soll Then
            ' ProgressBar counts in Integer: above the Int32 range, in thousandths.
            If soll > 2147483645 Then
                ProgressBar1.Maximum = soll / 1000
                ProgressBar1.Value = ist / 1000
            Else
                ProgressBar1.Maximum = soll
                ProgressBar1.Value = ist
            End If
        End If
        If speed > 0 Then
            Label4.Text = Format(speed, "0.00") & " MB/s"
        End If
        Label5.Text = status

        ' -2: finished, cancelled or write error; -3: read error.
        If speed = -2 Or speed = -3 Then
            Button2.Enabled = True
            Button3.Enabled = False
        End If
        If speed = -3 Then
            MsgBox("Read Error")
        End If

    End Sub
End Class
