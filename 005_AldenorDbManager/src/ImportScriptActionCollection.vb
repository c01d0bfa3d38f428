' Holds the ordered list of ImportScriptAction objects for an import script and builds it from
' XML. ParseXml walks the child elements of one XML element, hands each to
' ImportScriptAction.ParseXml, gives untagged actions a numbered tag, and appends them in document
' order. Errors come back through the ByRef strError string, and the Add methods likewise return a
' message instead of throwing.
Imports Aldenor.Xml
Imports Aldenor.Types

Public Class ImportScriptActionCollection
  Implements System.Collections.IEnumerable

  Private mcoll As Collection

  Public Function Add(ByVal objItem As ImportScriptAction) As String
    Dim strErrMsg As String = String.Empty
    ' A Nothing item is refused before the Collection is touched.
    If objItem Is Nothing Then Return "Item cannot be null"
    Try
      mcoll.Add(objItem)
    Catch e As Exception
      strErrMsg = e.Message
    End Try
    Return strErrMsg
  End Function
  Public Function Add(ByVal objItem As ImportScriptAction, ByVal strKey As String) As String
    Dim strErrMsg As String = String.Empty
    If objItem Is Nothing Then Return "Item cannot be null"
    Try
      mcoll.Add(objItem, strKey)
    Catch e As Exception
      strErrMsg = e.Message
    End Try
    Return strErrMsg
  End Function

  'Delete an item by reference
  Public Function Remove(ByVal objItem As ImportScriptAction) As Boolean
    Dim intCounter As Integer
    Dim intCount As Integer
    intCount = mcoll.Count
    For intCounter = 1 To intCount
      If mcoll.Item(intCounter) Is objItem Then
        mcoll.Remove(intCounter)
        Return True
      End If
    Next
    Return False
  End Function
  Public Function Remove(ByVal strKey As String) As Boolean
    Try
      mcoll.Remove(strKey)
      Return True
    Catch e As Exception
      Return False
    End Try
  End Function
  Public ReadOnly Property Count() As Integer
    Get
      Return mcoll.Count
    End Get
  End Property
  Public Sub New()
    MyBase.New()
    mcoll = New Collection
  End Sub

  Public Shadows Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    Return mcoll.GetEnumerator
  End Function
  ''' <summary>
  ''' Default property, so coll(1) returns the first action and coll("name") looks one up by key.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal intIndex As Integer) As ImportScriptAction
    Get
      If intIndex <= 0 Or intIndex > mcoll.Count Then
        Return Nothing
      Else
        Return CType(mcoll.Item(intIndex), ImportScriptAction)
      End If
    End Get
  End Property
  Default Public ReadOnly Property Item(ByVal strKey As String) As ImportScriptAction
    Get
      Try
        Return CType(mcoll.Item(strKey), ImportScriptAction)
      Catch
        Return Nothing
      End Try
    End Get
  End Property

  'Parse XML data file and return an ImportScriptActionCollection object filled with data
  'from the XmlElement object
  Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As ImportScriptActionCollection
    Dim coll As New ImportScriptActionCollection
    Dim iscr As ImportScriptAction
    Dim n As System.Xml.XmlNode
    Dim e As System.Xml.XmlElement
    Dim intIndex As Integer

    ' Text, whitespace and comment nodes are skipped; only element children become actions.
    For Each n In xmlParent.ChildNodes
      If n.NodeType = System.Xml.XmlNodeType.Element Then
        e = CType(n, System.Xml.XmlElement)
        iscr = ImportScriptAction.ParseXml(e, strError)
        ' On the first failure the function exits returning Nothing, with strError still holding
        ' the child parser's message.
        If strError <> "" Then Exit Function
        intIndex += 1
        ' intIndex counts elements parsed so far, so an untagged third element becomes "Action
        ' #3"; a Nothing tag also compares equal to "" in VB.
        If iscr.Tag = "" Then iscr.Tag = "Action #" & intIndex
        ' Added without a key, so several actions may share one tag.
        strError = coll.Add(iscr)
        If strError <> "" Then Exit Function
      End If
    Next
    ' Cleared so that a successful parse reports no error.
    strError = ""
    Return coll
  End Function

End Class
