' Provides two concrete refund alerts that render a Refund record for the shop owner. Each
' constructor fixes EventType and Message, BuildEmail wraps the private BuildMailBody in a
' MailMessage addressed through MailRecipients, and BuildSMS writes a shorter plain-text summary.
' The status rows rely on GoodStatus and RefundStatus from NotifyRefundBase to turn codes into
' display text. Subjects and SMS headings use fixed text rather than Message.
Imports System.Text
Imports System.Net.Mail
Imports System.Xml.Serialization

''' <summary>
''' Alert raised when a buyer changes a refund agreement; all of its formatting is self-contained
''' apart from the inherited status helpers and MailRecipients.
''' </summary>
<Serializable()> _
Public Class RefundBuyerModifyAgreement
    Inherits NotifyRefundBase

    ''' <summary>
    ''' Gives EventType and Message their values; XML loading relies on this, because neither
    ''' property is serialized.
    ''' </summary>
    Sub New()
        m_EventType = NotifyMessage.EVENT_TYPE.RefundBuyerModifyAgreement
        Message = "买家修改退款协议"
    End Sub

#Region "HTML Formatted Output"
    ''' <summary>
    ''' Builds a nine-row HTML table from the account and the refund. Text fields are HTML-encoded,
    ''' while Num and the translated status strings are inserted as they are.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, ByVal Refund As TOP.Domain.Refund) As String
        Dim sb As New StringBuilder("")
        Dim tdWidth As Integer = 60
        Dim tdBgcolor As String = "#0070C0"

        sb.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt } table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        sb.Append("<body>")
        sb.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "交易店铺"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Account.UserNick)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "买家昵称"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Refund.BuyerNick)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "创建日期"))
        ' The refund's creation time is parsed with ParseTaoBaoTime and printed as year, month,
        ' day, hour and minute with Chinese unit markers.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", TOP.Util.Helper.ParseTaoBaoTime(Refund.Created).ToString("yy年M月d日H时m分")))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品标题"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Refund.Title)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品数量"))
        ' The quantity is formatted by String.Format and needs no encoding.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", Refund.Num))

        ' 退款原因 退款说明
        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "退款原因"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Refund.Reason)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "退款说明"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Refund.Desc)))

        ' 货物状态
        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "货物状态"))
        ' An unrecognised goods code shows as the unknown-goods-status label, not as the raw code.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", GoodStatus(Refund.GoodStatus)))

        ' 退款状态
        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "退款状态"))
        ' Five refund state codes are recognised; any other code shows as the
        ' unknown-refund-status label.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", RefundStatus(Refund.Status)))

        sb.Append("</table>")
        sb.Append("</body></html>")
        Return sb.ToString
    End Function
#End Region

#Region "Overrides functions"
    ''' <summary>
    ''' Adds every parsed recipient, marks the body as HTML and sets a subject built from the
    ''' account's nick and fixed text.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, ByVal Refund As TOP.Domain.Refund) As MailMessage

        Dim email As New MailMessage
        For Each dest As MailAddress In MailRecipients()
            email.To.Add(dest)
        Next

        email.IsBodyHtml = True
        email.Body = BuildMailBody(Account, Refund)
        ' For a UserNick of "shop1", the subject is "shop1 - 买家修改退款申请", independent of Message.
        email.Subject = String.Format("{0} - 买家修改退款申请", Account.UserNick)
        Return email

    End Function

    ''' <summary>
    ''' A plain-text summary without the goods and refund status rows, and without HTML encoding.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, ByVal Refund As TOP.Domain.Refund) As String
        Dim sb As New StringBuilder()

        sb.AppendLine("买家修改退款申请")
        sb.AppendLine(String.Format("交易店铺：{0}", Account.UserNick))
        sb.AppendLine(String.Format("买家昵称：{0}", Refund.BuyerNick))
        sb.AppendLine(String.Format("创建日期：{0}", TOP.Util.Helper.ParseTaoBaoTime(Refund.Created).ToString("yy年M月d日H时m分")))
        ' Title and quantity share one line, with the quantity in brackets after the title.
        sb.AppendLine(String.Format("商品标题：{0}，【数量：{1}】", Refund.Title, Refund.Num))
        sb.AppendLine(String.Format("退款原因：{0}", Refund.Reason))
        sb.AppendLine(String.Format("退款说明：{0}", Refund.Desc))

        ' Every line is added with AppendLine, so the text ends with a newline.
        Return sb.ToString
    End Function

