''' <summary>
''' Logs one shelf action on an item: Action holds the operation text, Result the outcome and
''' ErrText the error, and ToString flattens time, user, title, action, result and error into one
''' comma-separated line.
''' </summary>
Public Class ShelfMessage
    Inherits PipeMessageBase

    Private m_ItemTitle As String
    Private m_Action As String
    Private m_Result As SHELF_RESULT
    Private m_ErrText As String

    ''' <summary>
    ''' Only this constructor, which XmlSerializer uses, presets Result to SKIP; the UserNick
    ''' constructor leaves it at SUCCESS, the enum's zero value.
    ''' </summary>
    Public Sub New()
        Me.Result = SHELF_RESULT.SKIP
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

    ''' <summary>
    ''' 上下架结果
    ''' </summary>
    Public Property Result() As SHELF_RESULT
        Get
            Return m_Result
        End Get
        Set(ByVal value As SHELF_RESULT)
            m_Result = value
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
    ''' Values are not quoted, so a comma inside the title or error text adds columns; Result prints
    ''' as its member name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0},{1},{2},{3},{4},{5}", Me.Time.ToString(), Me.UserNick, Me.ItemTitle, Me.Action, Me.Result, Me.ErrText)
    End Function

    Enum SHELF_RESULT
        SUCCESS
        FAIL
        SKIP
    End Enum

End Class
