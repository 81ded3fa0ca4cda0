' Carries progress data for ISO events. Each constructor fills one group of values: elapsed time,
' written size with percent, or a message. The other values keep their defaults. Setters are
' private, so values are fixed once the object is built.
Namespace Iso_Modul
Public Class EventIsoArgs
    Inherits EventArgs
    Private m_WrittenSize As Long
    Private m_ProgressPercent As Integer
    Private m_ElapsedTime As TimeSpan
    Private m_Message As String
    Public Property WrittenSize As Long
        Get
            Return m_WrittenSize
        End Get
        Private Set(value As Long)
            m_WrittenSize = value
        End Set
    End Property
    Public Property ProgressPercent As Integer
        Get
            Return m_ProgressPercent
        End Get
        Private Set(value As Integer)
            m_ProgressPercent = value
        End Set
    End Property
    Public Property ElapsedTime As TimeSpan
        Get
            Return m_ElapsedTime
        End Get
        Private Set(value As TimeSpan)
            m_ElapsedTime = value
        End Set
    End Property
    Public Property Message As String
        Get
            Return m_Message
        End Get
        Private Set(value As String)
            m_Message = value
        End Set
    End Property
    ''' <summary>
    ''' Only ElapsedTime is set, so WrittenSize and ProgressPercent read 0 and Message reads
    ''' Nothing.
    ''' </summary>
    Sub New(value As TimeSpan)
        ElapsedTime = value
    End Sub
    ''' <summary>
    ''' The percent is stored as given, with no range check against 0 to 100.
    ''' </summary>
    Sub New(value As Long, percent As Integer)
        WrittenSize = value
        ProgressPercent = percent
    End Sub
    ''' <summary>
    ''' Only Message is set, so ElapsedTime reads TimeSpan.Zero.
    ''' </summary>
    Sub New(value As String)
        Message = value
    End Sub
End Class
End Namespace
