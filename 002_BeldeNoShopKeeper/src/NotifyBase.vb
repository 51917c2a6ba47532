' Holds the alert settings that every notification type shares: whether to send SMS and email, the
' recipient strings for each, an event type and a Message text. Four abstract families derive from
' it, one for each source record (trade, item, rating and refund). Each family declares BuildEmail
' and BuildSMS, which take an Account plus that record, and the item, rating and refund families
' add protected formatters. The concrete classes shown set m_EventType and Message in their
' constructors and build recipients through MailRecipients. XmlSerializer skips Message and the
' read-only EventType, so on load both come back from the subclass constructor.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports System.Xml.Serialization

Imports BeldeNo.TOP


<Serializable()> _
Public MustInherit Class NotifyBase

#Region "Public Properties"
    Public Property NeedSMS() As Boolean
        Get
            Return m_NeedSMS
        End Get
        Set(ByVal value As Boolean)
            m_NeedSMS = value
        End Set
    End Property

    Public Property NeedEmail() As Boolean
        Get
            Return m_NeedEmail
        End Get
        Set(ByVal value As Boolean)
            m_NeedEmail = value
        End Set
    End Property

    ''' <summary>
    ''' Kept exactly as assigned; unlike EmailRecipient, nothing in this class parses or splits it.
    ''' </summary>
    Public Property SMSRecipient() As String
        Get
            Return m_SMSRecipient
        End Get
        Set(ByVal value As String)
            m_SMSRecipient = value
        End Set
    End Property

    ''' <summary>
    ''' Expected to hold one address per line, which MailRecipients splits apart. It must not be
    ''' Nothing when a mail is built, because Regex.Matches rejects a null input.
    ''' </summary>
    Public Property EmailRecipient() As String
        Get
            Return m_EmailRecipient
        End Get
        Set(ByVal value As String)
            m_EmailRecipient = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer writes only read-write properties, so this value is never persisted and is
    ''' fixed by whichever subclass constructor ran.
    ''' </summary>
    Public ReadOnly Property EventType() As NotifyMessage.EVENT_TYPE
        Get
            Return m_EventType
        End Get
    End Property

    ''' <summary>
    ''' Excluded from XML so a stored configuration cannot override the text that each subclass
    ''' constructor assigns.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Message() As String
        Get
            Return m_Message
        End Get
        Set(ByVal value As String)
            m_Message = value
        End Set
    End Property
#End Region

