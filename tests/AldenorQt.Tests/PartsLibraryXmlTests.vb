' Feeds XML fragments that contain comment nodes to the parts library parsers. It checks that the
' comments are skipped and not read as elements or properties.
Imports System.Xml
Imports Aldenor.Qt
Imports Xunit

Public Class PartsLibraryXmlTests
  ''' <summary>
  ''' Loads the snippet into its own document and returns the root element, which is what each
  ''' ParseXml method takes.
  ''' </summary>
  Private Shared Function Element(strXml As String) As XmlElement
    Dim xmlDoc As New XmlDocument
    xmlDoc.LoadXml(strXml)
    Return xmlDoc.DocumentElement
  End Function

  <Fact>
  Public Sub LibraryWithCommentsLoads()
    Dim strError As String = ""
    Dim qlLibrary As VeltaLiaPzQLibrary = VeltaLiaPzQLibrary.ParseXml(
      Element("<qlibrary name=""parts"" version=""3""><!-- parts library --><classes><!-- none yet --></classes></qlibrary>"), strError)
    Assert.Equal("", strError)
    Assert.NotNull(qlLibrary)
    Assert.Equal("parts", qlLibrary.LibraryName)
    Assert.Equal(3, qlLibrary.Version)
  End Sub

  <Fact>
  Public Sub PropertyListWithCommentsLoads()
    Dim strError As String = ""
    Dim listProperties As VeltaLiaPzQLibPropertyList = VeltaLiaPzQLibPropertyList.ParseXml(
      Element("<properties><!-- sizes --><property name=""Size"" type=""string""><!-- free text --></property><property name=""Count"" type=""integer""/></properties>"), strError)
    Assert.Equal("", strError)
    Assert.NotNull(listProperties)
    Assert.Equal({"Size", "Count"}, listProperties.Select(Function(p) p.PropertyName).ToArray())
    ' Positions count from 1 in document order, and the comments between properties take no
    ' position.
    Assert.Equal({1, 2}, listProperties.Select(Function(p) p.Position).ToArray())
  End Sub
End Class
