Imports USB_Copy

''' <summary>Menus and dialogs - settings, language switch, USB list, USB info.</summary>
Public Class MenuTests

    <Fact>
    Public Sub Einstellungen_aendern_Laufwerk_2_und_FV_und_behalten_die_anderen_Schluessel()
        Dim ini As String = Path.Combine(Application.StartupPath, "copybox.ini")
        File.WriteAllLines(ini, {"MASTERPFAD=Temp\", "FORMAT=FAT32", "FV=0", "LAUFWERK 2=E:\", "EIGENER=wert"})
        Using f As New Form1, t As New Timer With {.Interval = 200}
            ' The dialog is modal: the timer fills it in and presses OK.
            AddHandler t.Tick, Sub()
                                   For Each k As Form In Application.OpenForms
                                       If TypeOf k Is konfiguration Then
                                           t.Stop()
                                           CType(k, konfiguration).TextBox11.Text = "G:\" ' LAUFWERK 2
                                           CType(k, konfiguration).TextBox8.Text = "1"    ' FV
                                           CType(k, konfiguration).Button1.PerformClick()
                                           Exit For
                                       End If
                                   Next
                               End Sub
            t.Start()
            f.MenuItem3.PerformClick()
            Assert.Equal("G:\", f.TextBox5.Text)
        End Using
        Assert.Equal({"MASTERPFAD=Temp\", "FORMAT=FAT32", "FV=1", "LAUFWERK 2=G:\", "EIGENER=wert"}, File.ReadAllLines(ini))
        File.Delete(ini)
    End Sub

    <Fact>
    Public Sub Sprachwechsel_beschriftet_beide_Fenster_neu_und_schreibt_language_dat()
        Using f As New Form1, p As New Form1_10_Port
            Sprachwechsel(f, f.MenuItem10, f.MenuItem11, f.MenuItem1, f.Button15, f.Label4, f.CheckBox1)
            Sprachwechsel(p, p.MenuItem10, p.MenuItem11, p.MenuItem1, p.Button15, p.Label4, p.CheckBox1)
        End Using
    End Sub

    Private Sub Sprachwechsel(ByVal f As Form, ByVal deutsch As MenuItem, ByVal englisch As MenuItem, ByVal menue As MenuItem, ByVal knopf As Button, ByVal label As Label, ByVal box As CheckBox)
        SpracheLaden(f, "english1.dat")
        For Each datei As String In {"german1.dat", "english1.dat"}
            Dim item As MenuItem = If(datei = "german1.dat", deutsch, englisch)
            item.PerformClick()
            Assert.Equal(datei, Zeile("language.dat", 1))
            Assert.True(item.Checked)
            Assert.Equal(Zeile(datei, 59), menue.Text)
            Assert.Equal(Zeile(datei, 22) & "  <F12>", knopf.Text)
            Assert.Equal(Zeile(datei, 11), label.Text)
            Assert.Equal(Zeile(datei, 16), box.Text)
        Next
        Assert.False(deutsch.Checked)
    End Sub

    <Fact>
    Public Sub USB_Liste_zeigt_die_Sticks_am_Hub_in_beiden_Fenstern()
        NeueSticks("EF")
        Environment.SetEnvironmentVariable("USBCOPY_HUB", Nothing)
        Using f As New Form1, p As New Form1_10_Port
            f.MenuItem6.PerformClick()
            p.MenuItem6.PerformClick()
            For Each liste As ListBox In {f.ListBox1, p.ListBox1}
                Assert.True(liste.Items.Contains("Port: 01-02-01-01 - USB\VID_FFFF&PID_0001\USBCOPYSTICKE"))
                Assert.True(liste.Items.Contains("Port: 01-02-01-02 - USB\VID_FFFF&PID_0001\USBCOPYSTICKF"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub USB_Info_zeigt_Laufwerke_Hubs_und_Sticks()
        NeueSticks("EF")
        Environment.SetEnvironmentVariable("USBCOPY_HUB", Nothing)
        Using f As New Form1
            f.laufwerk1.Text = "E:\"
            f.TextBox5.Text = "F:\"
            f.MenuItem25.PerformClick()
            Assert.Matches("Port 1: E:\\ \\ .* \\ [1-9][0-9]* Bytes frei", f.TextBox23.Text)
            Assert.Matches("Port 2: F:\\ \\ .* \\ [1-9][0-9]* Bytes frei", f.TextBox23.Text)
            Assert.Contains("USB\VID_2109&PID_2812\HUB-01-02 \ Generic USB Hub \ 01-02" & vbNewLine, f.TextBox23.Text)
            Assert.Contains("Stick 3  \ USB Mass Storage Device \  SN# USBSTOR", f.TextBox23.Text)
            Assert.Contains(vbNewLine & "F:\" & vbNewLine, f.TextBox23.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Handbuch_geht_an_den_Oeffner_des_Desktops_und_das_Fenster_bleibt()
        ' The desktop's opener is a host program: an xdg-open of the test's own notes what it gets.
        Dim ordner As String = NeueSticks("")
        Dim bekommen As String = Path.Combine(ordner, "bekommen")
        File.WriteAllText(Path.Combine(ordner, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> " & bekommen & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(ordner, "xdg-open")).WaitForExit()
        File.WriteAllText(Path.Combine(ordner, "manual_english.pdf"), "%PDF")
        Dim pfad As String = Environment.GetEnvironmentVariable("PATH"), zuvor As String = Environment.CurrentDirectory
        Environment.SetEnvironmentVariable("PATH", ordner & ":" & pfad)
        Environment.CurrentDirectory = ordner
        Try
            Using f As New Form1, p As New Form1_10_Port
                For Each fenster As Form In {f, p}
                    SpracheLaden(fenster, "english1.dat")
                    Zeigen(fenster)
                Next
                f.MenuItem15.PerformClick()
                p.MenuItem15.PerformClick()
                Assert.True(Warten(Function() File.Exists(bekommen) AndAlso File.ReadAllLines(bekommen).Length = 2))
                Assert.True(f.Visible AndAlso p.Visible)
            End Using
            Assert.Equal({Path.Combine(ordner, "manual_english.pdf"), Path.Combine(ordner, "manual_english.pdf")}, File.ReadAllLines(bekommen))
        Finally
            Environment.CurrentDirectory = zuvor
            Environment.SetEnvironmentVariable("PATH", pfad)
        End Try
    End Sub

End Class
