Imports System.Linq
Imports USB_Copy

''' <summary>
''' Capture a master (folder, image), select it, delete it - through both windows' menu items;
''' a timer works the dialogs.
''' </summary>
Public Class MasterTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own content folder.
    ''' </summary>
    Private ReadOnly content As String = Path.Combine(Path.GetTempPath(), "usbcopy-master-" & Guid.NewGuid().ToString("N"))
    Private sticks As String

    ''' <summary>As Form1_Load: contentpfad with Masterdaten\Temp\ as the current master.</summary>
    Public Sub New()
        contentpfad = content
        ProjektPfad = content
        ' Temp\ is the current master, as Form1_Load leaves it.
        masterpfad = "Temp\"
        Directory.CreateDirectory(content & "/Masterdaten/Temp")
        ' Only stick E is present for these tests.
        sticks = NeueSticks("E")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(content, True)
        Directory.Delete(sticks, True)
    End Sub

    ''' <summary>As soon as a window of type typ is open, a timer runs schritt on it.</summary>
    Private Sub Bedienen(ByVal typ As String, ByVal schritt As Action(Of Form))
        ' The menu call returns only when its dialog is done, so this timer ticks inside that
        ' dialog's message loop, every 100 ms.
        Dim uhr As New Timer With {.Interval = 100}
        AddHandler uhr.Tick, Sub()
                                 Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = typ)
                                 If f Is Nothing Then Return
                                 ' Stopped before schritt, because schritt pumps messages itself
                                 ' and would otherwise run again on the next tick.
                                 uhr.Stop()
                                 schritt(f)
                                 ' If the dialog stays open (the job failed), the emergency brake closes it: the test fails instead of hanging.
                                 Dim notbremse As New Timer With {.Interval = 20000}
                                 AddHandler notbremse.Tick, Sub()
                                                                notbremse.Stop()
                                                                ' The Visible check skips a dialog that has already
                                                                ' closed normally.
                                                                If f.Visible Then f.Close()
                                                            End Sub
                                 notbremse.Start()
                             End Sub
        uhr.Start()
    End Sub

    Private Function Baum(ByVal ordner As String) As String()
        ' Each entry becomes its relative path, plus "=" and the Base64 content for files. A.txt
        ' holding "eins" ends in "=ZWlucw==". The ordinal sort makes two equal trees give equal
        ' arrays in any listing order.
        Return Directory.GetFileSystemEntries(ordner, "*", SearchOption.AllDirectories).
            Select(Function(p) p.Substring(ordner.Length) & If(File.Exists(p), "=" & Convert.ToBase64String(File.ReadAllBytes(p)), "")).
            OrderBy(Function(p) p, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub Ordner_erfassen_legt_den_Baum_an_und_Form1_zaehlt_ihn()
        Dim quelle As String = content & "/quelle"
        Directory.CreateDirectory(quelle & "/sub/tief")
        File.WriteAllText(quelle & "/a.txt", "eins")
        File.WriteAllBytes(quelle & "/sub/b.bin", Enumerable.Range(0, 3000).Select(Function(i) CByte(i Mod 251)).ToArray())
        File.WriteAllText(quelle & "/sub/tief/c.txt", "drei")
        ' The read-only file must still be copied, and its content is compared like the others.
        File.SetAttributes(quelle & "/sub/tief/c.txt", FileAttributes.ReadOnly)
        Dim meldung As String = Nothing

        Using f As New Form1
            SpracheLaden(f, "german1.dat")
            Bedienen("master_erfassen",
                     Sub(m)
                         Dim d As master_erfassen = m
                         ' Registered inside the step, so it catches Mono's message box that the
                         ' "-" name raises, and reads that box's text before closing it.
                         Bedienen("MessageBoxForm", Sub(b)
                                                        meldung = Feld(Of String)(b, "msgbox_text")
                                                        b.Close()
                                                    End Sub)
                         d.TextBox5.Text = "Neu1-"
                         d.FolderBrowserDialog1.SelectedPath = quelle
                         ' Button2 opens the folder dialog. Closing it leaves the SelectedPath set
                         ' above for the capture to use.
                         Bedienen("DialogForm", Sub(b) b.Close())
                         d.Button2.PerformClick()
                         d.Button1.PerformClick()
                     End Sub)
            Rufe(f, "MenuItem5_Click", Nothing, EventArgs.Empty)

            ' "-" is refused: message 62, the name loses the character, nothing under "Neu1-".
            Assert.Equal(sprachdatei(62), meldung)
            ' Only Neu1 and Temp may exist; no folder keeps the "-".
            Assert.Equal({"Neu1", "Temp"}, New DirectoryInfo(content & "/Masterdaten").GetDirectories().Select(Function(o) o.Name).OrderBy(Function(n) n).ToArray())
            Assert.Equal(Baum(quelle), Baum(content & "/Masterdaten/Neu1"))
            Assert.Equal("MASTERPFAD=Neu1\", Zeile("copybox.ini", 2))
            Assert.Equal(content & "\masterdaten\Neu1\", Form1.quellpfad)
            ' Two folders (sub, tief) and three files. The size is 4 + 3000 + 4 = 3008 bytes, and
            ' 3008 / 1024 = 2.9375, shown as 2.94 KB.
            Assert.Equal({"Neu1", "2", "3", "3", "2.94 KB"}, {f.Label20.Text, f.TextBox12.Text, f.TextBox13.Text, CStr(f.ProgressBar1.Maximum), f.TextBox14.Text & " " & f.Label18.Text})
            Assert.Equal(sprachdatei(71), f.Label47.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Image_erfassen_liest_den_Stick_und_sein_Label_im_10_Port_Fenster()
        ' A 1 MiB volume from a fixed seed, so every run gets the same bytes.
        Dim volume(1048575) As Byte
        Call New Random(8).NextBytes(volume)
        ' The assertion below expects these bytes to come back as stick E's volume.
        File.WriteAllBytes(sticks & "/E.img", volume)
        File.WriteAllText(sticks & "/E.label", "STICK_E")
        Dim laufwerk As String = Nothing

        Using f As New Form1_10_Port
            SpracheLaden(f, "german1.dat")
            Bedienen("master_erfassen",
                     Sub(m)
                         Dim d As master_erfassen = m
                         d.TextBox5.Text = "Bild1"
                         ' Index 1 chooses the image capture, checked through UCB.IMG below.
                         d.ComboBox2.SelectedIndex = 1
                         ' Kept to check that stick E was offered as the source.
                         laufwerk = d.ComboBox1.Text
                         d.Button1.PerformClick()
                     End Sub)
            Rufe(f, "MenuItem5_Click", Nothing, EventArgs.Empty)

            Assert.Equal("E:\", laufwerk)
            ' The first 100 bytes are skipped. The rest must equal the volume exactly, neither
            ' shorter nor longer.
            Assert.Equal(volume, File.ReadAllBytes(content & "/Masterdaten/Bild1/UCB.IMG").Skip(100).ToArray())
            ' Index 3 is the fourth line, which holds the stick's label.
            Assert.Equal("STICK_E", File.ReadAllLines(content & "/Masterdaten/Bild1/ucb.info")(3))
            Assert.Equal("MASTERPFAD=Bild1\", Zeile("copybox.ini", 2))
            Assert.Equal({"STICK_E", sprachdatei(69), "1"}, {f.Label1.Text, f.Label47.Text, f.TextBox13.Text})
        End Using
    End Sub

    <Fact>
    Public Sub Auswaehlen_wechselt_Quellpfad_und_Zaehlung()
        Directory.CreateDirectory(content & "/Masterdaten/Zwei/ordner")
        File.WriteAllText(content & "/Masterdaten/Zwei/x.txt", "x")
        File.WriteAllText(content & "/Masterdaten/Zwei/ordner/y.txt", "y")

        Using f As New Form1
            SpracheLaden(f, "german1.dat")
            ' Starts from Temp, so the switch to Zwei is visible in quellpfad.
            Form1.quellpfad = content & "\masterdaten\Temp\"
            Bedienen("master_auswaehlen", Sub(d)
                                              CType(d, master_auswaehlen).ListBox1.SelectedItem = "Zwei"
                                              CType(d, master_auswaehlen).Button1.PerformClick()
                                          End Sub)
            Rufe(f, "MenuItem13_Click", Nothing, EventArgs.Empty)

            Assert.Equal("Zwei\", masterpfad)
            Assert.Equal(content & "\masterdaten\Zwei\", Form1.quellpfad)
            ' Zwei holds one folder (ordner) and two files (x.txt, y.txt).
            Assert.Equal({"Zwei", "1", "2"}, {f.Label20.Text, f.TextBox12.Text, f.TextBox13.Text})
        End Using
    End Sub

    <Fact>
    Public Sub Loeschen_des_aktuellen_Masters_faellt_auf_Temp_zurueck_im_10_Port_Fenster()
        Directory.CreateDirectory(content & "/Masterdaten/Alt/ordner")
        File.WriteAllText(content & "/Masterdaten/Alt/ordner/fest.txt", "fest")
        ' The read-only file makes master_loeschen clear the attributes before its recursive
        ' Delete.
        File.SetAttributes(content & "/Masterdaten/Alt/ordner/fest.txt", FileAttributes.ReadOnly)
        ' Making Alt the current master is what forces the fall-back to Temp.
        masterpfad = "Alt\"

        Using f As New Form1_10_Port
            SpracheLaden(f, "german1.dat")
            Bedienen("master_loeschen", Sub(d)
                                            CType(d, master_loeschen).ListBox1.SelectedItem = "Alt"
                                            CType(d, master_loeschen).Button1.PerformClick()
                                        End Sub)
            Rufe(f, "MenuItem26_Click", Nothing, EventArgs.Empty)

            Assert.False(Directory.Exists(content & "/Masterdaten/Alt"))
            Assert.Equal("Temp\", masterpfad)
            ' The 10-port window keeps its own shared quellpfad, which must point to Temp too.
            Assert.Equal(content & "\masterdaten\Temp\", Form1_10_Port.quellpfad)
            ' Temp is empty, so the file count drops to "0".
            Assert.Equal({"Temp", "0"}, {f.Label20.Text, f.TextBox13.Text})
        End Using
    End Sub

End Class
