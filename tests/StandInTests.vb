Imports System.Reflection
Imports USB_Copy

''' <summary>
''' Issue 3: Stand-ins - die Aufrufe, mit denen das Programm die Sticks über Windows und
''' oem_usb_support.dll erreicht, geben für die Sticks eines Tests die echten Antworten.
''' </summary>
Public Class StandInTests

    <Fact>
    Public Sub Programm_erreicht_die_Sticks_des_Laufwerksordners()
        Dim ordner As String = NeueSticks("EG")
        Dim bild(8191) As Byte
        Call New Random(3).NextBytes(bild)
        File.WriteAllBytes(Path.Combine(ordner, "E.img"), bild)

        ' Module1.freier_speicher -> Get_PDI: the stick's own size (E.img) less what its empty folder holds
        Assert.Equal(8192.0, Module1.freier_speicher("E:\"))

        ' CreateFile auf das Volume E: und ReadFile lesen E.img
        Dim h As Integer = Modul_anabmeldung.CreateFile("\\.\E:", &H80000000, 3, IntPtr.Zero, 3, 0, IntPtr.Zero)
        Assert.NotEqual(-1, h)
        Dim gelesen(8191) As Byte
        Dim anzahl As Integer
        Assert.True(Modul_anabmeldung.ReadFile(h, gelesen, gelesen.Length, anzahl, IntPtr.Zero))
        Modul_anabmeldung.CloseHandle(h)
        Assert.Equal(bild.Length, anzahl)
        Assert.Equal(bild, gelesen)

        Using f As New Form1
            ' GetDriveType (Form1.12.vb): 2 = Wechselmedium für einen vorhandenen Stick
            Dim typ As MethodInfo = GetType(Form1).GetMethod("GetDriveType", BindingFlags.NonPublic Or BindingFlags.Static)
            Assert.Equal(2, typ.Invoke(Nothing, New Object() {"E:\"}))
            Assert.NotEqual(2, typ.Invoke(Nothing, New Object() {"F:\"}))

            ' laufwerk_ermitteln -> Get_USB_Information2(False, 5, 0): Sätze zu drei Feldern, Feld 1
            ' ist der Laufwerksbuchstabe
            Dim felder() As String = Split(CStr(Rufe(f, "laufwerk_ermitteln")), "|#X#|")
            Dim buchstaben As New List(Of String)
            For i As Integer = 0 To UBound(felder) - 1 Step 3
                buchstaben.Add(felder(i + 1))
            Next
            Assert.Equal(New String() {"E:\", "G:\"}, buchstaben.ToArray())
        End Using
        Directory.Delete(ordner, True)
    End Sub

End Class
