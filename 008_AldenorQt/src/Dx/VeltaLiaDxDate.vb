' Date value whose empty state is SwDate.EmptyDate. XML holds both the tick count and the date's
' text, and loading prefers the ticks. SQL output writes the SqlDateTime minimum for an empty
' date. Loading from a datarow returns error text instead of throwing.
Imports Aldenor
Imports System.Data.SqlTypes
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Data
Imports System.Xml

Namespace Dx
Public Class VeltaLiaDxDate
	Inherits VeltaLiaDxPrimative(Of System.DateTime)

	Public Sub New()
		MyBase.New(SwDate.EmptyDate())
		PrimitiveTypeName = "Date"
	End Sub

	Public Sub New(ByVal initValue As Date)
		MyBase.New(initValue)
		PrimitiveTypeName = "Date"
	End Sub

	Public Overrides Function GetEditor(ByVal boolReadOnly as Boolean) as Editors.VeltaLiaDxEditor
		Return new Editors.VeltaLiaDxDateEditor(Me, boolReadOnly)
	End Function

	Public Overrides Function SaveToXml(ByVal xmlProperties As XmlElement) As String
		Dim xmlProperty as XmlElement = SwXml.CreateChildElementNode(xmlProperties, OwnerNodeProperty.PropertyDefintion.PropertyName)
		' Ticks keep the exact instant; the Date text is the fallback that LoadFromXml reads when
		' the ticks are missing or zero.
		SwXml.SetChildNodeText(xmlProperty, "Ticks", Value.Ticks.ToString, True)
		SwXml.SetChildNodeText(xmlProperty, "Date", Value.ToString,True)
		xmlProperties.AppendChild(xmlProperty)
		Return string.Empty
	End Function

	Public Overrides Function LoadFromXml(ByVal xmlDataNode As XmlNode, Optional ByVal strPreviousName As String = "") As String
		' The element is looked up under Properties/ by the current property name, or by
		' strPreviousName when one is given, so data saved under an earlier name still loads.
		Dim strPath as string = "Properties/" & IIf(strPreviousName = String.Empty, OwnerNodeProperty.PropertyDefintion.PropertyName, strPreviousName).ToString
		dim xmlProperty As XmlElement = DirectCast(xmlDataNode.SelectSingleNode(strPath),XmlElement)
		Dim strResult as String = String.Empty

		If xmlProperty IsNot nothing Then
			Dim dbTicks as Long = 0
			Dim strTicks as string = SwXml.GetChildNodeTextAsString(xmlProperty, "Ticks", "")
			' A zero or unreadable tick count is treated as absent; for example, "0" falls back to
			' the Date text.
			if Long.TryParse(strTicks , dbTicks) andalso dbTicks <> 0 then
				me.Value = new DateTime(dbTicks)
			Else
				Value = SwXml.GetChildNodeTextAsDate(xmlProperty, "Date")
				' When the Date text also gives the minimum date, the element's whole inner text
				' is parsed as a last try, and its outcome decides the result.
				if value.CompareTo( system.DateTime.MinValue) = 0 then  'Compare allows us to consider system dates.
																	'Using = only compares a specific date and time down to the smallest unit
																	' possible which may or may not always be 00:00:00.0000000
					if Date.TryParse(xmlProperty.InnerText, value) then
						return ""
					Else
						return "Unable to parse date: " & xmlProperty.InnerText
					End If
				End If
			End If
		Else 'Property Not Found
			strResult =  "Property Not Found"
		End If
		Return strResult
	End Function

	Public Overloads Function ToString(ByVal strFormat As String) As _
		string
		Return Value.ToString(strFormat )
	End Function

	Public Overrides Function ToSqlString() As String
		if SwDate.IsEmptyDate(Value) then
			' An empty date becomes the lowest value a SQL datetime accepts.
			Return SwString.StrSql(System.Data.SqlTypes.SqlDateTime.MinValue.ToString())
		Else
			Return SwString.StrSqlDate(Value, False)
		End If
	End Function

	Public Overrides Function IsEmptyValue() as Boolean
		Return SwDate.IsEmptyDate(Value)
	End Function

	Public Overrides Function EmptyValue() as VeltaLiaDxBase
		Return new VeltaLiaDxDate(SwDate.EmptyDate())
	End Function

	Public Overrides Function LoadFromDatarow(ByVal dr As datarow, ByVal strFieldName as String) as String
		' Failures come back as messages rather than the exceptions the base class throws.
		If dr Is Nothing Then Return "Unable to load node properties, the datarow is empty."
		If SwDataRow.ColumnExists(dr, strFieldName) then
			Value = SwDataRow.GetDateValue( dr, strFieldName)
			return string.Empty
		Else
			Return "Column " & strFieldName & " does not exist."
		End If
	End Function


End Class
End Namespace
