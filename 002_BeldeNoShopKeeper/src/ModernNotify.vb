Option Strict On

Imports System.Net.Mail
Imports BeldeNo.TOP.Domain
Imports BeldeNo.TOP.Util

#Region "Bill"

<Serializable()>
Public Class TradeCreate
    Inherits NotifyTradeBase

    Public Sub New()
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.TradeCreate
        MyBase.Message = "买家拍下商品，还未付款"
    End Sub

    ''' <summary>
    ''' Builds a complete HTML page around one two-column table: each row is a blue label cell on
    ''' the left and a light value cell on the right, and one extra row is added per sub-order.
    ''' Account is accepted but not read in this method. Values go in through String.Format, which
    ''' calls ToString on numbers and other non-string values and prints a Nothing argument as empty
    ''' text.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, _
                                   ByVal Trade As Trade) As String
        Dim body As New Text.StringBuilder("")
        ' A width attribute without a unit is read as pixels, so every label cell is 60 pixels
        ' wide; this local drives all label rows in this method at once.
        Dim LEFT_WIDTH As Integer = 60
        Dim LEFT_BACKCOLOR As String = "#0070C0"

        ' The font is set on table as well as body because a page without a doctype renders in
        ' quirks mode, where tables do not inherit the body font size. The inner HTML comment
        ' keeps clients that ignore style blocks from printing the CSS as text.
        body.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt }" & _
                    " table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        body.Append("<body>")

        ' Every row below opens with a label cell and is closed by the value cell that follows it,
        ' so the two Appends of each row must stay paired or the table gets unbalanced tr tags.
        body.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        'Store Name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "交易店铺"))
        ' The value in the row labelled as the trading shop is Trade.Title here, while the refund
        ' notices fill the same label from Account.UserNick.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Trade.Title))

        'BuyerNick name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "买家昵称"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                   Trade.BuyerNick))

        'Modified       
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "交易日期"))
        ' Modified is first run through Helper.ParseTaoBaoTime and then formatted with
        ' yy年M月d日H时m分: a two-digit year, and month, day, 24-hour hour and minute with no zero
        ' padding, so a time of 9:05 pm prints as 21时5分, not 09时05分. The Chinese characters are
        ' not format specifiers, so they are copied literally.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Helper.ParseTaoBaoTime(Trade.Modified).ToString("yy年M月d日H时m分")))

        'Total Fee display for buyer
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "商品金额"))
        ' TotalFee is printed through its ToString; no currency symbol, rounding or decimal
        ' formatting is added here, so the mail shows the value exactly as the Trade object
        ' renders it.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Trade.TotalFee))

        'Post Fee display for buyer
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "邮费金额"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Trade.PostFee))

        '"子订单"
        For Each Order In Trade.Orders
            ' Each order adds one full row. An empty Orders collection leaves only the five fixed
            ' rows, while a Nothing collection throws in the For Each before the table is closed.
            body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                      LEFT_WIDTH, _
                                      LEFT_BACKCOLOR, _
                                      "商品"))

            ' Title and quantity share one cell, e.g. an order for 3 units shows the title
            ' followed by 【数量：3】.
            body.Append(String.Format("<td bgColor=""#ccffff"">{0} 【数量：{1}】</td></tr>", _
                                      Order.Title, _
                                      Order.Num))
        Next


        ' The table and page are closed only after all order rows, so the returned string is a
        ' whole HTML document that can be used directly as a mail body.
        body.Append("</table>")

        body.Append("</body></html>")

        Return body.ToString
    End Function

    ''' <summary>
    ''' Assembles the outgoing mail: recipients come from the base class's MailRecipients, the body
    ''' from BuildMailBody and the subject from the seller's UserNick plus a new-trade suffix. No
    ''' From address is set in this method, and the returned MailMessage is disposable, so the
    ''' caller owns it.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Trade As Trade) As MailMessage
        Dim Mail As New MailMessage

        For Each recipient In MyBase.MailRecipients()
            ' When given a string, MailAddressCollection.Add parses it and throws on an empty or
            ' malformed address, so a single bad entry stops the whole mail from being built
            ' instead of being skipped.
            Mail.To.Add(recipient)
        Next

        ' IsBodyHtml must be True for the table markup to render; with False the client would show
        ' the raw tags as text.
        Mail.IsBodyHtml = True
        Mail.Body = BuildMailBody(Account, Trade)
        ' The subject begins with the seller's UserNick, so mail for several shops can be told
        ' apart in one inbox; only this suffix differs between the trade notices.
        Mail.Subject = String.Format("{0} - 新建交易", Account.UserNick)
        Return Mail
    End Function

    ''' <summary>
    ''' Produces the plain-text version: a header line, then the same fields in the same order as
    ''' the mail, then one line per order. AppendLine adds Environment.NewLine after every line,
    ''' including the last, so the text always ends with a line break.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                        ByVal Trade As Trade) As String
        Dim SMS As New Text.StringBuilder()

        SMS.AppendLine("新建交易")
        SMS.AppendLine(String.Format("交易店铺：{0}", Trade.Title))
        SMS.AppendLine(String.Format("买家昵称：{0}", Trade.BuyerNick))
        ' The parse and the pattern are the same as in the mail, so the SMS and the mail for one
        ' trade show the same time text.
        SMS.AppendLine(String.Format("交易日期：{0}", _
                                     Helper.ParseTaoBaoTime(Trade.Modified).ToString("yy年M月d日H时m分")))
        SMS.AppendLine(String.Format("商品金额：{0}", Trade.TotalFee))
        SMS.AppendLine(String.Format("邮费金额：{0}", Trade.PostFee))
        For Each Order In Trade.Orders
            ' Each order is shortened to title x count, e.g. 3 units print as the title then " x
            ' 3"; the text grows with every order and nothing here limits its length.
            SMS.AppendLine(String.Format("{0} x {1}", Order.Title, Order.Num))
        Next

        Return SMS.ToString()
    End Function
End Class

''' <summary>
''' Same layout as TradeCreate, but centred on the payment: it shows the pay time and the amount
''' actually paid instead of the modified time, goods total and postage.
''' </summary>
<Serializable()>
Public Class TradeBuyerPay
    Inherits NotifyTradeBase


    ''' <summary>
    ''' Ties each instance to the buyer-paid event type and message on the base.
    ''' </summary>
    Public Sub New()
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.TradeBuyerPay
        MyBase.Message = "买家已付款"
    End Sub

    ''' <summary>
    ''' Same page skeleton as the other trade notices, with four fixed rows (shop, buyer, pay time,
    ''' paid amount) before the order rows.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, _
                                   ByVal Trade As Trade) As String
        Dim body As New Text.StringBuilder("")
        Dim LEFT_WIDTH As Integer = 60
        Dim LEFT_BACKCOLOR As String = "#0070C0"

        body.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt }" & _
                    " table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        body.Append("<body>")

        body.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        'Store Name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "交易店铺"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Trade.Title))

        'BuyerNick name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "买家昵称"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                   Trade.BuyerNick))

        'PayTime       
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "付款日期"))
        ' PayTime, not Modified, is parsed here, so the date row gives the moment of payment
        ' rather than the trade's last change.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Helper.ParseTaoBaoTime(Trade.PayTime).ToString("yy年M月d日H时m分")))


        'Payment     
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "实付金额"))
        ' A single Payment row replaces the TotalFee and PostFee rows used by the new and closed
        ' trade notices, so this mail gives no fee breakdown.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Trade.Payment))

        '"子订单"
        For Each Order In Trade.Orders
            ' Order rows are built exactly as in the other trade notices; a Nothing Orders
            ' collection throws here too.
            body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                      LEFT_WIDTH, _
                                      LEFT_BACKCOLOR, _
                                      "商品"))

            body.Append(String.Format("<td bgColor=""#ccffff"">{0} 【数量：{1}】</td></tr>", _
                                      Order.Title, _
                                      Order.Num))
        Next

        body.Append("</table>")

        body.Append("</body></html>")

        Return body.ToString
    End Function

    ''' <summary>
    ''' Built the same way as TradeCreate.BuildEmail; between the trade notices only the subject
    ''' suffix and the body differ.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Trade As Trade) As MailMessage
        Dim Mail As New MailMessage

        For Each recipient In MyBase.MailRecipients()
            Mail.To.Add(recipient)
        Next

        Mail.IsBodyHtml = True
        Mail.Body = BuildMailBody(Account, Trade)
        Mail.Subject = String.Format("{0} - 买家已付款", Account.UserNick)
        Return Mail
    End Function


    ''' <summary>
    ''' The SMS lines match the mail rows one to one: header, shop, buyer, pay time, paid amount,
    ''' then one title x count line per order.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                        ByVal Trade As Trade) As String
        Dim SMS As New Text.StringBuilder()

        SMS.AppendLine("买家已付款")
        SMS.AppendLine(String.Format("交易店铺：{0}", Trade.Title))
        SMS.AppendLine(String.Format("买家昵称：{0}", Trade.BuyerNick))
        ' Formats PayTime with the same pattern as the mail, so both channels show the same
        ' payment time.
        SMS.AppendLine(String.Format("付款日期：{0}", _
                                     Helper.ParseTaoBaoTime(Trade.PayTime).ToString("yy年M月d日H时m分")))
        SMS.AppendLine(String.Format("实付金额：{0}", Trade.Payment))
        For Each Order In Trade.Orders
            SMS.AppendLine(String.Format("{0} x {1}", Order.Title, Order.Num))
        Next

        Return SMS.ToString()
    End Function

End Class

''' <summary>
''' Notice for a finished trade; its rows match the buyer-paid notice except that the date comes
''' from Modified and is labelled as the completion date.
''' </summary>
<Serializable()>
Public Class TradeSuccess
    Inherits NotifyTradeBase


    ''' <summary>
    ''' Binds instances to the trade-success event type and its message.
    ''' </summary>
    Public Sub New()
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.TradeSuccess
        MyBase.Message = "买家确认收货，交易成功"
    End Sub

    ''' <summary>
    ''' Four fixed rows (shop, buyer, completion time, paid amount) and then one row per order.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, _
                                   ByVal Trade As Trade) As String
        Dim body As New Text.StringBuilder("")
        Dim LEFT_WIDTH As Integer = 60
        Dim LEFT_BACKCOLOR As String = "#0070C0"

        body.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt }" & _
                    " table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        body.Append("<body>")

        body.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        'Store Name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "交易店铺"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Trade.Title))

        'BuyerNick name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "买家昵称"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                   Trade.BuyerNick))

        'Modified        
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "完成日期"))
        ' The completion date is read from Modified, the same field the new and closed trade
        ' notices show, so only the label says which moment it stands for.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Helper.ParseTaoBaoTime(Trade.Modified).ToString("yy年M月d日H时m分")))

        'Payment     
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "实付金额"))
        ' Only the amount paid appears; goods total and postage are not shown for a finished
        ' trade.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Trade.Payment))

        '"子订单"
        For Each Order In Trade.Orders
            body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                      LEFT_WIDTH, _
                                      LEFT_BACKCOLOR, _
                                      "商品"))

            body.Append(String.Format("<td bgColor=""#ccffff"">{0} 【数量：{1}】</td></tr>", _
                                      Order.Title, _
                                      Order.Num))
        Next

        body.Append("</table>")

        body.Append("</body></html>")

        Return body.ToString
    End Function

    ''' <summary>
    ''' Same mail assembly as the other trade notices, with the trade-success suffix in the subject.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Trade As Trade) As MailMessage
        Dim Mail As New MailMessage

        For Each recipient In MyBase.MailRecipients()
            Mail.To.Add(recipient)
        Next

        Mail.IsBodyHtml = True
        Mail.Body = BuildMailBody(Account, Trade)
        Mail.Subject = String.Format("{0} - 交易成功", Account.UserNick)
        Return Mail
    End Function

    ''' <summary>
    ''' Plain-text version of the success mail: header, shop, buyer, completion time, paid amount,
    ''' then the orders.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                        ByVal Trade As Trade) As String
        Dim SMS As New Text.StringBuilder()

        SMS.AppendLine("交易成功")
        SMS.AppendLine(String.Format("交易店铺：{0}", Trade.Title))
        SMS.AppendLine(String.Format("买家昵称：{0}", Trade.BuyerNick))
        ' Modified is formatted here with the same pattern as in the mail row, so both show the
        ' same completion time.
        SMS.AppendLine(String.Format("完成日期：{0}", _
                                     Helper.ParseTaoBaoTime(Trade.Modified).ToString("yy年M月d日H时m分")))
        SMS.AppendLine(String.Format("实付金额：{0}", Trade.Payment))
        For Each Order In Trade.Orders
            SMS.AppendLine(String.Format("{0} x {1}", Order.Title, Order.Num))
        Next

        Return SMS.ToString()
    End Function

End Class

''' <summary>
''' Notice for a closed trade; its fields match TradeCreate (modified time, goods total, postage,
''' orders), with the date labelled as the closing date.
''' </summary>
<Serializable()>
Public Class TradeClose
    Inherits NotifyTradeBase


    ''' <summary>
    ''' Binds instances to the trade-close event type and message.
    ''' </summary>
    Public Sub New()
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.TradeClose
        MyBase.Message = "交易已关闭"
    End Sub
    ''' <summary>
    ''' Five fixed rows (shop, buyer, closing time, goods total, postage) and then one row per
    ''' order, as in TradeCreate.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, _
                                   ByVal Trade As Trade) As String
        Dim body As New Text.StringBuilder("")
        Dim LEFT_WIDTH As Integer = 60
        Dim LEFT_BACKCOLOR As String = "#0070C0"

        body.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt }" & _
                    " table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        body.Append("<body>")

        body.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        'Store Name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "交易店铺"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Trade.Title))

        'BuyerNick name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "买家昵称"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                   Trade.BuyerNick))

        'Modified        
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "关闭日期"))
        ' The closing time is taken from Modified, the same field TradeCreate shows as its trade
        ' date.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Helper.ParseTaoBaoTime(Trade.Modified).ToString("yy年M月d日H时m分")))


        'Total Fee display for buyer
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "商品金额"))
        ' TotalFee and PostFee are shown as separate rows, since a closed trade may carry no
        ' payment amount to report; both print through ToString with no added formatting.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Trade.TotalFee))

        'Post Fee display for buyer
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "邮费金额"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Trade.PostFee))


        '"子订单"
        For Each Order In Trade.Orders
            body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                      LEFT_WIDTH, _
                                      LEFT_BACKCOLOR, _
                                      "商品"))

            body.Append(String.Format("<td bgColor=""#ccffff"">{0} 【数量：{1}】</td></tr>", _
                                      Order.Title, _
                                      Order.Num))
        Next

        body.Append("</table>")

        body.Append("</body></html>")

        Return body.ToString
    End Function

    ''' <summary>
    ''' Same assembly as the other trade notices; the subject suffix marks the trade as closed.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Trade As Trade) As MailMessage
        Dim Mail As New MailMessage

        For Each recipient In MyBase.MailRecipients()
            Mail.To.Add(recipient)
        Next

        Mail.IsBodyHtml = True
        Mail.Body = BuildMailBody(Account, Trade)
        Mail.Subject = String.Format("{0} - 交易关闭", Account.UserNick)
        Return Mail
    End Function


    ''' <summary>
    ''' Plain-text version of the close mail with the same fields in the same order.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                        ByVal Trade As Trade) As String
        Dim SMS As New Text.StringBuilder()

        SMS.AppendLine("交易关闭")
        SMS.AppendLine(String.Format("交易店铺：{0}", Trade.Title))
        SMS.AppendLine(String.Format("买家昵称：{0}", Trade.BuyerNick))
        SMS.AppendLine(String.Format("关闭日期：{0}", _
                                     Helper.ParseTaoBaoTime(Trade.Modified).ToString("yy年M月d日H时m分")))

        ' Goods total and postage each get their own line, as in the mail.
        SMS.AppendLine(String.Format("商品金额：{0}", Trade.TotalFee))
        SMS.AppendLine(String.Format("邮费金额：{0}", Trade.PostFee))
        For Each Order In Trade.Orders
            SMS.AppendLine(String.Format("{0} x {1}", Order.Title, Order.Num))
        Next

        Return SMS.ToString()
    End Function
End Class

#End Region

#Region "Refund"
''' <summary>
''' Refund notices take a TOP.Domain.Refund instead of a Trade and describe one refunded item rather
''' than a list of orders.
''' </summary>
<Serializable()>
Public Class RefundCreated
    Inherits NotifyRefundBase

    ''' <summary>
    ''' Ties each instance to the refund-created event type and message.
    ''' </summary>
    Public Sub New()
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.RefundCreated
        MyBase.Message = "买家要求退款"
    End Sub

    ''' <summary>
    ''' Builds a table of nine fixed rows with no loop: shop, buyer, creation time, item title,
    ''' quantity, reason, description, goods status and refund status. The row count never depends
    ''' on the refund's content.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, _
                                  ByVal Refund As TOP.Domain.Refund) As String


        Dim body As New Text.StringBuilder("")
        Dim LEFT_WIDTH As Integer = 60
        Dim LEFT_BACKCOLOR As String = "#0070C0"

        body.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt }" & _
                    " table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        body.Append("<body>")

        body.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        'Store Name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "交易店铺"))
        ' The shop row shows the seller's Account.UserNick; the trade notices fill this label from
        ' Trade.Title.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Account.UserNick))

        'BuyerNick name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "买家昵称"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                   Refund.BuyerNick))

        'Created       
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "创建日期"))
        ' Created goes through the same parse and yy年M月d日H时m分 pattern as the trade dates, so a
        ' 9:05 pm creation time shows as 21时5分.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Helper.ParseTaoBaoTime(Refund.Created).ToString("yy年M月d日H时m分")))

        'Title
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "商品标题"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Refund.Title))

        'Quantity
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "商品数量"))
        ' The quantity is printed through ToString in a row of its own, unlike the SMS, which puts
        ' it in brackets after the title.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Refund.Num))

        'Reason
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "退款原因"))
        ' A Nothing reason or description still produces its row, with an empty value cell,
        ' because String.Format prints Nothing as empty text; this keeps the table at nine rows.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Refund.Reason))


        'Description
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "退款说明"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Refund.Desc))


        'GoodStatus
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "货物状态"))
        ' The raw goods status is passed through GoodStatus, and whatever text that returns is
        ' written into the cell unchanged.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  GoodStatus(Refund.GoodStatus)))


        'RefundStatus      
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "退款状态"))
        ' The refund status goes through RefundStatus the same way before display.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  RefundStatus(Refund.Status)))


        body.Append("</table>")

        body.Append("</body></html>")

        Return body.ToString
    End Function


    ''' <summary>
    ''' Same assembly as the trade notices: base recipients, HTML body, and a subject of the
    ''' seller's UserNick plus the refund-created suffix.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Refund As TOP.Domain.Refund) As MailMessage
        Dim Mail As New MailMessage

        For Each recipient In MyBase.MailRecipients()
            Mail.To.Add(recipient)
        Next

        Mail.IsBodyHtml = True
        Mail.Body = BuildMailBody(Account, Refund)
        Mail.Subject = String.Format("{0} - 买家创建退款", Account.UserNick)
        Return Mail
    End Function


    ''' <summary>
    ''' The refund SMS has seven lines: a header and six fields. It leaves out goods status and
    ''' refund status, which only the mail shows.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                       ByVal Refund As TOP.Domain.Refund) As String
        Dim SMS As New Text.StringBuilder()

        SMS.AppendLine("买家创建退款")
        SMS.AppendLine(String.Format("交易店铺：{0}", Account.UserNick))
        SMS.AppendLine(String.Format("买家昵称：{0}", Refund.BuyerNick))
        SMS.AppendLine(String.Format("创建日期：{0}", _
                                     Helper.ParseTaoBaoTime(Refund.Created).ToString("yy年M月d日H时m分")))
        ' Title and quantity share one line, e.g. 2 units print as the title followed by ，【数量：2】.
        SMS.AppendLine(String.Format("商品标题：{0}，【数量：{1}】", Refund.Title, Refund.Num))
        SMS.AppendLine(String.Format("退款原因：{0}", Refund.Reason))
        SMS.AppendLine(String.Format("退款说明：{0}", Refund.Desc))
        Return SMS.ToString()
    End Function
