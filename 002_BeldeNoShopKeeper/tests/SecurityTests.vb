''' <summary>
''' Checks the crypto helpers: SMTP passwords read back as clear text, SymmCrypto for each provider,
''' RsaLib's signature check and one-time-key opening, licence validity in Right, and the SMS byte
''' count. Failures come back as values, not exceptions: a wrong key or bad Base64 gives "" from
''' Decrypting and False from Verify.
''' </summary>
Public Class SecurityTests
    <Fact>
    Public Sub SmtpPasswordIsClearText()
        Dim Stored = New SymmCrypto(SymmCrypto.SymmProvEnum.Rijndael).Encrypting("邮箱密码pw1", MySetting.PasswordKey)

        Assert.Equal("邮箱密码pw1", New SMTPConf With {.CypherPassword = Stored}.Password())
        ' A new SMTPConf with no CypherPassword is expected to give "" rather than throw.
        Assert.Equal("", New SMTPConf().Password())
    End Sub

    <Theory>
    <InlineData(SymmCrypto.SymmProvEnum.DES)>
    <InlineData(SymmCrypto.SymmProvEnum.RC2)>
    <InlineData(SymmCrypto.SymmProvEnum.Rijndael)>
    Public Sub SymmCryptoGivesTheTextBack(ByVal Provider As SymmCrypto.SymmProvEnum)
        Dim Crypto As New SymmCrypto(Provider)
        Dim Secret = Crypto.Encrypting("店主的秘密 text", "key one")

        Assert.NotEqual("店主的秘密 text", Secret)
        Assert.Equal("店主的秘密 text", Crypto.Decrypting(Secret, "key one"))
        ' A wrong key gives "" instead of an exception, as does input that is not Base64, so
        ' callers must read "" as failure.
        Assert.Equal("", Crypto.Decrypting(Secret, "key two"))
        Assert.Equal("", Crypto.Decrypting("not base64!", "key one"))
    End Sub

    <Fact>
    Public Sub RsaLibVerifiesAndOpensTheOneTimeKey()
        Using Signer = Security.Cryptography.RSA.Create(2048)
            Dim Rsa As New RsaLib With {.AllKeyXmlStr = Signer.ToXmlString(True)}
            ' The test plays the licence issuer. It encrypts the clear text under a one-time key,
            ' RSA-encrypts that key for the pair, and signs the Secret's UTF-8 bytes. RsaLib's
            ' Decrypt and Verify undo that path.
            Dim Secret = New SymmCrypto(SymmCrypto.SymmProvEnum.Rijndael).Encrypting("小店SMS_NOTIFY", "one-time")
            Dim OneTimeKey = Convert.ToBase64String(Signer.Encrypt(Text.Encoding.UTF8.GetBytes("one-time"), Security.Cryptography.RSAEncryptionPadding.Pkcs1))
            Dim Signature = Convert.ToBase64String(Signer.SignData(Text.Encoding.UTF8.GetBytes(Secret), Security.Cryptography.HashAlgorithmName.SHA1, Security.Cryptography.RSASignaturePadding.Pkcs1))

            Assert.True(Rsa.Verify(Signer.ToXmlString(False), Secret, Signature))
            Assert.False(Rsa.Verify(Signer.ToXmlString(False), Secret & "x", Signature))
            Assert.False(Rsa.Verify(Signer.ToXmlString(False), Secret, "not base64!"))
            ' A Nothing signature fails inside Verify and reads as False.
            Assert.False(Rsa.Verify(Signer.ToXmlString(False), Secret, Nothing))
            Assert.Equal("小店SMS_NOTIFY", Rsa.Decrypt(Secret, OneTimeKey))
        End Using
    End Sub

    <Fact>
    Public Sub LicenceSignedWithAnotherKeyIsInvalid()
        Dim Expiry As New Date(2027, 6, 30)
        Dim License As New Right With {.TaobaoAccount = "小店", .[Module] = Right.MODULE_TYPE.ULTIMATE, .Expiry = Expiry}
        Using Signer = Security.Cryptography.RSA.Create(2048)
            License.OneTimeKey = Convert.ToBase64String(Signer.Encrypt(Text.Encoding.UTF8.GetBytes("one-time"), Security.Cryptography.RSAEncryptionPadding.Pkcs1))
            License.Secret = New SymmCrypto(SymmCrypto.SymmProvEnum.Rijndael).Encrypting("小店ULTIMATE" & Expiry.ToString("yyyy年MM月dd日"), "one-time")
            License.Signature = Convert.ToBase64String(Signer.SignData(Text.Encoding.UTF8.GetBytes(License.Secret), Security.Cryptography.HashAlgorithmName.SHA1, Security.Cryptography.RSASignaturePadding.Pkcs1))
        End Using

        ' The licence is well formed but signed by a freshly made key pair, and it is expected to
        ' read 检测到无效授权, as is an empty Right.
        Assert.Equal("检测到无效授权", License.ToString(New Date(2027, 1, 1)))
        Assert.Equal("检测到无效授权", New Right().ToString(New Date(2027, 1, 1)))
    End Sub

    <Fact>
    Public Sub ExpiryComparesWithTheDayGiven()
        Dim License As New Right With {.Expiry = New Date(2027, 6, 30)}

        Assert.False(License.IsExpired(New Date(2027, 6, 30)))
        ' Expiry compares to the second: midnight of the expiry day is not expired, one second
        ' later is.
        Assert.True(License.IsExpired(New Date(2027, 6, 30, 0, 0, 1)))
        Assert.False(License.IsExpired(New Date(2026, 12, 15)))
    End Sub

    <Fact>
    Public Sub SmsLengthCountsDoubleByteAsTwo()
        ' 短信 counts 2 per character (4), a, b and 1 count 1 each (3), and the full-width comma
        ' counts 2: 4 + 3 + 2 = 9.
        Assert.Equal(9, Utility.GetByteCount("短信ab，1"))
    End Sub
End Class
