''' <summary>
''' Carries one event notification about a buyer and an item through the PipeMessageBase path: the
''' sender fills BuyerNick, ItemTitle, Message and EventType and calls Serialize, and the receiver
''' rebuilds the object with Deserialize(Of NotifyMessage).
''' </summary>
Public Class NotifyMessage
    Inherits PipeMessageBase

    Private m_BuyerNick As String
    Private m_ItemTitle As String
    Private m_Message As String
    Private m_EventType As EVENT_TYPE

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor; it still runs the base constructor, so
    ''' Time holds the current time until deserialization overwrites it.
    ''' </summary>
    Public Sub New()
    End Sub

    Sub New(ByVal UserNick As String)
        MyBase.New(UserNick)
    End Sub

    Public Property BuyerNick() As String
        Get
            Return m_BuyerNick
        End Get
        Set(ByVal value As String)
            m_BuyerNick = value
        End Set
    End Property

    Public Property ItemTitle() As String
        Get
            Return m_ItemTitle
        End Get
        Set(ByVal value As String)
            m_ItemTitle = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return m_Message
        End Get
        Set(ByVal value As String)
            m_Message = value
        End Set
    End Property

    Public Property EventType() As EVENT_TYPE
        Get
            Return m_EventType
        End Get
        Set(ByVal value As EVENT_TYPE)
            m_EventType = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer writes EventType by member name, so renaming a member stops older serialized
    ''' messages from reading back.
    ''' </summary>
    Enum EVENT_TYPE
        ItemZeroStock
        ItemSkuZeroStock

        ItemPunishDelete
        ItemPunishDownshelf
        ItemPunishCc

        RefundCreated
        RefundBuyerModifyAgreement
        RefundBuyerReturnGoods
        RefundTimeoutRemind

        TradeCreate
        TradeClose
        TradeBuyerPay
        TradeSuccess

        RateGood
        RateNeutral
        RateBad
    End Enum
End Class
