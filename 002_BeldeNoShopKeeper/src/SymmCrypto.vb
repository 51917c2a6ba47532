''' <summary>
''' Encrypts and decrypts strings with a .NET symmetric algorithm, chosen by enum or passed in,
''' using a passphrase. The key and the IV both come from the MD5 hash of the passphrase's ASCII
''' bytes. GetLegalKey and GetLegalIV fit that hash to the algorithm's first legal key-size and
''' block-size ranges. Encrypting turns UTF-8 text into Base64 ciphertext and Decrypting reverses
''' it, so a round trip needs the same algorithm and passphrase. Both methods return "" on any
''' exception.
''' </summary>
Public Class SymmCrypto

  Private _CryptoService As Security.Cryptography.SymmetricAlgorithm

  Enum SymmProvEnum
    DES
    'RC2 is safer than DES, extendible key length
    RC2
    Rijndael
  End Enum

  ''' <summary>
  ''' A value outside the three enum cases leaves _CryptoService as Nothing. Every later Encrypting
  ''' or Decrypting call then fails inside its Try block and returns "".
  ''' </summary>
  Public Sub New(ByVal NetSelected As SymmProvEnum)

    Select Case NetSelected
      Case SymmProvEnum.DES
        _CryptoService = New Security.Cryptography.DESCryptoServiceProvider
      Case SymmProvEnum.RC2
        _CryptoService = New Security.Cryptography.RC2CryptoServiceProvider
      Case SymmProvEnum.Rijndael
        _CryptoService = New Security.Cryptography.RijndaelManaged
    End Select

  End Sub
  ''' <summary>
  ''' The given instance is used as it is. Its own Key and IV are never set, because the key and IV
  ''' are passed to CreateEncryptor and CreateDecryptor instead.
  ''' </summary>
  Public Sub New(ByVal ServiceProvider As Security.Cryptography.SymmetricAlgorithm)

    _CryptoService = ServiceProvider

  End Sub

  Private Function GetLegalKey(ByVal Key As String) As Byte()

    ' Encoding.ASCII turns each non-ASCII character into "?", so passphrases that differ only in
    ' such characters produce the same key.
    Dim TempKey() As Byte = System.Text.Encoding.ASCII.GetBytes(Key)
    Dim hmd5 As Security.Cryptography.MD5

    hmd5 = New Security.Cryptography.MD5CryptoServiceProvider
    TempKey = hmd5.ComputeHash(TempKey)

    If _CryptoService.LegalKeySizes.Length > 0 Then
      Dim lowestEnd As Integer
      Dim moreSize As Integer = _CryptoService.LegalKeySizes(0).MinSize

      ' Steps up from MinSize by SkipSize until the size reaches the 128-bit hash length or
      ' MaxSize. Rijndael (128 to 256, step 64) stays at 128 bits, giving a 16-byte key. RC2 (40
      ' to 128, step 8) climbs to 128. DES (64, step 0) exits at 64 and keeps the first 8 hash
      ' bytes.
      Do While (TempKey.Length * 8) > moreSize
        lowestEnd = moreSize
        moreSize += _CryptoService.LegalKeySizes(0).SkipSize
        If moreSize >= _CryptoService.LegalKeySizes(0).MaxSize Then Exit Do
      Loop

      Dim returnKey(CInt(moreSize / 8 - 1)) As Byte

      ' Copies hash bytes up to the key length. The filler &H16 is used only when the chosen size
      ' exceeds the 16-byte hash, which happens only if MinSize is above 128 bits.
      For i As Integer = 0 To returnKey.Length - 1
        If i < TempKey.Length Then
          returnKey(i) = TempKey(i)
        Else
          returnKey(i) = &H16
        End If
      Next

      Return returnKey
    Else
      ' If LegalKeySizes is empty, the raw 16-byte hash is used as the key.
      Return TempKey
    End If
  End Function

  Private Function GetLegalIV(ByVal Key As String) As Byte()
    Dim i As Integer
    Dim TempKey() As Byte = System.Text.Encoding.ASCII.GetBytes(Key)
    Dim hmd5 As Security.Cryptography.MD5

    hmd5 = New Security.Cryptography.MD5CryptoServiceProvider
    TempKey = hmd5.ComputeHash(TempKey)

    If _CryptoService.LegalBlockSizes.Length > 0 Then
      Dim lowestEnd As Integer
      Dim moreSize As Integer = _CryptoService.LegalBlockSizes(0).MinSize

      ' Runs the same search over block sizes. Rijndael's 128-bit block gives 16 bytes, and the
      ' 64-bit blocks of DES and RC2 give 8.
      Do While (TempKey.Length * 8) > moreSize
        lowestEnd = moreSize
        moreSize += _CryptoService.LegalBlockSizes(0).SkipSize
        If moreSize >= _CryptoService.LegalBlockSizes(0).MaxSize Then Exit Do
      Loop

      Dim returnKey(CInt(moreSize / 8 - 1)) As Byte
      For i = 0 To CInt(i < returnKey.Length - 1)
        If i < TempKey.Length Then
          returnKey(i) = TempKey(i)
        Else
          returnKey(i) = &H16
        End If
      Next
      Return returnKey
    Else
      Return TempKey
    End If
  End Function

  Public Function Encrypting(ByVal stringToEncrypt As String, ByVal Key As String) As String
    Try
      Dim _key() As Byte
      Dim _iv() As Byte
      _key = GetLegalKey(Key)
      _iv = GetLegalIV(Key)
      Dim stringToEncryptBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(stringToEncrypt)
      Dim ms As New IO.MemoryStream()
      ' The CryptoStream writes ciphertext into ms. FlushFinalBlock pads and writes the last
      ' block; without it, ms.ToArray would be missing that block.
      Dim cs As New Security.Cryptography.CryptoStream(ms, _CryptoService.CreateEncryptor(_key, _iv), Security.Cryptography.CryptoStreamMode.Write)
      cs.Write(stringToEncryptBytes, 0, stringToEncryptBytes.Length)
      cs.FlushFinalBlock()
      Return Convert.ToBase64String(ms.ToArray())
    Catch ex As Exception
      Return ""
    End Try
  End Function

  Public Function Decrypting(ByVal stringToDecrypt As String, ByVal Key As String) As String
    Try
      Dim _key() As Byte
      Dim _iv() As Byte
      _key = GetLegalKey(Key)
      _iv = GetLegalIV(Key)
      Dim stringToDecryptBytes(stringToDecrypt.Length) As Byte
      stringToDecryptBytes = Convert.FromBase64String(stringToDecrypt)
      Dim ms As New System.IO.MemoryStream()
      Dim cs As New Security.Cryptography.CryptoStream(ms, _CryptoService.CreateDecryptor(_key, _iv), Security.Cryptography.CryptoStreamMode.Write)
      cs.Write(stringToDecryptBytes, 0, stringToDecryptBytes.Length)
      ' A wrong passphrase or damaged ciphertext usually raises an exception here or in
      ' FromBase64String, and the Catch block turns that into "".
      cs.FlushFinalBlock()
      Return System.Text.Encoding.UTF8.GetString(ms.ToArray())
    Catch ex As Exception
      Return ""
    End Try
  End Function

End Class