End Class

''' <summary>
''' Reminder that a refund has timed out; it reuses RefundCreated's rows and SMS lines unchanged and
''' differs only in event type, message, subject and SMS header.
''' </summary>
<Serializable()>
Public Class RefundTimeoutRemind
    Inherits NotifyRefundBase

    ''' <summary>
    ''' Ties each instance to the refund-timeout event type and message.
    ''' </summary>
    Public Sub New()
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.RefundTimeoutRemind
        MyBase.Message = "退款超时"
    End Sub

    ''' <summary>
    ''' The date row shows when the refund was created; nothing in this table measures or shows the
    ''' timeout itself.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, _
                          ByVal Refund As TOP.Domain.Refund) As String


        Dim body As New Text.StringBuilder("")
        Dim LEFT_WIDTH As Integer = 60
        Dim LEFT_BACKCOLOR As String = "#0070C0"

        body.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt }" & _
                    " table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        body.Append("<body>")

        body.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        'Store Name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "交易店铺"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Account.UserNick))

        'BuyerNick name
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "买家昵称"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                   Refund.BuyerNick))

        'Created       
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "创建日期"))
        ' Same parse and pattern as RefundCreated, so both refund notices show creation times
        ' identically.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Helper.ParseTaoBaoTime(Refund.Created).ToString("yy年M月d日H时m分")))

        'Title
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "商品标题"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Refund.Title))

        'Quantity
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "商品数量"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Refund.Num))

        'Reason
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "退款原因"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Refund.Reason))


        'Description
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "退款说明"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  Refund.Desc))


        'GoodStatus
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "货物状态"))
        ' Goods status and refund status are passed through GoodStatus and RefundStatus here, as
        ' in RefundCreated.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  GoodStatus(Refund.GoodStatus)))


        'RefundStatus      
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", _
                                  LEFT_WIDTH, _
                                  LEFT_BACKCOLOR, _
                                  "退款状态"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", _
                                  RefundStatus(Refund.Status)))


        body.Append("</table>")

        body.Append("</body></html>")

        Return body.ToString
    End Function


    ''' <summary>
    ''' Same assembly as RefundCreated.BuildEmail; only the subject suffix marks this as a timeout.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Refund As TOP.Domain.Refund) As MailMessage
        Dim Mail As New MailMessage

        For Each recipient In MyBase.MailRecipients()
            Mail.To.Add(recipient)
        Next

        Mail.IsBodyHtml = True
        Mail.Body = BuildMailBody(Account, Refund)
        Mail.Subject = String.Format("{0} - 退款超时", Account.UserNick)
        Return Mail
    End Function


    ''' <summary>
    ''' Same seven-line layout as the refund-created SMS, with the timeout header first.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                       ByVal Refund As TOP.Domain.Refund) As String
        Dim SMS As New Text.StringBuilder()

        SMS.AppendLine("退款超时")
        SMS.AppendLine(String.Format("交易店铺：{0}", Account.UserNick))
        SMS.AppendLine(String.Format("买家昵称：{0}", Refund.BuyerNick))
        SMS.AppendLine(String.Format("创建日期：{0}", _
                                     Helper.ParseTaoBaoTime(Refund.Created).ToString("yy年M月d日H时m分")))
        SMS.AppendLine(String.Format("商品标题：{0}，【数量：{1}】", Refund.Title, Refund.Num))
        SMS.AppendLine(String.Format("退款原因：{0}", Refund.Reason))
        SMS.AppendLine(String.Format("退款说明：{0}", Refund.Desc))
        Return SMS.ToString()
    End Function
