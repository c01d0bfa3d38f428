Imports EvdaVia
Imports Xunit

Public Class CryptoTests
  <Fact>
  Public Sub EncryptedTextDecryptsBackToTheOriginal()
    Dim strCipher As String = EvdaViaCryptoFunctions.EncryptData("Panel 3: alarm at 12:05")
    Assert.NotEqual("Panel 3: alarm at 12:05", strCipher)
    ' AES blocks of 16 bytes, carried as base64.
    Assert.Equal(0, Convert.FromBase64String(strCipher).Length Mod 16)
    Assert.Equal("Panel 3: alarm at 12:05", EvdaViaCryptoFunctions.DecryptData(strCipher))
  End Sub

  <Fact>
  Public Sub CipherTextOfAnIncompleteBlockThrowsCryptoException()
    Dim strCipher As String = Convert.ToBase64String(New Byte(9) {})
    ' (Another package of the build holds the same type name, so it is named with its assembly.)
    Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() EvdaViaCryptoFunctions.DecryptData(strCipher))
    Assert.IsType(Type.GetType("Org.BouncyCastle.Crypto.CryptoException, BouncyCastle.Crypto", True), ex)
  End Sub

  <Fact>
  Public Sub HashOfTheDefaultReturnTypeIsHex()
    Assert.Equal("900150983cd24fb0d6963f7d28e17f72", EvdaViaCryptoFunctions.MD5String("abc"))
  End Sub
End Class