#End Region


End Class

''' <summary>
''' Alert raised when a buyer returns goods; its mail table and SMS match RefundBuyerModifyAgreement
''' apart from the headings.
''' </summary>
<Serializable()> _
Public Class RefundBuyerReturnGoods
    Inherits NotifyRefundBase

    ''' <summary>
    ''' Sets the returned-goods event type and its Message.
    ''' </summary>
    Sub New()
        m_EventType = NotifyMessage.EVENT_TYPE.RefundBuyerReturnGoods
        Message = "买家退货"
    End Sub

#Region "HTML Formatted Output"
    ''' <summary>
    ''' Same nine rows as the other refund alert, so a layout change must be repeated in both
    ''' classes.
    ''' </summary>
    Private Function BuildMailBody(ByVal Account As Account, ByVal Refund As TOP.Domain.Refund) As String
        Dim sb As New StringBuilder("")
        Dim tdWidth As Integer = 60
        Dim tdBgcolor As String = "#0070C0"

        sb.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt } table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        sb.Append("<body>")
        sb.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "交易店铺"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Account.UserNick)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "买家昵称"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Refund.BuyerNick)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "创建日期"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", TOP.Util.Helper.ParseTaoBaoTime(Refund.Created).ToString("yy年M月d日H时m分")))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品标题"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Refund.Title)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "商品数量"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", Refund.Num))

        ' 退款原因 退款说明
        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "退款原因"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Refund.Reason)))

        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "退款说明"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", System.Net.WebUtility.HtmlEncode(Refund.Desc)))

        ' 货物状态
        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "货物状态"))
        ' The goods status passes through GoodStatus; for this event a refund would typically
        ' carry the returned-goods code, but any code is accepted.
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", GoodStatus(Refund.GoodStatus)))

        ' 退款状态
        sb.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", tdWidth, tdBgcolor, "退款状态"))
        sb.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", RefundStatus(Refund.Status)))

        sb.Append("</table>")
        sb.Append("</body></html>")
        Return sb.ToString
    End Function
#End Region


#Region "Overrides functions"
    ''' <summary>
    ''' Recipients come from MailRecipients, and a malformed address line makes this call throw
    ''' before the body is built.
    ''' </summary>
    Public Overrides Function BuildEmail(ByVal Account As Account, ByVal Refund As TOP.Domain.Refund) As MailMessage

        Dim email As New MailMessage
        For Each dest As MailAddress In MailRecipients()
            email.To.Add(dest)
        Next

        email.IsBodyHtml = True
        email.Body = BuildMailBody(Account, Refund)
        ' The subject is the account nick followed by fixed returned-goods text.
        email.Subject = String.Format("{0} - 买家退货", Account.UserNick)
        Return email

    End Function

    ''' <summary>
    ''' The fixed heading line is followed by shop, buyer, date, title with quantity, reason and
    ''' description.
    ''' </summary>
    Public Overrides Function BuildSMS(ByVal Account As Account, ByVal Refund As TOP.Domain.Refund) As String
        Dim sb As New StringBuilder()

        sb.AppendLine("买家退货")
        sb.AppendLine(String.Format("交易店铺：{0}", Account.UserNick))
        sb.AppendLine(String.Format("买家昵称：{0}", Refund.BuyerNick))
        sb.AppendLine(String.Format("创建日期：{0}", TOP.Util.Helper.ParseTaoBaoTime(Refund.Created).ToString("yy年M月d日H时m分")))
        sb.AppendLine(String.Format("商品标题：{0}，【数量：{1}】", Refund.Title, Refund.Num))
        sb.AppendLine(String.Format("退款原因：{0}", Refund.Reason))
        sb.AppendLine(String.Format("退款说明：{0}", Refund.Desc))

        ' The result ends with a trailing newline from the last AppendLine.
        Return sb.ToString
    End Function
#End Region


End Class
