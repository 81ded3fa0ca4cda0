Imports USB_Copy
Imports System.Linq

''' <summary>
''' The manual verify (Button4 → manuelles_prüfen → prüfen2) compares each stick through
''' its verify worker dataveryN with the master, in both windows.
''' </summary>
Public Class VerifyTests

    ' Drive box and file bar of ports 1..10 (Form1 has the first seven).
    Private Shared ReadOnly Laufwerke() As String = {"laufwerk1", "TextBox5", "TextBox8", "TextBox11", "TextBox35", "TextBox32", "TextBox29", "TextBox25", "TextBox21", "TextBox18"}
    Private Shared ReadOnly Balken() As String = {"ProgressBar1", "ProgressBar2", "ProgressBar3", "ProgressBar4", "ProgressBar8", "ProgressBar7", "ProgressBar6", "ProgressBar13", "ProgressBar12", "ProgressBar11"}

    <Fact>
    Public Sub Form1_Ordnermaster_guter_Stick_ok_geaenderter_und_unvollstaendiger_fehlerhaft()
        Using f As New Form1
            Ordnermaster(f, 7)
        End Using
    End Sub

    <Fact>
    Public Sub Form1_10_Port_Ordnermaster_guter_Stick_ok_geaenderter_und_unvollstaendiger_fehlerhaft()
        Using f As New Form1_10_Port
            Ordnermaster(f, 10)
        End Using
    End Sub

    <Fact>
    Public Sub Form1_Imagemaster_ein_abweichender_Block_fehlerhaft()
        Using f As New Form1
            Imagemaster(f, 7)
        End Using
    End Sub

    <Fact>
    Public Sub Form1_10_Port_Imagemaster_ein_abweichender_Block_fehlerhaft()
        Using f As New Form1_10_Port
            Imagemaster(f, 10)
        End Using
    End Sub

    ''' <summary>Ports 1, 4 and the last: good, one file changed, one file missing.</summary>
    Private Shared Sub Ordnermaster(ByVal f As Form, ByVal letzter As Integer)
        Dim m As String = Master(f)
        File.WriteAllText(Path.Combine(m, "a.txt"), "eins")
        Directory.CreateDirectory(Path.Combine(m, "sub"))
        File.WriteAllText(Path.Combine(m, "sub", "b.txt"), "zwei")
        Dim ports() As Integer = {1, 4, letzter}
        Dim sticks As String = NeueSticks(Buchstaben(ports))
        For Each p As Integer In ports
            Dim s As String = Path.Combine(sticks, Chr(68 + p))
            Directory.CreateDirectory(Path.Combine(s, "sub"))
            File.WriteAllText(Path.Combine(s, "a.txt"), "eins")
            File.WriteAllText(Path.Combine(s, "sub", "b.txt"), "zwei")
        Next
        File.WriteAllText(Path.Combine(sticks, "H", "sub", "b.txt"), "zwie")
        File.Delete(Path.Combine(sticks, Chr(68 + letzter), "a.txt"))

        Dim status() As String = Pruefen(f, ports)
        Assert.Equal({sprachdatei(26), sprachdatei(33), sprachdatei(33)}, {status(1), status(4), status(letzter)})
        For Each p As Integer In ports
            Assert.True(CType(Control(f, Balken(p - 1)), ProgressBar).Value > 0, "Balken von Port " & p)
        Next
    End Sub

    ''' <summary>
    ''' All ports with the master's image; port 4 differs by one byte in one block. Then every stick is
    ''' cut to the first two cylinders: the image's empty end must not pass as read.
    ''' </summary>
    Private Shared Sub Imagemaster(ByVal f As Form, ByVal anzahl As Integer)
        ' Header: cylinders, tracks per cylinder, sectors per track, bytes per sector (10 digit bytes each),
        ' then 3 cylinders of 4096 bytes and a remainder of 1000 bytes; all but the first cylinder empty.
        Dim kopf(99) As Byte, daten(3 * 4096 + 999) As Byte
        Dim werte() As Integer = {3, 1, 8, 512}
        For i As Integer = 0 To 3
            For j As Integer = 0 To 9
                kopf(i * 10 + j) = CByte(Val(werte(i).ToString("0000000000").Chars(j)))
            Next
        Next
        For i As Integer = 0 To 4095
            daten(i) = CByte((i * 7) Mod 251)
        Next
        File.WriteAllBytes(Path.Combine(Master(f), "ucb.img"), kopf.Concat(daten).ToArray())
        Dim ports() As Integer = Enumerable.Range(1, anzahl).ToArray()
        Dim sticks As String = NeueSticks(Buchstaben(ports))
        For Each p As Integer In ports
            File.WriteAllBytes(Path.Combine(sticks, Chr(68 + p) & ".img"), daten)
        Next
        daten(4096 + 300) = CByte(daten(4096 + 300) Xor 1)
        File.WriteAllBytes(Path.Combine(sticks, "H.img"), daten)

        Dim status() As String = Pruefen(f, ports)
        daten(4096 + 300) = CByte(daten(4096 + 300) Xor 1)
        For Each p As Integer In ports
            Assert.Equal(If(p = 4, sprachdatei(33), sprachdatei(26)), status(p))
            File.WriteAllBytes(Path.Combine(sticks, Chr(68 + p) & ".img"), daten.Take(2 * 4096).ToArray())
        Next
        status = Pruefen(f, ports)
        For Each p As Integer In ports
            Assert.NotEqual(sprachdatei(26), status(p))
        Next
    End Sub

    ''' <summary>An empty master under contentpfad\masterdaten\m\, as Form1_Load builds quellpfad.</summary>
    Private Shared Function Master(ByVal f As Form) As String
        SpracheLaden(f, "german1.dat")
        contentpfad = Path.Combine(Path.GetTempPath(), "usbcopy-" & Guid.NewGuid().ToString("N"))
        masterpfad = "m\"
        f.GetType().GetField("quellpfad").SetValue(Nothing, contentpfad & "\masterdaten\" & masterpfad)
        Return Directory.CreateDirectory(Path.Combine(contentpfad, "masterdaten", "m")).FullName
    End Function

    Private Shared Function Buchstaben(ByVal ports() As Integer) As String
        Return String.Concat(ports.Select(Function(p) Chr(68 + p)))
    End Function

    Private Shared Function Control(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' The stick of port n is drive D+n ("E:\" at port 1). Starts the verify as Button4 does and waits
    ''' until Button4 is free again and every port has its result. Timer2 and Timer3 (detection and
    ''' display) rest, otherwise Timer3 resets the bars at the end.
    ''' </summary>
    Private Shared Function Pruefen(ByVal f As Form, ByVal ports() As Integer) As String()
        Zeigen(f)
        For Each p As Integer In ports
            Control(f, Laufwerke(p - 1)).Text = Chr(68 + p) & ":\"
        Next
        For Each t As String In {"_Timer2", "_Timer3"}
            CType(f.GetType().GetField(t, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), Timer).Enabled = False
        Next
        Dim button4 As Control = Control(f, "Button4")
        button4.Enabled = False
        Rufe(f, "manuelles_prüfen")
        Dim status() As String = Feld(Of String())(f, "status")
        ' Each started port leaves "Ready" (18) at once and shows "Verifying..." (53) until its result.
        Assert.DoesNotContain(sprachdatei(18), ports.Select(Function(p) status(p)))
        Assert.True(Warten(Function() button4.Enabled And ports.All(Function(p) status(p) <> sprachdatei(53))), "Button4 wieder frei")
        Return status
    End Function

End Class
