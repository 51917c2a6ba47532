' Defines the shop guardian settings: most of the small classes pair one threshold or text with an
' Enabled or Allowed switch, and ShopGuardian holds instances of them together with a pause flag,
' a check interval, two auto-reply texts and a postage switch. The XmlText and XmlAttribute marks
' make each such setting one element whose body is the value and whose attribute is the switch.
' Field initializers and constructors supply defaults, and XmlSerializer keeps them for anything
' the XML omits. DeepCopy rebuilds every nested setting, so a copy can be edited without touching
' the original.
Imports System.Xml.Serialization

''' <summary>
''' Account age rule: MinDays is written as the element body and Enabled as an attribute, so inside
''' ShopGuardian it becomes an AccountAge element with body 7 and Enabled false by default.
''' </summary>
<Serializable()> _
Public Class AccountAge
    ''' <summary>
    ''' Defaults come from field initializers, which run before XmlSerializer fills the properties,
    ''' so an omitted Enabled attribute stays False.
    ''' </summary>
    Private m_MinDays As Integer = 7
    Private m_Enabled As Boolean = False

    <XmlText()> _
    Public Property MinDays() As Integer
        Get
            Return m_MinDays
        End Get
        Set(ByVal value As Integer)
            m_MinDays = value
        End Set
    End Property

    <XmlAttribute("Enabled")> _
    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property
End Class

''' <summary>
''' Same layout as AccountAge, with MinValue as the body; it defaults to 3 and starts switched off.
''' </summary>
<Serializable()> _
Public Class BuyerScore
    Private m_MinValue As Integer = 3
    Private m_Enabled As Boolean = False

    <XmlText()> _
    Public Property MinValue() As Integer
        Get
            Return m_MinValue
        End Get
        Set(ByVal value As Integer)
            m_MinValue = value
        End Set
    End Property

    <XmlAttribute("Enabled")> _
    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property
End Class

''' <summary>
''' The default text is a generic system-error notice asking the buyer to place the order again
''' later. Text is the element body, Allowed is the attribute, and Allowed starts False.
''' </summary>
<Serializable()> _
Public Class CloseDuetoBlackList
    Private m_Text As String = "系统错误，请稍后再拍。"
    Private m_Allowed As Boolean = False

    <XmlText()> _
    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property

    <XmlAttribute("Allowed")> _
    Public Property Allowed() As Boolean
        Get
            Return m_Allowed
        End Get
        Set(ByVal value As Boolean)
            m_Allowed = value
        End Set
    End Property
End Class

''' <summary>
''' A separate type with the same layout and default text as CloseDuetoBlackList.
''' </summary>
<Serializable()> _
Public Class CloseDuetoBuyer
    Private m_Text As String = "系统错误，请稍后再拍。"
    Private m_Allowed As Boolean = False

    <XmlText()> _
    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property

    <XmlAttribute("Allowed")> _
    Public Property Allowed() As Boolean
        Get
            Return m_Allowed
        End Get
        Set(ByVal value As Boolean)
            m_Allowed = value
        End Set
    End Property
End Class

''' <summary>
''' Same layout as the other Close settings, but the default text tells the buyer to close unpaid
''' trades first.
''' </summary>
<Serializable()> _
Public Class CloseDuetoTrade
    Private m_Text As String = "系统提示:请先关闭未付款交易"
    Private m_Allowed As Boolean = False

    <XmlText()> _
    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property

    <XmlAttribute("Allowed")> _
    Public Property Allowed() As Boolean
        Get
            Return m_Allowed
        End Get
        Set(ByVal value As Boolean)
            m_Allowed = value
        End Set
    End Property
End Class

''' <summary>
''' MinValue is a Double with default 0.8, so the XML body must hold a decimal number in invariant
''' format; starts switched off.
''' </summary>
<Serializable()> _
Public Class Friendliness
    Private m_MinValue As Double = 0.8
    Private m_Enabled As Boolean = False

    <XmlText()> _
    Public Property MinValue() As Double
        Get
            Return m_MinValue
        End Get
        Set(ByVal value As Double)
            m_MinValue = value
        End Set
    End Property

    <XmlAttribute("Enabled")> _
    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property
End Class