#Region "Construtors"
    ''' <summary>
    ''' Empty strings rather than Nothing let MailRecipients return an empty list on a fresh object
    ''' instead of throwing.
    ''' </summary>
    Public Sub New()
        NeedEmail = False
        NeedSMS = False
        SMSRecipient = ""
        EmailRecipient = ""
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' MemberwiseClone copies every field, including m_EventType and any subclass fields. The base
    ''' fields are Booleans, strings and an enum, so changing the copy's settings leaves the
    ''' original untouched.
    ''' </summary>
    Public Function ShallowCopy() As NotifyBase
        Return Me.MemberwiseClone
    End Function

    Public Function DeepCopy() As NotifyBase
        Dim copy As NotifyBase = Me.MemberwiseClone()
        Return copy
    End Function
#End Region


#Region "Protected and Private Methods"
    ''' <summary>
    ''' Turns the multi-line EmailRecipient into MailAddress objects, one per non-blank line, in
    ''' their original order.
    ''' </summary>
    Protected Function MailRecipients() As List(Of MailAddress)
        Dim ret As New List(Of MailAddress)
        Dim matches As MatchCollection = Regex.Matches(EmailRecipient, "^[\w\W]+?$", RegexOptions.Multiline)
        Dim strEmail As String
        For Each m As Match In matches
            strEmail = m.Value.Trim
            ' Whitespace-only lines trim to "" and are skipped. Any other line goes whole to
            ' MailAddress, which throws FormatException on a malformed address, so one bad line
            ' stops the whole mail.
            If strEmail <> "" Then
                ret.Add(New MailAddress(strEmail))
            End If
        Next
        Return ret
    End Function

#End Region

#Region "Private Variables"
    Private m_NeedSMS As Boolean
    Private m_NeedEmail As Boolean
    Private m_SMSRecipient As String
    Private m_EmailRecipient As String
    ''' <summary>
    ''' Protected so subclass constructors can set it while EventType stays read-only to everyone
    ''' else.
    ''' </summary>
    Protected m_EventType As NotifyMessage.EVENT_TYPE
    Private m_Message As String

#End Region

End Class

''' <summary>
''' Only a contract for trade alerts, with no shared formatting; the Protected constructor lets only
''' subclasses create it.
''' </summary>
<Serializable()> _
Public MustInherit Class NotifyTradeBase
    Inherits NotifyBase
    ' 这种东西必须继承！
    Public MustOverride Function BuildEmail(ByVal Account As Account, ByVal Trade As TOP.Domain.Trade) As System.Net.Mail.MailMessage
    Public MustOverride Function BuildSMS(ByVal Account As Account, ByVal Trade As TOP.Domain.Trade) As String

    Protected Sub New()
    End Sub
End Class

''' <summary>
''' Besides the abstract contract, it supplies BuildItemEmail and BuildItemSMS, which a subclass can
''' return directly from its overrides.
''' </summary>
<Serializable()> _
Public MustInherit Class NotifyItemBase
    Inherits NotifyBase
    ' 这种东西必须继承！
    Public MustOverride Function BuildEmail(ByVal Account As Account, ByVal Item As TOP.Domain.NotifyItem) As System.Net.Mail.MailMessage
    Public MustOverride Function BuildSMS(ByVal Account As Account, ByVal Item As TOP.Domain.NotifyItem) As String

    Protected Sub New()
    End Sub

#Region "Format the output"
    ''' <summary>
    ''' The mail of every item alert: the refund alerts' table with the shop, the item's title,
    ''' quantity and modified date, and Message as the subject's heading.
    ''' </summary>
    Protected Function BuildItemEmail(ByVal Account As Account, ByVal Item As TOP.Domain.NotifyItem) As MailMessage
        Dim body As New Text.StringBuilder("")
        ' Every label cell gets this width and background, with white bold text, so the labels
        ' form a uniform left column.
        Dim LEFT_WIDTH As Integer = 60
        Dim LEFT_BACKCOLOR As String = "#0070C0"

        body.Append("<html><head><style><!--body{ font-family: Tahoma; font-size: 10pt }" & _
                    " table{ font-family: Tahoma; font-size: 10pt }--></style></head>")
        body.Append("<body>")
        body.Append("<table border=""0"" width=""100%""  cellpadding=2 cellspacing=2>")

        ' Each row is a label cell from the shared pattern followed by a light-cyan value cell;
        ' here the value is the account's nick.
        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", LEFT_WIDTH, LEFT_BACKCOLOR, "交易店铺"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", Account.UserNick))

        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", LEFT_WIDTH, LEFT_BACKCOLOR, "商品标题"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", Item.Title))

        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", LEFT_WIDTH, LEFT_BACKCOLOR, "商品数量"))
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", Item.Num))

        body.Append(String.Format("<tr><td width={0} bgcolor=""{1}""><b><font color=""#FFFFFF"">{2}</font></b></td>", LEFT_WIDTH, LEFT_BACKCOLOR, "修改日期"))
        ' The modified time is parsed by ParseTaoBaoTime and printed as a two-digit year with
        ' unpadded month, day, hour and minute, each followed by its Chinese unit.
        body.Append(String.Format("<td bgColor=""#ccffff"">{0}</td></tr>", TOP.Util.Helper.ParseTaoBaoTime(Item.Modified).ToString("yy年M月d日H时m分")))

        body.Append("</table>")
        body.Append("</body></html>")

        Dim Mail As New MailMessage
        ' If EmailRecipient is empty, the mail is returned with no To addresses.
        For Each recipient In MailRecipients()
            Mail.To.Add(recipient)
        Next
        Mail.IsBodyHtml = True
        Mail.Body = body.ToString
        ' With a UserNick of "shop1", the subject is "shop1 - " followed by the subclass's
        ' Message.
        Mail.Subject = String.Format("{0} - {1}", Account.UserNick, Message)
        Return Mail
    End Function

    ''' <summary>
    ''' Message as the heading, then a line a row of the mail's table.
    ''' </summary>
    Protected Function BuildItemSMS(ByVal Account As Account, ByVal Item As TOP.Domain.NotifyItem) As String
        Dim SMS As New Text.StringBuilder()

        ' Message comes first, then one line per mail row with the same date format. Because
        ' AppendLine is used, the text ends with a newline.
        SMS.AppendLine(Message)
        SMS.AppendLine(String.Format("交易店铺：{0}", Account.UserNick))
        SMS.AppendLine(String.Format("商品标题：{0}", Item.Title))
        SMS.AppendLine(String.Format("商品数量：{0}", Item.Num))
        SMS.AppendLine(String.Format("修改日期：{0}", TOP.Util.Helper.ParseTaoBaoTime(Item.Modified).ToString("yy年M月d日H时m分")))
        Return SMS.ToString()
    End Function
