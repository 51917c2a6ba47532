Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Checks three things about the settings classes. They survive XmlSerializer round trips. Elements
''' missing from the XML leave constructor defaults in place. DeepCopy gives objects that share no
''' nested part with the original.
''' </summary>
Public Class SettingsTests
    ''' <summary>
    ''' Writes to a string and reads it back with the same serializer, so any member XmlSerializer
    ''' skips shows up as a lost value.
    ''' </summary>
    Private Shared Function RoundTrip(Of T)(ByVal Settings As T) As T
        Dim Serializer As New XmlSerializer(GetType(T))
        Dim Writer As New StringWriter()
        Serializer.Serialize(Writer, Settings)
        Return DirectCast(Serializer.Deserialize(New StringReader(Writer.ToString())), T)
    End Function

    ''' <summary>
    ''' Deserializes hand-written XML, so a test can give only some elements and see what the rest
    ''' fall back to.
    ''' </summary>
    Private Shared Function Read(Of T)(ByVal Xml As String) As T
        Return DirectCast(New XmlSerializer(GetType(T)).Deserialize(New StringReader(Xml)), T)
    End Function

    <Fact>
    Public Sub SettingsAreWrittenAndReadBack()
        Dim Guardian As New ShopGuardian With {.CheckInterval = 120}
        Guardian.Hostility.MaxValue = 4
        Guardian.Friendliness.MinValue = 0.95
        Guardian.SingleLimit.Enabled = True
        Guardian.SingleLimit.Message = "每人限购两件"
        Guardian.SafetyStock.MinStock = 3
        Guardian.TangibleGoodsReply = New WWAutoReply(True, "缺货，抱歉")
        Dim Notify As New SmsNotify With {.Paused = True}
        Notify.SMTP.Server = "mail.example"
        ' The encrypted password is written and read as its stored text; nothing in the round trip
        ' decrypts it.
        Notify.SMTP.CypherPassword = "c2VjcmV0"
        Notify.TradeCreate.NeedSMS = True
        Notify.RateBad.EmailRecipient = "boss@shop.example"

        Dim GuardianBack = RoundTrip(Guardian)
        Dim NotifyBack = RoundTrip(Notify)
        Dim SlowBack = RoundTrip(New SlowMoving With {.CheckInterval = 3600, .AutoShelfIntegrated = False})
        Dim VisitorBack = RoundTrip(New VisitorDetector With {.GreetMessage = "您好！", .KeepDays = 30})
        ' OneTimeKey and Secret are left unset here; only the fields given are compared after
        ' reading back.
        Dim RightBack = RoundTrip(New Right With {.TaobaoAccount = "小店", .[Module] = Right.MODULE_TYPE.SMS_NOTIFY, .Expiry = New Date(2027, 3, 1), .Signature = "c2ln"})

        Assert.Equal(120, GuardianBack.CheckInterval)
        Assert.Equal(4, GuardianBack.Hostility.MaxValue)
        Assert.Equal(0.95, GuardianBack.Friendliness.MinValue)
        Assert.True(GuardianBack.SingleLimit.Enabled)
        Assert.Equal("每人限购两件", GuardianBack.SingleLimit.Message)
        Assert.Equal(3, GuardianBack.SafetyStock.MinStock)
        Assert.True(GuardianBack.TangibleGoodsReply.Allowed)
        Assert.Equal("缺货，抱歉", GuardianBack.TangibleGoodsReply.Text)
        Assert.True(NotifyBack.Paused)
        Assert.Equal("mail.example", NotifyBack.SMTP.Server)
        Assert.Equal("c2VjcmV0", NotifyBack.SMTP.CypherPassword)
        Assert.True(NotifyBack.TradeCreate.NeedSMS)
        Assert.Equal("boss@shop.example", NotifyBack.RateBad.EmailRecipient)
        ' The test never sets EventType, so the RateBad value read back comes from the alert
        ' object itself and not from this test's input.
        Assert.Equal(NotifyMessage.EVENT_TYPE.RateBad, NotifyBack.RateBad.EventType)
        Assert.Equal(3600, SlowBack.CheckInterval)
        Assert.False(SlowBack.AutoShelfIntegrated)
        Assert.Equal("您好！", VisitorBack.GreetMessage)
        Assert.Equal(30, VisitorBack.KeepDays)
        Assert.Equal(Right.MODULE_TYPE.SMS_NOTIFY, RightBack.[Module])
        Assert.Equal(New Date(2027, 3, 1), RightBack.Expiry)
        Assert.Equal("c2ln", RightBack.Signature)
    End Sub

    <Fact>
    Public Sub MissingElementsKeepTheirDefaults()
        ' Hostility takes Enabled from an attribute and MaxValue from its element text, while
        ' SingleLimit takes MaxValue as an attribute; everything else is absent.
        Dim Guardian = Read(Of ShopGuardian)("<ShopGuardian><Hostility Enabled=""true"">5</Hostility><SingleLimit MaxValue=""2"" /></ShopGuardian>")
        Dim Notify = Read(Of SmsNotify)("<SmsNotify><SMTP><Server>mail.example</Server></SMTP></SmsNotify>")
        Dim Visitor = Read(Of VisitorDetector)("<VisitorDetector><KeepDays>7</KeepDays></VisitorDetector>")

        ' 300, 0.8, 25, 我是店主 and the other expected values are what a new object holds.
        ' XmlSerializer leaves members without an element as the constructor set them.
        Assert.Equal(300, Guardian.CheckInterval)
        Assert.Equal(5, Guardian.Hostility.MaxValue)
        Assert.True(Guardian.Hostility.Enabled)
        Assert.Equal(2, Guardian.SingleLimit.MaxValue)
        Assert.False(Guardian.SingleLimit.Enabled)
        Assert.Equal(0.8, Guardian.Friendliness.MinValue)
        Assert.True(Guardian.OpenDuetoAliPay.Allowed)
        Assert.Equal(25, Notify.SMTP.Port)
        Assert.Equal("我是店主", Notify.SMTP.SenderName)
        ' ItemPunishCC is absent from this XML yet not Nothing after loading, so reading it needs
        ' no null check here.
        Assert.NotNull(Notify.ItemPunishCC)
        Assert.Equal("买家给出差评", Notify.RateBad.Message)
        Assert.Equal(60, Visitor.CheckInterval)
        Assert.Equal(7, Visitor.KeepDays)
    End Sub

    <Fact>
    Public Sub DeepCopyLeavesTheOriginalAlone()
        Dim Notify As New SmsNotify
        Dim Guardian As New ShopGuardian
        Guardian.Hostility.MaxValue = 3

        ' DeepCopy must reach nested objects. The copy's alerts, SMTP settings, limits and
        ' auto-reply are changed below, and the originals are then checked against their earlier
        ' values.
        Dim NotifyCopy = Notify.DeepCopy()
        NotifyCopy.TradeCreate.NeedSMS = True
        NotifyCopy.ItemPunishCC.EmailRecipient = "boss@shop.example"
        NotifyCopy.SMTP.Server = "mail.example"
        Dim GuardianCopy = Guardian.DeepCopy()
        ' The copy carries values set before copying, here MaxValue 3, not just defaults.
        Assert.Equal(3, GuardianCopy.Hostility.MaxValue)
        GuardianCopy.Hostility.MaxValue = 9
        GuardianCopy.SafetyStock.MinStock = 1
        GuardianCopy.SingleLimit.Message = "限购"
        GuardianCopy.TangibleGoodsReply.Text = "抱歉"

        Assert.False(Notify.TradeCreate.NeedSMS)
        ' Defaults differ by member: a new alert's EmailRecipient is "" while a new SMTP Server is
        ' Nothing.
        Assert.Equal("", Notify.ItemPunishCC.EmailRecipient)
        Assert.Null(Notify.SMTP.Server)
        Assert.Equal(3, Guardian.Hostility.MaxValue)
        ' 10, 超过限购额 and the 尊敬的买家 greeting are new-object defaults that the copy's changes must
        ' not reach.
        Assert.Equal(10, Guardian.SafetyStock.MinStock)
        Assert.Equal("超过限购额", Guardian.SingleLimit.Message)
        Assert.StartsWith("尊敬的买家", Guardian.TangibleGoodsReply.Text)
        ' The copy keeps each alert's EventType.
        Assert.Equal(NotifyMessage.EVENT_TYPE.TradeCreate, NotifyCopy.TradeCreate.EventType)
    End Sub
End Class
