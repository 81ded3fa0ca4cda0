' Runs a multi-slot copy station: each kopie_sN routine copies the directory named in quellpfad
' onto the drive path typed into its slot's text box, optionally verifies the copy, and reports
' the outcome through a status text box, a button colour and a copy counter. Per-slot state lives
' in the shared arrays status, laufwerk, zähler and Vstatus, indexed by slot number, while stick
' holds the slot being processed. A slot starts a copy only from the sprachdatei(18) state, passes
' through sprachdatei(24) (copy) and sprachdatei(53) (verify) to sprachdatei(26) (write ok), and
' returns to sprachdatei(18) when its drive path disappears. quellpfad must be set before any
' kopie_sN runs.
#Region "Imports"

Imports System.IO
Imports System.Security.Permissions
Imports System.Management
Imports System.Drawing.Printing
Imports iTextSharp.text.pdf
Imports iTextSharp.text.xml
Imports System.Drawing
Imports System.Windows

#End Region

Partial Public Class Form1_10_Port
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared source directory; every slot copies from and verifies against this one path.
    ''' </summary>
    Public Shared quellpfad As String
    ''' <summary>
    ''' Set to the slot number just before pd runs, so code reached from pd can tell which slot is
    ''' being written.
    ''' </summary>
    Public Shared stick As Integer 'welcher Stick gerade verarbeitet wird bei der Hubauswaahl

    ''' <summary>
    ''' Declared WithEvents so the form can handle events raised by these objects; the numbered
    ''' fields run 1 to 10 for both the datacopy and datavery types.
    ''' </summary>
    Public WithEvents calc1 As datacopy1
    Public WithEvents calc2 As datacopy2
    Public WithEvents calc3 As datacopy3
    Public WithEvents calc4 As datacopy4
    Public WithEvents calc5 As datacopy5
    Public WithEvents calc6 As datacopy6
    Public WithEvents calc7 As datacopy7
    Public WithEvents calc8 As datacopy8
    Public WithEvents calc9 As datacopy9
    Public WithEvents calc10 As datacopy10
    Public WithEvents calcV1 As datavery1
    Public WithEvents calcV2 As datavery2
    Public WithEvents calcV3 As datavery3
    Public WithEvents calcV4 As datavery4
    Public WithEvents calcV5 As datavery5
    Public WithEvents calcV6 As datavery6
    Public WithEvents calcV7 As datavery7
    Public WithEvents calcV8 As datavery8
    Public WithEvents calcV9 As datavery9
    Public WithEvents calcV10 As datavery10
    Public WithEvents hub2 As hub_ermitteln_2
    Public WithEvents IMG2 As RAWmode_Port1
    Public WithEvents img_prog As IMG_Write_Progress

    ''' <summary>
    ''' Native export taking two paths, a Boolean flag and a port number and returning an Integer;
    ''' Ansi marshals the strings as single-byte text.
    ''' </summary>
    Public Declare Ansi Function CheckFilesEqual Lib "oem_usb_support.dll" (ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean, ByVal port As Integer) As Integer
    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Integer
    ''' <summary>
    ''' Standard Windows virtual-key codes for F5 (116) and F8 (119), in the form GetAsyncKeyState
    ''' expects.
    ''' </summary>
    Private Const VK_F5 As Integer = 116
    Private Const VK_F8 As Integer = 119
    Public fehler_very As String 'Verifyfehler
    Dim menge As Long

    ''' <summary>
    ''' An upper bound of 11 gives indices 0 to 11; the routines here use the slot numbers 1 to 3 as
    ''' indices.
    ''' </summary>
    Public Shared Vstatus(11) As String ' Statusmeldung verify x
    Public Shared zähler(11) As Long
    Public Shared laufwerk(11) As String

    Friend WithEvents laufwerk1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents ProgressBar3 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox

#Region "Copy"

#Region "copy Prozedur 2"

#Region "2-copy 1"

#Region "copy Funktion 2-1"
    ''' <summary>
    ''' Slot 1 uses laufwerk1 for the drive path, TextBox2 for status, Button2 as the colour
    ''' indicator, ProgressBar1 and TextBox1 as the copy counter. It has no On Error handler, so a
    ''' runtime error reaches the caller.
    ''' </summary>
    Private Sub kopie_s1()
        ' A missing drive resets the slot to sprachdatei(18); that reset is what lets the next
        ' drive seen at this path trigger a fresh copy.
        If Not Directory.Exists(laufwerk1.Text) Then
            TextBox2.Text = sprachdatei(54)
            status(1) = sprachdatei(18)
            Button2.BackColor = Color.FromArgb(244, 240, 225)
            Button2.Refresh()
            ProgressBar1.Value = 0
        Else
            ' A copy starts only from sprachdatei(18); any other status means the present drive
            ' was already handled, so the Else branch only recolours the button.
            If status(1) = sprachdatei(18) Then
                'kopieren war nicht erfolgreich->
                'Statusanzeige setzen!
                Button2.BackColor = Color.FromArgb(255, 255, 0)
                Button2.Refresh()
                ' The per-slot counter is zeroed before copying and again before verifying, so
                ' each pass starts from 0.
                zähler(1) = 0
                TextBox2.Text = sprachdatei(24) 'status copy
                TextBox2.Refresh()
                stick = 1
                'append über dateisystem
                status(1) = sprachdatei(24)
                laufwerk(1) = laufwerk1.Text
                ' pd copies quellpfad to slot 1; the verify step below runs only if the status is
                ' still sprachdatei(24) afterwards.
                pd(New DirectoryInfo(quellpfad), 1)
                'verify
                If CheckBox1.Checked = True And status(1) = sprachdatei(24) Then
                    status(1) = sprachdatei(53) ' status verify
                    TextBox2.Text = sprachdatei(53) ' status  verify
                    TextBox2.Refresh()
                    Vstatus(1) = "0"
                    zähler(1) = 0
                    verifying(New DirectoryInfo(quellpfad), 1)
                    ' verifying sets Vstatus to "1" on failure; the early exit leaves the status
                    ' at sprachdatei(25) with the button still yellow, skips the counter increment
                    ' and skips status_abfrage.
                    If Vstatus(1) = "1" Then
                        status(1) = sprachdatei(25)
                        TextBox2.Text = status(1)
                        TextBox2.Refresh()
                        Exit Sub ' -> keinen Int.wert ausgeben!!!!!
                    End If
                End If
                ' The counter text is converted and incremented, e.g. "7" becomes 8; non-numeric
                ' text raises a runtime error.
                TextBox1.Text = Int(TextBox1.Text) + 1 ' anzahl kopierte sticks
            Else
                ' Green for a finished write, blue for any other status such as sprachdatei(25).
                If status(1) = sprachdatei(26) Then 'write ok
                    Button2.BackColor = Color.FromArgb(0, 255, 0) 'grün
                    Button2.Refresh()
                Else
                    Button2.BackColor = Color.FromArgb(0, 0, 255) 'blau
                    Button2.Refresh()
                End If
            End If

            ' Turns a completed copy or a passed verify into sprachdatei(26), so the next call
            ' with the drive still present takes the green branch.
            If status(1) = sprachdatei(24) Or status(1) = sprachdatei(53) Then status(1) = sprachdatei(26)
        End If

        ' Refresh forces an immediate repaint because the copy runs synchronously in this method
        ' and would otherwise not show until it returns.
        TextBox2.Text = status(1)
        TextBox2.Refresh()
        TextBox1.Refresh()
        status_abfrage()
    End Sub
