Imports System.IO
Imports System.Threading

Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paralleles Kopieren: kopiertimer_Tick startet pro Tick einen Port. Ein Port mit Stick, der
    ''' bereit ist (sprachdatei(18)), bekommt seinen Kopier-Thread.
    ''' </summary>
    Private Sub kopie_sp1()
        If port_bereit(1, laufwerk1.Text) Then calc1 = New datacopy1 : kopie_sp(calc1, 1, laufwerk1.Text, PictureBox5)
    End Sub
    Private Sub kopie_sp2()
        If port_bereit(2, TextBox5.Text) Then calc2 = New datacopy2 : kopie_sp(calc2, 2, TextBox5.Text, PictureBox9)
    End Sub
    Private Sub kopie_sp3()
        If port_bereit(3, TextBox8.Text) Then calc3 = New datacopy3 : kopie_sp(calc3, 3, TextBox8.Text, PictureBox10)
    End Sub
    Private Sub kopie_sp4()
        If port_bereit(4, TextBox11.Text) Then calc4 = New datacopy4 : kopie_sp(calc4, 4, TextBox11.Text, PictureBox11)
    End Sub
    Private Sub kopie_sp5()
        If port_bereit(5, TextBox35.Text) Then calc5 = New datacopy5 : kopie_sp(calc5, 5, TextBox35.Text, PictureBox12)
    End Sub
    Private Sub kopie_sp6()
        If port_bereit(6, TextBox32.Text) Then calc6 = New datacopy6 : kopie_sp(calc6, 6, TextBox32.Text, PictureBox13)
    End Sub
    Private Sub kopie_sp7()
        If port_bereit(7, TextBox29.Text) Then calc7 = New datacopy7 : kopie_sp(calc7, 7, TextBox29.Text, PictureBox14)
    End Sub
    Private Sub kopie_sp8()
        If port_bereit(8, TextBox25.Text) Then calc8 = New datacopy8 : kopie_sp(calc8, 8, TextBox25.Text, PictureBox3)
    End Sub
    Private Sub kopie_sp9()
        If port_bereit(9, TextBox21.Text) Then calc9 = New datacopy9 : kopie_sp(calc9, 9, TextBox21.Text, PictureBox2)
    End Sub
    Private Sub kopie_sp10()
        If port_bereit(10, TextBox18.Text) Then calc10 = New datacopy10 : kopie_sp(calc10, 10, TextBox18.Text, PictureBox1)
    End Sub

    Private Function port_bereit(ByVal n As Integer, ByVal pfad As String) As Boolean
        Return pfad <> "" And Directory.Exists(pfad) And status(n) = sprachdatei(18)
    End Function

    Private Sub kopie_sp(ByVal calc As Object, ByVal n As Integer, ByVal pfad As String, ByVal bild As PictureBox)
        status(n) = sprachdatei(24)
        Vstatus(n) = "0"
        portstatus(n) = 1
        copytime(n) = timer()
        bild.Visible = True
        calc.stick_ = CStr(n)
        calc.laufwerk_ = IIf(pfad.EndsWith("\"), pfad, pfad & "\")
        calc.quellpfad_ = quellpfad
        calc.dir1_ = New DirectoryInfo(quellpfad)
        calc.lösch = IIf(CheckBox3.Checked, 1, 0)
        calc.verivy = CheckBox1.Checked
        calc.ph_drive_2 = Val(physical_drive(n))
        Dim t As New Thread(Sub() calc.p1())
        t.Start()
    End Sub

    Private Sub img_copy_fortschrittsüberwachung()
        img_prog = New IMG_Write_Progress
        img_prog.starten(quellpfad, 10)
    End Sub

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
        If prüfport(8, auswahl, port, TextBox25.Text) Then calcV8 = New datavery8 : verify_start(calcV8, 8, TextBox25.Text, PictureBox3, quellpfad)
        If prüfport(9, auswahl, port, TextBox21.Text) Then calcV9 = New datavery9 : verify_start(calcV9, 9, TextBox21.Text, PictureBox2, quellpfad)
        If prüfport(10, auswahl, port, TextBox18.Text) Then calcV10 = New datavery10 : verify_start(calcV10, 10, TextBox18.Text, PictureBox1, quellpfad)
    End Sub

End Class
