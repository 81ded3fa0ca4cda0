Imports System.Drawing
Imports System.Linq
Imports USB_Copy

''' <summary>
''' The copy run through the port threads (datacopy1..10) in both windows, started
''' as copy_start hands it on with "parallel" (CheckBox2): kopie_start = "start", then kopiertimer.
''' </summary>
Public Class WorkerTests

    ' Per port (1..10): path box, count box, status button.
    Private Shared ReadOnly Pfad() As String = {"", "laufwerk1", "TextBox5", "TextBox8", "TextBox11", "TextBox35", "TextBox32", "TextBox29", "TextBox25", "TextBox21", "TextBox18"}
    Private Shared ReadOnly Zahl() As String = {"", "TextBox1", "TextBox3", "TextBox6", "TextBox9", "TextBox33", "TextBox30", "TextBox27", "TextBox22", "TextBox19", "TextBox16"}
    Private Shared ReadOnly Knopf() As String = {"", "Button2", "Button5", "Button7", "Button9", "Button31", "Button29", "Button27", "Button21", "Button11", "Button10"}
    Private Shared ReadOnly Zeit() As String = {"", "Label27", "Label28", "Label29", "Label42", "Label43", "Label44", "Label45", "Label33", "Label16", "Label12"}
    Private Shared ReadOnly Grün As Color = Color.FromArgb(0, 255, 0)
    Private Shared ReadOnly Rot As Color = Color.FromArgb(255, 0, 0)

    Private Shared Function Fenster(ByVal zehn As Boolean) As Form
        Dim f As Form = If(zehn, New Form1_10_Port, CType(New Form1, Form))
        Zeigen(f)
        Return f
    End Function

    Private Shared Function Ports(ByVal f As Form) As Integer()
        If TypeOf f Is Form1_10_Port Then Return {1, 5, 10}
        Return {1, 4, 7}
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' A master folder as Form1_Load finds it (contentpfad\Masterdaten\TEST\), plus the
    ''' sticks of the ports (letter E = port 1 ... N = port 10) and further drives (extra).
    ''' </summary>
    Private Shared Function Master(ByVal ports() As Integer, ByVal extra As String) As String
        Dim sticks As String = extra
        For Each n In ports
            sticks &= Chr(68 + n)
        Next
        Dim content As String = NeueSticks(sticks)
        Module1.contentpfad = content
        Module1.masterpfad = "TEST\"
        Directory.CreateDirectory(Path.Combine(content, "Masterdaten", "TEST"))
        Return content & "\masterdaten\TEST\"
    End Function

    ''' <summary>
    ''' The run as copy_start hands it on with CheckBox2; waits until every port is done and
    ''' returns the ports' states (status).
    ''' </summary>
    Private Shared Function Lauf(ByVal f As Form, ByVal ports() As Integer, ByVal quelle As String, ByVal prüfen As Boolean) As String()
        Dim status() As String = Feld(Of String())(f, "status")
        Dim vstatus() As String = Feld(Of String())(f, "Vstatus")
        f.GetType().GetField("quellpfad").SetValue(Nothing, quelle)
        Directory.CreateDirectory(Path.Combine(Application.StartupPath, "response"))
        File.Delete(Path.Combine(Application.StartupPath, "response", "resp.txt"))
        For Each n In ports
            Ctl(f, Pfad(n)).Text = Chr(68 + n) & ":\"
            status(n) = sprachdatei(18)
            vstatus(n) = "0"
        Next
        ' Timer3 (the display) rests: once every port is done it clears the time labels.
        Feld(Of Timer)(f, "_Timer3").Enabled = False
        CType(Ctl(f, "CheckBox1"), CheckBox).Checked = prüfen
        CType(Ctl(f, "CheckBox2"), CheckBox).Checked = True
        kopie_start = "start"
        kopie_start_nr = 0
        Rufe(f, "img_copy_fortschrittsüberwachung")
        ' One tick starts one port; here the ticks follow each other at once, so that kopiertimer
        ' sees the ports working and writes resp.txt after the run (Form1_10_Port).
        For i As Integer = 1 To 11
            Rufe(f, "kopiertimer_Tick", f, EventArgs.Empty)
        Next
        ' The eleventh tick follows the start of the last port at once and sees it working; the tick
        ' after the run then writes resp.txt.
        Assert.True(Warten(Function() kopie_start = "off" AndAlso portstatus.All(Function(p) p = 0) AndAlso ports.All(Function(n) status(n) = sprachdatei(26) OrElse status(n) = sprachdatei(25)), 60))
        Rufe(f, "kopiertimer_Tick", f, EventArgs.Empty)
        Return status
    End Function

    ''' <summary>
    ''' Port n is done: state, colour, counter and (when error-free) the run time since the start, or with
    ''' MenuItem24 the speed: the master's size (textbox14) over the run time, a number above 0.
    ''' </summary>
    Private Shared Sub Ergebnis(ByVal f As Form, ByVal status() As String, ByVal n As Integer, ByVal ok As Boolean)
        Assert.Equal(sprachdatei(If(ok, 26, 25)), status(n))
        Assert.Equal(If(ok, Grün, Rot), Ctl(f, Knopf(n)).BackColor)
        Assert.Equal(If(ok, "1", "0"), Ctl(f, Zahl(n)).Text)
        If ok Then Assert.Matches(If(Feld(Of MenuItem)(f, "_MenuItem24").Checked, "^(?!0\.000 )[0-9]+\.[0-9]{3} ", "^0:0[0-9]$"), Ctl(f, Zeit(n)).Text)
    End Sub

    Private Shared Sub Ordner(ByVal quelle As String)
        Directory.CreateDirectory(quelle & "docs\sub")
        File.WriteAllText(quelle & "a.txt", "Wurzel")
        File.WriteAllText(quelle & "docs\a.txt", "gleicher Name, anderer Inhalt")
        File.WriteAllText(quelle & "docs\b.txt", "b")
        File.WriteAllBytes(quelle & "docs\sub\c.bin", Enumerable.Range(0, 70000).Select(Function(i) CByte(i Mod 251)).ToArray())
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub Ordner_Master_kommt_über_die_Port_Threads_auf_jeden_Stick(ByVal zehn As Boolean)
        Using f As Form = Fenster(zehn)
            SpracheLaden(f, "english1.dat")
            Dim quelle As String = Master(Ports(f), "")
            Ordner(quelle)
            Dim status() As String = Lauf(f, Ports(f), quelle, True)

            For Each n In Ports(f)
                Ergebnis(f, status, n, True)
                For Each datei In Directory.GetFiles(quelle, "*", SearchOption.AllDirectories)
                    Dim ziel As String = Path.Combine(Environment.GetEnvironmentVariable("USBCOPY_DRIVES"), Chr(68 + n), datei.Substring(quelle.Length).Replace("\", "/").TrimStart("/"c))
                    Assert.Equal(File.ReadAllBytes(datei), File.ReadAllBytes(ziel))
                Next
            Next
            Assert.Equal("3", Ctl(f, "textbox15").Text)
            If zehn Then
                Dim resp() As String = File.ReadAllLines(Path.Combine(Application.StartupPath, "response", "resp.txt"))
                Assert.Equal("finished=3", resp(1))
                Assert.Equal({"Port1=", "Port5=", "Port10="}.Select(Function(p) p & sprachdatei(26)), resp.Where(Function(z) z.EndsWith("=" & sprachdatei(26))))
            End If
        End Using
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub Verify_meldet_den_Stick_dessen_Datei_abweicht(ByVal zehn As Boolean)
        Using f As Form = Fenster(zehn)
            SpracheLaden(f, "english1.dat")
            Dim quelle As String = Master(Ports(f), "")
            Ordner(quelle)
            ' The stick at the middle port is faulty: a.txt and docs\a.txt are the same file.
            Dim stick As String = Path.Combine(Environment.GetEnvironmentVariable("USBCOPY_DRIVES"), Chr(68 + Ports(f)(1)))
            Directory.CreateDirectory(Path.Combine(stick, "docs"))
            File.WriteAllText(Path.Combine(stick, "a.txt"), "")
            Diagnostics.Process.Start("ln", Path.Combine(stick, "a.txt") & " " & Path.Combine(stick, "docs", "a.txt")).WaitForExit()
            Dim status() As String = Lauf(f, Ports(f), quelle, True)

            Ergebnis(f, status, Ports(f)(0), True)
            Ergebnis(f, status, Ports(f)(1), False)
            Ergebnis(f, status, Ports(f)(2), True)
        End Using
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub Image_Master_wird_Byte_für_Byte_geschrieben_und_geprüft(ByVal zehn As Boolean)
        Using f As Form = Fenster(zehn)
            SpracheLaden(f, "english1.dat")
            ' Stick S is the template: 509 sectors (a prime, so 509 cylinders of 1 sector).
            Dim zwei() As Integer = Ports(f).Take(2).ToArray()
            Dim quelle As String = Master(zwei, "S")
            Dim drives As String = Environment.GetEnvironmentVariable("USBCOPY_DRIVES")
            Dim vorlage(509 * 512 - 1) As Byte
            Call New Random(5).NextBytes(vorlage)
            File.WriteAllBytes(Path.Combine(drives, "S.img"), vorlage)
            For Each n In zwei
                File.WriteAllBytes(Path.Combine(drives, Chr(68 + n) & ".img"), New Byte(vorlage.Length - 1) {})
            Next
            Dim lesen As New RAWmode_Port1 With {.quelle = "S:\", .ziel = quelle & "ucb.img"}
            lesen.IMG_lesen()
            Assert.True(File.Exists(quelle & "ucb.info"))
            Feld(Of MenuItem)(f, "_MenuItem24").Checked = True
            Ctl(f, "textbox14").Text = "1"

            Dim status() As String = Lauf(f, zwei, quelle, True)

            For Each n In zwei
                Ergebnis(f, status, n, True)
                Assert.Equal(vorlage, File.ReadAllBytes(Path.Combine(drives, Chr(68 + n) & ".img")))
            Next
            If zehn Then ' img_prog shows the bytes written to port 1 also after the run
                Dim balken As ProgressBar = Ctl(f, "progress_1")
                Assert.True(Warten(Function() balken.Maximum = vorlage.Length AndAlso balken.Value = vorlage.Length, 5))
            End If
        End Using
    End Sub

End Class