#End Region

#End Region

#Region "2-copy 2"

#Region "copy Funktion 2-2"

    ''' <summary>
    ''' Same state cycle as kopie_s1 for slot 2: TextBox5 holds the drive path, TextBox4 the status,
    ''' Button5 the colour, ProgressBar2 progress and TextBox3 the counter. On Error sends any
    ''' runtime error, including one from pd, verifying or the counter conversion, to fehler.
    ''' </summary>
    Private Sub kopie_s2()


        On Error GoTo fehler

        If Not Directory.Exists(TextBox5.Text) Then
            TextBox4.Text = sprachdatei(54)
            status(2) = sprachdatei(18)
            Button5.BackColor = Color.FromArgb(244, 240, 225)   'Color.FromArgb( neutral
            Button5.Refresh()
            ProgressBar2.Value = 0

        Else
            If status(2) = sprachdatei(18) Then
                'kopieren war nicht erfolgreich->
                'Statusanzeige setzen!
                Button5.BackColor = Color.FromArgb(255, 255, 0)
                Button5.Refresh()
                zähler(2) = 0
                TextBox4.Text = sprachdatei(24)
                TextBox4.Refresh()
                stick = 2
                'append über dateisystem
                status(2) = sprachdatei(24)
                laufwerk(2) = TextBox5.Text
                pd(New DirectoryInfo(quellpfad), 2)
                'verify
                If CheckBox1.Checked = True And status(2) = sprachdatei(24) Then
                    status(2) = sprachdatei(53)
                    TextBox4.Text = sprachdatei(53)
                    TextBox4.Refresh()
                    Vstatus(2) = "0"
                    zähler(2) = 0
                    verifying(New DirectoryInfo(quellpfad), 2)
                    If Vstatus(2) = "1" Then
                        status(2) = sprachdatei(25)
                        TextBox4.Text = status(2)
                        TextBox4.Refresh()
                        Exit Sub
                    End If
                End If
                TextBox3.Text = Int(TextBox3.Text) + 1 ' anzahl kopierte sticks
            Else
                If status(2) = sprachdatei(26) Then 'write ok
                    Button5.BackColor = Color.FromArgb(0, 255, 0)
                    Button5.Refresh()
                Else
                    Button5.BackColor = Color.FromArgb(0, 0, 255)
                    Button5.Refresh()
                End If


            End If

            If status(2) = sprachdatei(24) Or status(2) = sprachdatei(53) Then status(2) = sprachdatei(26)
        End If

        TextBox4.Text = status(2)
        TextBox4.Refresh()
        TextBox3.Refresh()
        status_abfrage()

        Exit Sub

' Reports the error for slot 2, sets its status to sprachdatei(25) and the button red, and exits
' without calling status_abfrage. The slot then stays out of sprachdatei(18) until its drive path
' disappears.
fehler:
        Dim msg As String
        msg = sprachdatei(29)

        ' The &ii& placeholder in the message text is replaced by the slot suffix -2.
        msg = Replace(msg, "&ii&", "-2")
        MsgBox(msg, MsgBoxStyle.OkOnly, sprachdatei(28))
        Button5.BackColor = Color.FromArgb(255, 0, 0)  'rot
        status(2) = sprachdatei(25)
        TextBox4.Text = status(2)
        TextBox4.Refresh()
        Exit Sub
    End Sub
#End Region

#End Region

#Region "2-copy 3"

#Region "copy Funktion 2-3"

    ''' <summary>
    ''' Same state cycle for slot 3: TextBox8 holds the drive path, TextBox7 the status, Button7 the
    ''' colour, ProgressBar3 progress and TextBox6 the counter, with the same fehler handler.
    ''' </summary>
    Private Sub kopie_s3()

        On Error GoTo fehler

        If Not Directory.Exists(TextBox8.Text) Then
            TextBox7.Text = sprachdatei(54)
            status(3) = sprachdatei(18)
            Button7.BackColor = Color.FromArgb(244, 240, 225)   'Color.FromArgb( neutral
            Button7.Refresh()
            ProgressBar3.Value = 0
        Else

            If status(3) = sprachdatei(18) Then
                'kopieren war nicht erfolgreich->
                'Statusanzeige setzen!
                Button7.BackColor = Color.FromArgb(255, 255, 0)
                Button7.Refresh()
                zähler(3) = 0
                TextBox7.Text = sprachdatei(24)
                TextBox7.Refresh()
                stick = 3
                'append über dateisystem
                status(3) = sprachdatei(24)
                laufwerk(3) = TextBox8.Text

                pd(New DirectoryInfo(quellpfad), 3)
                'verify
                If CheckBox1.Checked = True And status(3) = sprachdatei(24) Then
                    status(3) = sprachdatei(53)
                    TextBox7.Text = sprachdatei(53)
                    TextBox7.Refresh()
                    ' These two resets are independent of each other; both must come before
                    ' verifying runs.
                    zähler(3) = 0
                    Vstatus(3) = "0"
                    verifying(New DirectoryInfo(quellpfad), 3)
                    If Vstatus(3) = "1" Then
                        status(3) = sprachdatei(25)
                        TextBox7.Text = status(3)
                        TextBox7.Refresh()
                        Exit Sub
                    End If
                End If
                TextBox6.Text = Int(TextBox6.Text) + 1 ' anzahl kopierte sticks
            Else
                If status(3) = sprachdatei(26) Then 'write ok
                    Button7.BackColor = Color.FromArgb(0, 255, 0)
                    Button7.Refresh()
                Else
                    Button7.BackColor = Color.FromArgb(0, 0, 255)
                    Button7.Refresh()
                End If


            End If

            If status(3) = sprachdatei(24) Or status(3) = sprachdatei(53) Then status(3) = sprachdatei(26)
        End If

        TextBox7.Text = status(3)
        TextBox7.Refresh()
        TextBox6.Refresh()
        status_abfrage()

        Exit Sub

' Same handling as slot 2, with the suffix -3 in the message, a red Button7 and status
' sprachdatei(25) for slot 3.
fehler:
        Dim msg As String
        msg = sprachdatei(29)
        ' The &ii& placeholder in the message text is replaced by the slot suffix -3.
        msg = Replace(msg, "&ii&", "-3")
        MsgBox(msg, MsgBoxStyle.OkOnly, sprachdatei(28))

        Button7.BackColor = Color.FromArgb(255, 0, 0)  'rot
        status(3) = sprachdatei(25)
        TextBox7.Text = status(3)
        TextBox7.Refresh()
        Exit Sub


    End Sub
#End Region

#End Region


#End Region

#End Region


End Class
