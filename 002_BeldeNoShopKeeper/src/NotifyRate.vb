' Provides the three concrete rating alerts, which differ only in the event type and Message set
' by their constructors. For each one, BuildEmail gathers recipients from MailRecipients, sets an
' HTML body from the private BuildMailBody and derives the subject from the rating itself.
' BuildSMS writes the same facts as plain labelled lines. Both builders read the quantity and
' price from the trade's first order, so every trade passed in must hold at least one order. The
' subject and the result row come from TradeRate.Result through RateResult rather than from the
' class, so a class and its rating can disagree in what they say.
Imports System.Text
Imports System.Net.Mail
Imports System.Xml.Serialization

''' <summary>
''' Alert for a good rating; its constructor fixes EventType and Message, and the inherited flags
''' and recipients come from configuration.
''' </summary>
<Serializable()> _
Public Class RateGood
    Inherits NotifyRateBase

    ''' <summary>
    ''' Runs on construction and on XML deserialization, which is the only way EventType and Message
    ''' get their values.
    ''' </summary>
    Sub New()
        m_EventType = NotifyMessage.EVENT_TYPE.RateGood
        Message = "买家给出好评"
    End Sub

    ''' <summary>
    ''' Builds a two-column HTML table of trade and rating details. The Account argument is not read
    ''' here.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, _
                                   ByVal Trade As TOP.Domain.Trade, _
                                   ByVal TradeRate As TOP.Domain.TradeRate) As String
        Dim sb As New StringBuilder("")
        Dim tdWidth As Integer = 60
        Dim tdBgcolor As String = "#0070C0"
        ' Indexing the first order fails if Trade.Orders is empty, so callers must pass a trade
        ' with at least one order.
        Dim firstOrder As TOP.Domain.Order = Trade.Orders(0)

        sb.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt } table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        sb.Append("<body>")
        sb.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "交易店铺"))
        ' Free-text values from the trade and rating pass through HtmlEncode, so characters such
        ' as "<" or "&" show as text instead of breaking the table.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.Title)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "买家昵称"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(TradeRate.Nick)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品标题"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(TradeRate.ItemTitle)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品数量"))
        ' Num and Price are inserted through String.Format's default formatting, without encoding,
        ' and come only from the first order even when the trade has several.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", firstOrder.Num))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品单价"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", firstOrder.Price))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "交易日期"))
        ' Created is parsed with ParseTaoBaoTime before formatting, unlike the SMS, which prints
        ' the raw value.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", TOP.Util.Helper.ParseTaoBaoTime(Trade.Created).ToString("yy年M月d日H时m分")))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "评价结果"))
        ' The result code goes through RateResult, so an unrecognised code shows as the unknown
        ' label rather than as the raw code.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", RateResult(TradeRate.Result)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "评价内容"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(TradeRate.Content)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "签收人"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.ReceiverName)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "签收人手机"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.ReceiverMobile)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "签收人固话"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.ReceiverPhone)))

        sb.Append("</table>")
        sb.Append("</body></html>")
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Recipients, HTML flag, body and subject are set on a new MailMessage. If EmailRecipient has
    ''' no lines, To stays empty.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Trade As TOP.Domain.Trade, _
                                         ByVal TradeRate As TOP.Domain.TradeRate) As System.Net.Mail.MailMessage

        ' Computed before the mail is built because the subject needs the display text.
        Dim strResult As String = RateResult(TradeRate.Result)

        Dim email As New MailMessage
        For Each dest As MailAddress In MailRecipients()
            email.To.Add(dest)
        Next

        email.IsBodyHtml = True
        email.Body = BuildMailBody(Account, Trade, TradeRate)
        ' For a Trade.Title of "T1" and a Result of "bad", the subject is "T1 - 买家差评", even though
        ' this class is the good-rating alert.
        email.Subject = String.Format("{0} - 买家{1}", Trade.Title, strResult)
        Return email

    End Function

    ''' <summary>
    ''' A plain-text version with fewer, shorter labels than the mail, and without HTML encoding.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                       ByVal Trade As TOP.Domain.Trade, _
                                       ByVal TradeRate As TOP.Domain.TradeRate) As String

        ' The builder is seeded with a fixed heading and a newline, so the heading always precedes
        ' the rows; Message is not included.
        Dim sb As New StringBuilder("短信通知" & vbNewLine)
        Dim firstOrder As TOP.Domain.Order = Nothing
        Dim strResult As String = Nothing

        firstOrder = Trade.Orders(0)
        strResult = RateResult(TradeRate.Result)

        sb.AppendLine(String.Format("买家：{0}", TradeRate.Nick))
        sb.AppendLine(String.Format("商品：{0}", TradeRate.ItemTitle))
        sb.AppendLine(String.Format("数量：{0}", firstOrder.Num))
        sb.AppendLine(String.Format("单价：{0}", firstOrder.Price))
        ' Trade.Created is printed as stored, without ParseTaoBaoTime, so its text can differ from
        ' the mail's date row.
        sb.AppendLine(String.Format("交易：{0}", Trade.Created))
        sb.AppendLine(String.Format("评价：{0}", strResult))
        sb.AppendLine(String.Format("签收：{0}", Trade.ReceiverName))
        sb.AppendLine(String.Format("手机：{0}", Trade.ReceiverMobile))
        ' Append instead of AppendLine, so the SMS has no trailing newline, unlike the item and
        ' refund SMS texts.
        sb.Append(String.Format("固话：{0}", Trade.ReceiverPhone))
        Return sb.ToString

    End Function

