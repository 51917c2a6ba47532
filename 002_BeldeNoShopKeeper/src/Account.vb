''' <summary>
''' The shop's account on the trading platform; the alerts read its nick.
''' </summary>
Public Class Account
    Public Property UserNick As String
End Class
