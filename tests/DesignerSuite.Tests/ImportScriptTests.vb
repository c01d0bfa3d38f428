' Checks how ImportScript.ParseXml turns the elements of an import script into actions with their
' fields. ParseScript wraps the given elements in a minimal script, writes it to a temp file,
' validates it against SwImportScript.xsd and then parses the root element. Validation has to
' pass, so each test looks only at what parsing does; errors come back through the ByRef string,
' with Nothing as the result when parsing refuses the script.
Imports System.IO
Imports Aldenor.DbManager
Imports Aldenor.Xml
Imports Xunit

Public Class ImportScriptTests
  Private Shared Function ParseScript(strActions As String, ByRef strError As String) As ImportScript
    Dim strFile As String = Path.Combine(Path.GetTempPath(), "ImportScript-" & Guid.NewGuid.ToString & ".xml")
    File.WriteAllText(strFile, "<importscript xmlns=""SwImportScript.xsd""><actions>" & strActions & "</actions></importscript>")
    ' The schema is read from the assembly that defines ImportScript, so no schema file needs to
    ' sit beside the temp file.
    Dim xmlDoc As System.Xml.XmlDocument = New SwXmlReader().LoadAndValidate(strFile, "SwImportScript.xsd", GetType(ImportScript).Assembly, strError)
    Assert.Equal("", strError)
    Return ImportScript.ParseXml(xmlDoc.DocumentElement, strError)
  End Function

  <Fact>
  Public Sub ParsesActionsTagsFieldsAndKeyFields()
    Dim strError As String = ""
    Dim isc As ImportScript = ParseScript(
      "<action action=""importrecords"" tag=""Parts"" tabledest=""Parts"" keyfields=""MfgID;MfgPartNumber"">" &
      "<fields><field name=""MfgID"" value=""'BEL'"" /><field name=""MfgPartNumber"" value=""PartNo"" /><field name=""Description"" value=""Desc"" autocalcvalue=""true"" /></fields></action>" &
      "<!-- a comment is no action --><executequery querysql=""DELETE FROM Parts"" />", strError)
    Assert.Equal("", strError)
    ' The comment element between the two actions is not counted, leaving two actions, and Actions
    ' is indexed from 1.
    Assert.Equal(2, isc.Actions.Count)
    Dim isa As ImportScriptAction = isc.Actions(1)
    Assert.Equal("Parts", isa.Tag)
    Assert.Equal(3, isa.ImportFields.Count)
    ' keyfields "MfgID;MfgPartNumber" marks both named fields as keys, so MfgPartNumber is a key
    ' field and Description is not.
    Assert.True(isa.ImportFields("MfgPartNumber").IsKeyField)
    Assert.False(isa.ImportFields("Description").IsKeyField)
    Assert.True(isa.ImportFields("Description").AutoCalcValue)
    ' Without an action attribute the element name is the action; an untagged action is numbered.
    Assert.Equal("executequery", isc.Actions(2).Action)
    Assert.Equal("Action #2", isc.Actions(2).Tag)
    Assert.Equal("DELETE FROM Parts", isc.Actions(2).QuerySql)
  End Sub

  <Fact>
  Public Sub RejectsTwoFieldsForOneColumn()
    Dim strError As String = ""
    ' The script passes validation, so the duplicate column A is refused by ParseXml, which
    ' returns Nothing and sets the error.
    Assert.Null(ParseScript("<action action=""importrecords""><fields><field name=""A"" value=""1"" /><field name=""A"" value=""2"" /></fields></action>", strError))
    Assert.NotEqual("", strError)
  End Sub

  <Fact>
  Public Sub SkipsCommentsInsideAnImportRecordsActionAndItsFields()
    Dim strError As String = ""
    Dim isc As ImportScript = ParseScript(
      "<action action=""importrecords"" tag=""Parts"" tabledest=""Parts""><!-- the fields -->" &
      "<fields><!-- key first --><field name=""MfgID"" value=""'BEL'"" /><field name=""Description"" value=""Desc"" /></fields></action>", strError)
    Assert.Equal("", strError)
    ' The comments inside the action and inside its fields are skipped, so only the two field
    ' elements count.
    Assert.Equal(2, isc.Actions(1).ImportFields.Count)
    Assert.Equal("Desc", isc.Actions(1).ImportFields("Description").SourceValueString)
  End Sub
End Class
