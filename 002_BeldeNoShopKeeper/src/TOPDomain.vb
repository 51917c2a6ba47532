' Stand-in for the trading platform's client library, which is not to be had here: its data
' classes with only the members the alerts read, and its time parser. Times and money come from
' the platform as text.
Namespace Global.BeldeNo.TOP.Domain
    Public Class Trade
        Public Property Title As String
        Public Property BuyerNick As String
        Public Property Created As String
        Public Property Modified As String
        Public Property PayTime As String
        Public Property TotalFee As String
        Public Property PostFee As String
        Public Property Payment As String
        Public Property ReceiverName As String
        Public Property ReceiverMobile As String
        Public Property ReceiverPhone As String
        Public Property Orders As New List(Of Order)
    End Class

    Public Class Order
        Public Property Title As String
        Public Property Num As Long
        Public Property Price As String
    End Class

    Public Class Refund
        Public Property BuyerNick As String
        Public Property Created As String
        Public Property Title As String
        Public Property Num As Long
        Public Property Reason As String
        Public Property Desc As String
        Public Property GoodStatus As String
        Public Property Status As String
    End Class

    Public Class TradeRate
        Public Property Nick As String
        Public Property ItemTitle As String
        Public Property Result As String
        Public Property Content As String
    End Class

    Public Class NotifyItem
        Public Property Title As String
        Public Property Num As Long
        Public Property Modified As String
    End Class
End Namespace

Namespace Global.BeldeNo.TOP.Util
    Public Class Helper
        ''' <summary>
        ''' Reads the platform's time text, yyyy-MM-dd HH:mm:ss.
        ''' </summary>
        Public Shared Function ParseTaoBaoTime(ByVal Time As String) As Date
            Return Date.ParseExact(Time, "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