End Class
#End Region

#Region "Item"
''' <summary>
''' Item notices do no formatting of their own: both builders hand off to NotifyItemBase, so the
''' constructor's event type and message are the only differences among the five item classes.
''' </summary>
<Serializable()>
Public Class ItemZeroStock
    Inherits NotifyItemBase

    ''' <summary>
    ''' Sets the zero-stock event type and message before any build method can run.
    ''' </summary>
    Public Sub New()
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.ItemZeroStock
        MyBase.Message = "商品库存为零"
    End Sub

    ''' <summary>
    ''' Delegates to the base class's BuildItemEmail; a change to the item mail layout belongs there
    ''' and affects all five item notices at once.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Item As NotifyItem) As MailMessage
        Return MyBase.BuildItemEmail(Account, Item)
    End Function

    ''' <summary>
    ''' Delegates to BuildItemSMS on the base, just as the mail builder delegates to BuildItemEmail.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                       ByVal Item As NotifyItem) As String
        Return MyBase.BuildItemSMS(Account, Item)
    End Function
End Class

''' <summary>
''' Same delegating shape as ItemZeroStock; only the SKU-level event type and message differ.
''' </summary>
<Serializable()>
Public Class ItemSkuZeroStock
    Inherits NotifyItemBase

    ''' <summary>
    ''' Ties instances to the SKU zero-stock event type and message.
    ''' </summary>
    Public Sub New()
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.ItemSkuZeroStock
        MyBase.Message = "商品SKU库存为零"
    End Sub

    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Item As NotifyItem) As MailMessage
        Return MyBase.BuildItemEmail(Account, Item)
    End Function

    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                       ByVal Item As NotifyItem) As String
        Return MyBase.BuildItemSMS(Account, Item)
    End Function
