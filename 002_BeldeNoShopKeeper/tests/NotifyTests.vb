''' <summary>
''' Checks the notify alerts built from platform data, using the shared SampleTrade and shop account
''' as input. BuildEmail gives a MailMessage whose subject is a nick, a dash and the event's Chinese
''' name, over an HTML table body. BuildSMS gives plain text lines. Trade, refund, rating and item
''' alerts are covered. Platform times in yyyy-MM-dd HH:mm:ss text are shown with a two-digit year
''' and an unpadded hour and minute, and the seconds are dropped.
''' </summary>
Public Class NotifyTests
    Private ReadOnly Shop As New Account With {.UserNick = "店主"}

    Private Shared Function SampleTrade() As Trade
        ' Built fresh on each call because Orders is a mutable list; a shared instance would let
        ' one test's Add show up in another.
        Dim Sample As New Trade With {.Title = "小店", .BuyerNick = "买家甲", .Created = "2026-12-14 20:01:02", .Modified = "2026-12-15 09:05:07",
                                      .PayTime = "2026-12-14 21:30:00", .TotalFee = "198.00", .PostFee = "10.00", .Payment = "208.00",
                                      .ReceiverName = "张三", .ReceiverMobile = "13800138000", .ReceiverPhone = "010-1234"}
        Sample.Orders.Add(New Order With {.Title = "羊毛衫", .Num = 2, .Price = "99.00"})
        Sample.Orders.Add(New Order With {.Title = "围巾", .Num = 1, .Price = "0.00"})
        Return Sample
    End Function

    ''' <summary>
    ''' Joins the lines with the platform newline and also ends the last one, matching SMS text
    ''' whose final line carries a break.
    ''' </summary>
    Private Shared Function Lines(ByVal ParamArray Text() As String) As String
        Return String.Join(Environment.NewLine, Text) & Environment.NewLine
    End Function

    <Fact>
    Public Sub TradeAlert()
        ' The recipient text has one address per line, plus a blank line and a trailing break; the
        ' assertion below expects just the two addresses, so empty lines must be skipped.
        Dim Alert As New TradeCreate With {.EmailRecipient = "boss@shop.example" & vbCrLf & vbCrLf & "clerk@shop.example" & vbCrLf}

        Dim Mail = Alert.BuildEmail(Shop, SampleTrade())

        Assert.Equal({"boss@shop.example", "clerk@shop.example"}, Mail.To.Select(Function(Address) Address.Address))
        Assert.Equal("店主 - 新建交易", Mail.Subject)
        Assert.True(Mail.IsBodyHtml)
        ' The trade-created alert shows Modified, not Created: 2026-12-15 09:05:07 becomes
        ' 26年12月15日9时5分. The order priced 0.00 is still listed.
        Assert.Contains("<td bgColor=""#ccffff"">26年12月15日9时5分</td>", Mail.Body)
        Assert.Contains("<td bgColor=""#ccffff"">围巾 【数量：1】</td>", Mail.Body)
        Assert.Equal(Lines("新建交易", "交易店铺：小店", "买家昵称：买家甲", "交易日期：26年12月15日9时5分", "商品金额：198.00", "邮费金额：10.00", "羊毛衫 x 2", "围巾 x 1"),
                     Alert.BuildSMS(Shop, SampleTrade()))
        ' The buyer-paid alert uses PayTime and Payment instead: 21:30:00 gives 21时30分, and the
        ' amount is Payment as given, 208.00, not TotalFee.
        Assert.Equal(Lines("买家已付款", "交易店铺：小店", "买家昵称：买家甲", "付款日期：26年12月14日21时30分", "实付金额：208.00", "羊毛衫 x 2", "围巾 x 1"),
                     New TradeBuyerPay().BuildSMS(Shop, SampleTrade()))
    End Sub

    <Fact>
    Public Sub MalformedRecipientThrows()
        Dim Alert As New TradeClose With {.EmailRecipient = "boss@shop.example" & vbCrLf & "not an address"}

        ' A recipient line that is not a mail address makes BuildEmail throw FormatException
        ' rather than drop it.
        Assert.Throws(Of FormatException)(Function() Alert.BuildEmail(Shop, SampleTrade()))
    End Sub

    <Fact>
    Public Sub RefundAlert()
        Dim Refund As New Refund With {.BuyerNick = "买家乙", .Created = "2026-12-10 14:00:00", .Title = "手套", .Num = 1, .Reason = "尺码不合",
                                       .Desc = "太小", .GoodStatus = "BUYER_RECEIVED", .Status = "WAIT_SELLER_AGREE"}

        Dim Mail = New RefundCreated With {.EmailRecipient = "boss@shop.example"}.BuildEmail(Shop, Refund)

        Assert.Equal("店主 - 买家创建退款", Mail.Subject)
        Assert.Equal("boss@shop.example", Mail.To.Single().Address)
        Assert.Contains("<td bgColor=""#ccffff"">买家已收到货</td>", Mail.Body)
        Assert.Contains("<td bgColor=""#ccffff"">买家申请退款，等待卖家同意</td>", Mail.Body)
        ' The refund SMS's shop line carries the account nick 店主, while the trade alerts put the
        ' trade's Title 小店 there.
        Assert.Equal(Lines("买家创建退款", "交易店铺：店主", "买家昵称：买家乙", "创建日期：26年12月10日14时0分", "商品标题：手套，【数量：1】", "退款原因：尺码不合", "退款说明：太小"),
                     New RefundCreated().BuildSMS(Shop, Refund))
    End Sub

    <Fact>
    Public Sub UnknownRefundCodesReadUnknown()
        Dim Refund As New Refund With {.BuyerNick = "买家乙", .Created = "2026-12-10 14:00:00", .Title = "手套", .Num = 1, .GoodStatus = "LOST", .Status = "PENDING"}

        Dim Body = New RefundBuyerReturnGoods().BuildEmail(Shop, Refund).Body

        ' Goods and refund status codes outside the known set read as the unknown texts instead of
        ' failing.
        Assert.Contains("<td bgColor=""#ccffff"">未知货物状态</td>", Body)
        Assert.Contains("<td bgColor=""#ccffff"">未知退款状态</td>", Body)
    End Sub

    <Fact>
    Public Sub RatingAlert()
        Dim Rate As New TradeRate With {.Nick = "买家丙", .ItemTitle = "羊毛衫", .Result = "good", .Content = "很暖和"}

        Dim Mail = New RateGood().BuildEmail(Shop, SampleTrade(), Rate)

        ' Rating subjects lead with the trade Title, not the account nick, and end in the kind
        ' read from Result. Here good gives 好评. Below, excellent is not known and gives 未知, even
        ' on a RateBad alert.
        Assert.Equal("小店 - 买家好评", Mail.Subject)
        Assert.Contains("<td bgColor=""#ccffff"">很暖和</td>", Mail.Body)
        ' The rating SMS starts with a 短信通知 line. It takes 数量 and 单价 from the 羊毛衫 order (2 and
        ' 99.00) and shows Created as stored. It ends on the 固话 line with no break after it.
        Assert.Equal("短信通知" & vbNewLine & Lines("买家：买家丙", "商品：羊毛衫", "数量：2", "单价：99.00", "交易：2026-12-14 20:01:02", "评价：好评", "签收：张三", "手机：13800138000") & "固话：010-1234",
                     New RateGood().BuildSMS(Shop, SampleTrade(), Rate))
        Rate.Result = "excellent"
        Assert.Equal("小店 - 买家未知", New RateBad().BuildEmail(Shop, SampleTrade(), Rate).Subject)
    End Sub

    <Fact>
    Public Sub ItemAlert()
        Dim Item As New NotifyItem With {.Title = "羊毛衫", .Num = 0, .Modified = "2026-12-15 18:07:00"}
        Dim Alert As New ItemPunishCC With {.EmailRecipient = "boss@shop.example"}

        Dim Mail = Alert.BuildEmail(Shop, Item)

        Assert.Equal(NotifyMessage.EVENT_TYPE.ItemPunishCc, Alert.EventType)
        Assert.Equal("店主 - 商品被违规屏蔽", Mail.Subject)
        Assert.Equal("boss@shop.example", Mail.To.Single().Address)
        Assert.True(Mail.IsBodyHtml)
        Assert.Contains("<b><font color=""#FFFFFF"">商品标题</font></b></td><td bgColor=""#ccffff"">羊毛衫</td>", Mail.Body)
        Assert.Contains("<td bgColor=""#ccffff"">26年12月15日18时7分</td>", Mail.Body)
        ' A Num of 0 is printed as 0, not left out.
        Assert.Equal(Lines("商品被违规屏蔽", "交易店铺：店主", "商品标题：羊毛衫", "商品数量：0", "修改日期：26年12月15日18时7分"), Alert.BuildSMS(Shop, Item))
        Assert.Equal("店主 - 商品SKU库存为零", New ItemSkuZeroStock().BuildEmail(Shop, Item).Subject)
    End Sub
End Class
