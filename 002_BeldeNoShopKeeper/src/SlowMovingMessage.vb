''' <summary>
''' Logs one slow-moving pass over an item: when the item was last processed, which action ran,
''' whether it succeeded and any error text. ToString writes these after the base time and user as
''' seven comma-separated values.
''' </summary>
Public Class SlowMovingMessage
    Inherits PipeMessageBase

    Private m_ItemTitle As String
    Private m_LastProcess As Date
    Private m_Action As String
    Private m_Success As Boolean
    Private m_ErrText As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal UserNick As String)
        MyBase.New(UserNick)
    End Sub

    Public Property ItemTitle() As String
        Get
            Return m_ItemTitle
        End Get
        Set(ByVal value As String)
            m_ItemTitle = value
        End Set
    End Property


    ''' <summary>
    ''' LastProcess is set by the caller, apart from the base Time; if it is never set, it holds the
    ''' minimum Date value.
    ''' </summary>
    Public Property LastProcess() As Date
        Get
            Return m_LastProcess
        End Get
        Set(ByVal value As Date)
            m_LastProcess = value
        End Set
    End Property

    Public Property Action() As String
        Get
            Return m_Action
        End Get
        Set(ByVal value As String)
            m_Action = value
        End Set
    End Property


    Public Property Success() As Boolean
        Get
            Return m_Success
        End Get
        Set(ByVal value As Boolean)
            m_Success = value
        End Set
    End Property

    Public Property ErrText() As String
        Get
            Return m_ErrText
        End Get
        Set(ByVal value As String)
            m_ErrText = value
        End Set
    End Property

    ''' <summary>
    ''' Both dates use the current culture's default format, so reading the line back needs that
    ''' same culture.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0},{1},{2},{3},{4},{5},{6}", Me.Time.ToString(), Me.UserNick, Me.ItemTitle, Me.LastProcess.ToString(), Me.Action, Me.Success, Me.ErrText)
    End Function
End Class
