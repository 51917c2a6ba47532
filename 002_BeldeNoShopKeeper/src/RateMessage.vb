''' <summary>
''' Records a rating event for one item and buyer, with BuyerRate and SellerRate kept as plain
''' strings; it adds no behaviour and travels through the base Serialize and Deserialize.
''' </summary>
Public Class RateMessage
    Inherits PipeMessageBase

    Private m_ItemTitle As String
    Private m_BuyerNick As String
    Private m_BuyerRate As String
    Private m_SellerRate As String

    ''' <summary>
    ''' XmlSerializer needs this constructor; the base constructor still stamps Time with the
    ''' current time.
    ''' </summary>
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

    Public Property BuyerNick() As String
        Get
            Return m_BuyerNick
        End Get
        Set(ByVal value As String)
            m_BuyerNick = value
        End Set
    End Property


    Public Property BuyerRate() As String
        Get
            Return m_BuyerRate
        End Get
        Set(ByVal value As String)
            m_BuyerRate = value
        End Set
    End Property

    Public Property SellerRate() As String
        Get
            Return m_SellerRate
        End Get
        Set(ByVal value As String)
            m_SellerRate = value
        End Set
    End Property

End Class
