' Represents a report template's variable tree as named nodes with string values and child
' collections, and caches that tree as an XML file beside the template. LoadTemplateXNodeTree
' either reads the cache through LoadFromXmlFile and FromXml, or opens the template through
' DseReport. In the second case it takes section X's Root, saves it with WriteToXmlFile and ToXml,
' and shuts Excel down. ToXml and FromXml are inverse recursive walks over dseXNode elements.
' GetNodeByName and LoadRecordsource search direct children by name to pull out the SQL parts.
Imports System.Xml
Imports System.Text
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Office.SwExcel
Namespace Aldenor.Office.DseReports
	Public Class DseXNode
		Inherits DseXNodeGeneratedBase

		Sub New()
			MyBase.New()
			' Every node built here starts with an empty child collection, so loops over Children
			' do not meet Nothing for such nodes.
			Children = New DseXNodeCollection
		End Sub
		''' <summary>
		''' Errors are reported through strError rather than as exceptions. A tree can still be
		''' returned with a non-empty strError when only saving the cache failed.
		''' </summary>
		Public Shared Function LoadTemplateXNodeTree(ByVal strReportFullPath As String, ByRef strError As String) As DseXNode
			Dim objListXNodeTree As DseXNode = Nothing
			Dim objReport As DseReport
			Dim strXNodeXmlFileName As String
			Dim objSection As DseSection
			Dim dtText As DateTime
			Dim dtXml As DateTime

			' First, let's see if the xml file is newer than the template.  If so, we'll just load the xml file
			strXNodeXmlFileName = SwFile.FileSpecWithoutExt(strReportFullPath) & ".xml"
			If SwFile.FileExists(strXNodeXmlFileName) Then
				dtText = System.IO.File.GetLastWriteTime(strXNodeXmlFileName)
				dtXml = System.IO.File.GetLastWriteTime(strReportFullPath)
				' The cache is used only when SwDate.IsAfter reports the XML file's write time as
				' later than the template's; otherwise the tree is rebuilt from the template and
				' the cache is rewritten.
				If SwDate.IsAfter(dtText, dtXml) Then
					objListXNodeTree = LoadFromXmlFile(strXNodeXmlFileName, strError)
					If Not strError = "" Then
						strError = "The report buffer file '" & strXNodeXmlFileName & "' could not be loaded: " & strError
					End If
					Return objListXNodeTree
				End If
			End If

			' If not, then we'll load the template file
			objReport = New DseReport
			objReport.TemplateFileName = strReportFullPath
			objReport.LoadTemplate(Nothing)
			If objReport.xlTemplate Is Nothing Then
			Else
				' Get the list's section
				objSection = objReport("X")
				If objSection IsNot Nothing Then
					objListXNodeTree = objSection.Root
					' An empty root named <X> is still written, so the cache exists and later
					' calls can skip opening the template.
					If objListXNodeTree Is Nothing Then
						' There are no cell variables, so just create the root node
						objListXNodeTree = New DseXNode
						objListXNodeTree.Name = "<X>"
					End If

					strError = objListXNodeTree.WriteToXmlFile(strXNodeXmlFileName)
					If Not strError = "" Then
						strError = "Unable to save report buffer to '" & strXNodeXmlFileName & "': " & strError
					End If
				End If
			End If
			' Runs whether or not section X was found, so any Excel instance opened by
			' LoadTemplate is closed. Alerts are turned off first so that Quit does not wait on a
			' prompt.
			If Not objReport.xlTemplate Is Nothing Then
				Dim objExcelApp As Microsoft.Office.Interop.Excel.Application = objReport.xlTemplate.Application
				objReport.xlTemplate = Nothing
				SwExcel.Application.SetDisplayAlerts(objExcelApp, False)
				objExcelApp.Quit()
				' ReleaseComObject returns the remaining reference count, so it is called until
				' that count reaches zero. The collect and the finalizer wait then clear leftover
				' runtime wrappers so the Excel process can end.
				Dim rc As Integer = System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
				While (rc > 0)
					rc = System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
				End While
				objExcelApp = Nothing
				objSection = Nothing
				objReport = Nothing
				GC.Collect()
				GC.WaitForPendingFinalizers()
			End If

			Return objListXNodeTree
		End Function
		''' <summary>
		''' Builds an indented text dump with one line per node, repeating strIndentStr once for
		''' each depth level. A node at level 2 named &lt;A&gt; with value 5 prints as
		''' +----+----&lt;A&gt;=5, and an empty Value drops the equals part.
		''' </summary>
		Public Function TraverseToString(Optional ByRef intLevel As Integer = 0, Optional ByRef strIndentStr As String = "+----") As String
			Dim sb As New StringBuilder
			sb.Append(SwString.StrRepeat(strIndentStr, intLevel) & Name & SwString.IIf(Value <> "", "=" & Value, "") & vbCrLf)
			If Not Children Is Nothing Then
				Dim objChild As DseXNode
				For Each objChild In Children
					sb.Append(objChild.TraverseToString(intLevel + 1, strIndentStr))
				Next
			End If
			Return sb.ToString
		End Function

		''' <summary>
		''' Creates this node as a dseXNode element with name and value attributes and appends each
		''' child's element recursively. The returned element belongs to xmlDoc but is attached to
		''' it by the caller.
		''' </summary>
		Public Function ToXml(ByVal xmlDoc As XmlDocument) As XmlElement
			Dim xmlXNode As XmlElement
			Dim objXNode As DseXNode
			xmlXNode = xmlDoc.CreateElement("dseXNode")
			'Add the local attributes
			Aldenor.Xml.SwXml.SetAttributeValue(xmlXNode, "name", Name, True)
			Aldenor.Xml.SwXml.SetAttributeValue(xmlXNode, "value", Value, True)
			For Each objXNode In Children
				xmlXNode.AppendChild(objXNode.ToXml(xmlDoc))
			Next objXNode
			Return xmlXNode
		End Function
		''' <summary>
		''' Returns the save error message, or an empty string on success; only the save sits inside
		''' the Try, not the building of the XML.
		''' </summary>
		Public Function WriteToXmlFile(ByVal strXmlFileName As String) As String
			Dim xmlDoc As XmlDocument
			Dim xmlExport As XmlElement
			Dim strErr As String
			strErr = String.Empty
			xmlDoc = New XmlDocument
			xmlExport = Me.ToXml(xmlDoc)
			xmlDoc.AppendChild(xmlExport)
			Try
				xmlDoc.Save(strXmlFileName)
			Catch e As Exception
				strErr = e.Message
			End Try
			Return strErr
		End Function
		''' <summary>
		''' Inverse of ToXml: a missing attribute reads as an empty string, and child elements with
		''' any name other than dseXNode are skipped.
		''' </summary>
		Public Shared Function FromXml(ByVal xmlXNode As XmlElement) As DseXNode
			Dim objDseXNode As DseXNode
			Dim xmlChild As XmlElement
			objDseXNode = New DseXNode
			objDseXNode.Name = Aldenor.Xml.SwXml.GetAttributeValue(xmlXNode, "name", "")
			objDseXNode.Value = Aldenor.Xml.SwXml.GetAttributeValue(xmlXNode, "value", "")
			For Each xmlChild In Aldenor.Xml.SwXml.GetChildElements(xmlXNode)
				Select Case xmlChild.Name
					Case "dseXNode"
						objDseXNode.Children.Add(DseXNode.FromXml(xmlChild))
				End Select
			Next
			Return objDseXNode
		End Function
		''' <summary>
		''' Returns Nothing when SwXml.Load gives no document, leaving strError as Load set it.
		''' </summary>
		Public Shared Function LoadFromXmlFile(ByVal strXmlFileName As String, ByRef strError As String) As DseXNode
			Dim xmlDoc As XmlDocument
			Dim objDseXNode As DseXNode = Nothing
			xmlDoc = Aldenor.Xml.SwXml.Load(strXmlFileName, strError)
			If xmlDoc Is Nothing Then
				' nothing but to return nothing
			Else
				objDseXNode = DseXNode.FromXml(xmlDoc.DocumentElement)
			End If
			Return objDseXNode
		End Function

		''' <summary>
		''' Searches only direct children and compares case-insensitively after wrapping the
		''' argument in angle brackets, so "RecordSource" matches a child named
		''' &lt;recordsource&gt;.
		''' </summary>
		Public Function GetNodeByName(ByVal strNodeName As String) As DseXNode
			Dim objDseXNode As DseXNode
			If Not Children Is Nothing Then
				For Each objDseXNode In Children
					If objDseXNode.Name.ToLower = "<" & strNodeName.ToLower & ">" Then
						Return objDseXNode
					End If
				Next
			End If
			Return Nothing
		End Function
		''' <summary>
		''' When called with bInSQL False on a parent node, it recurses into each child named
		''' exactly &lt;RecordSource&gt; with bInSQL True. There, children named Select, From, Group
		''' and Where copy their Value into the matching ByRef string. A later RecordSource
		''' overwrites parts set by an earlier one, and parts that are absent keep their incoming
		''' value.
		''' </summary>
		Public Sub LoadRecordsource(ByRef bInSQL As Boolean, ByRef strSQLSelect As String, ByRef strSQLFrom As String, ByRef strSQLGroup As String, ByRef strSQLWhere As String)
			' The recordsource will only contain a dseXNode if each Sql statement is declared with braces.
			' Therefore, that will be the only way to thave mutliple sql statements.  otherwise, the declaration is
			' a simple string.
			Dim objXNode As DseXNode
			Dim i As Integer
			On Error GoTo ErrHandler
			If bInSQL Then
				For Each objXNode In Children
					Select Case objXNode.Name
						Case "Select"
							strSQLSelect = objXNode.Value
						Case "From"
							strSQLFrom = objXNode.Value
						Case "Group"
							strSQLGroup = objXNode.Value
						Case "Where"
							strSQLWhere = objXNode.Value
					End Select
				Next
			Else
				' Children is 1-based, matching the Collection it wraps.
				For i = 1 To Children.Count
					If Children.Item(i).Name = "<RecordSource>" Then
						Children.Item(i).LoadRecordsource(True, strSQLSelect, strSQLFrom, strSQLGroup, strSQLWhere)
					End If
				Next
			End If
			Exit Sub
' A runtime error is shown in a message box titled with its number, and the outputs may be left
' partly filled.
ErrHandler:
			Dim lngErr As Integer
			lngErr = Err.Number
			MsgBox(Err.Description, MsgBoxStyle.Information, CStr(Err.Number))
			Exit Sub
		End Sub

	End Class
End Namespace
