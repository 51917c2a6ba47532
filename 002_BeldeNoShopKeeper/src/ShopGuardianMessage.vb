''' <summary>
''' Records one shop guardian entry for a trade: the trade id, buyer, amount, quantity, three
''' timestamps, the reason and action text, and the shipping type. Like the other messages, it gets
''' UserNick and Time from PipeMessageBase and moves through Serialize and Deserialize(Of
''' ShopGuardianMessage).
''' </summary>
Public Class ShopGuardianMessage
    Inherits PipeMessageBase
    Private m_Tid As Long
    Private m_BuyerNick As String
    Private m_Value As Double
    Private m_Num As Integer
    Private m_TradeCreated As Date
    Private m_DetectCreated As Date
    Private m_ActionCreated As Date
    Private m_Reason As String
    Private m_Action As String
    Private m_ShippingType As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal UserNick As String)
        MyBase.New(UserNick)
    End Sub

    Public Property Tid() As Long
        Get
            Return m_Tid
        End Get
        Set(ByVal value As Long)
            m_Tid = value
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
    ''' The value is stored as a Double but exposed as a String, with an implicit conversion on each
    ''' get and set. Assigning a string that isn't a number raises an exception, and the XML carries
    ''' Value as text.
    ''' </summary>
    Public Property Value() As String
        Get
            Return m_Value
        End Get
        Set(ByVal value As String)
            m_Value = value
        End Set
    End Property


    Public Property Num() As Integer
        Get
            Return m_Num
        End Get
        Set(ByVal value As Integer)
            m_Num = value
        End Set
    End Property


    ''' <summary>
    ''' These three timestamps are set by the caller and are separate from the base Time, which the
    ''' base constructor sets when the message object is created.
    ''' </summary>
    Public Property TradeCreated() As Date
        Get
            Return m_TradeCreated
        End Get
        Set(ByVal value As Date)
            m_TradeCreated = value
        End Set
    End Property

    Public Property DetectCreated() As Date
        Get
            Return m_DetectCreated
        End Get
        Set(ByVal value As Date)
            m_DetectCreated = value
        End Set
    End Property

    Public Property ActionCreated() As Date
        Get
            Return m_ActionCreated
        End Get
        Set(ByVal value As Date)
            m_ActionCreated = value
        End Set
    End Property


    Public Property Reason() As String
        Get
            Return m_Reason
        End Get
        Set(ByVal value As String)
            m_Reason = value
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


    Public Property ShippingType() As String
        Get
            Return m_ShippingType
        End Get
        Set(ByVal value As String)
            m_ShippingType = value
        End Set
    End Property

End Class
