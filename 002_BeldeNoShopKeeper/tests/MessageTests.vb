''' <summary>
''' Checks the pipe messages both ways. A ShopGuardianMessage turned into bytes by Serialize and
''' read back by PipeMessageBase.Deserialize keeps each field the test sets. Bytes of one message
''' kind read as another throw. ToString gives one comma-separated log line. Expected lines are
''' built from each message's own Time, so no clock is fixed.
''' </summary>
Public Class MessageTests
    <Fact>
    Public Sub MessageComesBackWholeFromXml()
        Dim Sent As New ShopGuardianMessage("小店") With {.Tid = 9007199254740993, .BuyerNick = "买家甲", .Value = "128.5", .Num = 3,
                                                         .TradeCreated = New Date(2026, 12, 1, 8, 30, 0), .Reason = "差评师", .Action = "关闭交易"}

        Dim Received = PipeMessageBase.Deserialize(Of ShopGuardianMessage)(Sent.Serialize())

        Assert.Equal(Sent.Time, Received.Time)
        Assert.Equal("小店", Received.UserNick)
        ' 9007199254740993 is 2^53 + 1, which a Double cannot hold; passing through a Double would
        ' give back 9007199254740992, so this equality shows Tid was not carried as one.
        Assert.Equal(9007199254740993, Received.Tid)
        Assert.Equal("买家甲", Received.BuyerNick)
        Assert.Equal("128.5", Received.Value)
        Assert.Equal(3, Received.Num)
        Assert.Equal(New Date(2026, 12, 1, 8, 30, 0), Received.TradeCreated)
        Assert.Equal("差评师", Received.Reason)
        Assert.Equal("关闭交易", Received.Action)
    End Sub

    <Fact>
    Public Sub WrongTypeThrows()
        Dim Bytes = New ShelfMessage("小店").Serialize()

        Assert.Throws(Of InvalidOperationException)(Function() PipeMessageBase.Deserialize(Of ShowcaseMessage)(Bytes))
    End Sub

    <Fact>
    Public Sub LogLines()
        Dim Shelf As New ShelfMessage("小店") With {.ItemTitle = "羊毛衫", .Action = "Add", .Result = ShelfMessage.SHELF_RESULT.FAIL, .ErrText = "超时"}
        Dim Showcase As New ShowcaseMessage("小店") With {.ItemTitle = "围巾", .Action = "Remove", .Success = True}
        Dim Slow As New SlowMovingMessage("小店") With {.ItemTitle = "手套", .LastProcess = New Date(2026, 11, 2), .Action = "Relist", .Success = False, .ErrText = "库存不足"}

        ' The log line is Time, nick, item, action, the result enum's name and the error text;
        ' with no ErrText set, as for Showcase, the line ends in an empty field after the last
        ' comma.
        Assert.Equal(Shelf.Time.ToString() & ",小店,羊毛衫,Add,FAIL,超时", Shelf.ToString())
        Assert.Equal(Showcase.Time.ToString() & ",小店,围巾,Remove,True,", Showcase.ToString())
        Assert.Equal(Slow.Time.ToString() & ",小店,手套," & New Date(2026, 11, 2).ToString() & ",Relist,False,库存不足", Slow.ToString())
    End Sub
End Class
