' Holds the project's task sets and moves them to and from XML: a TaskSets element under the
' project, or a standalone file whose root is TaskSet. Import merges items into a set by
' description, and export writes one set to a file. Load, save and import do not raise
' TaskSetsChanged; callers call Refresh after they change the sets.
Imports System.Xml


Imports Aldenor.Qt.Node.Tasks

Public Class VeltaLiaTaskSetManager
  Public Event TaskSetsChanged(ByVal sender As Object, ByVal e As EventArgs)

  ''' <summary>
  ''' The live list that LoadFromXml clears and refills and SaveToXml writes out. Replacing it
  ''' through TaskSets changes what both of them use.
  ''' </summary>
  Private mvarTaskSets As VeltaLiaTaskSetList

  Public Sub New()
    mvarTaskSets = New VeltaLiaTaskSetList()
  End Sub
  Public Property TaskSets() As VeltaLiaTaskSetList
    Get
      Return (mvarTaskSets)
    End Get
    Set(ByVal value As VeltaLiaTaskSetList)
      mvarTaskSets = value
    End Set
  End Property

  ''' <summary>
  ''' Rebuilds every set from TaskSet elements, one item per Item child. The returned error text is
  ''' always empty.
  ''' </summary>
  Public Function LoadFromXml(ByVal xmlProject As XmlElement) As String
    Dim qtTaskSet As VeltaLiaTaskSet
    Dim qtTaskSetItem As VeltaLiaTaskSetItem
    Dim xmlTaskSetItemNodes As XmlNodeList
    Dim xmlTaskSetItemNode As XmlElement
    Dim xmlTaskSetsNode As XmlNodeList
    Dim xmlTaskSetsNodeItem As XmlElement
    Dim strError As String = String.Empty

    ' Cleared before loading, so sets from an earlier load never mix with the new ones.
    mvarTaskSets.Clear()

    ' Under XPath rules the leading // searches the whole owning document, not only the
    ' descendants of xmlProject.
    xmlTaskSetsNode = xmlProject.SelectNodes("//TaskSets/TaskSet")

    For Each xmlTaskSetsNodeItem In xmlTaskSetsNode
      qtTaskSet = New VeltaLiaTaskSet
      qtTaskSet.SetName = Xml.SwXml.GetAttributeString(xmlTaskSetsNodeItem, "SetName", "")

      xmlTaskSetItemNodes = xmlTaskSetsNodeItem.SelectNodes("Item")

      For Each xmlTaskSetItemNode In xmlTaskSetItemNodes
        qtTaskSetItem = New VeltaLiaTaskSetItem
        qtTaskSetItem.LoadFromXml(xmlTaskSetItemNode, True)
        qtTaskSet.Add(qtTaskSetItem)
      Next

      mvarTaskSets.Add(qtTaskSet)
    Next

    Return (strError)
  End Function

  ''' <summary>
  ''' Writes a new TaskSets child under the project, with a TaskSet element carrying a SetName
  ''' attribute for each set and an Item element for each item. This matches the paths that
  ''' LoadFromXml reads. The returned error text is always empty.
  ''' </summary>
  Public Function SaveToXml(ByVal xmlProject As XmlElement) As String
    Dim qtTaskSet As VeltaLiaTaskSet
    Dim qtTaskSetItem As VeltaLiaTaskSetItem
    Dim xmlTaskSetNode As XmlElement
    Dim xmlTaskSetItemNode As XmlElement
    Dim xmlTaskSetsNode As XmlElement
    Dim strError As String = String.Empty

    xmlTaskSetsNode = Xml.SwXml.CreateChildElementNode(xmlProject, "TaskSets")

    For Each qtTaskSet In mvarTaskSets
      xmlTaskSetNode = Xml.SwXml.CreateChildElementNode(xmlTaskSetsNode, "TaskSet")

      Xml.SwXml.SetAttributeValue(xmlTaskSetNode, "SetName", qtTaskSet.SetName, True)

      For Each qtTaskSetItem In qtTaskSet
        xmlTaskSetItemNode = Xml.SwXml.CreateChildElementNode(xmlTaskSetNode, "Item")

        qtTaskSetItem.SaveToXml(xmlTaskSetItemNode)
      Next
    Next

    Return (strError)
  End Function

  Public Function FindByName(ByVal strSetName As String) As VeltaLiaTaskSet
    Dim qtTaskSet As VeltaLiaTaskSet

    For Each qtTaskSet In mvarTaskSets
      ' This comparison is exact and case-sensitive, unlike VeltaLiaTaskSetList.FindByTaskSetName.
      If qtTaskSet.SetName = strSetName Then
        Return (qtTaskSet)
      End If
    Next

    Return (Nothing)
  End Function

  ''' <summary>
  ''' Merges items from a file whose root is TaskSet, as written by ExportTaskSet, into the given
  ''' set. If the file fails to load, the set is left untouched and the load error text is returned.
  ''' </summary>
  Public Function ImportTaskSet(ByVal strImportFile As String, ByVal qtTaskSet As VeltaLiaTaskSet) As String
    Dim xmlTaskSetXmlDoc As XmlDocument
    Dim strError As String = String.Empty
    Dim xmlTaskSetItemNodes As XmlNodeList
    Dim xmlTaskSetItemNode As XmlElement
    Dim qtTaskSetItem As VeltaLiaTaskSetItem
    Dim qtNewTaskSetItem As VeltaLiaTaskSetItem


    xmlTaskSetXmlDoc = Xml.SwXml.Load(strImportFile, strError)

    If strError <> String.Empty Then
    Else
      xmlTaskSetItemNodes = xmlTaskSetXmlDoc.SelectNodes("TaskSet/Item")

      For Each xmlTaskSetItemNode In xmlTaskSetItemNodes
        qtTaskSetItem = New VeltaLiaTaskSetItem
        qtTaskSetItem.LoadFromXml(xmlTaskSetItemNode, True)

        ' Adds only descriptions not already present, compared trimmed and ignoring case. A repeat
        ' inside the same file is skipped, because the first copy has already been added.
        If qtTaskSet.FindByDescription(qtTaskSetItem.Description.Value) Is Nothing Then
          qtNewTaskSetItem = New VeltaLiaTaskSetItem
          qtNewTaskSetItem.Description.Value = qtTaskSetItem.Description.Value

          qtTaskSet.Add(qtNewTaskSetItem)
        End If
      Next

    End If

    Return (strError)
  End Function

  ''' <summary>
  ''' Writes the given set to a standalone file with a TaskSet root and one Item per set item. The
  ''' set name is not written. Returns the error text from SwXml.Save.
  ''' </summary>
  Public Function ExportTaskSet(ByVal strExportFile As String, ByVal qtTaskSet As VeltaLiaTaskSet) As String
    Dim qtTaskSetItem As VeltaLiaTaskSetItem
    Dim strError As String = String.Empty
    Dim xmlTaskSet As XmlElement
    Dim xmlDoc As XmlDocument
    Dim xmlTaskSetItem As XmlElement

    xmlDoc = New XmlDocument
    xmlTaskSet = xmlDoc.CreateElement("TaskSet")
    xmlDoc.AppendChild(xmlTaskSet)

    For Each qtTaskSetItem In qtTaskSet
      xmlTaskSetItem = Xml.SwXml.CreateChildElementNode(xmlTaskSet, "Item")
      qtTaskSetItem.SaveToXml(xmlTaskSetItem)
    Next

    strError = Xml.SwXml.Save(xmlDoc, strExportFile)

    Return strError
  End Function

  ''' <summary>
  ''' Lets listeners know that the task sets changed.
  ''' </summary>
  Public Sub Refresh()
    RaiseEvent TaskSetsChanged(Me, New EventArgs)
  End Sub
End Class
