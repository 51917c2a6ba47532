''' <summary>
''' The program's stored passwords are SymmCrypto (Rijndael) Encrypting text under one fixed key.
''' </summary>
Public Class MySetting
    Public Const PasswordKey As String = "BeldeNo.ShopKeeper.Password"

    ''' <summary>
    ''' The clear text of a stored password, or "" where it does not decrypt.
    ''' </summary>
    Public Shared Function ClearText(ByVal CypherText As String) As String
        Return New SymmCrypto(SymmCrypto.SymmProvEnum.Rijndael).Decrypting(CypherText, PasswordKey)
    End Function
End Class
