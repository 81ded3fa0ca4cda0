Imports USB_Copy

''' <summary>Issue: Start - das Fenster lädt seine Sprache aus den mitgelieferten Dateien.</summary>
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
        End Using
    End Sub

End Class