''' <summary>
''' Integer MaxValue as the body, default 1, starts switched off.
''' </summary>
<Serializable()> _
Public Class Hostility
    Private m_MaxValue As Integer = 1
    Private m_Enabled As Boolean = False

    <XmlText()> _
    Public Property MaxValue() As Integer
        Get
            Return m_MaxValue
        End Get
        Set(ByVal value As Integer)
            m_MaxValue = value
        End Set
    End Property

    <XmlAttribute("Enabled")> _
    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property
End Class

''' <summary>
''' One of two settings here whose switch starts on: Enabled is True, with a MinValue of 10000.
''' </summary>
<Serializable()> _
Public Class KeepTradeOpen
    Private m_MinValue As Double = 10000
    Private m_Enabled As Boolean = True

    <XmlText()> _
    Public Property MinValue() As Double
        Get
            Return m_MinValue
        End Get
        Set(ByVal value As Double)
            m_MinValue = value
        End Set
    End Property

    <XmlAttribute("Enabled")> _
    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property
End Class

''' <summary>
''' Integer MaxValue, default 10, starts switched off.
''' </summary>
<Serializable()> _
Public Class MaxOpenItem
    Private m_MaxValue As Integer = 10
    Private m_Enabled As Boolean = False

    <XmlText()> _
    Public Property MaxValue() As Integer
        Get
            Return m_MaxValue
        End Get
        Set(ByVal value As Integer)
            m_MaxValue = value
        End Set
    End Property

    <XmlAttribute("Enabled")> _
    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property
End Class

''' <summary>
''' Integer MaxValue, default 100, starts switched off.
''' </summary>
<Serializable()> _
Public Class MaxOpenTrade
    Private m_MaxValue As Integer = 100
    Private m_Enabled As Boolean = False

    <XmlText()> _
    Public Property MaxValue() As Integer
        Get
            Return m_MaxValue
        End Get
        Set(ByVal value As Integer)
            m_MaxValue = value
        End Set
    End Property

    <XmlAttribute("Enabled")> _
    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property
End Class

''' <summary>
''' Double MaxValue, default 10000, starts switched off; unlike MaxOpenTrade and MaxOpenItem, the
''' limit may be fractional.
''' </summary>
<Serializable()> _
Public Class MaxOpenValue
    Private m_MaxValue As Double = 10000
    Private m_Enabled As Boolean = False

    <XmlText()> _
    Public Property MaxValue() As Double
        Get
            Return m_MaxValue
        End Get
        Set(ByVal value As Double)
            m_MaxValue = value
        End Set
    End Property

    <XmlAttribute("Enabled")> _
    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property
End Class

''' <summary>
''' Uses Allowed rather than Enabled and starts True, with a Double MinValue of 10000.
''' </summary>
<Serializable()> _
Public Class OpenDuetoAliPay
    Private m_MinValue As Double = 10000
    Private m_Allowed As Boolean = True

    <XmlText()> _
    Public Property MinValue() As Double
        Get
            Return m_MinValue
        End Get
        Set(ByVal value As Double)
            m_MinValue = value
        End Set
    End Property

    <XmlAttribute("Allowed")> _
    Public Property Allowed() As Boolean
        Get
            Return m_Allowed
        End Get
        Set(ByVal value As Boolean)
            m_Allowed = value
        End Set
    End Property
End Class

''' <summary>
''' Has no XML marks, so SafetyStock, MinStock and Enabled are written as child elements; inside
''' ShopGuardian that gives a SafetyStock element holding another SafetyStock element. The
''' constructor sets MinStock to 10 and SafetyStock to 50.
''' </summary>
<Serializable()> _
Public Class SafetyStock
    Private m_SafetyStock As Integer
    Private m_MinStock As Integer
    Private m_Enabled As Boolean = False

    Public Sub New()
        m_MinStock = 10
        m_SafetyStock = 50
    End Sub

    Public Property SafetyStock() As Integer
        Get
            Return m_SafetyStock
        End Get
        Set(ByVal value As Integer)
            m_SafetyStock = value
        End Set
    End Property

    Public Property MinStock() As Integer
        Get
            Return m_MinStock
        End Get
        Set(ByVal value As Integer)
            m_MinStock = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property
End Class


