Imports USB_Copy

''' <summary>Start - the window loads its language from the shipped files.</summary>
Public Class StartTests

    <Fact>
    Public Sub Form1_laedt_Sprache_und_beschriftet_sich()
        Using f As New Form1
            SpracheLaden(f, "english1.dat")
            Assert.Equal(Zeile("english1.dat", 43), Module1.sprachdatei(43))
            Assert.True(f.MenuItem11.Checked)
            Assert.False(f.MenuItem10.Checked)
            Assert.Equal(Zeile("english1.dat", 59), f.MenuItem1.Text)
            Assert.Equal(Zeile("english1.dat", 8) & " 3", f.Label11.Text)

            SpracheLaden(f, "german1.dat")
            Assert.True(f.MenuItem10.Checked)
            Assert.Equal(Zeile("german1.dat", 1), f.MenuItem12.Text)
            Assert.NotEqual(Zeile("english1.dat", 1), Zeile("german1.dat", 1))

            ' First start without language.dat: the dialog asks, English is chosen and kept.
            File.Delete(Path.Combine(Application.StartupPath, "language.dat"))
            Using t As New Timer With {.Interval = 200}
                AddHandler t.Tick, Sub()
                                       For Each d As Form In Application.OpenForms
                                           If TypeOf d Is sprache_wählen Then t.Stop() : CType(d, sprache_wählen).Button1.PerformClick() : Exit For
                                       Next
                                   End Sub
                t.Start()
                Rufe(f, "sprachversion")
            End Using
            Assert.Equal("english1.dat", Zeile("language.dat", 1))
            Assert.True(f.MenuItem11.Checked)
        End Using
    End Sub

End Class
