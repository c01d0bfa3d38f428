Imports Aldenor.Data
Imports Xunit

Public Class SwTextRoundTripTests

  <Fact>
  Public Sub CompressedTextComesBackUnchanged()
    Dim strText As String = String.Join(",", Enumerable.Range(1, 20000).Select(Function(i) (i * 7919 Mod 100003).ToString()))
    Dim strBase64 As String = SwCompression.CompressStringToBase64(strText, Base64FormattingOptions.None)
    Assert.Equal(strText, SwCompression.DecompressBase64ToString(strBase64, strText.Length))
    Assert.Equal("abc", SwCompression.DecompressBase64ToString(SwCompression.CompressStringToBase64("abc", Base64FormattingOptions.None), 3))
  End Sub

  <Fact>
  Public Sub XmlEncodedTextDecodesToTheSameText()
    For Each strText In {"a & b", "&lt;tag&gt;", "x &amp; y", "'q' ""r"" <s>"}
      Assert.Equal(strText, strText.XmlEncode().XmlDecode())
    Next
  End Sub

End Class