End Class

''' <summary>
''' Alert for a neutral rating, with the same mail and SMS layout as RateGood; only the constructor
''' values differ.
''' </summary>
<Serializable()> _
Public Class RateNeutral
    Inherits NotifyRateBase

    ''' <summary>
    ''' Sets the neutral event type and Message; deserialization restores these values through this
    ''' constructor.
    ''' </summary>
    Sub New()
        m_EventType = NotifyMessage.EVENT_TYPE.RateNeutral
        Message = "买家给出中评"
    End Sub

    ''' <summary>
    ''' Same rows and HTML encoding as RateGood's mail body; a change to the table layout must be
    ''' repeated in all three rating classes.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, _
                                   ByVal Trade As TOP.Domain.Trade, _
                                   ByVal TradeRate As TOP.Domain.TradeRate) As String
        Dim sb As New StringBuilder("")
        Dim tdWidth As Integer = 60
        Dim tdBgcolor As String = "#0070C0"
        ' The trade must contain at least one order for this line to succeed.
        Dim firstOrder As TOP.Domain.Order = Trade.Orders(0)

        sb.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt } table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        sb.Append("<body>")
        sb.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "交易店铺"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.Title)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "买家昵称"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(TradeRate.Nick)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品标题"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(TradeRate.ItemTitle)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品数量"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", firstOrder.Num))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品单价"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", firstOrder.Price))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "交易日期"))
        ' The trade's creation time goes through the same parse and format as the other mail date
        ' rows.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", TOP.Util.Helper.ParseTaoBaoTime(Trade.Created).ToString("yy年M月d日H时m分")))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "评价结果"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", RateResult(TradeRate.Result)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "评价内容"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(TradeRate.Content)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "签收人"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.ReceiverName)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "签收人手机"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.ReceiverMobile)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "签收人固话"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.ReceiverPhone)))

        sb.Append("</table>")
        sb.Append("</body></html>")
        Return sb.ToString

    End Function

    ''' <summary>
    ''' The subject comes from TradeRate.Result, not from this class's Message, so it names whatever
    ''' the rating actually says.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Trade As TOP.Domain.Trade, _
                                         ByVal TradeRate As TOP.Domain.TradeRate) As System.Net.Mail.MailMessage


        Dim strResult As String = RateResult(TradeRate.Result)

        Dim email As New MailMessage
        For Each dest As MailAddress In MailRecipients()
            email.To.Add(dest)
        Next

        email.IsBodyHtml = True
        email.Body = BuildMailBody(Account, Trade, TradeRate)
        email.Subject = String.Format("{0} - 买家{1}", Trade.Title, strResult)
        Return email

    End Function

    ''' <summary>
    ''' The first order supplies the quantity and price, and the creation time is left unparsed, as
    ''' in the other two rating SMS builders.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                       ByVal Trade As TOP.Domain.Trade, _
                                       ByVal TradeRate As TOP.Domain.TradeRate) As String

        Dim sb As New StringBuilder("短信通知" & vbNewLine)
        Dim firstOrder As TOP.Domain.Order = Nothing
        Dim strResult As String = Nothing

        firstOrder = Trade.Orders(0)
        strResult = RateResult(TradeRate.Result)

        sb.AppendLine(String.Format("买家：{0}", TradeRate.Nick))
        sb.AppendLine(String.Format("商品：{0}", TradeRate.ItemTitle))
        sb.AppendLine(String.Format("数量：{0}", firstOrder.Num))
        sb.AppendLine(String.Format("单价：{0}", firstOrder.Price))
        sb.AppendLine(String.Format("交易：{0}", Trade.Created))
        sb.AppendLine(String.Format("评价：{0}", strResult))
        sb.AppendLine(String.Format("签收：{0}", Trade.ReceiverName))
        sb.AppendLine(String.Format("手机：{0}", Trade.ReceiverMobile))
        ' The last row has no trailing newline.
        sb.Append(String.Format("固话：{0}", Trade.ReceiverPhone))
        Return sb.ToString

    End Function

End Class

''' <summary>
''' Alert for a bad rating, laid out like the other two rating alerts.
''' </summary>
<Serializable()> _
Public Class RateBad
    Inherits NotifyRateBase

    ''' <summary>
    ''' EventType and Message are the only things that set this class apart from RateGood and
    ''' RateNeutral.
    ''' </summary>
    Sub New()
        m_EventType = NotifyMessage.EVENT_TYPE.RateBad
        Message = "买家给出差评"
    End Sub

    ''' <summary>
    ''' Builds the same eleven-row table; ReceiverName, ReceiverMobile and ReceiverPhone are
    ''' HTML-encoded like the other text fields.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, _
                                   ByVal Trade As TOP.Domain.Trade, _
                                   ByVal TradeRate As TOP.Domain.TradeRate) As String
        Dim sb As New StringBuilder("")
        Dim tdWidth As Integer = 60
        Dim tdBgcolor As String = "#0070C0"
        ' Fails when Trade.Orders is empty.
        Dim firstOrder As TOP.Domain.Order = Trade.Orders(0)

        sb.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt } table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        sb.Append("<body>")
        sb.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "交易店铺"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.Title)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "买家昵称"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(TradeRate.Nick)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品标题"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(TradeRate.ItemTitle)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品数量"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", firstOrder.Num))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品单价"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", firstOrder.Price))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "交易日期"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", TOP.Util.Helper.ParseTaoBaoTime(Trade.Created).ToString("yy年M月d日H时m分")))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "评价结果"))
        ' An unrecognised result code shows as the unknown label here and in the subject.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", RateResult(TradeRate.Result)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "评价内容"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(TradeRate.Content)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "签收人"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.ReceiverName)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "签收人手机"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.ReceiverMobile)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "签收人固话"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Trade.ReceiverPhone)))

        sb.Append("</table>")
        sb.Append("</body></html>")
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Builds the mail from the shared recipient list and the private body, with the subject taken
    ''' from RateResult.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, _
                                         ByVal Trade As TOP.Domain.Trade, _
                                         ByVal TradeRate As TOP.Domain.TradeRate) As System.Net.Mail.MailMessage


        Dim strResult As String = RateResult(TradeRate.Result)

        Dim email As New MailMessage
        For Each dest As MailAddress In MailRecipients()
            email.To.Add(dest)
        Next

        email.IsBodyHtml = True
        email.Body = BuildMailBody(Account, Trade, TradeRate)
        email.Subject = String.Format("{0} - 买家{1}", Trade.Title, strResult)
        Return email

    End Function

    ''' <summary>
    ''' Nine labelled lines after the fixed heading; values are inserted as they are, with no
    ''' encoding or date parsing.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, _
                                       ByVal Trade As TOP.Domain.Trade, _
                                       ByVal TradeRate As TOP.Domain.TradeRate) As String

        Dim sb As New StringBuilder("短信通知" & vbNewLine)
        Dim firstOrder As TOP.Domain.Order = Nothing
        Dim strResult As String = Nothing

        firstOrder = Trade.Orders(0)
        strResult = RateResult(TradeRate.Result)

        sb.AppendLine(String.Format("买家：{0}", TradeRate.Nick))
        sb.AppendLine(String.Format("商品：{0}", TradeRate.ItemTitle))
        sb.AppendLine(String.Format("数量：{0}", firstOrder.Num))
        sb.AppendLine(String.Format("单价：{0}", firstOrder.Price))
        sb.AppendLine(String.Format("交易：{0}", Trade.Created))
        sb.AppendLine(String.Format("评价：{0}", strResult))
        sb.AppendLine(String.Format("签收：{0}", Trade.ReceiverName))
        sb.AppendLine(String.Format("手机：{0}", Trade.ReceiverMobile))
        sb.Append(String.Format("固话：{0}", Trade.ReceiverPhone))
        ' The returned text ends at the phone number, with no newline.
        Return sb.ToString

    End Function

End Class
