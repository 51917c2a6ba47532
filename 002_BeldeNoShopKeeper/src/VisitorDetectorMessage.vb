''' <summary>
''' Reports one visitor for the visitor detector: an identifying Guid, the buyer nick and a
''' seven-day count, serialized through PipeMessageBase like the other messages.
''' </summary>
Public Class VisitorDetectorMessage
    Inherits PipeMessageBase

    Private m_Guid As Guid
    Private m_BuyerNick As String
    Private m_7DaysCount As Integer

    Public Sub New()

    End Sub

    Public Sub New(ByVal UserNick As String)
        MyBase.New(UserNick)
    End Sub

    Public Property Guid() As Guid
        Get
            Return m_Guid
        End Get
        Set(ByVal value As Guid)
            m_Guid = value
        End Set
    End Property

    Public Property BuyerNick() As String
        Get
            Return m_BuyerNick
        End Get
        Set(ByVal value As String)
            m_BuyerNick = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer names the element SevenDaysCount after the property; the field name never
    ''' appears in the XML.
    ''' </summary>
    Public Property SevenDaysCount() As Integer
        Get
            Return m_7DaysCount
        End Get
        Set(value As Integer)
            m_7DaysCount = value
        End Set
    End Property
End Class
