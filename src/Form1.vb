' Declares the controls of a Windows Forms window as Friend WithEvents fields: menu items, labels,
' a button, a text box, progress bars, picture boxes and three timers. Being WithEvents, each
' field can carry methods with Handles clauses that receive its events. Being Friend, any code in
' the same assembly can reach them.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Assigning a new object to any WithEvents field detaches its Handles-bound methods from the
    ''' old object and attaches them to the new one, so replacing a control by assignment keeps its
    ''' handlers working.
    ''' </summary>
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents Label26 As System.Windows.Forms.Label
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers can update these
    ''' controls directly.
    ''' </summary>
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Button4 As System.Windows.Forms.Button
    ''' <summary>
    ''' Setting a ProgressBar's Value outside its Minimum to Maximum range throws
    ''' ArgumentOutOfRangeException, so values written to these bars must be clamped first.
    ''' </summary>
    Friend WithEvents progress_1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_2 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_4 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_5 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_6 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_7 As System.Windows.Forms.ProgressBar
    Friend WithEvents Progress_3 As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox13 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox14 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Unlike the other timers, this System.Timers.Timer raises Elapsed on a thread-pool thread
    ''' unless its SynchronizingObject is set, and control updates from that thread need Invoke.
    ''' </summary>
    Friend WithEvents Timer4 As System.Timers.Timer
    Friend WithEvents Label47 As System.Windows.Forms.Label
    ''' <summary>
    ''' Another Windows Forms timer, so its Tick also runs on the UI thread.
    ''' </summary>
    Friend WithEvents kopiertimer As System.Windows.Forms.Timer
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
#End Region

End Class
