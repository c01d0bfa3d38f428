' Describes one section of a report template: its row and field ranges, output bookkeeping, and
' options parsed from a position string. It also supplies a list that finds sections by position.
' Setting Position keeps the first word and passes each remaining space-separated token to
' ParseAttribute, which fills RepeatOnPage, GroupOn, GroupField, Filter and GrandTotal. RowCount
' is computed from RowStart and RowEnd, so both must be set before it is read.
Option Explicit On
Imports Aldenor.Types

Namespace Aldenor.Office.DseReports
	Public Class DseSection

		''' <summary>
		''' Holds only the first word of the assigned Position string; the attribute tokens after it
		''' are parsed into other fields and not kept here.
		''' </summary>
		Private mvarPosition As String
		Private mvarRowStart As Integer
		Private mvarRowEnd As Integer
		Private mvarFieldStart As Integer
		Private mvarFieldEnd As Integer
		Private mvarOutputRowStart As Integer
		Private mvarOutputRecordCount As Integer
		Private mvarRepeatOnPage As Boolean
		Private mvarGroupOn As String
		''' <summary>
		''' Created by ParseAttribute when a groupfield token appears, with its Section pointing
		''' back to this object.
		''' </summary>
		Private mvarGroupField As DseField
		Private mvarFilter As String
		Private mvarGrandTotal As String
		Private mvarRoot As DseXNode

		Public Overridable Property RowStart() As Integer
			Get
				Return mvarRowStart
			End Get
			Set(ByVal value As Integer)
				mvarRowStart = value
			End Set
		End Property
		Public Overridable Property RowEnd() As Integer
			Get
				Return mvarRowEnd
			End Get
			Set(ByVal value As Integer)
				mvarRowEnd = value
			End Set
		End Property
		Public Overridable Property FieldStart() As Integer
			Get
				Return mvarFieldStart
			End Get
			Set(ByVal value As Integer)
				mvarFieldStart = value
			End Set
		End Property
		Public Overridable Property FieldEnd() As Integer
			Get
				Return mvarFieldEnd
			End Get
			Set(ByVal value As Integer)
				mvarFieldEnd = value
			End Set
		End Property
		Public Overridable Property OutputRowStart() As Integer
			Get
				Return mvarOutputRowStart
			End Get
			Set(ByVal value As Integer)
				mvarOutputRowStart = value
			End Set
		End Property
		Public Overridable Property OutputRecordCount() As Integer
			Get
				Return mvarOutputRecordCount
			End Get
			Set(ByVal value As Integer)
				mvarOutputRecordCount = value
			End Set
		End Property
		Public Overridable Property RepeatOnPage() As Boolean
			Get
				Return mvarRepeatOnPage
			End Get
			Set(ByVal value As Boolean)
				mvarRepeatOnPage = value
			End Set
		End Property
		Public Overridable Property GroupOn() As String
			Get
				Return mvarGroupOn
			End Get
			Set(ByVal value As String)
				mvarGroupOn = value
			End Set
		End Property
		Public Overridable Property GroupField() As DseField
			Get
				Return mvarGroupField
			End Get
			Set(ByVal value As DseField)
				mvarGroupField = value
			End Set
		End Property
		Public Overridable Property Filter() As String
			Get
				Return mvarFilter
			End Get
			Set(ByVal value As String)
				mvarFilter = value
			End Set
		End Property
		Public Overridable Property GrandTotal() As String
			Get
				Return mvarGrandTotal
			End Get
			Set(ByVal value As String)
				mvarGrandTotal = value
			End Set
		End Property
		Public Overridable Property Root() As DseXNode
			Get
				Return mvarRoot
			End Get
			Set(ByVal value As DseXNode)
				mvarRoot = value
			End Set
		End Property

		''' <summary>
		''' Example: assigning "Detail repeatonpage groupon=Region" stores "Detail", sets
		''' RepeatOnPage to True and sets GroupOn to "region". A value with no space is stored
		''' whole, and no attribute is touched.
		''' </summary>
		Public Property Position() As String
			Get
				Return mvarPosition
			End Get
			Set(ByVal value As String)
				Dim intPos As Integer
				Dim strAttributeStr As String
				Dim bDone As Boolean
				intPos = InStr(value, " ")
				If intPos = 0 Then
					mvarPosition = value
				Else
					mvarPosition = Left(value, intPos - 1)
					value = Trim(Mid(value, intPos + 1))
					' The loop ends only when the trimmed remainder is empty, so each pass has to
					' consume at least one token from value.
					Do Until bDone
						strAttributeStr = Trim(SwString.StrStripValue(value, " "))
						value = Trim(value)
						ParseAttribute(strAttributeStr)
						If value = "" Then bDone = True
					Loop
				End If
			End Set
		End Property
		''' <summary>
		''' Splits a token at its first equals sign into a name and a value; a token without one is
		''' a bare name with an empty value. Names match case-insensitively and unknown names are
		''' ignored. GroupOn, Filter and GrandTotal store the value lowercased, while the groupfield
		''' code keeps its case. repeatonpage sets True whatever value follows it.
		''' </summary>
		Private Sub ParseAttribute(ByRef strAttributeStr As String)
			Dim intPos As Integer
			Dim strAttName As String
			Dim strAttValue As String
			strAttValue = String.Empty
			intPos = InStr(strAttributeStr, "=")
			If intPos > 0 Then
				strAttName = Left(strAttributeStr, intPos - 1)
				strAttValue = Mid(strAttributeStr, intPos + 1)
			Else
				strAttName = strAttributeStr
			End If

			Select Case LCase(strAttName)
				Case "repeatonpage"
					RepeatOnPage = True
				Case "groupon"
					GroupOn = LCase(strAttValue)
				Case "groupfield"
					GroupField = New DseField()
					GroupField.FieldCode = strAttValue
					GroupField.FieldType = DseFieldType.GroupField
					GroupField.Section = Me
				Case "filter"
					Filter = LCase(strAttValue)
				Case "grandtotal"
					GrandTotal = LCase(strAttValue)
			End Select
		End Sub
		''' <summary>
		''' Inclusive count: RowStart 5 and RowEnd 7 give 3, and equal bounds give 1.
		''' </summary>
		Public ReadOnly Property RowCount() As Integer
			Get
				RowCount = RowEnd - RowStart + 1
			End Get
		End Property
	End Class
	Public Class DesSectionList
		Inherits List(Of DseSection)

		''' <summary>
		''' Returns the first section whose Position equals the argument, or Nothing when none does;
		''' a later section with the same position is never returned.
		''' </summary>
		Public Function FindByPosition(ByVal strPosition As String) As DseSection
			Dim objSec As DseSection
			For Each objSec In Me
				If objSec.Position = strPosition Then Return objSec
			Next
			Return Nothing
		End Function
	End Class
	Public Class DseSectionCollection
		Inherits DesSectionList
	End Class
End Namespace
