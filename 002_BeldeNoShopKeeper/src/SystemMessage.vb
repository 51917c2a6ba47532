''' <summary>
''' Carries a status text tagged with its source module and a category; it adds nothing beyond the
''' PipeMessageBase serialization.
''' </summary>
Public Class SystemMessage
    Inherits PipeMessageBase

    Private m_Source As MESSAGE_SOURCE
    Private m_Category As MESSAGE_CATEGORY
    Private m_Text As String

    ''' <summary>
    ''' XmlSerializer uses this constructor; it sets Category to NOT_DEFINED and leaves Source at
    ''' AUTO_SHELF, the enum's zero value.
    ''' </summary>
    Public Sub New()
        Me.Category = MESSAGE_CATEGORY.NOT_DEFINED
    End Sub

    Public Sub New(ByVal UserNick As String, ByVal Source As MESSAGE_SOURCE)
        MyBase.New(UserNick)
        m_Source = Source
        m_Category = MESSAGE_CATEGORY.NOT_DEFINED
    End Sub

    Public Property Source() As MESSAGE_SOURCE
        Get
            Return m_Source
        End Get
        Set(ByVal value As MESSAGE_SOURCE)
            m_Source = value
        End Set
    End Property

    Public Property Category() As MESSAGE_CATEGORY
        Get
            Return m_Category
        End Get
        Set(ByVal value As MESSAGE_CATEGORY)
            m_Category = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property

    Enum MESSAGE_SOURCE
        AUTO_SHELF
        AUTO_SHOWCASE
        AUTO_RATE
        NOTIFICATION
        SLOW_MOVING
        SHOP_GUARDIAN
        VISITOR_DETECTOR
    End Enum

    ''' <summary>
    ''' NOT_DEFINED is the last member, not the zero value, which is why both constructors assign it
    ''' explicitly.
    ''' </summary>
    Enum MESSAGE_CATEGORY
        VISITOR_INFO
        VISITOR_ERR
        VISITOR_NEW
        NOT_DEFINED
    End Enum
End Class
