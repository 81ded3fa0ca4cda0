' Captures a master from a folder tree or a removable drive into contentpfad\Masterdaten\<name>,
' in one of three modes held in the shared mastering_auswahl. Folder mode is synchronous:
' Button2_Click scans the chosen tree to get counts and the source root, and Button1_Click then
' copies it file by file. The two image modes start worker threads: RAWmode_Port1 reads the whole
' drive, and mastering_read reads only the used part while mastering_fortschritt reports progress.
' The worker events are passed back to the UI thread with Invoke, update the progress bar and
' labels, and close the form when the run ends. Every mode writes copybox.ini with the content
' path, master name, PROG_ID and content flag.
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Bitmap
Imports System.Security.Cryptography
Imports Microsoft.Win32.Registry
Imports System.IO.File
Imports vb = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Public Class master_erfassen

    ''' <summary>
    ''' Running totals filled by masterdaten_ermitteln. Button2_Click zeroes them before each scan
    ''' because the recursion only adds to them.
    ''' </summary>
    Dim dateianzahl As Long
    Dim ordneranzahl As Long
    Dim dateispeicher As Double
    ''' <summary>
    ''' Root of the chosen source. In folder mode it is the selected folder, and in the image modes
    ''' it is the drive text from ComboBox1. masterdaten_kopieren strips its length from each source
    ''' path.
    ''' </summary>
    Dim masterpfad1 As String
    ''' <summary>
    ''' Destination used by the copy and read code. In folder mode it is the master folder with a
    ''' trailing backslash, and in the image modes it is the full path of UCB.IMG.
    ''' </summary>
    Dim laufwerk As String
    ''' <summary>
    ''' Count of files copied so far, which drives ProgressBar1 during the folder copy.
    ''' </summary>
    Dim dateianzahl2 As Long
    Dim status4 As String
    Dim lic_pfad As String = ""
    Dim P_drive As String
    Dim ph_drive As Integer
    Dim p_pdi As Boolean
    ''' <summary>
    ''' Filled by reference through Get_PDI in image_copy_short and combined there into the free
    ''' byte count.
    ''' </summary>
    Dim p_sektorenprocluster As Integer
    Dim p_bytesprosektor As Integer
    Dim p_freiecluster As Integer
    Dim p_maxcluster As Integer
    Dim sektor_copy As Integer
    Dim drive2 As String = ""
    Dim lesestatus As String = "0"
    ''' <summary>
    ''' Assigning a new instance to this WithEvents field hooks RAWimage1_refresh_1 to it
    ''' automatically.
    ''' </summary>
    Public WithEvents RAWimage1 As RAWmode_Port1
    Dim ProjectPath As String = System.Windows.Forms.Application.StartupPath & "/"
    Dim contentpfad_image As String = System.Windows.Forms.Application.StartupPath & "/" & "temp"
    Dim mythread As Threading.Thread
    Public WithEvents master_for As mastering_fortschritt
    Public WithEvents master_read As mastering_read
    ''' <summary>
    ''' Value of timer() taken just before the short image read starts. The progress and finish
    ''' handlers measure against it.
    ''' </summary>
    Private lesezeit As Long
    ''' <summary>
    ''' Kept so thread_beenden can abort the progress thread when the read reports its end.
    ''' </summary>
    Private mythread_fortschritt As Threading.Thread
    Private mythread_read As System.Threading.Thread

    Private Declare Function SetVolumeLabel Lib "kernel32" Alias "SetVolumeLabelA" _
(ByVal lpRootPathName As String, ByVal lpVolumeName As String) As Long

    Private Declare Function GetVolumeInformation Lib "kernel32" Alias _
"GetVolumeInformationA" (ByVal lpRootPathName As String,
ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Long,
ByVal lpVolumeSerialNumber As Long, ByVal lpMaximumComponentLength As Long,
ByVal lpFileSystemFlags As Long, ByVal lpFileSystemNameBuffer As String,
ByVal nFileSystemNameSize As Long) As Long


    ''' <summary>
    ''' Returns the Win32 drive type code. startseite keeps only drives that report 2, the removable
    ''' type.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" _
    (ByVal RootDir As String) As Integer


    Private Declare Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    ''' <summary>
    ''' Fills sectors per cluster, bytes per sector, free clusters and total clusters through the
    ''' four ByRef arguments, for a zero-based drive index.
    ''' </summary>
    Private Declare Function Get_PDI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer, ByRef d As Integer) As Boolean
    Private Declare Function Read_DI Lib "oem_usb_support.dll" (ByVal laufwerk As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As String) As Boolean
    Private Declare Function SetFilePath Lib "ref01.dll" Alias "SetFilePath" (ByVal pfad As String) As Integer
    Private Declare Function CreateStructure Lib "ref01.dll" Alias "CreateStructure" (ByVal laufwerk As Byte) As Integer


    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub


    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk

    End Sub

    ''' <summary>
    ''' In folder mode, lets the user pick the source folder, counts its files, folders and bytes,
    ''' shows the totals and proposes the source drive's volume label. In the image modes it does
    ''' nothing.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If mastering_auswahl = "dateistruktur" Then
            FolderBrowserDialog1.ShowDialog()
            TextBox4.Text = FolderBrowserDialog1.SelectedPath

            ' The scan only adds to these fields, so they must be zeroed before each run, or a
            ' second pick would add to the first one's totals.
            dateianzahl = 0
            ordneranzahl = 0
            dateispeicher = 0
            ' With no folder selected, copying is blocked by disabling Button1.
            If Len(FolderBrowserDialog1.SelectedPath) = 0 Then
                Button1.Enabled = False
            Else
                masterdaten_ermitteln(New DirectoryInfo(FolderBrowserDialog1.SelectedPath))
                masterpfad1 = FolderBrowserDialog1.SelectedPath

                TextBox1.Text = dateianzahl
                TextBox2.Text = ordneranzahl
                ' Bytes are shown as megabytes with six decimals, e.g. 3,145,728 bytes gives
                ' 3.000000.
                TextBox3.Text = Format(dateispeicher / 1024 / 1024, "0.000000")
                Button1.Enabled = True


                Dim objFSO, objDrive1 As Object
                Dim D_drive As String
                D_drive = ""
                ' The first three characters give the drive root, e.g. D:\ from D:\Daten, which
                ' FileSystemObject resolves to the drive whose label is read.
                D_drive = Strings.Left(TextBox4.Text, 3)
                objFSO = CreateObject("Scripting.FileSystemObject")
                objDrive1 = objFSO.GetDrive(objFSO.GetDriveName(objFSO.GetAbsolutePathName(D_drive)))

                ' A label typed by the user is kept. Only a blank field is filled, cut to 11
                ' characters.
                If Trim(TextBox7.Text) = "" Then
                    TextBox7.Text = Strings.Left(objDrive1.VolumeName, 11)
                End If

            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Walks the tree depth first, adding each file's count and length and each subfolder's count
    ''' into the form fields. An error at any level shows its message and ends only that level. The
    ''' calling level goes on with its next folder, so the totals can be partial.
    ''' </summary>
    Private Sub masterdaten_ermitteln(ByVal dir As DirectoryInfo)
        On Error GoTo fehler

        Dim datei As FileInfo
        Dim ordner As DirectoryInfo
        For Each datei In dir.GetFiles
            dateianzahl = dateianzahl + 1
            dateispeicher = dateispeicher + datei.Length
        Next
        For Each ordner In dir.GetDirectories
            ordneranzahl = ordneranzahl + 1
            masterdaten_ermitteln(ordner)
        Next
        Exit Sub
fehler:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Starts the half-second timer, preselects folder mode with its two choices in ComboBox2 and
    ''' the default master name Temp, then lays out the controls for that mode.
    ''' </summary>
    Private Sub masterdaten_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        modul_id_auswahl_ = ""
        Timer1.Enabled = True
        Timer1.Interval = 500

        TextBox5.Text = "Temp"

        ' Only the entries for sprachdatei(71) and sprachdatei(69) are added here.
        ' ComboBox2_SelectedIndexChanged maps those texts back to mode names.
        ComboBox2.Items.Add(sprachdatei(71))
        ComboBox2.Items.Add(sprachdatei(69))
        ComboBox2.Text = sprachdatei(71)
        mastering_auswahl = "dateistruktur"


        Label14.Text = contentpfad & "\Masterdaten\"
        startseite()


    End Sub

    ''' <summary>
    ''' Sets captions from sprachdatei and shows the controls of the current mode: a folder text box
    ''' and browse button for folder mode, or a drive list for the image modes.
    ''' </summary>
    Private Sub startseite()
        Text = sprachdatei(3)

        Label1.Text = sprachdatei(49)
        Label3.Text = sprachdatei(48)
        Button1.Text = sprachdatei(49)

        Label7.Text = sprachdatei(61)
        Label11.Text = sprachdatei(68)

        If mastering_auswahl = "dateistruktur" Then
            Label8.Text = "( " & sprachdatei(71) & " )"
            Button2.Enabled = True

            Button2.Text = sprachdatei(47)
            ComboBox1.Visible = False
            TextBox4.Visible = True
            Button2.Visible = True
        End If

        If mastering_auswahl = "image_k" Then
            Label8.Text = "( " & sprachdatei(69) & " )"
            Button2.Text = sprachdatei(72)
            ComboBox1.Visible = True
            TextBox4.Visible = False
            Button2.Enabled = False
            Button2.Text = sprachdatei(47)
            Label15.Text = sprachdatei(72)
        End If
        If mastering_auswahl = "image_v" Then
            Label8.Text = "( " & sprachdatei(70) & " )"
            Button2.Text = sprachdatei(72)
            ComboBox1.Visible = True
            TextBox4.Visible = False
            Button2.Visible = False
            Label15.Text = sprachdatei(72)
        End If

        ' Fills ComboBox1 with removable drives. Because the text is set on each match, the last
        ' removable drive in the list ends up preselected.
        If mastering_auswahl = "image_k" Or mastering_auswahl = "image_v" Then
            ComboBox1.Items.Clear()
            Dim Laufwerke() As String = Environment.GetLogicalDrives()
            Dim laufwerk As String
            Dim Drv_title As Integer
            Drv_title = 0
            For Each laufwerk In Laufwerke
                ' GetLogicalDrives gives entries like E:\, and the root is rebuilt from the letter
                ' before it is passed to GetDriveType.
                Dim LFWName As String = Strings.Left(laufwerk, 1) & ":\"
                Drv_title = GetDriveType(LFWName)
                If Drv_title = 2 Then
                    ComboBox1.Items.Add(laufwerk)
                    ComboBox1.Text = laufwerk
                End If
            Next laufwerk
        Else
            If mmp_ = "1" Then

            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the master in the selected mode. Every mode derives the master folder from TextBox5,
    ''' falling back to TEMP, under contentpfad\Masterdaten, and empties or recreates it before
    ''' writing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo fehler
        ' The second On Error replaces the first. Until the folder copy, a failing statement is skipped and
        ' execution continues with the next one.
        On Error Resume Next

        Dim objFSO, objDrive1 As Object
        Dim V_drive As String
        Button1.Enabled = False
        ' Reset to 0 here. Button4_Click_1 sets it to -1 while the full image is being read.
        img_stop = 0

        If mastering_auswahl = "dateistruktur" Then

            If masterpfad1 = "" Then
                Exit Sub
            End If


            ' masterpfad always ends in a backslash. VolumeName_lesen and the image code cut off
            ' that last character to get the bare name, e.g. Kunde\ gives Kunde.
            If TextBox5.Text = "" Then
                masterpfad = "TEMP\"
            Else
                masterpfad = TextBox5.Text & "\"
            End If


            PictureBox1.Visible = True
            PictureBox1.Enabled = True

            ' With its trailing backslash, this is the destination root that masterdaten_kopieren
            ' appends relative paths to.
            laufwerk = contentpfad & "\Masterdaten\" & masterpfad

            ' An existing master is emptied, not removed, so CreateDirectory then has nothing to
            ' do. A missing one is created.
            If Directory.Exists(contentpfad & "\Masterdaten\" & masterpfad) Then
                master_löschen(contentpfad & "\Masterdaten\" & masterpfad)

                Directory.CreateDirectory(contentpfad & "\Masterdaten\" & masterpfad)
            Else
                Directory.CreateDirectory(contentpfad & "\Masterdaten\" & masterpfad)
            End If
            ' Must run after masterpfad is set, because it names its output file after the master.
            ' It also sets VolumeName from TextBox7 or from the source drive.
            VolumeName_lesen(TextBox7.Text, TextBox4.Text)

            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = dateianzahl
            dateianzahl2 = 0
            ' From here, errors jump to fehler. A failed copy therefore stops the sequence, skips
            ' copybox.ini and leaves the form open with the message.
            On Error GoTo fehler
            masterdaten_kopieren(New DirectoryInfo(masterpfad1))


            ' OpenMode.Output truncates the file, so the ini holds only the four keys of this run.
            FileOpen(1, Application.StartupPath & "\copybox.ini", OpenMode.Output)
            PrintLine(1, "CONTENTPFAD=" & contentpfad)
            PrintLine(1, "MASTERPFAD=" & masterpfad)
            PrintLine(1, "PROG_ID=" & PROG_ID)
            PrintLine(1, "CONTENT=" & contenttrue)
            FileClose(1)
            ' Folder mode is synchronous, so the form can close as soon as the copy and the ini
            ' are done.
            Close()
            Exit Sub
        End If

        ' Full image mode: UCB.IMG inside the master folder becomes the destination, and the read
        ' runs on a worker thread.
        If mastering_auswahl = "image_k" Then

            masterpfad1 = ComboBox1.Text
            drive2 = ComboBox1.Text

            If masterpfad1 = "" Then
                Exit Sub
            End If

            PictureBox1.Visible = True
            PictureBox1.Enabled = True

            If TextBox5.Text = "" Then
                masterpfad = "TEMP\"
            Else
                masterpfad = TextBox5.Text & "\"
            End If

            laufwerk = contentpfad & "\Masterdaten\" & masterpfad & "UCB.IMG"


            ' dateilöschen clears attributes first, so read-only files do not block the recursive
            ' delete that follows.
            If Directory.Exists(contentpfad & "\Masterdaten\" & masterpfad) Then
                dateilöschen(New DirectoryInfo(contentpfad & "\Masterdaten\" & masterpfad), contentpfad & "\Masterdaten\" & masterpfad)
                Directory.Delete(contentpfad & "\Masterdaten\" & masterpfad, True)
                Directory.CreateDirectory(contentpfad & "\Masterdaten\" & masterpfad)
            Else
                Directory.CreateDirectory(contentpfad & "\Masterdaten\" & masterpfad)
            End If

            ' dateianzahl here still holds the last folder scan or zero. RAWimage1_refresh_1
            ' replaces the range once progress arrives.
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = dateianzahl
            dateianzahl2 = 0
            ' The label is taken from the drive in this mode, cut to 11 characters, and stored in
            ' Module1.VolumeName, which image_copy_completely_neu writes into ucb.info.
            objFSO = CreateObject("Scripting.FileSystemObject")
            objDrive1 = objFSO.GetDrive(objFSO.GetDriveName(objFSO.GetAbsolutePathName(ComboBox1.Text)))
            V_drive = objDrive1.VolumeName
            V_drive = Strings.Left(V_drive, 11)
            TextBox7.Text = V_drive
            Module1.VolumeName = V_drive

            image_copy_completely_neu()

            ' Written right after the read thread starts, not when it ends. The form stays open
            ' and Button4 is shown so the read can be stopped.
            FileOpen(1, Application.StartupPath & "\copybox.ini", OpenMode.Output)
            PrintLine(1, "CONTENTPFAD=" & contentpfad)
            PrintLine(1, "MASTERPFAD=" & masterpfad)
            PrintLine(1, "PROG_ID=" & PROG_ID)
            PrintLine(1, "CONTENT=" & contenttrue)
            FileClose(1)

            Button4.Visible = True
            Exit Sub
        End If
        ' Used-space image mode. Unlike image_k, the old folder is deleted without clearing
        ' attributes first, and the form is closed by the read's end event through thread_beenden.
        If mastering_auswahl = "image_v" Then
            masterpfad1 = ComboBox1.Text

            If masterpfad1 = "" Then
                Exit Sub
            End If

            PictureBox1.Visible = True
            PictureBox1.Enabled = True

            If TextBox5.Text = "" Then
                masterpfad = "TEMP\"
            Else
                masterpfad = TextBox5.Text & "\"
            End If

            laufwerk = contentpfad & "\Masterdaten\" & masterpfad & "UCB.IMG"

            If Directory.Exists(contentpfad & "\Masterdaten\" & masterpfad) Then
                Directory.Delete(contentpfad & "\Masterdaten\" & masterpfad, True)
                Directory.CreateDirectory(contentpfad & "\Masterdaten\" & masterpfad)
            Else
                Directory.CreateDirectory(contentpfad & "\Masterdaten\" & masterpfad)
            End If

            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = dateianzahl
            dateianzahl2 = 0

            image_copy_short()

            FileOpen(1, Application.StartupPath & "\copybox.ini", OpenMode.Output)
            PrintLine(1, "CONTENTPFAD=" & contentpfad)
            PrintLine(1, "MASTERPFAD=" & masterpfad)
            PrintLine(1, "PROG_ID=" & PROG_ID)
            PrintLine(1, "CONTENT=" & contenttrue)
            FileClose(1)

        End If

        Exit Sub
fehler:
        PictureBox1.Enabled = False
        MsgBox(Err.Description)
    End Sub


    ''' <summary>
    ''' Picks the volume label and stores it in VolumeName and in an info file named after the
    ''' master. The label is the given name, or else the drive's own label cut to 11 characters. The
    ''' parameters are untyped, so the comparisons work on whatever the text boxes pass. With an
    ''' empty drive, VolumeName becomes empty and no file is written.
    ''' </summary>
    Private Sub VolumeName_lesen(ByVal V_name, ByVal drive)
        Dim V_drive As String
        Dim objFSO, objDrive1 As Object

        If drive = "" Then
            VolumeName = ""
            Exit Sub
        End If

        drive = Strings.Left(drive, 3)
        If V_name <> "" Then
            V_drive = V_name
        Else
            objFSO = CreateObject("Scripting.FileSystemObject")
            objDrive1 = objFSO.GetDrive(objFSO.GetDriveName(objFSO.GetAbsolutePathName(drive)))
            V_drive = objDrive1.VolumeName
            V_drive = Strings.Left(V_drive, 11)
        End If


        ' cpc_volume selects the target. When it is False, a one-line .dat is written under
        ' contentpfad\7xCopyBox_info, e.g. masterpfad Kunde\ gives Kunde.dat. Otherwise, usb.info
        ' is written with the name, the label and a type line, in a folder named after the master
        ' under ProjektPfad.
        If cpc_volume = False Then
            FileOpen(1, contentpfad & "\7xCopyBox_info\" & Strings.Left(masterpfad, Len(masterpfad) - 1) & ".dat", OpenMode.Output)
            PrintLine(1, V_drive)
            FileClose(1)
        Else
            If Not Directory.Exists(ProjektPfad & "\" & Strings.Left(masterpfad, Len(masterpfad) - 1)) Then
                Directory.CreateDirectory(ProjektPfad & "\" & Strings.Left(masterpfad, Len(masterpfad) - 1))
            End If

            FileOpen(1, ProjektPfad & "\" & Strings.Left(masterpfad, Len(masterpfad) - 1) & "\" & "usb.info", OpenMode.Output)
            PrintLine(1, Strings.Left(masterpfad, Len(masterpfad) - 1))
            PrintLine(1, V_drive)
            PrintLine(1, "content file")
            FileClose(1)
        End If

        VolumeName = V_drive

    End Sub

    ''' <summary>
    ''' Copies the tree below dir into laufwerk, keeping relative paths and carrying Hidden and
    ''' ReadOnly across, then recurses. A folder's files are copied before its subfolders are
    ''' created, and each copied file is counted into dateianzahl2 for the progress bar.
    ''' </summary>
    Private Sub masterdaten_kopieren(ByVal dir As DirectoryInfo)
        Dim datei As FileInfo
        Dim ordner As DirectoryInfo
        Dim pfad2 As String

        For Each datei In dir.GetFiles
            ' Builds the relative path by cutting the source root's length from the front. For
            ' example, masterpfad1 D:\Daten and file D:\Daten\a\b.txt give \a\b.txt.
            pfad2 = Strings.Right(datei.FullName, Len(datei.FullName) - Len(masterpfad1))
            ' True overwrites an existing target.
            File.Copy(datei.FullName, laufwerk & pfad2, True)
            dateianzahl2 = dateianzahl2 + 1
            ' The value stays within ProgressBar1.Maximum only while the tree holds no more files
            ' than the count taken by Button2_Click.
            ProgressBar1.Value = dateianzahl2

            Dim quellordner As FileInfo
            Dim zielordner As FileInfo
            quellordner = New FileInfo(datei.FullName)
            zielordner = New FileInfo(laufwerk & pfad2)
            ' Attributes are only added with Or, never removed from the target.
            If quellordner.Attributes And FileAttributes.Hidden Then
                zielordner.Attributes = zielordner.Attributes Or FileAttributes.Hidden
            End If
            If quellordner.Attributes And FileAttributes.ReadOnly Then
                zielordner.Attributes = zielordner.Attributes Or FileAttributes.ReadOnly
            End If

        Next

        For Each ordner In dir.GetDirectories
            pfad2 = Strings.Right(ordner.FullName, Len(ordner.FullName) - Len(masterpfad1))
            ' Attributes are copied only onto folders this call creates. A folder that already
            ' exists keeps its own.
            If Not Directory.Exists(laufwerk & pfad2) Then
                Directory.CreateDirectory(laufwerk & pfad2)
                Dim quellordner As DirectoryInfo
                Dim zielordner As DirectoryInfo
                quellordner = New DirectoryInfo(ordner.FullName)
                zielordner = New DirectoryInfo(laufwerk & pfad2)
                If quellordner.Attributes And FileAttributes.Hidden Then
                    zielordner.Attributes = zielordner.Attributes Or FileAttributes.Hidden
                End If
                If quellordner.Attributes And FileAttributes.ReadOnly Then
                    zielordner.Attributes = zielordner.Attributes Or FileAttributes.ReadOnly
                End If
            End If
            masterdaten_kopieren(ordner)
        Next
        If TextBox7.Text <> "" Then


        End If

    End Sub

    ''' <summary>
    ''' Limits the master name to ASCII letters, digits and underscore by testing only the last
    ''' character: codes 48-57, 65-90, 97-122 and 95 pass. Any other last character beeps, is
    ''' removed and shows a message, e.g. Kunde- becomes Kunde. The removal fires TextChanged again,
    ''' and the shortened text is checked the same way.
    ''' </summary>
    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        Dim quelle As String
        quelle = TextBox5.Text

        Dim lastkey As String

        Select Case TextBox5.Text
            Case Is <> ""

                lastkey = Strings.Right(TextBox5.Text, 1)

                If Asc(lastkey) >= 48 And Asc(lastkey) <= 57 Then
                    Exit Sub
                End If
                If Asc(lastkey) >= 65 And Asc(lastkey) <= 90 Then
                    Exit Sub
                End If
                If Asc(lastkey) >= 97 And Asc(lastkey) <= 122 Then
                    Exit Sub
                End If
                If Asc(lastkey) = 95 Then
                    Exit Sub
                End If
                Console.Beep()
                TextBox5.Text = Strings.Left(quelle, Len(quelle) - 1)
                MsgBox(sprachdatei(62))

        End Select
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    ''' <summary>
    ''' Choosing a drive is what enables Button1 in the image modes.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text = "" Then
            Exit Sub
        Else
            Button1.Enabled = True
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenFileDialog2.DefaultExt = "xml"
        OpenFileDialog2.ShowDialog()
    End Sub

    ''' <summary>
    ''' Reads a licence XML and writes ReadKey, the chosen module ID and lic_pfad into
    ''' contentpfad\MMP_Licence\&lt;master&gt;.dat, replacing an older file. It takes the text of
    ''' the Last, ReadKey and ModuleID elements, and each ModuleID is stored at the next module_z
    ''' index in module_id.
    ''' </summary>
    Private Sub XMLReader(ByVal datei As String)
        Const LastName As String = "Last"
        Dim Suche As Integer
        Dim T_module As Integer
        Dim nachname As String
        Dim abort_module As modulid_auswahl
        nachname = ""
        Dim licfolgertemp As String
        abort_module = New modulid_auswahl
        On Error GoTo fehler

        If File.Exists(contentpfad & "\MMP_Licence\" & TextBox5.Text & ".dat") Then
            File.Delete(contentpfad & "\MMP_Licence\" & TextBox5.Text & ".dat")
        End If


        Dim textReader As New System.Xml.XmlTextReader(datei)
        ' With no resolver, external references in the document are not fetched.
        textReader.XmlResolver = Nothing
        Dim reader As System.Xml.XmlReader = textReader


        'Ausgabe eines XML-Dokuments Zeilenweise
        Dim xmlTextReader As System.Xml.XmlReader = reader
        While xmlTextReader.Read()

            'Ausgabe des letzten Elementtyps 
            Select Case xmlTextReader.NodeType

                Case System.Xml.XmlNodeType.Element
                    Debug.WriteLine("Es folgt ein Element vom Typ " & xmlTextReader.Name)

                Case System.Xml.XmlNodeType.Text
                    Debug.WriteLine("Es folgt ein Text: " & xmlTextReader.Value)

                Case System.Xml.XmlNodeType.Comment
                    Debug.WriteLine("Es folgt ein Kommentar: " & xmlTextReader.Value)
            End Select

            'Ausgabe der Attributnamen
            Select Case xmlTextReader.Name

                ' ReadString returns the element's text content. The two flags record what was
                ' seen, for the check after the file is written.
                Case Is = LastName
                    nachname = xmlTextReader.ReadString()
                    T_module = 1

                Case Is = "ReadKey"
                    licfolgertemp = xmlTextReader.ReadString()
                    Suche = 1
                Case Is = "ModuleID"
                    module_z += 1
                    module_id(module_z) = xmlTextReader.ReadString()
                    Suche = 1

                Case Else


            End Select

            If xmlTextReader.AttributeCount > 0 Then
                While xmlTextReader.MoveToNextAttribute
                    Debug.WriteLine("Feldname: " & xmlTextReader.Name & " -> Feldwert: " & xmlTextReader.Value)
                End While
            End If
        End While

        xmlTextReader.Close()

        ' With module_z above 1, the user picks an ID in modulid_auswahl. Otherwise the first
        ' entry is taken, and an empty result stops before the .dat is written.
        If module_z > 1 Then
            abort_module.ShowDialog()
        Else
            modul_id_auswahl_ = module_id(1)
        End If

        If modul_id_auswahl_ = "" Then
            MsgBox("Es wurde keine Modul ID gefunden oder ausgewählt!. Überprüfen Sie die XML Datei auf das Vorhandensein mindestens einer Modul ID Kennung.")
            Exit Sub
        End If

        FileOpen(3, contentpfad & "\MMP_Licence\" & TextBox5.Text & ".dat", OpenMode.Append)
        PrintLine(3, "ReadKey=" & licfolgertemp)
        PrintLine(3, "ModulID=" & modul_id_auswahl_)

        PrintLine(3, "Licpfad=" & lic_pfad)
        FileClose(3)

        xmlTextReader = Nothing
        ' The file is already written when this check runs. A missing Last, ReadKey or ModuleID
        ' only adds a message.
        If Suche = 1 And T_module = 1 Then
            Exit Sub
        Else
            MsgBox("Der ReadKey Schlüssel und/oder die Modul ID konnte in der angegebenen MMP Licence Datei nicht gefunden werden!")
            Exit Sub
        End If
        Exit Sub
fehler:
        MsgBox("Folgender Fehler ist aufgetreten : " & Err.Description)

    End Sub


    ''' <summary>
    ''' Finish event of mastering_read, re-raised on the UI thread through Invoke. On success it
    ''' appends the read speed and duration to UCB.dat if that file exists. On failure it deletes
    ''' the image and UCB.dat. Both paths end in thread_beenden, which closes the form.
    ''' </summary>
    Sub master_read_mastering_read_response(ByVal obj As Object, ByVal result As Boolean) Handles master_read.mastering_read_response
        If InvokeRequired Then Invoke(New mastering_read.mastering_read_responseEventHandler(AddressOf master_read_mastering_read_response), obj, result) : Exit Sub

        On Error GoTo fehler

        If result Then


            If File.Exists(contentpfad & "\Masterdaten\" & masterpfad & "UCB" & ".dat") Then
                FileOpen(1, contentpfad & "\Masterdaten\" & masterpfad & "UCB" & ".dat", OpenMode.Append)
                PrintLine(1, "Lesegeschwindigkeit=" & Label10.Text)
                PrintLine(1, "Einlesedauer=" & Format(lesezeit / 10000000, "0.000") & " s")
                FileClose(1)
            End If


        Else
            If File.Exists(laufwerk) Then
                File.Delete(laufwerk)
            End If
            If File.Exists(contentpfad & "\Masterdaten\" & masterpfad & "UCB" & ".dat") Then
                File.Delete(contentpfad & "\Masterdaten\" & masterpfad & "UCB" & ".dat")
            End If
            MsgBox("Read Error ")
            thread_beenden(result)
            Exit Sub
        End If
        thread_beenden(result)
        Exit Sub
fehler:

        thread_beenden(result)
        MsgBox("ERROR" & Err.Description)

    End Sub

    ''' <summary>
    ''' Aborts the progress thread if it is still running, then closes the form. Resume Next also
    ''' covers the case where the thread field was never set.
    ''' </summary>
    Private Sub thread_beenden(ByVal result As Boolean)
        On Error Resume Next

        If mythread_fortschritt.ThreadState = Threading.ThreadState.Running Then
            mythread_fortschritt.Abort()
        End If
        Close()

    End Sub


    ''' <summary>
    ''' Returns milliseconds since midnight, e.g. 01:02:03.004 gives (3600+120+3)*1000+4 = 3723004.
    ''' The value restarts at 0 after midnight.
    ''' </summary>
    Function timer() As Long
        Dim DT As DateTime = Nothing
        DT = Now()
        Return (DT.Hour * 3600 + DT.Minute * 60 + DT.Second) * 1000 + DT.Millisecond
    End Function
    ''' <summary>
    ''' Maps SetFilePath's result: 0 gives -1, and any other value gives 0.
    ''' </summary>
    Function Struktur(ByVal f As String) As Integer

        Dim ergebnis As Integer
        ergebnis = SetFilePath(f)
        If ergebnis = 0 Then
            Return -1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Uses the opposite mapping: CreateStructure returning 0 gives True, and anything else gives
    ''' False.
    ''' </summary>
    Function struktur2(ByVal f As Byte) As Boolean
        Dim ergebnis As Integer
        ergebnis = CreateStructure(f)
        If ergebnis = 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Every 500 ms, stores the current timer() value in hub_timer and sets hub_abfrage to 0.
    ''' master_erfassen_Closed stops the timer and sets hub_abfrage to 1.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        hub_timer = timer()
        hub_abfrage = 0
    End Sub

    Private Sub master_erfassen_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Timer1.Enabled = False
        hub_abfrage = 1

    End Sub


    Private Sub Label11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label11.Click

    End Sub

    ''' <summary>
    ''' Maps the chosen text back to a mode, defaulting to folder mode when no text matches. The
    ''' volume field is cleared and is editable only in folder mode, and the speed labels show only
    ''' in the image modes. startseite then redraws the controls.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        mastering_auswahl = "dateistruktur"
        If ComboBox2.Text = sprachdatei(71) Then
            mastering_auswahl = "dateistruktur"
            TextBox7.Text = ""
            TextBox7.Enabled = True
            Label9.Visible = False
            Label10.Visible = False
        End If
        If ComboBox2.Text = sprachdatei(69) Then
            mastering_auswahl = "image_k"
            TextBox7.Text = ""
            TextBox7.Enabled = False
            Label9.Visible = True
            Label10.Visible = True
        End If
        If ComboBox2.Text = sprachdatei(70) Then
            mastering_auswahl = "image_v"
            TextBox7.Text = ""

            TextBox7.Enabled = False
            Label9.Visible = True
            Label10.Visible = True
        End If
        startseite()

    End Sub

    ''' <summary>
    ''' Derives lic_pfad as the folder part of quellpfad with a trailing backslash. For example,
    ''' C:\lic\a.LIC splits into three parts, the first two are joined to C:\lic, and a backslash is
    ''' added. A value with no backslash leaves lic_pfad empty. XMLReader writes lic_pfad into the
    ''' licence file.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim quellpfad As String
        Dim folder As String()
        lic_pfad = ""
        If TextBox4.Text = "" Then
            MsgBox("Bitte zuerst den Masterpfad auswählen")
            Exit Sub
        Else
            OpenFileDialog3.DefaultExt = "LIC"
            OpenFileDialog3.ShowDialog()

            folder = Split(quellpfad, "\")
            If UBound(folder) > 0 Then
                Dim hu2 As Integer
                For hu2 = 0 To UBound(folder) - 1
                    If hu2 = 0 Then
                        lic_pfad = folder(hu2)
                    Else
                        lic_pfad = lic_pfad & "\" & folder(hu2)
                    End If
                Next
                lic_pfad = lic_pfad & "\"
            Else
                lic_pfad = ""
            End If


        End If
    End Sub

    ''' <summary>
    ''' Empties an existing master folder (files and subfolders).
    ''' </summary>
    Sub master_löschen(ByVal pfad As String)
        dateilöschen(New DirectoryInfo(pfad), pfad)
    End Sub

    ''' <summary>
    ''' Mode image_k: writes ucb.info (line 4 = volume name, as Form1 reads it) and reads the
    ''' whole volume of drive2 with RAWimage1.IMG_lesen on mythread into laufwerk (UCB.IMG).
    ''' Returns at once; RAWimage1_refresh_1 reports progress and end.
    ''' </summary>
    Private Sub image_copy_completely_neu()
        ' The master name without its trailing backslash goes first, then the source drive and the
        ' type line.
        FileOpen(1, contentpfad & "\Masterdaten\" & masterpfad & "ucb.info", OpenMode.Output)
        PrintLine(1, Strings.Left(masterpfad, Len(masterpfad) - 1))
        PrintLine(1, drive2)
        PrintLine(1, "image file")
        PrintLine(1, VolumeName)
        FileClose(1)

        ' A fresh instance is created per run. Assigning it to the WithEvents field hooks
        ' RAWimage1_refresh_1 before the thread starts.
        RAWimage1 = New RAWmode_Port1
        RAWimage1.quelle = drive2
        RAWimage1.ziel = laufwerk
        mythread = New Threading.Thread(AddressOf RAWimage1.IMG_lesen)
        mythread.Start()
    End Sub

    ''' <summary>
    ''' Mode image_v: reads only the used part of masterpfad1 (the volume less the free clusters
    ''' per Get_PDI) with master_read into laufwerk; master_for reports the progress. Returns at once.
    ''' </summary>
    Private Sub image_copy_short()
        ' Converts the drive letter to a zero-based index, e.g. E:\ gives Asc of E, 69, minus 65 =
        ' 4.
        p_pdi = Get_PDI(Asc(masterpfad1) - 65, p_sektorenprocluster, p_bytesprosektor, p_freiecluster, p_maxcluster)

        master_read = New mastering_read
        master_read.quelle = masterpfad1
        master_read.ziel = laufwerk
        ' Free bytes, computed in Long: CLng makes the whole product Long, so it cannot overflow
        ' Integer. For example, 1000 free clusters × 8 sectors × 512 bytes = 4,096,000.
        master_read.frei = CLng(p_freiecluster) * p_sektorenprocluster * p_bytesprosektor
        master_for = New mastering_fortschritt
        ' The progress object is given the reader before either thread starts.
        master_for.leser = master_read

        ' Timestamp taken just before the threads start. master_for_mastering_fortschritt_response
        ' divides progress by the time since this value.
        lesezeit = timer()
        mythread_read = New Threading.Thread(AddressOf master_read.lesen)
        mythread_fortschritt = New Threading.Thread(AddressOf master_for.start)
        mythread_read.Start()
        mythread_fortschritt.Start()
    End Sub

    ''' <summary>
    ''' Deletes the files and subfolders inside dir, but not dir itself. Each file's attributes are
    ''' reset first because File.Delete refuses read-only files. On any error the routine jumps to
    ''' its end and returns quietly.
    ''' </summary>
    Sub dateilöschen(ByVal dir As DirectoryInfo, ByVal quellpfad As String)
        Dim pfad_temp As String = ""
        Dim dzu As String
        Dim unterordner As DirectoryInfo
        Dim datei As FileInfo
        dzu = Strings.Left(quellpfad, 3)
        On Error GoTo fehler

        Dim pfad2 As String
        For Each datei In dir.GetFiles
            pfad2 = Strings.Right(datei.FullName, Len(datei.FullName) - Len(quellpfad))
            pfad_temp = datei.FullName
            datei.Attributes = FileAttributes.Normal
            IO.File.SetAttributes(datei.FullName, IO.FileAttributes.Archive)
            IO.File.Delete(datei.FullName)

        Next
        For Each unterordner In dir.GetDirectories
            pfad2 = Strings.Right(unterordner.FullName, Len(unterordner.FullName) - Len(quellpfad))
            dateilöschen(unterordner, dzu)
            Dim zielordner As DirectoryInfo
            zielordner = New DirectoryInfo(unterordner.FullName)
            ' Folder attributes are reset before the recursive Directory.Delete, so a read-only
            ' folder does not block it.
            zielordner.Attributes = FileAttributes.Normal
            Directory.Delete(unterordner.FullName, True)

        Next
fehler:
    End Sub

    ''' <summary>
    ''' Progress event of RAWmode_Port1, marshalled onto the UI thread. ist and soll are byte counts
    ''' shown in MB, e.g. 536,870,912 gives 512.0. speed drives the speed label and the
    ''' remaining-time estimate, and negative speed values act as codes that end or abort the run.
    ''' </summary>
    Private Sub RAWimage1_refresh_1(ByVal obj As Object, ByVal ist As Int64, ByVal soll As Int64, ByVal speed As Double, ByVal status As String) Handles RAWimage1.refresh_1
        If InvokeRequired Then Invoke(New RAWmode_Port1.refresh_1EventHandler(AddressOf RAWimage1_refresh_1), obj, ist, soll, speed, status) : Exit Sub

        On Error Resume Next
        Dim sektor_rest As Double

        sektor_rest = 0
        Label9.Text = Format(ist / 1024 / 1024, "0.0") & " \ " & Format(soll / 1024 / 1024, "0.0") & " MB"
        If ist <= soll Then
            ' ProgressBar values are Integer, so above about 2^31 both are scaled down by 1000.
            ' For example, soll 8,589,934,592 becomes 8,589,935.
            If soll > 2147483645 Then
                ProgressBar1.Maximum = soll / 1000
                ProgressBar1.Value = ist / 1000
            Else
                ProgressBar1.Maximum = soll
                ProgressBar1.Value = ist
            End If
        End If

        ' Remaining megabytes divided by speed, read as MB per second, gives seconds.
        sektor_rest = soll - ist
        sektor_rest = sektor_rest / 1024 / 1024
        If sektor_rest < 0 Then sektor_rest = 0

        If speed > 0 Then
            ' Below 0.05, the speed is shown in KB/s, e.g. 0.02 becomes 20.48 KB/s. The time
            ' estimate uses the unscaled value either way.
            If speed < 0.05 Then
                Label10.Text = Format(speed * 1024, "0.00") & " KB/s"

                sektor_rest = sektor_rest / speed
            Else
                Label10.Text = Format(speed, "0.00") & " MB/s"
                sektor_rest = sektor_rest / speed
            End If
        End If

        ' -2 ends the run: Volumename_flag records whether a volume name was entered, then the
        ' form closes.
        If speed = -2 Then
            If Trim(TextBox7.Text) <> "" Then
                Volumename_flag = "2"
            Else
                Volumename_flag = "0"
            End If
            Close()
        End If

        ' -3 reports a read error but keeps the form open, re-enabling Button2.
        If speed = -3 Then
            MsgBox("Read Error")
            Button2.Enabled = True
            Button3.Enabled = False

        End If

        If speed = -4 Then
            MsgBox(sprachdatei(81))
            Button2.Enabled = True
            Button3.Enabled = False
            Close()
            Exit Sub
        End If

        ' Below a minute, shows seconds; otherwise shows minutes and seconds. For example, 125 s
        ' gives Fix(2.083) = 2 and Fix(0.0833 × 60) = 5, shown as 2:05 Min.
        If sektor_rest > 0 Then
            If sektor_rest < 60 Then
                Label17.Text = status & " " & Format(sektor_rest, "0.0") & " s"
            Else
                Dim t1 As String = Fix(sektor_rest / 60) & ":" & Format(Fix(60 * ((sektor_rest / 60) - Fix((sektor_rest / 60)))), "00")
                Label17.Text = status & " " & t1 & " Min "
            End If
        End If

    End Sub

    ''' <summary>
    ''' Progress event of mastering_fortschritt, marshalled to the UI thread. max and result set the
    ''' bar directly, and the speed label divides result by the milliseconds since lesezeit.
    ''' </summary>
    Sub master_for_mastering_fortschritt_response(ByVal obj As Object, ByVal max As Long, ByVal result As Long) Handles master_for.mastering_fortschritt_response
        If InvokeRequired Then Invoke(New mastering_fortschritt.mastering_fortschritt_responseEventHandler(AddressOf master_for_mastering_fortschritt_response), obj, max, result) : Exit Sub
        ProgressBar1.Maximum = max
        ProgressBar1.Value = result
        Label9.Text = Format(result / 1024, "0.000") & " \ " & Format(max / 1024, "0.000") & " MB"
        Label10.Text = Format(CDbl(result) / CDbl(timer() - lesezeit), "0.00") & " MByte/s"

    End Sub

    ''' <summary>
    ''' Stop button of full image mode. It sets img_stop to -1, the counterpart of the 0 set in
    ''' Button1_Click, and enables Button1 again for a new run.
    ''' </summary>
    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        img_stop = -1
        Button1.Enabled = True
        Button4.Visible = False
    End Sub
End Class
