' Round-trips text through compression, XML encoding, saved AWS client settings, object-to-XML
' saving, schema-validated XML loading, tagged-text-to-RTF conversion and script action parsing.
' Each test writes a value out one way and reads it back or inspects the written form, so both
' sides of each conversion are held to agreement.
Imports Aldenor.Data
Imports Xunit

Public Class SwTextRoundTripTests

  <Fact>
  Public Sub CompressedTextComesBackUnchanged()
    ' 20000 comma-joined values of i*7919 Mod 100003 make a large input that does not simply
    ' repeat; for example i = 13 gives 102947 - 100003 = 2944. The largest product, 20000*7919,
    ' still fits in an Integer.
    Dim strText As String = String.Join(",", Enumerable.Range(1, 20000).Select(Function(i) (i * 7919 Mod 100003).ToString()))
    Dim strBase64 As String = SwCompression.CompressStringToBase64(strText, Base64FormattingOptions.None)
    ' Decompression is given the expected text length as its second argument.
    Assert.Equal(strText, SwCompression.DecompressBase64ToString(strBase64, strText.Length))
    ' A three-character input must survive the round trip as well as a long one.
    Assert.Equal("abc", SwCompression.DecompressBase64ToString(SwCompression.CompressStringToBase64("abc", Base64FormattingOptions.None), 3))
  End Sub

  <Fact>
  Public Sub XmlEncodedTextDecodesToTheSameText()
    ' Inputs that already contain entities check that decoding undoes exactly one level of
    ' encoding and does not turn &lt; back into <.
    For Each strText In {"a & b", "&lt;tag&gt;", "x &amp; y", "'q' ""r"" <s>"}
      Assert.Equal(strText, strText.XmlEncode().XmlDecode())
    Next
  End Sub

  <Fact>
  Public Sub SavedAwsClientKeepsItsUserNameAndWritesNoPlainKey()
    Dim clients As New SwAwsClients
    clients.Clients.Add(New SwAwsClient With {.AWSKey = "AKIDPLAIN", .IUsrUsername = "bob"})
    ' Only the copy returned for saving is serialized; the plain access key must not appear in the
    ' JSON.
    Dim strJson As String = Newtonsoft.Json.JsonConvert.SerializeObject(clients.ReturnClientsForSaving("k3y", ""))
    Assert.DoesNotContain("AKIDPLAIN", strJson)
    Dim loaded As SwAwsClients = Newtonsoft.Json.JsonConvert.DeserializeObject(Of SwAwsClients)(strJson)
    ' After loading, the clients are processed with the same key used for saving before the user
    ' name is read.
    loaded.ProcessAllClients("k3y", "")
    Assert.Equal("bob", loaded.Clients(0).IUsrUsername)
  End Sub

  ''' <summary>
  ''' Object holding a string-keyed dictionary, used to check how dictionaries are written to XML.
  ''' </summary>
  Public Class DictionaryHolder
    Public Property Map As New Dictionary(Of String, Integer) From {{"a", 1}}
  End Class

  <Fact>
  Public Sub ObjectWithAStringKeyedDictionarySavesToXml()
    Dim doc As New System.Xml.XmlDocument()
    Dim xmlRoot As System.Xml.XmlElement = doc.AppendChild(doc.CreateElement("root"))
    Aldenor.Xml.SwXml.SaveObjectToXml(xmlRoot, New DictionaryHolder, Nothing)
    ' Each dictionary entry is expected as a KeyValuePair element with Key and Value children
    ' under an element named after the property.
    Assert.Equal("<Map><KeyValuePair><Key>a</Key><Value>1</Value></KeyValuePair></Map>", xmlRoot.InnerXml)
    ' The root's parent is the document itself, not an element, so no parent element is returned.
    Assert.Null(Aldenor.Xml.SwXml.ParentElement(xmlRoot))
  End Sub

  <Fact>
  Public Sub XmlReaderLoadsAValidFileAfterAnInvalidOne()
    ' A fresh folder named by a GUID keeps these files apart from other runs.
    Dim strDir As String = System.IO.Directory.CreateDirectory(System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
    Dim strXsd As String = System.IO.Path.Combine(strDir, "a.xsd")
    ' The schema allows one element a whose content must be an integer, so "x" fails and "5"
    ' passes.
    System.IO.File.WriteAllText(strXsd, "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" targetNamespace=""a.xsd"" elementFormDefault=""qualified""><xs:element name=""a"" type=""xs:int""/></xs:schema>")
    System.IO.File.WriteAllText(System.IO.Path.Combine(strDir, "bad.xml"), "<a xmlns=""a.xsd"">x</a>")
    System.IO.File.WriteAllText(System.IO.Path.Combine(strDir, "good.xml"), "<a xmlns=""a.xsd"">5</a>")
    Dim reader As New Aldenor.Xml.SwXmlReader
    Dim strError As String = ""
    Assert.Null(reader.LoadAndValidate(System.IO.Path.Combine(strDir, "bad.xml"), strXsd, strError))
    ' The error text is reset so that the check after the second load only sees messages from that
    ' load.
    strError = ""
    Assert.NotNull(reader.LoadAndValidate(System.IO.Path.Combine(strDir, "good.xml"), strXsd, strError))
    ' The same reader must load the valid file with no error left over from the earlier failed
    ' validation.
    Assert.Equal("", strError)
  End Sub

  <Fact>
  Public Sub TaggedTextKeepsBracesAndUnderlineInRtf()
    Assert.EndsWith("Set \{A\} to \ul B\ulnone }", SwRtf.FromTaggedText("Set {A} to <u>B<\u>"))
  End Sub

  <Fact>
  Public Sub ScriptActionWithARepeatedParameterReportsTheError()
    Dim doc As New System.Xml.XmlDocument()
    doc.LoadXml("<actions><action action=""copy""><parameter name=""File"" value=""a"" /><parameter name=""File"" value=""b"" /></action></actions>")
    Dim strError As String = ""
    ' A parameter name given twice makes ParseXml return Nothing and name the parameter in quotes
    ' in the error.
    Assert.Null(Aldenor.Applications.Console.SwConsoleScriptActionCollection.ParseXml(doc.DocumentElement, strError))
    Assert.Contains("'File'", strError)
  End Sub
End Class
