' Turns rows from the SNVT database tables into in-memory lookup objects: SNVT types, their
' elements, and enum values. Each SNVT type carries Niagara generation settings for the demux,
' mux, NCI mux, to-enum and from-enum objects. VeltaLiaLonSnvtList loads SNVT rows first and
' indexes them in a dictionary by SnvtTypeIndex. Element rows are then attached to their parent
' through that dictionary, so LoadSnvtsFromDataTable must run before LoadElementsFromDataTable.
' Both loaders stop at the first problem and return its message, or an empty string when every row
' was taken. Enum values are kept in a flat list and searched linearly by enum index or by enum
' name.
Imports Aldenor.Data
Imports Aldenor.Types

Namespace Node.Devices.Lon.Snvt
	' Look up table information for Snvt types
	Public Class VeltaLiaLonSnvt
		' Internal Database information
		Public SnvtTypeIndex As Integer = 0
		Public SnvtName As String = String.Empty
		Public SnvtDataType As Aldenor.Qt.Node.Devices.Lon.Snvt.SnvtDataType

		''' <summary>
		''' Demux settings are public fields filled in the constructor from the columns of the same
		''' names.
		''' </summary>
		Public DeMuxNiagaraGenerate As Boolean
		Public DeMuxNiagaraModule As String = String.Empty
		Public DeMuxNiagaraClassPath As String = String.Empty
		Public DeMuxNiagaraObjectName As String = String.Empty
		Public DeMuxNiagaraObjectHeight As Integer
		Public DeMuxNiagaraInputAttribute As String = String.Empty

		''' <summary>
		''' Mux settings are private because there are two sets of them, this plain set and the NCI
		''' set below. Callers read them through the MuxNiagara* functions, which pick a set from a
		''' Boolean flag.
		''' </summary>
		Private mvarMuxNiagaraGenerate As Boolean
		Private mvarMuxNiagaraModule As String = String.Empty
		Private mvarMuxNiagaraClassPath As String = String.Empty
		Private mvarMuxNiagaraObjectName As String = String.Empty
		Private mvarMuxNiagaraObjectHeight As Integer
		Private mvarMuxNiagaraOutputAttribute As String = String.Empty

		''' <summary>
		''' To-enum and from-enum settings follow the same pattern as demux: public fields filled
		''' from same-named columns.
		''' </summary>
		Public ToEnumNiagaraGenerate As Boolean
		Public ToEnumNiagaraModule As String = String.Empty
		Public ToEnumNiagaraClassPath As String = String.Empty
		Public ToEnumNiagaraObjectName As String = String.Empty
		Public ToEnumNiagaraObjectHeight As Integer
		Public ToEnumNiagaraInputAttribute As String = String.Empty
		Public ToEnumNiagaraOutputAttribute As String = String.Empty
		Public ToEnumNiagaraDefaultProperty As String = String.Empty

		Public FromEnumNiagaraGenerate As Boolean
		Public FromEnumNiagaraModule As String = String.Empty
		Public FromEnumNiagaraClassPath As String = String.Empty
		Public FromEnumNiagaraObjectName As String = String.Empty
		Public FromEnumNiagaraObjectHeight As Integer
		Public FromEnumNiagaraInputAttribute As String = String.Empty
		Public FromEnumNiagaraOutputAttribute As String = String.Empty
		Public FromEnumNiagaraDefaultProperty As String = String.Empty

		''' <summary>
		''' The NCI mux set is read from columns prefixed "NciMux" and is only reachable through the
		''' MuxNiagara* functions with boolNci = True.
		''' </summary>
		Private mvarNciMuxNiagaraGenerate As Boolean
		Private mvarNciMuxNiagaraModule As String = String.Empty
		Private mvarNciMuxNiagaraClassPath As String = String.Empty
		Private mvarNciMuxNiagaraObjectName As String = String.Empty
		Private mvarNciMuxNiagaraObjectHeight As Integer
		Private mvarNciMuxNiagaraOutputAttribute As String = String.Empty

		' Snvt Elements collection
		Public SnvtElements As New VeltaLiaLonSnvtElementList

		''' <summary>
		''' Every field comes from the column named like it, minus any mvar prefix. Every getter is
		''' given 0 or an empty string for its last two arguments. Generate flags are read as
		''' strings and turned into Boolean by SwBoolean.Parse.
		''' </summary>
		Public Sub New(ByVal drSnvt As DataRow)
			Me.SnvtTypeIndex = SwDataRow.GetIntegerValue(drSnvt, "SnvtTypeIndex", 0, 0)
			Me.SnvtName = SwDataRow.GetStringValue(drSnvt, "SnvtName", "", "")
			' SnvtDataType.Unknown is passed to SwEnum.Parse as the fallback for a data type text
			' it cannot match.
			Me.SnvtDataType = SwEnum.Parse(Of SnvtDataType)(SwDataRow.GetStringValue(drSnvt, "SnvtDataType", "", ""), SnvtDataType.Unknown)

			Me.DeMuxNiagaraGenerate = SwBoolean.Parse(SwDataRow.GetStringValue(drSnvt, "DeMuxNiagaraGenerate", "", ""))
			Me.DeMuxNiagaraModule = SwDataRow.GetStringValue(drSnvt, "DeMuxNiagaraModule", "", "")
			Me.DeMuxNiagaraClassPath = SwDataRow.GetStringValue(drSnvt, "DeMuxNiagaraClassPath", "", "")
			Me.DeMuxNiagaraObjectName = SwDataRow.GetStringValue(drSnvt, "DeMuxNiagaraObjectName", "", "")
			Me.DeMuxNiagaraObjectHeight = SwDataRow.GetIntegerValue(drSnvt, "DeMuxNiagaraObjectHeight", 0, 0)
			Me.DeMuxNiagaraInputAttribute = SwDataRow.GetStringValue(drSnvt, "DeMuxNiagaraInputAttribute", "", "")

			Me.mvarMuxNiagaraGenerate = SwBoolean.Parse(SwDataRow.GetStringValue(drSnvt, "MuxNiagaraGenerate", "", ""))
			Me.mvarMuxNiagaraModule = SwDataRow.GetStringValue(drSnvt, "MuxNiagaraModule", "", "")
			Me.mvarMuxNiagaraClassPath = SwDataRow.GetStringValue(drSnvt, "MuxNiagaraClassPath", "", "")
			Me.mvarMuxNiagaraObjectName = SwDataRow.GetStringValue(drSnvt, "MuxNiagaraObjectName", "", "")
			Me.mvarMuxNiagaraObjectHeight = SwDataRow.GetIntegerValue(drSnvt, "MuxNiagaraObjectHeight", 0, 0)
			Me.mvarMuxNiagaraOutputAttribute = SwDataRow.GetStringValue(drSnvt, "MuxNiagaraOutputAttribute", "", "")

			Me.ToEnumNiagaraGenerate = SwBoolean.Parse(SwDataRow.GetStringValue(drSnvt, "ToEnumNiagaraGenerate", "", ""))
			Me.ToEnumNiagaraModule = SwDataRow.GetStringValue(drSnvt, "ToEnumNiagaraModule", "", "")
			Me.ToEnumNiagaraClassPath = SwDataRow.GetStringValue(drSnvt, "ToEnumNiagaraClassPath", "", "")
			Me.ToEnumNiagaraObjectName = SwDataRow.GetStringValue(drSnvt, "ToEnumNiagaraObjectName", "", "")
			Me.ToEnumNiagaraObjectHeight = SwDataRow.GetIntegerValue(drSnvt, "ToEnumNiagaraObjectHeight", 0, 0)
			Me.ToEnumNiagaraInputAttribute = SwDataRow.GetStringValue(drSnvt, "ToEnumNiagaraInputAttribute", "", "")
			Me.ToEnumNiagaraOutputAttribute = SwDataRow.GetStringValue(drSnvt, "ToEnumNiagaraOutputAttribute", "", "")
			Me.ToEnumNiagaraDefaultProperty = SwDataRow.GetStringValue(drSnvt, "ToEnumNiagaraDefaultProperty", "", "")

			Me.FromEnumNiagaraGenerate = SwBoolean.Parse(SwDataRow.GetStringValue(drSnvt, "FromEnumNiagaraGenerate", "", ""))
			Me.FromEnumNiagaraModule = SwDataRow.GetStringValue(drSnvt, "FromEnumNiagaraModule", "", "")
			Me.FromEnumNiagaraClassPath = SwDataRow.GetStringValue(drSnvt, "FromEnumNiagaraClassPath", "", "")
			Me.FromEnumNiagaraObjectName = SwDataRow.GetStringValue(drSnvt, "FromEnumNiagaraObjectName", "", "")
			Me.FromEnumNiagaraObjectHeight = SwDataRow.GetIntegerValue(drSnvt, "FromEnumNiagaraObjectHeight", 0, 0)
			Me.FromEnumNiagaraInputAttribute = SwDataRow.GetStringValue(drSnvt, "FromEnumNiagaraInputAttribute", "", "")
			Me.FromEnumNiagaraOutputAttribute = SwDataRow.GetStringValue(drSnvt, "FromEnumNiagaraOutputAttribute", "", "")
			Me.FromEnumNiagaraDefaultProperty = SwDataRow.GetStringValue(drSnvt, "FromEnumNiagaraDefaultProperty", "", "")

			Me.mvarNciMuxNiagaraGenerate = SwBoolean.Parse(SwDataRow.GetStringValue(drSnvt, "NciMuxNiagaraGenerate", "", ""))
			Me.mvarNciMuxNiagaraModule = SwDataRow.GetStringValue(drSnvt, "NciMuxNiagaraModule", "", "")
			Me.mvarNciMuxNiagaraClassPath = SwDataRow.GetStringValue(drSnvt, "NciMuxNiagaraClassPath", "", "")
			Me.mvarNciMuxNiagaraObjectName = SwDataRow.GetStringValue(drSnvt, "NciMuxNiagaraObjectName", "", "")
			Me.mvarNciMuxNiagaraObjectHeight = SwDataRow.GetIntegerValue(drSnvt, "NciMuxNiagaraObjectHeight", 0, 0)
			Me.mvarNciMuxNiagaraOutputAttribute = SwDataRow.GetStringValue(drSnvt, "NciMuxNiagaraOutputAttribute", "", "")
		End Sub

		''' <summary>
		''' boolNci = True returns the NCI mux value and False returns the plain mux value. The
		''' other five MuxNiagara* accessors below use the same rule.
		''' </summary>
		Public Function MuxNiagaraGenerate(ByVal boolNci As Boolean) As Boolean
			If boolNci Then Return Me.mvarNciMuxNiagaraGenerate
			Return Me.mvarMuxNiagaraGenerate
		End Function
		Public Function MuxNiagaraModule(ByVal boolNci As Boolean) As String
			If boolNci Then Return Me.mvarNciMuxNiagaraModule
			Return Me.mvarMuxNiagaraModule
		End Function
		Public Function MuxNiagaraClassPath(ByVal boolNci As Boolean) As String
			If boolNci Then Return Me.mvarNciMuxNiagaraClassPath
			Return Me.mvarMuxNiagaraClassPath
		End Function
		Public Function MuxNiagaraObjectName(ByVal boolNci As Boolean) As String
			If boolNci Then Return Me.mvarNciMuxNiagaraObjectName
			Return Me.mvarMuxNiagaraObjectName
		End Function
		Public Function MuxNiagaraObjectHeight(ByVal boolNci As Boolean) As Integer
			If boolNci Then Return Me.mvarNciMuxNiagaraObjectHeight
			Return Me.mvarMuxNiagaraObjectHeight
		End Function
		Public Function MuxNiagaraOutputAttribute(ByVal boolNci As Boolean) As String
			If boolNci Then Return Me.mvarNciMuxNiagaraOutputAttribute
			Return Me.mvarMuxNiagaraOutputAttribute
		End Function

		''' <summary>
		''' The class name is ClassPath &amp; "." &amp; ObjectName, so path "a.b" with name "C"
		''' gives "a.b.C". An empty path yields an empty string even when ObjectName is set, so an
		''' empty result means no class is configured. A path with an empty name gives "a.b.".
		''' </summary>
		Public Function DeMuxNiagaraClass() As String
			If Me.DeMuxNiagaraClassPath = String.Empty Then Return String.Empty
			Return Me.DeMuxNiagaraClassPath & "." & Me.DeMuxNiagaraObjectName
		End Function
		''' <summary>
		''' The same flag selects both the path and the name, so the two always come from one set.
		''' If the NCI path is empty, the result is empty even when the plain set has a path.
		''' </summary>
		Public Function MuxNiagaraClass(ByVal boolNci As Boolean) As String
			If Me.MuxNiagaraClassPath(boolNci) = String.Empty Then Return String.Empty
			Return Me.MuxNiagaraClassPath(boolNci) & "." & Me.MuxNiagaraObjectName(boolNci)
		End Function
		''' <summary>
		''' Same joining rule as DeMuxNiagaraClass, applied to the to-enum settings.
		''' </summary>
		Public Function ToEnumNiagaraClass() As String
			If Me.ToEnumNiagaraClassPath = String.Empty Then Return String.Empty
			Return Me.ToEnumNiagaraClassPath & "." & Me.ToEnumNiagaraObjectName
		End Function
		''' <summary>
		''' Same joining rule, applied to the from-enum settings.
		''' </summary>
		Public Function FromEnumNiagaraClass() As String
			If Me.FromEnumNiagaraClassPath = String.Empty Then Return String.Empty
			Return Me.FromEnumNiagaraClassPath & "." & Me.FromEnumNiagaraObjectName
		End Function
	End Class

	''' <summary>
	''' Holds the SNVTs both as a list and in a dictionary keyed by SnvtTypeIndex. The dictionary is
	''' filled only by LoadSnvtsFromDataTable, so FindBySnvtTypeIndex sees only SNVTs loaded there.
	''' </summary>
	Public Class VeltaLiaLonSnvtList
		Inherits Generic.List(Of VeltaLiaLonSnvt)

		Private dict As Generic.Dictionary(Of Integer, VeltaLiaLonSnvt)

		Public Sub New()
			Me.dict = New Generic.Dictionary(Of Integer, VeltaLiaLonSnvt)
		End Sub

		''' <summary>
		''' Checks ContainsKey first, so an unknown index returns Nothing rather than throwing as
		''' the dictionary indexer would.
		''' </summary>
		Public Function FindBySnvtTypeIndex(ByVal intSnvtTypeIndex As Integer) As VeltaLiaLonSnvt
			If Not Me.dict.ContainsKey(intSnvtTypeIndex) Then Return Nothing

			Return Me.dict(intSnvtTypeIndex)
		End Function

		''' <summary>
		''' Returns an empty string when all rows load. A repeated SnvtTypeIndex returns a message
		''' instead and ends the loop, leaving later rows unread.
		''' </summary>
		Public Function LoadSnvtsFromDataTable(ByVal dtSnvts As DataTable) As String

			Dim strError As String = String.Empty
			For Each drSnvt As DataRow In dtSnvts.Rows
				Dim snvt As New VeltaLiaLonSnvt(drSnvt)
				' The SNVT joins the list before the duplicate check. On a repeat, both rows sit
				' in the list while the dictionary keeps the first one.
				Me.Add(snvt)

				' Add snvt to dictionary
				If Me.dict.ContainsKey(snvt.SnvtTypeIndex) Then
					' For a second row with index 5 the message reads "There are multiple SNVTs
					' with Index Number 5 in the SNVT database table".
					strError = "There are multiple SNVTs with Index Number " & snvt.SnvtTypeIndex & " in the SNVT database table"
					Exit For
				Else
					Me.dict.Add(snvt.SnvtTypeIndex, snvt)
				End If
			Next

			Return strError
		End Function
		''' <summary>
		''' Each element row's SnvtTypeIndex column picks its parent through FindBySnvtTypeIndex, so
		''' the SNVTs must already be loaded.
		''' </summary>
		Public Function LoadElementsFromDataTable(ByVal dtElements As DataTable) As String

			Dim strError As String = String.Empty
			For Each drElement As DataRow In dtElements.Rows
				' Find Snvt by SnvtIndex
				Dim intSnvtIndex As Integer = SwDataRow.GetIntegerValue(drElement, "SnvtTypeIndex", 0, 0)
				Dim snvt As VeltaLiaLonSnvt = FindBySnvtTypeIndex(intSnvtIndex)
				' The first element with no matching SNVT ends loading and returns a message
				' naming the index and element. Elements from earlier rows stay attached.
				If snvt Is Nothing Then
					strError = "Unable to find SNVT # " & intSnvtIndex.ToString & " to add SNVT element '" & SwDataRow.GetStringValue(drElement, "ElementName", "", "") & "'"
					Exit For
				End If

				' Create element and put on snvt
				Dim se As New VeltaLiaLonSnvtElement(drElement)
				' Sets the back-link before adding, so every element in a SnvtElements list built
				' here knows its SNVT.
				se.ParentSnvt = snvt
				snvt.SnvtElements.Add(se)
			Next

			Return strError
		End Function

	End Class

End Namespace
Namespace Node.Devices.Lon.Snvt

	' Look up information for SNVT elements
	Public Class VeltaLiaLonSnvtElement
		''' <summary>
		''' Set by VeltaLiaLonSnvtList.LoadElementsFromDataTable when the element is attached.
		''' </summary>
		Public ParentSnvt As VeltaLiaLonSnvt
		''' <summary>
		''' Element fields are filled in the constructor from the columns of the same names.
		''' </summary>
		Public ElementIndex As Integer
		Public ElementName As String = String.Empty
		Public ElementDataType As String = String.Empty
		Public ElementEnumName As String = String.Empty
		Public NiagaraPropertyName As String = String.Empty
		Public NiagaraPropertyType As String = String.Empty
		Public DeMuxNiagaraProperty As String = String.Empty
		Public MuxNiagaraProperty As String = String.Empty
		Public MuxNiagaraDefaultProperty As String = String.Empty
		Public MuxNiagaraDefaultPropertyValues As String = String.Empty
		''' <summary>
		''' Each element has its own to-enum settings, combined by ToEnumNiagaraClass below with the
		''' same rule as at SNVT level.
		''' </summary>
		Public ToEnumNiagaraGenerate As Boolean
		Public ToEnumNiagaraModule As String = String.Empty
		Public ToEnumNiagaraClassPath As String = String.Empty
		Public ToEnumNiagaraObjectName As String = String.Empty
		Public ToEnumNiagaraObjectHeight As Integer
		Public ToEnumNiagaraInputAttribute As String = String.Empty
		Public ToEnumNiagaraOutputAttribute As String = String.Empty
		Public ToEnumNiagaraDefaultProperty As String = String.Empty

		''' <summary>
		''' Reads every field with the same SwDataRow getters and arguments as the SNVT constructor.
		''' ParentSnvt is left unset until the element is attached.
		''' </summary>
		Public Sub New(ByVal drElement As DataRow)
			Me.ElementIndex = SwDataRow.GetIntegerValue(drElement, "ElementIndex", 0, 0)
			Me.ElementName = SwDataRow.GetStringValue(drElement, "ElementName", "", "")
			Me.ElementDataType = SwDataRow.GetStringValue(drElement, "ElementDataType", "", "")
			Me.ElementEnumName = SwDataRow.GetStringValue(drElement, "ElementEnumName", "", "")
			Me.NiagaraPropertyName = SwDataRow.GetStringValue(drElement, "NiagaraPropertyName", "", "")
			Me.NiagaraPropertyType = SwDataRow.GetStringValue(drElement, "NiagaraPropertyType", "", "")
			Me.DeMuxNiagaraProperty = SwDataRow.GetStringValue(drElement, "DeMuxNiagaraProperty", "", "")

			Me.MuxNiagaraProperty = SwDataRow.GetStringValue(drElement, "MuxNiagaraProperty", "", "")
			Me.MuxNiagaraDefaultProperty = SwDataRow.GetStringValue(drElement, "MuxNiagaraDefaultProperty", "", "")
			Me.MuxNiagaraDefaultPropertyValues = SwDataRow.GetStringValue(drElement, "MuxNiagaraDefaultPropertyValues", "", "")

			Me.ToEnumNiagaraGenerate = SwBoolean.Parse(SwDataRow.GetStringValue(drElement, "ToEnumNiagaraGenerate", "", ""))
			Me.ToEnumNiagaraModule = SwDataRow.GetStringValue(drElement, "ToEnumNiagaraModule", "", "")
			Me.ToEnumNiagaraClassPath = SwDataRow.GetStringValue(drElement, "ToEnumNiagaraClassPath", "", "")
			Me.ToEnumNiagaraObjectName = SwDataRow.GetStringValue(drElement, "ToEnumNiagaraObjectName", "", "")
			Me.ToEnumNiagaraObjectHeight = SwDataRow.GetIntegerValue(drElement, "ToEnumNiagaraObjectHeight", 0, 0)
			Me.ToEnumNiagaraInputAttribute = SwDataRow.GetStringValue(drElement, "ToEnumNiagaraInputAttribute", "", "")
			Me.ToEnumNiagaraOutputAttribute = SwDataRow.GetStringValue(drElement, "ToEnumNiagaraOutputAttribute", "", "")
			Me.ToEnumNiagaraDefaultProperty = SwDataRow.GetStringValue(drElement, "ToEnumNiagaraDefaultProperty", "", "")
		End Sub

		' Find Niagara Class Path and Module object name
		Public Function ToEnumNiagaraClass() As String
			' An empty class path gives an empty string; otherwise path and object name are joined
			' with ".".
			If Me.ToEnumNiagaraClassPath = String.Empty Then Return String.Empty
			Return Me.ToEnumNiagaraClassPath & "." & Me.ToEnumNiagaraObjectName
		End Function

		''' <summary>
		''' With no value map, returns the Boolean as lower-case text, so True gives "true".
		''' Otherwise it builds a parameter collection from the map, passing ";" and "=" as
		''' separators. It then reads the "true" or "false" key, with "true" or "false" as the
		''' fallback if the key is absent.
		''' </summary>
		Public Function GetMuxNiagaraDefaultPropertyValue(ByVal boolValue As Boolean) As String
			If Me.MuxNiagaraDefaultPropertyValues = String.Empty Then Return boolValue.ToString.ToLower
			Dim params As SwParameterCollection = SwParameterCollection.FromString(Me.MuxNiagaraDefaultPropertyValues, ";", "=")
			If boolValue Then Return params.GetParameterString("true", "true")
			Return params.GetParameterString("false", "false")
		End Function

		''' <summary>
		''' Looks up the element's enum name and intValue in the global database's SnvtEnumValues
		''' through the name-based overload. strError is written only on a miss, so a caller must
		''' clear it beforehand to tell success from an earlier failure.
		''' </summary>
		Public Function GetMuxNiagaraDefaultPropertyValueForEnum(ByVal intValue As Integer, ByRef strError As String) As String
			' Find Enum Value
			Dim enumValue As VeltaLiaLonSnvtEnumValue = VeltaLiaLonProfileDatabase.GlobalDatabase.SnvtEnumValues.FindByValueInteger(Me.ElementEnumName, intValue)
			If enumValue Is Nothing Then
				strError = "Unable to find Enum Value for enum:value '" & Me.ElementEnumName & ":" & intValue.ToString & "'"
				Return String.Empty
			End If

			' On a match, returns that enum value's Niagara property text.
			Return enumValue.ValueNiagaraProperty
		End Function

	End Class

	Public Class VeltaLiaLonSnvtElementList
		Inherits Generic.List(Of VeltaLiaLonSnvtElement)

		''' <summary>
		''' Scans in list order and returns the first element with that index, or Nothing if none
		''' matches.
		''' </summary>
		Public Function FindByElementIndex(ByVal intElementIndex As Integer) As VeltaLiaLonSnvtElement
			For Each se As VeltaLiaLonSnvtElement In Me
				If se.ElementIndex = intElementIndex Then Return se
			Next

			Return Nothing
		End Function

	End Class

	' Look up information for SNVT enum values
	Public Class VeltaLiaLonSnvtEnumValue
		''' <summary>
		''' Enum value fields are filled in the constructor from the columns of the same names.
		''' </summary>
		Public EnumIndex As Integer
		Public EnumName As String = String.Empty
		Public ValueInteger As Integer
		Public ValueNiagaraProperty As String = String.Empty
		Public ValueNameConst As String = String.Empty

		''' <summary>
		''' Reads each field with the SwDataRow getters, given 0 or an empty string for their last
		''' two arguments.
		''' </summary>
		Public Sub New(ByVal drEnumValue As DataRow)
			Me.EnumIndex = SwDataRow.GetIntegerValue(drEnumValue, "EnumIndex", 0, 0)
			Me.EnumName = SwDataRow.GetStringValue(drEnumValue, "EnumName", "", "")
			Me.ValueInteger = SwDataRow.GetIntegerValue(drEnumValue, "ValueInteger", 0, 0)
			Me.ValueNiagaraProperty = SwDataRow.GetStringValue(drEnumValue, "ValueNiagaraProperty", "", "")
			Me.ValueNameConst = SwDataRow.GetStringValue(drEnumValue, "ValueNameConst", "", "")
		End Sub

	End Class

	Public Class VeltaLiaLonSnvtEnumValueList
		Inherits Generic.List(Of VeltaLiaLonSnvtEnumValue)
		''' <summary>
		''' Adds every row with no checks, so duplicates are kept and the returned text is always
		''' empty.
		''' </summary>
		Public Function LoadEnumValuesFromDataTable(ByVal dtSnvtEnumValues As DataTable) As String

			Dim strError As String = String.Empty
			For Each drEnumValue As DataRow In dtSnvtEnumValues.Rows
				Dim ev As New VeltaLiaLonSnvtEnumValue(drEnumValue)
				Me.Add(ev)
			Next

			Return strError
		End Function


		''' <summary>
		''' Matches EnumIndex and value numerically. The first match in load order wins; Nothing
		''' means no match.
		''' </summary>
		Public Function FindByValueInteger(ByVal intEnumIndex As Integer, ByVal intValueInteger As Integer) As VeltaLiaLonSnvtEnumValue
			For Each ev As VeltaLiaLonSnvtEnumValue In Me
				If ev.EnumIndex = intEnumIndex AndAlso ev.ValueInteger = intValueInteger Then Return ev
			Next

			Return Nothing
		End Function
		''' <summary>
		''' Compares names after ToLower on both sides, so "Foo" and "foo" match. The value must
		''' match exactly, and the first match in load order wins.
		''' </summary>
		Public Function FindByValueInteger(ByVal strEnumName As String, ByVal intValueInteger As Integer) As VeltaLiaLonSnvtEnumValue
			For Each ev As VeltaLiaLonSnvtEnumValue In Me
				If ev.EnumName.ToLower = strEnumName.ToLower AndAlso ev.ValueInteger = intValueInteger Then Return ev
			Next

			Return Nothing
		End Function

	End Class


End Namespace
