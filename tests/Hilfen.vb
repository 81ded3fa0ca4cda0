Imports System.Reflection

' Die Tests teilen die Felder von Module1, die Dateien neben dem Programm und USBCOPY_DRIVES.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Was die Tests hinter der Lizenzprüfung brauchen: private Routinen der Fenster aufrufen und
''' Felder lesen, die Sprache laden, ohne Form_Load (und damit startstick) auszuführen.
''' </summary>
Public Module Hilfen

    Public Function Rufe(ByVal ziel As Object, ByVal name As String, ParamArray ByVal args() As Object) As Object
        Dim m As MethodInfo = ziel.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return m.Invoke(ziel, args)
    End Function

    ''' <summary>
    ''' Shows the window as the program does, with its Load (and with it the licence check) detached, so
    ''' that it paints while the port threads run. Form1_Load turns the cross-thread check off; here it is
    ''' on, so a handler that touches a control from a port thread fails the test instead of breaking
    ''' Mono's painting now and then.
    ''' </summary>
    Public Sub Zeigen(ByVal fenster As Form)
        RemoveHandler fenster.Load, DirectCast([Delegate].CreateDelegate(GetType(EventHandler), fenster, fenster.GetType().Name & "_Load"), EventHandler)
        fenster.Show()
        Control.CheckForIllegalCrossThreadCalls = True
    End Sub

    Public Function Feld(Of T)(ByVal ziel As Object, ByVal name As String) As T
        Dim f As FieldInfo = ziel.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return CType(f.GetValue(ziel), T)
    End Function

    ''' <summary>
    ''' Das Programm liest seine Dateien neben der gestarteten exe (Application.StartupPath), unter
    ''' dotnet test ist das der Testhost: die mitgelieferten Sprachdateien kommen dorthin.
    ''' </summary>
    Public Sub DateienBereitstellen()
        For Each datei As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dat")
            File.Copy(datei, Path.Combine(Application.StartupPath, Path.GetFileName(datei)), True)
        Next
    End Sub

    ''' <summary>Schreibt language.dat neben das Programm und lädt die Sprache in das Fenster.</summary>
    Public Sub SpracheLaden(ByVal fenster As Form, ByVal datei As String)
        DateienBereitstellen()
        File.WriteAllText(Path.Combine(Application.StartupPath, "language.dat"), datei & vbCrLf)
        Rufe(fenster, "sprachversion")
    End Sub

    ''' <summary>
    ''' Ein frischer Laufwerksordner für die Stick-Stand-ins (USBCOPY_DRIVES); sticks nennt die
    ''' Buchstaben der vorhandenen Sticks, z. B. "EFI".
    ''' </summary>
    Public Function NeueSticks(ByVal sticks As String) As String
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "usbcopy-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ordner)
        For Each c As Char In sticks
            Directory.CreateDirectory(Path.Combine(ordner, c))
        Next
        Environment.SetEnvironmentVariable("USBCOPY_DRIVES", ordner)
        Return ordner
    End Function

    ''' <summary>Wartet (und lässt die Fenster arbeiten), bis bedingung gilt oder die Zeit um ist.</summary>
    Public Function Warten(ByVal bedingung As Func(Of Boolean), Optional ByVal sekunden As Integer = 30) As Boolean
        Dim ende As Date = Now.AddSeconds(sekunden)
        While Now < ende
            If bedingung() Then Return True
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
        Return bedingung()
    End Function

    Public Function Zeile(ByVal datei As String, ByVal n As Integer) As String
        Return File.ReadAllLines(Path.Combine(Application.StartupPath, datei), System.Text.Encoding.Default)(n - 1)
    End Function

End Module
