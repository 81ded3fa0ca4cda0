Imports System.Drawing
Imports System.Linq
Imports USB_Copy

''' <summary>
''' Copy run on the UI thread (CheckBox2 off), counters and status display, in both windows.
''' Sticks at ports 1, 2 and 5 (E:, F:, I:); port 3 points to G: with no stick.
''' </summary>
Public Class CopyTests

    ' Path box, state box, counter box and status button of ports 1..7 (the same in both windows).
    Private Shared ReadOnly Pfad() As String = {"", "laufwerk1", "TextBox5", "TextBox8", "TextBox11", "TextBox35", "TextBox32", "TextBox29"}
    ''' <summary>
    ''' Index 0 is left empty so that port n reads element n. Only ports 1 to 7 are listed, so in
    ''' the 10-port window ports 8 to 10 are never inspected.
    ''' </summary>
    Private Shared ReadOnly Zustand() As String = {"", "TextBox2", "TextBox4", "TextBox7", "TextBox10", "TextBox34", "TextBox31", "TextBox28"}
    Private Shared ReadOnly Anzahl() As String = {"", "TextBox1", "TextBox3", "TextBox6", "TextBox9", "TextBox33", "TextBox30", "TextBox27"}
    Private Shared ReadOnly Knopf() As String = {"", "Button2", "Button5", "Button7", "Button9", "Button31", "Button29", "Button27"}

    ''' <summary>
    ''' Find with True also searches nested containers. The (0) throws if no control has that name,
    ''' so a missing control fails the test at once instead of passing silently.
    ''' </summary>
    Private Shared Function K(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Builds the window as Form1_Load does (language, counters, master under contentpfad\Masterdaten\m1\),
    ''' the port boxes as drive.ini does, and runs as copy_start does after startstick (kopie_s1..kopie_sN).
    ''' </summary>
    Private Shared Function Lauf(ByVal f As Form, ByVal ports As Integer, ByVal prüfen As Boolean, ByVal vorher As Action(Of String)) As String
        SpracheLaden(f, "german1.dat")
        Rufe(f, "zähler_reset")
        ' Three stick folders are made: E, F and I. G, given to port 3 below, gets none, so that
        ' port finds no stick.
        Dim sticks As String = NeueSticks("EFI")
        ' A fresh folder for each run, so the two Theory cases never share a master.
        contentpfad = Path.Combine(Path.GetTempPath(), "usbcopy-master-" & Guid.NewGuid().ToString("N"))
        masterpfad = "m1\"
        Directory.CreateDirectory(Path.Combine(contentpfad, "Masterdaten", "m1", "sub", "tief"))
        File.WriteAllText(Path.Combine(contentpfad, "Masterdaten", "m1", "a.txt"), "eins")
        File.WriteAllText(Path.Combine(contentpfad, "Masterdaten", "m1", "sub", "b.txt"), "zwei")
        File.WriteAllBytes(Path.Combine(contentpfad, "Masterdaten", "m1", "sub", "tief", "c.bin"), New Byte() {0, 1, 2, 255})
        ' quellpfad is looked up on the window's own type, so the same line serves Form1 and
        ' Form1_10_Port. It is spelled with "\masterdaten\" as MasterTests expects the program to
        ' build it.
        f.GetType().GetField("quellpfad").SetValue(Nothing, contentpfad & "\masterdaten\" & masterpfad)
        K(f, Pfad(1)).Text = "E:\"
        K(f, Pfad(2)).Text = "F:\"
        K(f, Pfad(3)).Text = "G:\"
        K(f, Pfad(5)).Text = "I:\"
        CType(K(f, "CheckBox1"), CheckBox).Checked = prüfen
        ' This fires on every state change of port 2, during kopie_s2 itself, because the run is
        ' on the UI thread. The callback gets the drives folder so it can alter a stick's files
        ' mid-copy.
        If vorher IsNot Nothing Then AddHandler K(f, Zustand(2)).TextChanged, Sub() vorher(sticks)

        Produktionsstatus = "copy"
        K(f, "Label26").Text = "copy"
        ' Feld returns the form's own arrays, so the writes below go straight into the window's
        ' state. Every port up to ports is marked Ready (18) with Vstatus "0".
        Dim status() As String = Feld(Of String())(f, "status")
        Dim vstatus() As String = Feld(Of String())(f, "Vstatus")
        For n As Integer = 1 To ports
            status(n) = sprachdatei(18)
            vstatus(n) = "0"
        Next
        For n As Integer = 1 To ports
            ' The kopie_s routines run one after another and synchronously, so by the time Lauf
            ' returns every copy and verify has finished.
            Rufe(f, "kopie_s" & n)
        Next
        Return sticks
    End Function

    ''' <summary>
    ''' Colours are compared through ToArgb, because Color equality also compares names, and a named
    ''' colour never equals FromArgb of the same value.
    ''' </summary>
    Private Shared Sub IstPort(ByVal f As Form, ByVal n As Integer, ByVal text As Integer, ByVal farbe As Color, ByVal gezählt As String)
        Assert.Equal(sprachdatei(text), K(f, Zustand(n)).Text)
        Assert.Equal(farbe.ToArgb(), K(f, Knopf(n)).BackColor.ToArgb())
        Assert.Equal(gezählt, K(f, Anzahl(n)).Text)
    End Sub

    Private Shared Function Fenster(ByVal ports As Integer) As Form
        ' Only 7 chooses the 7-port window; any other count gets the 10-port one.
        If ports = 7 Then Return New Form1
        Return New Form1_10_Port
    End Function

    <Theory>
    <InlineData(7)>
    <InlineData(10)>
    Public Sub Kopierlauf_kopiert_an_vorhandene_Sticks_zaehlt_und_setzt_zurueck(ByVal ports As Integer)
        Using f As Form = Fenster(ports)
            Dim sticks As String = Lauf(f, ports, True, Nothing)
            For Each s As String In {"E", "F", "I"}
                Assert.Equal("eins", File.ReadAllText(Path.Combine(sticks, s, "a.txt")))
                Assert.Equal("zwei", File.ReadAllText(Path.Combine(sticks, s, "sub", "b.txt")))
                Assert.Equal(New Byte() {0, 1, 2, 255}, File.ReadAllBytes(Path.Combine(sticks, s, "sub", "tief", "c.bin")))
            Next
            ' State 26 on green with a count of "1" is a finished, counted copy.
            IstPort(f, 1, 26, Color.FromArgb(0, 255, 0), "1")
            IstPort(f, 2, 26, Color.FromArgb(0, 255, 0), "1")
            IstPort(f, 5, 26, Color.FromArgb(0, 255, 0), "1")
            ' Port 3 without a stick: kopie_s3 briefly writes "No stick" (54); the state stays "Ready" (18).
            IstPort(f, 3, 18, Color.FromArgb(244, 240, 225), "0")

            ' Timer1 writes the total and counter.dat, Timer3 mirrors the ports and reports standby.
            Dim zähler As String = Path.Combine(Application.StartupPath, "counter.dat")
            ' Both timers work asynchronously, so this polls for up to 10 seconds. "3" is the
            ' three sticks E, F and I.
            Assert.True(Warten(Function() K(f, "textbox15").Text = "3" AndAlso K(f, "Label26").Text = "standby", 10))
            Dim felder() As String = File.ReadAllLines(zähler)(0).Split(";"c)
            ' The first seven fields are the per-port counts, ports 1, 2 and 5 being 1.
            Assert.Equal("1;1;0;0;1;0;0", String.Join(";", felder, 0, 7))
            ' The total sits right after the port fields: field 7 in the 7-port window, field 10
            ' in the 10-port window.
            Assert.Equal("3", felder(ports))
            Assert.Equal(sprachdatei(26), K(f, Zustand(5)).Text)

            ' OnClick is called by reflection because the window is never shown, and PerformClick
            ' only acts on a selectable button.
            Rufe(K(f, "Button3"), "OnClick", EventArgs.Empty)
            Assert.Equal("0", K(f, "textbox15").Text)
            For n As Integer = 1 To 7
                Assert.Equal("0", K(f, Anzahl(n)).Text)
            Next
            ' The reset removes counter.dat, not just its numbers.
            Assert.False(File.Exists(zähler))
        End Using
    End Sub

    <Theory>
    <InlineData(7)>
    <InlineData(10)>
    Public Sub Verify_Fehler_markiert_Port_rot_und_zaehlt_ihn_nicht(ByVal ports As Integer)
        ' The 200 ms timer is what closes the message boxes that the run raises while it blocks.
        Using f As Form = Fenster(ports), schliesser As New Timer With {.Interval = 200}
            ' verifying reports the error with MsgBox: the timer closes it.
            Dim meldungen As Integer = 0
            AddHandler schliesser.Tick, Sub()
                                            ' ToList takes a snapshot first, since Close changes
                                            ' OpenForms during the loop.
                                            For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                If m IsNot f Then meldungen += 1 : m.Close()
                                            Next
                                        End Sub
            schliesser.Start()
            ' Port 2 shows "Verifying..." (53): the copied file on the stick is changed now.
            Lauf(f, ports, True, Sub(sticks)
                                     ' Stick F is port 2. Appending after the copy but before the
                                     ' comparison makes verify see a difference.
                                     If K(f, Zustand(2)).Text = sprachdatei(53) Then File.AppendAllText(Path.Combine(sticks, "F", "sub", "b.txt"), "!")
                                 End Sub)
            ' Port 2 is shown red with state 25 and is not counted. The other ports are
            ' unaffected.
            IstPort(f, 2, 25, Color.FromArgb(255, 0, 0), "0")
            IstPort(f, 1, 26, Color.FromArgb(0, 255, 0), "1")
            IstPort(f, 5, 26, Color.FromArgb(0, 255, 0), "1")
            Assert.Equal(1, meldungen)
            ' The total is 2, because the failed port is left out.
            Assert.True(Warten(Function() K(f, "textbox15").Text = "2", 5))
        End Using
    End Sub

End Class