End Class

''' <summary>
''' Same delegating shape as the other item notices, for an item deleted over a violation.
''' </summary>
<Serializable()>
Public Class ItemPunishDelete
    Inherits NotifyItemBase

    ''' <summary>
    ''' Sets the punish-delete event type and message.
    ''' </summary>
    Public Sub New()
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.ItemPunishDelete
        MyBase.Message = "商品被违规删除"
    End Sub

    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Item As NotifyItem) As MailMessage
        Return MyBase.BuildItemEmail(Account, Item)
    End Function

    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                       ByVal Item As NotifyItem) As String
        Return MyBase.BuildItemSMS(Account, Item)
    End Function
End Class

''' <summary>
''' Same delegating shape, for an item taken off the shelf over a violation.
''' </summary>
<Serializable()>
Public Class ItemPunishDownshelf
    Inherits NotifyItemBase

    ''' <summary>
    ''' Sets the punish-downshelf event type and message.
    ''' </summary>
    Public Sub New()
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.ItemPunishDownshelf
        MyBase.Message = "商品被违规下架"
    End Sub

    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Item As NotifyItem) As MailMessage
        Return MyBase.BuildItemEmail(Account, Item)
    End Function

    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                       ByVal Item As NotifyItem) As String
        Return MyBase.BuildItemSMS(Account, Item)
    End Function
End Class

''' <summary>
''' Same delegating shape, for an item blocked over a violation.
''' </summary>
<Serializable()>
Public Class ItemPunishCC
    Inherits NotifyItemBase

    Public Sub New()
        ' VB identifiers are case-insensitive, so the enum member ItemPunishCc and the class name
        ' ItemPunishCC differ only in how they are displayed.
        MyBase.m_EventType = NotifyMessage.EVENT_TYPE.ItemPunishCc
        MyBase.Message = "商品被违规屏蔽"
    End Sub

    ''' <summary>
    ''' Delegates to BuildItemEmail like the other four item notices.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Item As NotifyItem) As MailMessage
        Return MyBase.BuildItemEmail(Account, Item)
    End Function

    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                       ByVal Item As NotifyItem) As String
        Return MyBase.BuildItemSMS(Account, Item)
    End Function
End Class
#End Region
