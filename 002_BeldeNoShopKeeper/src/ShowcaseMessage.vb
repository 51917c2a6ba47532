''' <summary>
''' Logs one showcase action on an item with a Boolean outcome and error text, and ToString writes
''' time, user, title, action, success and error as one comma-separated line.
''' </summary>
Public Class ShowcaseMessage
    Inherits PipeMessageBase

    Private m_ItemTitle As String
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
    ''' 操作，Add或Remove
    ''' </summary>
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
    ''' Time uses the current culture's default date format, so the first column varies with machine
    ''' settings. Values are not quoted, so a comma inside the title or error adds columns; Success
    ''' prints as True or False.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0},{1},{2},{3},{4},{5}", Me.Time.ToString(), Me.UserNick, Me.ItemTitle, Me.Action, Me.Success, Me.ErrText)
    End Function
End Class