''' <summary>
''' Each setting is a separate object behind a public read-write property. XmlSerializer writes each
''' one as its own element, and ShallowCopy shares them between copies.
''' </summary>
<Serializable()> _
Public Class ShopGuardian
    Private m_Paused As Boolean
    Private m_CheckInterval As Integer
    Private m_Hostility As Hostility
    Private m_Friendliness As Friendliness
    Private m_AccountAge As AccountAge
    Private m_BuyerScore As BuyerScore
    Private m_MaxOpenTrade As MaxOpenTrade
    Private m_MaxOpenItem As MaxOpenItem
    Private m_MaxOpenValue As MaxOpenValue
    Private m_SingleLimit As SingleLimit
    Private m_CloseDuetoBuyer As CloseDuetoBuyer
    Private m_CloseDuetoTrade As CloseDuetoTrade
    Private m_CloseDueToBlackList As CloseDuetoBlackList
    Private m_OpenDuetoAliPay As OpenDuetoAliPay
    Private m_SafetyStock As SafetyStock
    Private m_TangibleGoodsReply As WWAutoReply
    Private m_IntangibleGoodsReply As WWAutoReply
    Private m_AllowChangePostage As Boolean

    ''' <summary>
    ''' Creates every setting object, so an instance built here or by XmlSerializer starts with no
    ''' Nothing setting; only a setter given Nothing can leave one missing, and DeepCopy then
    ''' throws.
    ''' </summary>
    Public Sub New()
        CheckInterval = 300
        m_Paused = False
        Me.m_Hostility = New Hostility
        Me.m_Friendliness = New Friendliness
        Me.m_AccountAge = New AccountAge
        Me.m_BuyerScore = New BuyerScore
        Me.m_MaxOpenTrade = New MaxOpenTrade
        Me.m_MaxOpenItem = New MaxOpenItem
        Me.m_MaxOpenValue = New MaxOpenValue
        Me.m_SingleLimit = New SingleLimit
        Me.m_CloseDuetoBuyer = New CloseDuetoBuyer
        Me.m_CloseDuetoTrade = New CloseDuetoTrade
        Me.m_OpenDuetoAliPay = New OpenDuetoAliPay
        Me.m_CloseDueToBlackList = New CloseDuetoBlackList
        Me.m_SafetyStock = New SafetyStock

        ' Both default replies are built line by line with AppendLine, with blank lines between
        ' greeting, body and closing. Only the body differs: it cites a stock shortage for
        ' tangible goods and a back-end network problem delaying delivery for intangible goods.
        ' Both start with Allowed False.
        Dim TangibleReply As New System.Text.StringBuilder
        TangibleReply.AppendLine("尊敬的买家，")
        TangibleReply.AppendLine("")
        TangibleReply.AppendLine("我们遗憾地通知您，您刚才拍的商品我们刚好暂时缺货。为了不耽误您的时间，我们建议您去别的店铺购买。对此造成的不便我们表示十二万分的歉意。")
        TangibleReply.AppendLine("")
        TangibleReply.AppendLine("最后，祝您一切顺利！")
        TangibleGoodsReply = New WWAutoReply(False, TangibleReply.ToString)

        Dim IntangibleReply As New System.Text.StringBuilder
        IntangibleReply.AppendLine("尊敬的买家，")
        IntangibleReply.AppendLine("")
        IntangibleReply.AppendLine("我们遗憾地通知您，由于后台网络的原因，您刚才拍的商品我们无法及时为您发货。为了不耽误您的时间，我们建议您去别的店铺购买。对此造成的不便我们表示十二万分的歉意。")
        IntangibleReply.AppendLine("")
        IntangibleReply.AppendLine("最后，祝您一切顺利！")
        IntangibleGoodsReply = New WWAutoReply(False, IntangibleReply.ToString)

        AllowChangePostage = False
    End Sub

    Public Property Paused() As Boolean
        Get
            Return Me.m_Paused
        End Get
        Set(ByVal value As Boolean)
            Me.m_Paused = value
        End Set
    End Property

    Public Property CheckInterval() As Integer
        Get
            Return Me.m_CheckInterval
        End Get
        Set(ByVal value As Integer)
            Me.m_CheckInterval = value
        End Set
    End Property

    Public Property Hostility() As Hostility
        Get
            Return Me.m_Hostility
        End Get
        Set(ByVal value As Hostility)
            Me.m_Hostility = value
        End Set
    End Property

    Public Property Friendliness() As Friendliness
        Get
            Return Me.m_Friendliness
        End Get
        Set(ByVal value As Friendliness)
            Me.m_Friendliness = value
        End Set
    End Property

    Public Property AccountAge() As AccountAge
        Get
            Return Me.m_AccountAge
        End Get
        Set(ByVal value As AccountAge)
            Me.m_AccountAge = value
        End Set
    End Property

    Public Property BuyerScore() As BuyerScore
        Get
            Return Me.m_BuyerScore
        End Get
        Set(ByVal value As BuyerScore)
            Me.m_BuyerScore = value
        End Set
    End Property

    Public Property MaxOpenTrade() As MaxOpenTrade
        Get
            Return Me.m_MaxOpenTrade
        End Get
        Set(ByVal value As MaxOpenTrade)
            Me.m_MaxOpenTrade = value
        End Set
    End Property

    Public Property MaxOpenItem() As MaxOpenItem
        Get
            Return Me.m_MaxOpenItem
        End Get
        Set(ByVal value As MaxOpenItem)
            Me.m_MaxOpenItem = value
        End Set
    End Property

    Public Property MaxOpenValue() As MaxOpenValue
        Get
            Return Me.m_MaxOpenValue
        End Get
        Set(ByVal value As MaxOpenValue)
            Me.m_MaxOpenValue = value
        End Set
    End Property

    Public Property SingleLimit() As SingleLimit
        Get
            Return Me.m_SingleLimit
        End Get
        Set(ByVal value As SingleLimit)
            Me.m_SingleLimit = value
        End Set
    End Property

    Public Property CloseDuetoBuyer() As CloseDuetoBuyer
        Get
            Return Me.m_CloseDuetoBuyer
        End Get
        Set(ByVal value As CloseDuetoBuyer)
            Me.m_CloseDuetoBuyer = value
        End Set
    End Property

    Public Property CloseDuetoTrade() As CloseDuetoTrade
        Get
            Return Me.m_CloseDuetoTrade
        End Get
        Set(ByVal value As CloseDuetoTrade)
            Me.m_CloseDuetoTrade = value
        End Set
    End Property

    Public Property CloseDueToBlackList() As CloseDuetoBlackList
        Get
            Return m_CloseDueToBlackList
        End Get
        Set(ByVal value As CloseDuetoBlackList)
            m_CloseDueToBlackList = value
        End Set
    End Property

    Public Property OpenDuetoAliPay() As OpenDuetoAliPay
        Get
            Return Me.m_OpenDuetoAliPay
        End Get
        Set(ByVal value As OpenDuetoAliPay)
            Me.m_OpenDuetoAliPay = value
        End Set
    End Property

    Public Property SafetyStock() As SafetyStock
        Get
            Return m_SafetyStock
        End Get
        Set(ByVal value As SafetyStock)
            m_SafetyStock = value
        End Set
    End Property

    Public Property TangibleGoodsReply() As WWAutoReply
        Get
            Return m_TangibleGoodsReply
        End Get
        Set(ByVal value As WWAutoReply)
            m_TangibleGoodsReply = value
        End Set
    End Property

    Public Property IntangibleGoodsReply() As WWAutoReply
        Get
            Return m_IntangibleGoodsReply
        End Get
        Set(ByVal value As WWAutoReply)
            m_IntangibleGoodsReply = value
        End Set
    End Property

    Public Property AllowChangePostage As Boolean
        Get
            Return m_AllowChangePostage
        End Get
        Set(value As Boolean)
            m_AllowChangePostage = value
        End Set
    End Property

    ''' <summary>
    ''' Shares every nested setting with the original, so setting Copy.Hostility.MaxValue changes
    ''' the original too; only Paused, CheckInterval and AllowChangePostage are independent.
    ''' </summary>
    Public Function ShallowCopy() As ShopGuardian
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the value fields, then each reference-typed setting is replaced by a
    ''' new object built from the original's properties. A property added to a setting class must
    ''' also be added to its With list here, or the copy gets that class's default instead. A
    ''' setting that is Nothing on the original makes this throw NullReferenceException.
    ''' </summary>
    Public Function DeepCopy() As ShopGuardian
        Dim CopyShopGuardian As ShopGuardian = Me.MemberwiseClone
        ' Unqualified names on the right, such as Hostility.MaxValue, read the original instance
        ' (Me), not CopyShopGuardian.
        CopyShopGuardian.Hostility = New Hostility With {.MaxValue = Hostility.MaxValue, .Enabled = Hostility.Enabled}
        CopyShopGuardian.Friendliness = New Friendliness With {.MinValue = Friendliness.MinValue, .Enabled = Friendliness.Enabled}
        CopyShopGuardian.AccountAge = New AccountAge With {.MinDays = AccountAge.MinDays, .Enabled = AccountAge.Enabled}
        CopyShopGuardian.BuyerScore = New BuyerScore With {.MinValue = BuyerScore.MinValue, .Enabled = BuyerScore.Enabled}
        CopyShopGuardian.MaxOpenTrade = New MaxOpenTrade With {.MaxValue = MaxOpenTrade.MaxValue, .Enabled = MaxOpenTrade.Enabled}
        CopyShopGuardian.MaxOpenItem = New MaxOpenItem With {.MaxValue = MaxOpenItem.MaxValue, .Enabled = MaxOpenItem.Enabled}
        CopyShopGuardian.MaxOpenValue = New MaxOpenValue With {.MaxValue = MaxOpenValue.MaxValue, .Enabled = MaxOpenValue.Enabled}
        CopyShopGuardian.SingleLimit = New SingleLimit With {.MaxValue = SingleLimit.MaxValue, .Enabled = SingleLimit.Enabled, .Message = SingleLimit.Message}
        CopyShopGuardian.CloseDuetoBuyer = New CloseDuetoBuyer With {.Text = CloseDuetoBuyer.Text, .Allowed = CloseDuetoBuyer.Allowed}
        CopyShopGuardian.CloseDuetoTrade = New CloseDuetoTrade With {.Text = CloseDuetoTrade.Text, .Allowed = CloseDuetoTrade.Allowed}
        CopyShopGuardian.CloseDueToBlackList = New CloseDuetoBlackList With {.Text = CloseDueToBlackList.Text, .Allowed = CloseDueToBlackList.Allowed}
        CopyShopGuardian.OpenDuetoAliPay = New OpenDuetoAliPay With {.MinValue = OpenDuetoAliPay.MinValue, .Allowed = OpenDuetoAliPay.Allowed}
        CopyShopGuardian.SafetyStock = New SafetyStock With {.SafetyStock = SafetyStock.SafetyStock, .MinStock = SafetyStock.MinStock, .Enabled = SafetyStock.Enabled}
        CopyShopGuardian.TangibleGoodsReply = New WWAutoReply(TangibleGoodsReply.Allowed, TangibleGoodsReply.Text)
        CopyShopGuardian.IntangibleGoodsReply = New WWAutoReply(IntangibleGoodsReply.Allowed, IntangibleGoodsReply.Text)

        Return CopyShopGuardian
    End Function
End Class


''' <summary>
''' Unlike the other settings, MaxValue is an attribute next to Enabled, and the element body is
''' Message, a notice that the purchase limit is exceeded; defaults are 10 and off.
''' </summary>
<Serializable()> _
Public Class SingleLimit
    Private m_MaxValue As Integer = 10
    Private m_Enabled As Boolean = False
    Private m_Message As String = "超过限购额"

    <XmlAttribute("MaxValue")> _
    Public Property MaxValue() As Integer
        Get
            Return m_MaxValue
        End Get
        Set(ByVal value As Integer)
            m_MaxValue = value
        End Set
    End Property

    <XmlAttribute("Enabled")> _
    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property

    <XmlText()> _
    Public Property Message() As String
        Get
            Return m_Message
        End Get
        Set(ByVal value As String)
            m_Message = value
        End Set
    End Property
End Class

''' <summary>
''' An auto-reply text with its switch: Text is the element body and Allowed is the attribute.
''' XmlSerializer calls the parameterless constructor, which yields an empty, disallowed reply that
''' the XML then overwrites.
''' </summary>
<Serializable()> _
Public Class WWAutoReply
    Private m_Text As String
    Private m_Allowed As Boolean

    Public Sub New()
        m_Allowed = False
        m_Text = ""
    End Sub

    Public Sub New(ByVal Allowed As Boolean, ByVal Text As String)
        m_Allowed = Allowed
        m_Text = Text
    End Sub

    <XmlText()> _
    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property

    <XmlAttribute("Allowed")> _
    Public Property Allowed() As Boolean
        Get
            Return m_Allowed
        End Get
        Set(ByVal value As Boolean)
            m_Allowed = value
        End Set
    End Property
End Class
