' Checks that nodes and value holders keep their values when saved and loaded through XML, data
' rows and data tables. It also checks that bad input is rejected without overwriting the old
' value. Further tests cover snapshot comparison, change events and definition clones. The last
' two tests build a project root under the temp folder and write an email index into the node's
' email folder. They then add one email and check the ids it gets, or that an unreadable index is
' left alone. Each of those two deletes its folder in Finally.
Imports System.Data
Imports System.Xml
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.Node.Parts
Imports Aldenor.Qt.Node.Tasks
Imports Xunit

Public Class NodeXmlTests
  <Fact>
  Public Sub TaskSavesToXmlAndLoadsBack()
    Dim task As New VeltaLiaTaskNode
    ' The note holds XML markup characters, so the round trip shows they come back unchanged
    ' instead of corrupting the element.
    task.Note.Value = "Check damper <B2> & valve"
    task.Priority.Value = 2
    task.IsComplete.Value = True
    task.DueDate.Value = New Date(2024, 3, 15)
    Dim xmlDoc As New XmlDocument
    Dim eTask As XmlElement = xmlDoc.CreateElement("Task")
    xmlDoc.AppendChild(eTask)
    ' SaveToXml reports problems in its returned string, and an empty string means success.
    Assert.Equal("", task.SaveToXml(eTask))
    ' Values left at their defaults are not written.
    Assert.Null(eTask.SelectSingleNode("Properties/AssignedTo"))

    Dim loaded As New VeltaLiaTaskNode
    loaded.LoadFromXml(eTask, True)
    Assert.Equal("Check damper <B2> & valve", loaded.Note.Value)
    Assert.Equal(2, loaded.Priority.Value)
    Assert.True(loaded.IsComplete.Value)
    Assert.Equal(New Date(2024, 3, 15), loaded.DueDate.Value)
    ' AssignedTo was never written, so after loading it must read as the empty default.
    Assert.Equal("", loaded.AssignedTo.Value)
  End Sub

  <Fact>
  Public Sub StoredListItemsLoadAsSuccess()
    Dim xmlDoc As New XmlDocument
    ' The Mode element holds two Item children. The one marked Selected becomes the list's value,
    ' and both stay in Items.
    xmlDoc.LoadXml("<Node><Properties><Mode><Item>Auto</Item><Item Selected=""True"">Hand</Item></Mode></Properties></Node>")
    Dim list As New Aldenor.Qt.Dx.VeltaLiaDxStringList
    ' prop is not used again. Building it with the list is what ties the list to the Mode name
    ' that LoadFromXml reads.
    Dim prop As New Aldenor.Qt.Node.Base.VeltaLiaNodeProperty(New Aldenor.Qt.Node.Base.VeltaLiaNodePropertyDefinition("Mode", "Mode"), list, Nothing)
    Assert.Equal("", list.LoadFromXml(xmlDoc.DocumentElement))
    Assert.Equal("Hand", list.Value)
    Assert.Equal(2, list.Items.Count)
  End Sub

  <Fact>
  Public Sub TextThatIsNotANumberIsNotLoadedAsZero()
    Dim dx As New Aldenor.Qt.Dx.VeltaLiaDxDouble(2.5)
    ' A non-numeric string must return error text and leave the earlier 2.5 in place, not zero.
    Assert.NotEqual("", dx.LoadFromObject("two and a half"))
    Assert.Equal(2.5, dx.Value)
  End Sub

  <Fact>
  Public Sub AnIntegerHolderEqualsItsOwnSnapshot()
    Dim dx As New Aldenor.Qt.Dx.VeltaLiaDxInteger(7)
    ' After the snapshot, OriginalValue must be another integer holder, and comparing the current
    ' value with it must report equal.
    dx.CopyCurrentToOriginal()
    Assert.IsType(Of Aldenor.Qt.Dx.VeltaLiaDxInteger)(dx.OriginalValue)
    Assert.True(dx.IsCurrentEqualToOriginal())
  End Sub

  <Fact>
  Public Sub ATristateHolderEqualsItsOwnSnapshot()
    Dim dx As New Aldenor.Qt.Dx.VeltaLiaDxTristateEnum
    ' The bracketed True names the enum member, not the Boolean keyword.
    dx.Value = Aldenor.Qt.Dx.VeltaLiaTristateEnum.[True]
    dx.CopyCurrentToOriginal()
    Assert.True(dx.IsCurrentEqualToOriginal())
  End Sub

  <Fact>
  Public Sub DisplayTextChangedSeesTheNewName()
    Dim node As New VeltaLiaNode
    Dim seen As String = Nothing
    ' The handler reads DisplayText while the event runs. It passes only if the display text is
    ' already updated when DisplayTextChanged fires after Name changes.
    AddHandler node.DisplayTextChanged, Sub(sender As Object, e As EventArgs) seen = node.DisplayText.Value
    node.Name.Value = "Pump 2"
    Assert.Equal("Pump 2", seen)
  End Sub

  <Fact>
  Public Sub ClonedDefinitionKeepsFreeFormAndItsOwnPreviousNames()
    Dim def As New VeltaLiaNodePropertyDefinition("Tag", "Tag")
    def.AllowFreeForm = True
    Dim copy As VeltaLiaNodePropertyDefinition = def.Clone()
    ' The name is added to the copy only, and the original's list must stay empty. This shows the
    ' clone owns its own PreviousNames list while AllowFreeForm is copied.
    copy.PreviousNames.Add("OldTag")
    Assert.True(copy.AllowFreeForm)
    Assert.Empty(def.PreviousNames)
  End Sub

  <Fact>
  Public Sub PointLaborFactorsReloadFromTheirOwnTable()
    ' The labor code list supplies the table columns. Each code, here only ENG, becomes a column
    ' named after it.
    Dim codes As New VeltaLiaLaborCodeList
    Dim code As New VeltaLiaLaborCode
    code.LaborCode = "ENG"
    codes.Add(code)
    Dim factors As New Aldenor.Qt.VeltaLiaEngineeringPointLaborFactors
    Dim list As New VeltaLiaLaborCodeFactorList
    list.Add(New VeltaLiaLaborCodeFactorNode("ENG", 1.5))
    ' One factor list for the AI point type, giving ENG a factor of 1.5.
    factors.PointLaborFactors.Add(VeltaLiaEngineeringPointType.AI, list)

    Dim loaded As New Aldenor.Qt.VeltaLiaEngineeringPointLaborFactors
    ' The factors are saved to a table and loaded into a fresh object. The second ToDataTable must
    ' show 1.5 in row 0's ENG column, proving the load read the value back.
    loaded.LoadFromDataTable(factors.ToDataTable(codes), codes)
    Dim dt As DataTable = loaded.ToDataTable(codes)
    Assert.Equal(1.5, CDbl(dt.Rows(0)("ENG")))
  End Sub

  <Fact>
  Public Sub LonRouterTypeTakesTheRouterTypes()
    Dim router As New Aldenor.Qt.Node.Devices.Lon.VeltaLiaLonRouterNode
    ' LoadFromObject takes the router type's text name and returns an empty string on success, and
    ' ToString gives the same name back.
    Assert.Equal("", router.LonRouterType.LoadFromObject("Repeater"))
    Assert.Equal("Repeater", router.LonRouterType.ToString)
  End Sub

  <Fact>
  Public Sub SetpointWithABlankDataTypeReadsItsValuesFromTheRow()
    Dim dt As New DataTable
    For Each strColumn As String In {"SetpointName", "SetpointLabel", "SetpointType", "DataType", "GenerateSetpoint", "DisplayOrder", "DeviceName",
                                     "GcmBlockType", "GcmBlockName", "GcmAttributeName", "DefaultValue", "CurrentValue", "CurrentValueIsEmpty",
                                     "UnitsIndex", "Precision", "ActiveText", "InactiveText", "GenerateLog", "AllowUserSet", "AllowUserOverride",
                                     "CurrentValueAnalog", "DefaultValueAnalog", "MinOverrideValue", "MaxOverrideValue"}
      dt.Columns.Add(strColumn)
    Next
    Dim dr As DataRow = dt.NewRow()
    ' DataType is blank while the row carries the *Analog columns. The node must infer Analog and
    ' take its current and default values (held as text) and its override limits (held as numbers)
    ' from those columns.
    dr("SetpointName") = "ZoneTemp" : dr("SetpointType") = "GCM" : dr("DataType") = "" : dr("GcmBlockType") = "APT" : dr("GcmBlockName") = "12"
    dr("CurrentValueAnalog") = "72.5" : dr("DefaultValueAnalog") = "70" : dr("MinOverrideValue") = "60" : dr("MaxOverrideValue") = "80"
    dt.Rows.Add(dr)
    Dim sp As New Aldenor.Qt.Node.Setpoints.VeltaLiaSetpointNode(dr, Nothing)
    Assert.Equal(Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType.Analog, sp.DataType.Value)
    Assert.Equal("72.5", sp.CurrentValue.Value)
    Assert.Equal("70", sp.DefaultValue.Value)
    Assert.Equal(60.0, sp.MinOverrideValue.Value)
    Assert.Equal(80.0, sp.MaxOverrideValue.Value)
  End Sub

  <Fact>
  Public Sub AnEmailAddedOnAFreshManagerTakesTheNextIdOfTheSavedIndex()
    Dim project As New Aldenor.Qt.Node.Projects.VeltaLiaProject
    ' Adding the tick count to the folder name keeps each run's project root separate.
    project.FileManager.ProjectRoot = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "NodeEmails " & Now.Ticks)
    Dim node As New Aldenor.Qt.Node.Graph.VeltaLiaGraphNode(project)
    node.QTNID.Value = 7
    ' The returned folder path is joined to the index file name by plain concatenation, so it must
    ' end with a separator.
    Dim strFolder As String = node.EmailManager.GetEmailFolder(True, True)
    ' In the saved index, the root's EmailId of -3 is the next id to hand out, and the two stored
    ' emails already hold -1 and -2.
    System.IO.File.WriteAllText(strFolder & "_~Emails.xml", "<Emails EmailId=""-3""><Email EmailId=""-1"" /><Email EmailId=""-2"" /></Emails>")
    Dim strSource As String = System.IO.Path.Combine(project.FileManager.ProjectRoot, "Site visit.eml")
    System.IO.File.WriteAllText(strSource, "From: a@example.com" & vbCrLf & "To: b@example.com" & vbCrLf & "Subject: Site visit" & vbCrLf & vbCrLf & "Hello")
    Try
      Assert.Equal("", node.AddEmail(strSource))
      ' The list must read -1, -2, -3. The added email took the id stored on the index root
      ' instead of restarting at -1.
      Assert.Equal({-1, -2, -3}, node.GetEmailList().Select(Function(m) m.EmailId.Value).ToArray())
    Finally
      System.IO.Directory.Delete(project.FileManager.ProjectRoot, True)
    End Try
  End Sub

  <Fact>
  Public Sub AnUnreadableEmailIndexIsNotOverwrittenByTheNextAddedEmail()
    Dim project As New Aldenor.Qt.Node.Projects.VeltaLiaProject
    project.FileManager.ProjectRoot = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "NodeEmails " & Now.Ticks)
    Dim node As New Aldenor.Qt.Node.Graph.VeltaLiaGraphNode(project)
    Dim strIndex As String = node.EmailManager.GetEmailFolder(True, True) & "_~Emails.xml"
    ' The XML is cut short with its elements left open, so the index cannot be parsed.
    System.IO.File.WriteAllText(strIndex, "<Emails EmailId=""-2""><Email EmailId=""-1"">")
    Dim strSource As String = System.IO.Path.Combine(project.FileManager.ProjectRoot, "Site visit.eml")
    System.IO.File.WriteAllText(strSource, "From: a@example.com" & vbCrLf & "To: b@example.com" & vbCrLf & "Subject: Site visit" & vbCrLf & vbCrLf & "Hello")
    Try
      ' The return value is not checked. Only the state of the index file matters here.
      node.AddEmail(strSource)
      ' The file must still hold exactly the broken text, so a failed read never leads to a new
      ' index replacing it.
      Assert.Equal("<Emails EmailId=""-2""><Email EmailId=""-1"">", System.IO.File.ReadAllText(strIndex))
    Finally
      System.IO.Directory.Delete(project.FileManager.ProjectRoot, True)
    End Try
  End Sub
End Class
