Option Strict On
''' <summary>
''' Holds the shop's serializable notification settings: a pause flag, SMTP mail settings, a Fetion
''' settings object, and one settings object per shop event (item stock, item punishment, refund,
''' trade and rating events). The constructor gives every reference member a fresh default instance.
''' DeepCopy depends on that, because it calls DeepCopy on each member without checking for Nothing.
''' SMTPConf keeps its password only in stored form under the XML element name Password. Its
''' Password function returns the value after passing it through MySetting.ClearText.
''' </summary>
<Serializable()> Public Class SmsNotify
  Private m_Paused As Boolean
  ''' <summary>
  ''' The two channel settings objects get their own copies in DeepCopy, so a deep copy can be
  ''' edited without touching the original.
  ''' </summary>
  Private m_Fetion As FetionConf
  Private m_SMTP As SMTPConf
  ''' <summary>
  ''' There is one settings object per event. Each field is created in the constructor and copied in
  ''' DeepCopy, so a new event field needs a line in both places.
  ''' </summary>
  Private m_ItemZeroStock As ItemZeroStock
  Private m_ItemSkuZeroStock As ItemSkuZeroStock
  Private m_ItemPunishDelete As ItemPunishDelete
  Private m_ItemPunishDownshelf As ItemPunishDownshelf
  Private m_ItemPunishCC As ItemPunishCC
  Private m_RefundCreated As RefundCreated
  Private m_RefundBuyerModifyAgreement As RefundBuyerModifyAgreement
  Private m_RefundBuyerReturnGoods As RefundBuyerReturnGoods
  Private m_RefundTimeoutRemind As RefundTimeoutRemind
  Private m_TradeCreate As TradeCreate
  Private m_TradeClose As TradeClose
  Private m_TradeBuyerPay As TradeBuyerPay
  Private m_TradeSuccess As TradeSuccess
  Private m_RateNeutral As RateNeutral
  Private m_RateBad As RateBad

  ''' <summary>
  ''' Creates every member up front so that no property starts as Nothing. Paused is set False
  ''' explicitly, which matches the Boolean default.
  ''' </summary>
  Public Sub New()
    Me.Paused = False
    Me.Fetion = New FetionConf
    Me.SMTP = New SMTPConf
    Me.ItemZeroStock = New ItemZeroStock
    Me.ItemSkuZeroStock = New ItemSkuZeroStock
    Me.ItemPunishDelete = New ItemPunishDelete
    Me.ItemPunishDownshelf = New ItemPunishDownshelf
    Me.ItemPunishCC = New ItemPunishCC
    Me.RefundCreated = New RefundCreated
    Me.RefundBuyerModifyAgreement = New RefundBuyerModifyAgreement
    Me.RefundBuyerReturnGoods = New RefundBuyerReturnGoods
    Me.RefundTimeoutRemind = New RefundTimeoutRemind
    Me.TradeCreate = New TradeCreate
    Me.TradeClose = New TradeClose
    Me.TradeBuyerPay = New TradeBuyerPay
    Me.TradeSuccess = New TradeSuccess
    Me.RateNeutral = New RateNeutral
    Me.RateBad = New RateBad
  End Sub

  Public Property Paused() As Boolean
    Get
      Return Me.m_Paused
    End Get
    Set(ByVal Value As Boolean)
      Me.m_Paused = Value
    End Set
  End Property
  ''' <summary>
  ''' These setters accept Nothing. A member set to Nothing makes DeepCopy throw a
  ''' NullReferenceException when it calls that member's DeepCopy.
  ''' </summary>
  Public Property Fetion() As FetionConf
    Get
      Return Me.m_Fetion
    End Get
    Set(ByVal Value As FetionConf)
      Me.m_Fetion = Value
    End Set
  End Property
  Public Property SMTP() As SMTPConf
    Get
      Return Me.m_SMTP
    End Get
    Set(ByVal Value As SMTPConf)
      Me.m_SMTP = Value
    End Set
  End Property

  Public Property ItemZeroStock() As ItemZeroStock
    Get
      Return Me.m_ItemZeroStock
    End Get
    Set(ByVal Value As ItemZeroStock)
      Me.m_ItemZeroStock = Value
    End Set
  End Property
  Public Property ItemSkuZeroStock() As ItemSkuZeroStock
    Get
      Return Me.m_ItemSkuZeroStock
    End Get
    Set(ByVal Value As ItemSkuZeroStock)
      Me.m_ItemSkuZeroStock = Value
    End Set
  End Property
  Public Property ItemPunishDelete() As ItemPunishDelete
    Get
      Return Me.m_ItemPunishDelete
    End Get
    Set(ByVal Value As ItemPunishDelete)
      Me.m_ItemPunishDelete = Value
    End Set
  End Property
  Public Property ItemPunishDownshelf() As ItemPunishDownshelf
    Get
      Return Me.m_ItemPunishDownshelf
    End Get
    Set(ByVal Value As ItemPunishDownshelf)
      Me.m_ItemPunishDownshelf = Value
    End Set
  End Property
  Public Property ItemPunishCC() As ItemPunishCC
    Get
      Return Me.m_ItemPunishCC
    End Get
    Set(ByVal Value As ItemPunishCC)
      Me.m_ItemPunishCC = Value
    End Set
  End Property

  Public Property RefundCreated() As RefundCreated
    Get
      Return Me.m_RefundCreated
    End Get
    Set(ByVal Value As RefundCreated)
      Me.m_RefundCreated = Value
    End Set
  End Property
  Public Property RefundBuyerModifyAgreement() As RefundBuyerModifyAgreement
    Get
      Return Me.m_RefundBuyerModifyAgreement
    End Get
    Set(ByVal Value As RefundBuyerModifyAgreement)
      Me.m_RefundBuyerModifyAgreement = Value
    End Set
  End Property
  Public Property RefundBuyerReturnGoods() As RefundBuyerReturnGoods
    Get
      Return Me.m_RefundBuyerReturnGoods
    End Get
    Set(ByVal Value As RefundBuyerReturnGoods)
      Me.m_RefundBuyerReturnGoods = Value
    End Set
  End Property
  Public Property RefundTimeoutRemind() As RefundTimeoutRemind
    Get
      Return Me.m_RefundTimeoutRemind
    End Get
    Set(ByVal Value As RefundTimeoutRemind)
      Me.m_RefundTimeoutRemind = Value
    End Set
  End Property

  Public Property TradeCreate() As TradeCreate
    Get
      Return Me.m_TradeCreate
    End Get
    Set(ByVal Value As TradeCreate)
      Me.m_TradeCreate = Value
    End Set
  End Property
  Public Property TradeClose() As TradeClose
    Get
      Return Me.m_TradeClose
    End Get
    Set(ByVal Value As TradeClose)
      Me.m_TradeClose = Value
    End Set
  End Property
  Public Property TradeBuyerPay() As TradeBuyerPay
    Get
      Return Me.m_TradeBuyerPay
    End Get
    Set(ByVal Value As TradeBuyerPay)
      Me.m_TradeBuyerPay = Value
    End Set
  End Property
  Public Property TradeSuccess() As TradeSuccess
    Get
      Return Me.m_TradeSuccess
    End Get
    Set(ByVal Value As TradeSuccess)
      Me.m_TradeSuccess = Value
    End Set
  End Property

  Public Property RateNeutral() As RateNeutral
    Get
      Return Me.m_RateNeutral
    End Get
    Set(ByVal Value As RateNeutral)
      Me.m_RateNeutral = Value
    End Set
  End Property
  Public Property RateBad() As RateBad
    Get
      Return Me.m_RateBad
    End Get
    Set(ByVal Value As RateBad)
      Me.m_RateBad = Value
    End Set
  End Property

  ''' <summary>
  ''' The copy shares every settings object with this instance, so changing SMTP.Port through either
  ''' one shows in both. Only Paused is independent.
  ''' </summary>
  Public Function ShallowCopy() As SmsNotify
    Return DirectCast(MemberwiseClone(), SmsNotify)
  End Function
  Public Function DeepCopy() As SmsNotify
    Dim O As SmsNotify
    ' MemberwiseClone copies Paused and all the references. The lines below then replace each
    ' reference with a separate copy.
    O = DirectCast(MemberwiseClone(), SmsNotify)
    O.Fetion = Fetion.DeepCopy
    O.SMTP = SMTP.DeepCopy
    ' Each event class's DeepCopy result is cast back to its concrete type. Each must therefore
    ' return an instance of its own class, or DirectCast throws InvalidCastException.
    O.ItemZeroStock = DirectCast(ItemZeroStock.DeepCopy, ItemZeroStock)
    O.ItemSkuZeroStock = DirectCast(ItemSkuZeroStock.DeepCopy, ItemSkuZeroStock)
    O.ItemPunishDelete = DirectCast(ItemPunishDelete.DeepCopy, ItemPunishDelete)
    O.ItemPunishDownshelf = DirectCast(ItemPunishDownshelf.DeepCopy, ItemPunishDownshelf)
    O.ItemPunishCC = DirectCast(ItemPunishCC.DeepCopy, ItemPunishCC)
    O.RefundCreated = DirectCast(RefundCreated.DeepCopy, RefundCreated)
    O.RefundBuyerModifyAgreement = DirectCast(RefundBuyerModifyAgreement.DeepCopy, RefundBuyerModifyAgreement)
    O.RefundBuyerReturnGoods = DirectCast(RefundBuyerReturnGoods.DeepCopy, RefundBuyerReturnGoods)
    O.RefundTimeoutRemind = DirectCast(RefundTimeoutRemind.DeepCopy, RefundTimeoutRemind)
    O.TradeCreate = DirectCast(TradeCreate.DeepCopy, TradeCreate)
    O.TradeClose = DirectCast(TradeClose.DeepCopy, TradeClose)
    O.TradeBuyerPay = DirectCast(TradeBuyerPay.DeepCopy, TradeBuyerPay)
    O.TradeSuccess = DirectCast(TradeSuccess.DeepCopy, TradeSuccess)
    O.RateNeutral = DirectCast(RateNeutral.DeepCopy, RateNeutral)
    O.RateBad = DirectCast(RateBad.DeepCopy, RateBad)
    Return O
  End Function

