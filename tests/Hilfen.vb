Imports System.Reflection

' The tests share Module1's fields, the files beside the program and USBCOPY_DRIVES.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests behind the licence check need: call the windows' private routines and
''' read fields, load the language, without running Form_Load (and with it startstick).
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
    ''' The program reads its files beside the started exe (Application.StartupPath); under
    ''' dotnet test that is the test host, so the shipped language files go there.
    ''' </summary>
    Public Sub DateienBereitstellen()
        For Each datei As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dat")
            File.Copy(datei, Path.Combine(Application.StartupPath, Path.GetFileName(datei)), True)
        Next
    End Sub

    ''' <summary>Writes language.dat beside the program and loads the language into the window.</summary>
    Public Sub SpracheLaden(ByVal fenster As Form, ByVal datei As String)
        DateienBereitstellen()
        File.WriteAllText(Path.Combine(Application.StartupPath, "language.dat"), datei & vbCrLf)
        Rufe(fenster, "sprachversion")
    End Sub

    ''' <summary>
    ''' A fresh drives folder for the stick stand-ins (USBCOPY_DRIVES); sticks names the
    ''' letters of the sticks present, e.g. "EFI".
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

    ''' <summary>Waits (and lets the windows work) until bedingung holds or the time is up.</summary>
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
