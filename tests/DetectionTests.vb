Imports System.Drawing
Imports USB_Copy

''' <summary>
''' Drive detection (Timer2 → status_2 → laufwerke_vergeben), drive.ini and the switch
''' to the 10-port window. drive.ini lies in the current directory: each test has its own.
''' </summary>
Public Class DetectionTests
    Implements IDisposable

    ''' <summary>
    ''' The working directory is saved here, because the constructor replaces it for each test.
    ''' </summary>
    Private ReadOnly altesVerzeichnis As String = Environment.CurrentDirectory
    ''' <summary>
    ''' Module1's fields outlive a test, so these are restored in Dispose.
    ''' </summary>
    Private ReadOnly alt() As Object = {Module1.driveini, Module1.hub_abfrage, Module1.HUB_Version}
    Private ReadOnly blau As Integer = Color.FromArgb(0, 0, 255).ToArgb()

    Public Sub New()
        ' Each test runs in its own empty directory, so drive.ini exists only when a test writes
        ' it.
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "usbcopy-" & Guid.NewGuid().ToString("N"))).FullName
        ' what Form1_Load sets before the detection
        Module1.driveini = "0"
        Module1.hub_abfrage = 1
        Module1.Produktionsstatus = "standby"
        Module1.HUB_Version = ""
        Array.Clear(Module1.portstatus, 0, Module1.portstatus.Length)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = altesVerzeichnis
        ' Removing USBCOPY_HUB keeps the 10-port setting from reaching later tests.
        Environment.SetEnvironmentVariable("USBCOPY_HUB", Nothing)
        Module1.driveini = alt(0) : Module1.hub_abfrage = alt(1) : Module1.HUB_Version = alt(2)
    End Sub

    Private Shared Function Ports(ByVal f As Form1) As String()
        ' Path boxes in port order 1 to 7.
        Return {f.laufwerk1.Text, f.TextBox5.Text, f.TextBox8.Text, f.TextBox11.Text, f.TextBox35.Text, f.TextBox32.Text, f.TextBox29.Text}
    End Function

    <Fact>
    Public Sub DriveIni_belegt_die_Ports_und_faerbt_vorhandene_Sticks_blau()
        ' There is no STICK3, so port 3 stays empty. STICK4 names H:, which has no stick folder,
        ' and G: is present but unassigned.
        File.WriteAllText("drive.ini", "STICK1=E:\" & vbCrLf & "STICK2=F:\" & vbCrLf & "STICK4=H:\" & vbCrLf)
        NeueSticks("EFG")
        Using f As New Form1
            SpracheLaden(f, "english1.dat")
            Rufe(f, "status_2")
            Assert.Equal({"E:\", "F:\", "", "H:\", "", "", ""}, Ports(f))
            Assert.Equal(blau, f.Button17.BackColor.ToArgb())
            Assert.Equal(blau, f.Button18.BackColor.ToArgb())
            ' Port 4's H: has no stick, so its button must not turn blue.
            Assert.NotEqual(blau, f.Button20.BackColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub Erkennung_laeuft_von_selbst_und_belegt_die_Ports_nach_der_Porttabelle()
        NeueSticks("EFG")
        Using f As New Form1
            SpracheLaden(f, "english1.dat")
            ' Timer3 runs from the start and turns on Timer2, whose tick does the detection.
            Assert.True(f.Timer3.Enabled)
            ' The ticks are called directly rather than waited for, so detection runs at once.
            Rufe(f, "Timer3_Tick", f, EventArgs.Empty)
            Assert.True(f.Timer2.Enabled)
            Rufe(f, "Timer2_Tick", f, EventArgs.Empty)
            Assert.Equal({"E:\", "F:\", "G:\", "", "", "", ""}, Ports(f))
            Assert.Equal("Hub Version D V3-1", f.Label48.Text)
            Assert.Equal("5", Module1.physical_drive(2)) ' the second stick (F:) is counted once
            Assert.Equal(blau, f.Button19.BackColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub V2plus_Hub_uebergibt_an_das_10_Port_Fenster()
        ' With this set, status_2 is expected to hand over to the 10-port window.
        Environment.SetEnvironmentVariable("USBCOPY_HUB", "10")
        NeueSticks("EFGN")
        Using f As New Form1
            SpracheLaden(f, "english1.dat")
            ' the default instance that copybox_10port shows; its Load (licence check) does not run in the test
            Dim f10 As Form1_10_Port = USB_Copy.My.MyProject.Forms.Form1_10_Port
            RemoveHandler f10.Load, DirectCast([Delegate].CreateDelegate(GetType(EventHandler), f10, "Form1_10_Port_Load"), EventHandler)
            Try
                Rufe(f, "status_2")
                Assert.True(f10.Visible)
                ' After the handover Form1 must have stopped both of its timers.
                Assert.False(f.Timer2.Enabled Or f.Timer3.Enabled)
                Module1.hub_abfrage = 1 ' as Form1_10_Port_Load does
                ' Detection in the 10-port window runs on its own, so this polls, 30 seconds by
                ' default, for N:, the fourth stick.
                Assert.True(Warten(Function() f10.TextBox18.Text <> ""))
                Assert.Equal({"E:\", "F:\", "G:\", "N:\"}, {f10.laufwerk1.Text, f10.TextBox5.Text, f10.TextBox8.Text, f10.TextBox18.Text})
                Assert.Equal("Hub ORI-2.0", f10.Label48.Text)
            Finally
                f10.Hide()
                ' Hiding the default instance and clearing it makes the next use create a fresh
                ' window.
                USB_Copy.My.MyProject.Forms.Form1_10_Port = Nothing
            End Try
        End Using
    End Sub

End Class