End Class

''' <summary>
''' Mail-server settings. Only SenderName and Port get defaults, so Server, SenderEmail, Username
''' and the password stay Nothing, and NeedSSL and NeedAuth stay False, until they are set.
''' </summary>
<Serializable()> Public Class SMTPConf
  Private m_SenderName As String
  Private m_SenderEmail As String
  Private m_Server As String
  Private m_Port As Integer
  Private m_NeedSSL As Boolean
  Private m_NeedAuth As Boolean
  Private m_Username As String
  Private m_CypherPassword As String

  Public Sub New()
    Me.SenderName = "我是店主"
    ' 25 is the standard SMTP port.
    Me.Port = 25
  End Sub

  Public Property SenderName() As String
    Get
      Return Me.m_SenderName
    End Get
    Set(ByVal Value As String)
      Me.m_SenderName = Value
    End Set
  End Property
  Public Property SenderEmail() As String
    Get
      Return Me.m_SenderEmail
    End Get
    Set(ByVal Value As String)
      Me.m_SenderEmail = Value
    End Set
  End Property

  Public Property Server() As String
    Get
      Return Me.m_Server
    End Get
    Set(ByVal Value As String)
      Me.m_Server = Value
    End Set
  End Property
  Public Property Port() As Integer
    Get
      Return Me.m_Port
    End Get
    Set(ByVal Value As Integer)
      Me.m_Port = Value
    End Set
  End Property
  Public Property NeedSSL() As Boolean
    Get
      Return Me.m_NeedSSL
    End Get
    Set(ByVal Value As Boolean)
      Me.m_NeedSSL = Value
    End Set
  End Property
  Public Property NeedAuth() As Boolean
    Get
      Return Me.m_NeedAuth
    End Get
    Set(ByVal Value As Boolean)
      Me.m_NeedAuth = Value
    End Set
  End Property

  Public Property Username() As String
    Get
      Return Me.m_Username
    End Get
    Set(ByVal Value As String)
      Me.m_Username = Value
    End Set
  End Property
  ''' <summary>
  ''' XmlSerializer writes this under the element name Password. The text held here is what
  ''' Password() passes through MySetting.ClearText.
  ''' </summary>
  <Xml.Serialization.XmlElement("Password")> Public Property CypherPassword() As String
    Get
      Return Me.m_CypherPassword
    End Get
    Set(ByVal Value As String)
      Me.m_CypherPassword = Value
    End Set
  End Property
  ''' <summary>
  ''' Because this is a function rather than a property, XmlSerializer skips it and only
  ''' CypherPassword is written out. A stored value of Nothing or "" returns "" without calling
  ''' MySetting.ClearText.
  ''' </summary>
  Public Function Password() As String
    If String.IsNullOrEmpty(m_CypherPassword) Then
      Return ""
    Else
      Return MySetting.ClearText(m_CypherPassword)
    End If
  End Function

  Public Function ShallowCopy() As SMTPConf
    Return DirectCast(MemberwiseClone(), SMTPConf)
  End Function
  ''' <summary>
  ''' MemberwiseClone is enough here because every field is a String or a value type. Strings are
  ''' immutable, so the two copies cannot affect each other.
  ''' </summary>
  Public Function DeepCopy() As SMTPConf
    Dim O As SMTPConf
    O = DirectCast(MemberwiseClone(), SMTPConf)
    Return O
  End Function

End Class

''' <summary>
''' Has no fields, so DeepCopy just returns a new empty instance.
''' </summary>
<Serializable()> Public Class FetionConf
  Public Sub New()
  End Sub

  Public Function DeepCopy() As FetionConf
    Return DirectCast(MemberwiseClone(), FetionConf)
  End Function

End Class
