''' <summary>
''' Rating message carrying the buyer's rate plus the trade and rate creation times.
''' </summary>
Public Class SmsRateMessage
    Inherits PipeMessageBase

    ''' <summary>
    ''' Each field is a plain backing store returned and replaced unchanged by its property, so
    ''' strings stay Nothing and dates stay Date.MinValue until a caller assigns them.
    ''' </summary>
    Private m_ItemTitle As String
    Private m_BuyerNick As String
    Private m_BuyerRate As String
    Private m_TradeCreated As Date
    Private m_RateCreated As Date


    ''' <summary>
    ''' XmlSerializer needs this constructor when the message is read back.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Hands UserNick to the base constructor only; the item, buyer and time values must be set
    ''' afterwards through the properties.
    ''' </summary>
    Public Sub New(ByVal UserNick As String)
        MyBase.New(UserNick)
    End Sub

    ''' <summary>
    ''' Public get and set pairs like this one let XmlSerializer write each value out and restore it
    ''' on reading.
    ''' </summary>
    Public Property ItemTitle() As String
        Get
            Return Me.m_ItemTitle
        End Get
        Set(ByVal value As String)
            Me.m_ItemTitle = value
        End Set
    End Property

    Public Property BuyerNick() As String
        Get
            Return Me.m_BuyerNick
        End Get
        Set(ByVal value As String)
            Me.m_BuyerNick = value
        End Set
    End Property

    ''' <summary>
    ''' The rate is kept as free text and stored without checking its content.
    ''' </summary>
    Public Property BuyerRate() As String
        Get
            Return Me.m_BuyerRate
        End Get
        Set(ByVal value As String)
            Me.m_BuyerRate = value
        End Set
    End Property

    Public Property TradeCreated() As Date
        Get
            Return Me.m_TradeCreated
        End Get
        Set(ByVal value As Date)
            Me.m_TradeCreated = value
        End Set
    End Property

    Public Property RateCreated() As Date
        Get
            Return Me.m_RateCreated
        End Get
        Set(ByVal value As Date)
            Me.m_RateCreated = value
        End Set
    End Property
End Class
