''' <summary>
''' Builds the buyer-paid alert for a sample trade and prints its SMS text and mail subject.
''' </summary>
Module Program
    Sub Main()
        Dim Shop As New Account With {.UserNick = "我的小店"}
        Dim Trade As New Trade With {.Title = "我的小店", .BuyerNick = "买家甲", .PayTime = "2026-12-15 10:20:30", .Payment = "218.00"}
        Trade.Orders.Add(New Order With {.Title = "羊毛衫", .Num = 2, .Price = "99.00"})
        Trade.Orders.Add(New Order With {.Title = "围巾", .Num = 1, .Price = "20.00"})
        Dim Alert As New TradeBuyerPay With {.EmailRecipient = "owner@shop.example"}

        Console.Write(Alert.BuildSMS(Shop, Trade))
        Console.WriteLine("Mail subject: " & Alert.BuildEmail(Shop, Trade).Subject)
    End Sub
End Module