#End Region
End Class

''' <summary>
''' Rating alerts take both the trade and its rating; RateResult turns the rating's result code into
''' display text.
''' </summary>
<Serializable()> _
Public MustInherit Class NotifyRateBase
    Inherits NotifyBase
    ' 这种东西必须继承！
    Public MustOverride Function BuildEmail(ByVal Account As Account, _
                                            ByVal Trade As TOP.Domain.Trade, _
                                            ByVal TradeRate As TOP.Domain.TradeRate) As System.Net.Mail.MailMessage

    Public MustOverride Function BuildSMS(ByVal Account As Account, _
                                          ByVal Trade As TOP.Domain.Trade, _
                                          ByVal TradeRate As TOP.Domain.TradeRate) As String

    Protected Sub New()
    End Sub
#Region "Formate output"
    ''' <summary>
    ''' Maps "good", "bad" and "neutral" to their Chinese labels. Any other value, including
    ''' different casing, yields the unknown label.
    ''' </summary>
    Protected Function RateResult(ByVal Result As String) As String
        ' 转换文字
        Dim resultText As String = "未知"
        Select Case Result
            Case "good"
                resultText = "好评"
            Case "bad"
                resultText = "差评"
            Case "neutral"
                resultText = "中评"
        End Select
        Return resultText
    End Function
#End Region
End Class

''' <summary>
''' Refund alerts get two code-to-text helpers, used by the concrete refund classes for the status
''' rows of the mail.
''' </summary>
<Serializable()> _
Public MustInherit Class NotifyRefundBase
    Inherits NotifyBase
    ' 这种东西必须继承！
    Public MustOverride Function BuildEmail(ByVal Account As Account, _
                                            ByVal Refund As TOP.Domain.Refund) As System.Net.Mail.MailMessage

    Public MustOverride Function BuildSMS(ByVal Account As Account, _
                                          ByVal Refund As TOP.Domain.Refund) As String

    Protected Sub New()
    End Sub

#Region "Format the output"
    ''' <summary>
    ''' Only the three listed goods codes are recognised; anything else yields the
    ''' unknown-goods-status label.
    ''' </summary>
    Protected Function GoodStatus(ByVal Status As String) As String
        Dim statusText As String = "未知货物状态"
        Select Case Status
            Case "BUYER_NOT_RECEIVED"
                statusText = "买家未收到货"
            Case "BUYER_RECEIVED"
                statusText = "买家已收到货"
            Case "BUYER_RETURNED_GOODS"
                statusText = "买家已退货"
        End Select
        Return statusText

    End Function

    ''' <summary>
    ''' Translates the five refund state codes; an unrecognised code yields the
    ''' unknown-refund-status label.
    ''' </summary>
    Protected Function RefundStatus(ByVal Status As String) As String
        Dim statusText As String = "未知退款状态"
        Select Case Status
            Case "WAIT_SELLER_AGREE"
                statusText = "买家申请退款，等待卖家同意"
            Case "WAIT_BUYER_RETURN_GOODS"
                statusText = "卖家同意退款，等待买家退货"
            Case "WAIT_SELLER_CONFIRM_GOODS"
                statusText = "买家已经退货，等待卖家收货"
            Case "CLOSED"
                statusText = "退款关闭"
            Case "SUCCESS"
                statusText = "退款成功"
        End Select
        Return statusText
    End Function
#End Region
End Class
