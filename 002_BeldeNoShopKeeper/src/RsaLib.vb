''' <summary>
''' RSA for the licence check: a signature checked against a public key, and a one-time key
''' opened with the key pair in AllKeyXmlStr.
''' </summary>
Public Class RsaLib
    Private m_AllKeyXmlStr As String

    ''' <summary>
    ''' RSA key XML with its private parts.
    ''' </summary>
    Public Property AllKeyXmlStr() As String
        Get
            Return m_AllKeyXmlStr
        End Get
        Set(ByVal value As String)
            m_AllKeyXmlStr = value
        End Set
    End Property

    ''' <summary>
    ''' PKCS#1 v1.5 signature with SHA-1 over the UTF-8 bytes of Data, Signature in Base64. A
    ''' signature that is missing, not Base64 or does not match gives False.
    ''' </summary>
    Public Function Verify(ByVal PublicKeyXml As String, ByVal Data As String, ByVal Signature As String) As Boolean
        Try
            Using Rsa As Security.Cryptography.RSA = Security.Cryptography.RSA.Create()
                Rsa.FromXmlString(PublicKeyXml)
                Return Rsa.VerifyData(Text.Encoding.UTF8.GetBytes(Data), Convert.FromBase64String(Signature), Security.Cryptography.HashAlgorithmName.SHA1, Security.Cryptography.RSASignaturePadding.Pkcs1)
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' RSA-decrypts the Base64 OneTimeKey with the private key in AllKeyXmlStr, and uses that text
    ''' as the key of SymmCrypto (Rijndael) Decrypting of Secret.
    ''' </summary>
    Public Function Decrypt(ByVal Secret As String, ByVal OneTimeKey As String) As String
        Using Rsa As Security.Cryptography.RSA = Security.Cryptography.RSA.Create()
            Rsa.FromXmlString(AllKeyXmlStr)
            Dim Key As String = Text.Encoding.UTF8.GetString(Rsa.Decrypt(Convert.FromBase64String(OneTimeKey), Security.Cryptography.RSAEncryptionPadding.Pkcs1))
            Return New SymmCrypto(SymmCrypto.SymmProvEnum.Rijndael).Decrypting(Secret, Key)
        End Using
    End Function
End Class
