' A Windows Forms window class that declares the analyzer's controls, its native function imports
' and the state fields for options, speed samples, partition values and graph buffers. The
' constructor builds the controls through InitializeComponent before anything else touches them.
' The Load handler then copies the drive identifier from anylycer_drive into analycer_drive and
' creates test1. The FormClosing handler reverses this by stopping the four timers and releasing
' test1. Between those two events, any handlers bound to test1 or the timers through Handles
' clauses can run.
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class analyzer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run here, before the Load event, so that every WithEvents control
    ''' field already holds an object when the Load handler and any Handles-bound events fire.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Form.Dispose run even if disposing the components container
        ' throws.
        Try
            ' Managed components are released only on explicit disposal; when disposing is False
            ' the call comes from finalization and other managed objects may already be gone, and
            ' components stays Nothing if no component needed the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base class releases the window handle and the controls it owns, so this call
            ' must come last.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets methods of this class attach through Handles clauses, and
    ''' reassigning a field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    ''' <summary>
    ''' Timer1, img_fortschritt and port_control are Windows Forms timers, so their Tick events run
    ''' on the UI thread; all three are switched off in FormClosing.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents img_fortschritt As System.Windows.Forms.Timer
    Friend WithEvents port_control As System.Windows.Forms.Timer
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents VScrollBar2 As System.Windows.Forms.VScrollBar
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PictureBox13 As System.Windows.Forms.PictureBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents PictureBox14 As System.Windows.Forms.PictureBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents PictureBox15 As System.Windows.Forms.PictureBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents TextBox31 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox32 As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    ''' <summary>
    ''' Drivetrennung is the fourth timer that FormClosing disables.
    ''' </summary>
    Friend WithEvents Drivetrennung As System.Windows.Forms.Timer
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox33 As System.Windows.Forms.TextBox
    Friend WithEvents ExtrasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StressTestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents ImageViewerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents UnlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' PI is rounded to nine decimals, so it differs from Math.PI by about 4e-10.
    ''' </summary>
    Const PI As Double = 3.141592654
    ''' <summary>
    ''' Multiply degrees by this to get radians, e.g. 90 * (3.141592654 / 180) gives about
    ''' 1.5707963.
    ''' </summary>
    Const GRAD_TO_RADIANS As Double = PI / 180.0

#Region "Variablen"
    ''' <summary>
    ''' Created in Load and set to Nothing in FormClosing, so Handles clauses on test1 only receive
    ''' events between those two points.
    ''' </summary>
    Friend WithEvents test1 As Flashtest_schreibenlesen
    ''' <summary>
    ''' 260 is the classic Windows path length limit in characters.
    ''' </summary>
    Public Const MAX_PATH As Long = 260L
    ''' <summary>
    ''' Public and starts as an empty string.
    ''' </summary>
    Public prüflaufwerk As String = ""
    ''' <summary>
    ''' A Declare without Auto marshals the String arguments and return value as ANSI.
    ''' </summary>
    Private Declare Function Get_USB_Information2 Lib "oem_usb_support.dll" (ByVal update As Boolean, ByVal kommando As Integer, ByVal extra As Integer) As String
    ''' <summary>
    ''' This is one of two CheckFilesEqual overloads that bind the same entry point name in
    ''' different libraries. VB chooses between them by argument order: (String, String, Boolean,
    ''' Integer) resolves to this public one, and (Integer, String, String, Boolean) resolves to the
    ''' private one below.
    ''' </summary>
    <DllImport("oem_usb_support.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)> _
    Public Shared Function CheckFilesEqual(ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean, ByVal port As Integer) As Integer
    End Function
    ''' <summary>
    ''' SHFormatDrive opens the shell's format dialog, and its drive argument is a zero-based index
    ''' in which 0 means A:.
    ''' </summary>
    Private Declare Function SHFormatDrive Lib "shell32" (ByVal hwndOwner As Long, ByVal lngDrive As Long, ByVal lngCapacity As Long, ByVal lngFormatType As Long) As Long
    ''' <summary>
    ''' This overload takes the enumerator as a String and the parent window as an Integer, and the
    ''' plain Declare binds it to the ANSI form of the function.
    ''' </summary>
    Private Declare Function SetupDiGetClassDevs Lib "setupapi.dll" (ByRef classguid As Guid, ByVal enumerator As String, ByVal hwndparent As Integer, ByVal flag As Integer) As IntPtr
    ''' <summary>
    ''' Fills HidGuid with the interface class GUID of HID devices, which SetupDiGetClassDevs can
    ''' take as its class filter.
    ''' </summary>
    <DllImport("hid.dll", EntryPoint:="HidD_GetHidGuid", SetLastError:=True)> _
    Private Shared Sub HidD_GetHidGuid(ByRef HidGuid As Guid)
    End Sub
    ''' <summary>
    ''' Reports how many input report buffers the HID driver keeps for the opened handle. A False
    ''' result means failure, and SetLastError allows Marshal.GetLastWin32Error to read the cause.
    ''' </summary>
    <DllImport("hid.dll", EntryPoint:="HidD_GetNumInputBuffers", SetLastError:=True)> _
    Private Shared Function HidD_GetNumInputBuffers(ByVal HidDeviceObject As Microsoft.Win32.SafeHandles.SafeFileHandle, ByRef NumberBuffers As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Declare Auto lets this IntPtr-based overload bind to the Unicode form of the function on
    ''' current Windows, while the String overload above stays ANSI.
    ''' </summary>
    Private Declare Auto Function SetupDiGetClassDevs Lib "setupapi.dll" (ByRef ClassGuid As Guid, ByVal Enumerator As IntPtr, ByVal hwndParent As IntPtr, ByVal Flags As Integer) As IntPtr
    ''' <summary>
    ''' RootDir takes a root such as "E:\". The result is one of the standard codes: 0 unknown, 1 no
    ''' root directory, 2 removable, 3 fixed, 4 remote, 5 CD-ROM or 6 RAM disk.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal RootDir As String) As Integer
    <DllImport("Terminal1.dll", EntryPoint:="CheckFilesEqual", CharSet:=CharSet.Ansi)> _
    Private Shared Function CheckFilesEqual(ByVal port As Integer, ByVal pfad1 As String, ByVal pfad2 As String, ByVal ext As Boolean) As Integer
    End Function
    Dim testfilemenge As Long
    Dim erg_i As Integer
    Dim an_format As Boolean
    Dim str_flag As Boolean
    Dim ruhestrom_i As Integer = 0
    Dim ruhestrom_mittel As Double = 0.0
    Dim drive_trennung_time As Long
    Dim drive_ternnung_flag As String
    Dim infopfad As String
    Dim datenzähler As Long = 0
    ''' <summary>
    ''' Default values are 300.0 for testgr and 20 for dateigr.
    ''' </summary>
    Dim testgr As Double = 300.0
    Dim dateigr As Long = 20

    'Optionen
    Dim OPT_wp As Double = 100
    ''' <summary>
    ''' These option defaults hold from the start. OPT_rt and OPT_rr are Integers, while the other
    ''' OPT_ fields are Doubles.
    ''' </summary>
    Dim OPT_rp As Double = 100
    Dim OPT_ws As Double = 3
    Dim OPT_rs As Double = 3
    Dim OPT_bl As Double = 2
    Dim OPT_mem As Double = 10
    Dim OPT_tf As Double = 50
    Dim OPT_rt As Integer = 1
    Dim OPT_rr As Integer = 1
    ''' <summary>
    ''' 65536 is 2^16.
    ''' </summary>
    Dim opt_minmem As Double = 65536

    'Speedtest
    Dim SPEED_write(1) As Double
    ''' <summary>
    ''' VB array declarations give the upper bound, so SPEED_write and SPEED_read each have two
    ''' slots, indexes 0 and 1.
    ''' </summary>
    Dim SPEED_read(1) As Double

    'Tests
    Dim testresult As Boolean = True
    ''' <summary>
    ''' Starts as Nothing, unlike the two "standby" status strings.
    ''' </summary>
    Dim status As String
    Dim blockanzahl_analyse As Long = 0

    'Analyzer
    Dim analycer_drive As String
    ''' <summary>
    ''' Both analycer_status and analyzerstatus2 start as "standby".
    ''' </summary>
    Dim analycer_status As String = "standby"
    'Puffer FIFO
    Dim x As Long
    ''' <summary>
    ''' x and y are the two Long fields grouped under the FIFO buffer heading.
    ''' </summary>
    Dim y As Long

    'Variable für Partitionen Properties
    Dim test_startzeit As Long
    ''' <summary>
    ''' These partition fields start at their type defaults: an empty reference for P_drive, 0 for
    ''' the numbers and False for p_pdi.
    ''' </summary>
    Dim P_drive As String
    Dim ph_drive As Integer
    Dim p_pdi As Boolean
    Dim p_sektorenprocluster As Long
    Dim p_bytesprosektor As Long
    Dim p_freiecluster As Long
    Dim p_maxcluster As Long

    ''' <summary>
    ''' dmenge, üz, ss and zeit start at 1 rather than the default 0.
    ''' </summary>
    Dim sektor_copy As Long
    Dim dmenge As Double = 1
    Dim üz As Double = 1
    Dim ss As Double = 1
    Dim zeit As Double = 1
    Dim f_sektor As Long

    'GraphTest

    Dim objBitmap As Bitmap
    ''' <summary>
    ''' objBitmap and objGraphics start as Nothing.
    ''' </summary>
    Dim objGraphics As Graphics

    ''' <summary>
    ''' Each of these four arrays has 601 slots, indexes 0 through 600.
    ''' </summary>
    Dim st_w(600) As Double
    Dim st_r(600) As Double
    Dim Speed_w(600) As Double
    Dim Speed_r(600) As Double
    ''' <summary>
    ''' Each memory array has six Integer slots, indexes 0 through 5.
    ''' </summary>
    Dim memory_w(5) As Integer
    Dim memory_r(5) As Integer
    ''' <summary>
    ''' The Double fields maxspeicher_an and bler both start at 0.0.
    ''' </summary>
    Dim maxspeicher_an As Double = 0.0

    'fehler
    Dim bler As Double = 0.0

    Dim analyzerstatus2 As String = "standby"

#End Region

    ''' <summary>
    ''' The analyzer works on the drive at port 1 (anylycer_drive) with the flash test test1.
    ''' </summary>
    Private Sub analyzer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Strings are immutable, so any later reassignment of anylycer_drive does not change
        ' analycer_drive.
        analycer_drive = anylycer_drive
        ' Load creates a fresh test1, and assigning it to the WithEvents field attaches any
        ' handlers declared with Handles test1.
        test1 = New Flashtest_schreibenlesen
    End Sub

    ''' <summary>
    ''' FormClosing can be cancelled by setting e.Cancel. Even then, the timers stay off and test1
    ''' stays Nothing until something restarts or recreates them.
    ''' </summary>
    Private Sub analyzer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The timers are stopped before test1 is cleared, so no further Tick events are raised
        ' while the form closes.
        Timer1.Enabled = False
        img_fortschritt.Enabled = False
        port_control.Enabled = False
        Drivetrennung.Enabled = False
        ' Setting a WithEvents field to Nothing detaches its Handles handlers and drops this
        ' form's reference, but it does not call Dispose.
        test1 = Nothing
    End Sub

End Class
