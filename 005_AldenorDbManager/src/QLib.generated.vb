' Holds import-wizard actions and their field settings in keyed collections and round-trips both
' through XML. Loading runs top-down. A collection's LoadFromXml picks child elements by tag name,
' builds each item with the item's shared LoadFromXml and adds it under its CollectionKeyValue; an
' action's LoadFromXml loads its nested Fields element the same way. Writing mirrors this, with
' each level calling ToXmlString on the level below with the indent raised by one. Failures travel
' back through the ByRef strError string, and a non-empty value makes a collection load stop and
' return Nothing.
Option Strict On
Option Explicit On
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Xml
Imports Aldenor.Types

Public Class ImportWizardActionGeneratedBase
	Private mvarActionName As String
	''' <summary>
	''' Alias for ActionName. The collection loader uses it as the key, so two actions with the same
	''' name cannot both be loaded.
	''' </summary>
	Public Overridable Property CollectionKeyValue() As String
		Get
			Return ActionName
		End Get
		Set(ByVal Value As String)
			ActionName = Value
		End Set
	End Property
	Public Overridable Property ActionName() As String
		Get
			Return mvarActionName
		End Get
		Set(ByVal Value As String)
			mvarActionName = Value
		End Set
	End Property

	Private mvarActionType As ImportWizardActionType
	Public Overridable Property ActionType() As ImportWizardActionType
		Get
			Return mvarActionType
		End Get
		Set(ByVal Value As ImportWizardActionType)
			mvarActionType = Value
		End Set
	End Property

	Private mvarIsEnabled As Boolean
	Public Overridable Property IsEnabled() As Boolean
		Get
			Return mvarIsEnabled
		End Get
		Set(ByVal Value As Boolean)
			mvarIsEnabled = Value
		End Set
	End Property

	Private mvarFileName As String
	Public Overridable Property FileName() As String
		Get
			Return mvarFileName
		End Get
		Set(ByVal Value As String)
			mvarFileName = Value
		End Set
	End Property

	Private mvarQueryType As ImportWizardQueryType
	Public Overridable Property QueryType() As ImportWizardQueryType
		Get
			Return mvarQueryType
		End Get
		Set(ByVal Value As ImportWizardQueryType)
			mvarQueryType = Value
		End Set
	End Property

	Private mvarTableName As String
	Public Overridable Property TableName() As String
		Get
			Return mvarTableName
		End Get
		Set(ByVal Value As String)
			mvarTableName = Value
		End Set
	End Property

	Private mvarSqlQuery As String
	Public Overridable Property SqlQuery() As String
		Get
			Return mvarSqlQuery
		End Get
		Set(ByVal Value As String)
			mvarSqlQuery = Value
		End Set
	End Property

	Private mvarDatabaseClass As String
	Public Overridable Property DatabaseClass() As String
		Get
			Return mvarDatabaseClass
		End Get
		Set(ByVal Value As String)
			mvarDatabaseClass = Value
		End Set
	End Property

	Private mvarLookupTableName As String
	Public Overridable Property LookupTableName() As String
		Get
			Return mvarLookupTableName
		End Get
		Set(ByVal Value As String)
			mvarLookupTableName = Value
		End Set
	End Property

	Private mvarFields As ImportWizardActionFieldCollection
	Public Overridable Property Fields() As ImportWizardActionFieldCollection
		Get
			Return mvarFields
		End Get
		Set(ByVal Value As ImportWizardActionFieldCollection)
			mvarFields = Value
		End Set
	End Property

	''' <summary>
	''' Constructs the derived ImportWizardAction, whose constructor already gives it an empty
	''' Fields collection, so Fields is replaced only when a Fields child element exists. This
	''' method never writes strError itself; it only hands it on to the field collection loader.
	''' </summary>
	Public Shared Function LoadFromXml(ByVal xmlNode As System.Xml.XmlElement, Optional ByRef strError As String = "") As ImportWizardAction
		Dim objNewMember As ImportWizardAction

		objNewMember = New ImportWizardAction
		objNewMember.ActionName = SwXml.GetAttributeString(xmlNode, "ActionName")
		' ToXmlString writes ActionType.ToString, the member name, so this read is given the enum
		' type to pair with that text before the cast.
		objNewMember.ActionType = CType(SwXml.GetAttributeIntegerFromEnum(xmlNode, "ActionType", GetType(ImportWizardActionType)), ImportWizardActionType)
		objNewMember.IsEnabled = SwXml.GetAttributeBoolean(xmlNode, "IsEnabled")
		objNewMember.FileName = SwXml.GetAttributeString(xmlNode, "FileName")
		objNewMember.QueryType = CType(SwXml.GetAttributeIntegerFromEnum(xmlNode, "QueryType", GetType(ImportWizardQueryType)), ImportWizardQueryType)
		objNewMember.TableName = SwXml.GetAttributeString(xmlNode, "TableName")
		objNewMember.SqlQuery = SwXml.GetAttributeString(xmlNode, "SqlQuery")
		objNewMember.DatabaseClass = SwXml.GetAttributeString(xmlNode, "DatabaseClass")
		objNewMember.LookupTableName = SwXml.GetAttributeString(xmlNode, "LookupTableName")

		Dim xmlChild_Fields As System.Xml.XmlElement
		xmlChild_Fields = SwXml.FindChildElementByName(xmlNode, "Fields")
		If Not xmlChild_Fields Is Nothing Then
			' When a field fails to load, the collection loader returns Nothing and leaves its
			' message in strError. That message reaches this method's caller through the ByRef
			' parameter, and the action collection loader checks it right after this call.
			objNewMember.Fields = CType(ImportWizardActionFieldCollection.LoadFromXml(xmlChild_Fields, strError), ImportWizardActionFieldCollection)
		End If


		Return objNewMember

	End Function


	''' <summary>
	''' Indent is four spaces per level, so intIndent 1 puts this tag four spaces in and its fields
	''' eight. Each attribute value goes through SwString.StrXml before being placed between double
	''' quotes. The element is written open, with a separate closing tag, because it holds the
	''' Fields child.
	''' </summary>
	Public Function ToXmlString(ByVal strXmlTag As String, Optional ByVal intIndent As Integer = 0) As String
		Dim strOutput As String = String.Empty
		Dim strIndent As String

		strIndent = Space(intIndent * 4)

		strOutput = strIndent & "<" & strXmlTag
		strOutput &= " ActionName=""" & SwString.StrXml(ActionName) & """"
		strOutput &= " ActionType=""" & SwString.StrXml(ActionType.ToString) & """"
		strOutput &= " IsEnabled=""" & SwString.StrXml(IsEnabled) & """"
		strOutput &= " FileName=""" & SwString.StrXml(FileName) & """"
		strOutput &= " QueryType=""" & SwString.StrXml(QueryType.ToString) & """"
		strOutput &= " TableName=""" & SwString.StrXml(TableName) & """"
		strOutput &= " SqlQuery=""" & SwString.StrXml(SqlQuery) & """"
		strOutput &= " DatabaseClass=""" & SwString.StrXml(DatabaseClass) & """"
		strOutput &= " LookupTableName=""" & SwString.StrXml(LookupTableName) & """"
		strOutput &= " >" & vbCrLf

		' Requires Fields to be set; a new ImportWizardAction has one from its constructor.
		strOutput &= Fields.ToXmlString("Fields", intIndent + 1)

		strOutput &= strIndent & "</" & strXmlTag & ">" & vbCrLf

		Return strOutput
	End Function


End Class

''' <summary>
''' Wraps a VB Collection, which is 1-based and keeps insertion order. Add, keyed Remove and keyed
''' Item catch the Collection's exceptions and report them as an error string, False or Nothing.
''' </summary>
Public Class ImportWizardActionCollectionGeneratedBase
	Implements IEnumerable

	''' <summary>
	''' Holds the actions; a key is optional per item, and only keyed items can be reached by name.
	''' </summary>
	Private mcoll As Collection

	Public Sub New()
		mcoll = New Collection
	End Sub

	Public Overridable ReadOnly Property Count() As Integer
		Get
			Count = mcoll.Count()
		End Get
	End Property

	''' <summary>
	''' Adds without a key, so the item can be reached only by index or enumeration, not by the
	''' string Item or Remove overloads. Returns an empty string on success, otherwise a message.
	''' </summary>
	Public Overridable Function Add(ByVal objItem As ImportWizardAction) As String
		Dim strError As String = String.Empty

		If objItem Is Nothing Then
			strError = "Item cannot be null"
			Return strError
		End If

		Try
			mcoll.Add(objItem, Nothing, Nothing, Nothing)
		Catch e As Exception
			strError = e.Message
		End Try

		Return strError
	End Function

	''' <summary>
	''' Collection.Add throws when strKey is already in use, and the message is returned instead
	''' while the item already stored under that key stays. Example: adding two actions both keyed
	''' "Import" returns an empty string, then an error message.
	''' </summary>
	Public Overridable Function Add(ByVal objItem As ImportWizardAction, ByVal strKey As String) As String
		Dim strError As String = String.Empty

		If objItem Is Nothing Then
			Return "Item cannot be null"
		End If

		Try
			mcoll.Add(objItem, strKey, Nothing, Nothing)
		Catch e As Exception
			strError = e.Message
		End Try

		Return strError
	End Function

	''' <summary>
	''' Matches by reference with Is, not by equal values, and removes only the first match.
	''' Returning straight after the removal keeps the loop from running on past the shortened
	''' collection.
	''' </summary>
	Public Overridable Function Remove(ByVal objItem As ImportWizardAction) As Boolean
		Dim intIndex As Integer

		For intIndex = 1 To mcoll.Count()
			If CType(mcoll.Item(intIndex), ImportWizardAction) Is objItem Then
				mcoll.Remove(intIndex)
				Return True
			End If
		Next

		Return False
	End Function

	''' <summary>
	''' Collection.Remove throws for an unknown key, which is reported as False.
	''' </summary>
	Public Overridable Function Remove(ByVal strKey As String) As Boolean
		Try
			mcoll.Remove(strKey)
			Return True
		Catch e As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Valid indexes run from 1 to Count; with three items, Item(0) and Item(4) both return
	''' Nothing.
	''' </summary>
	Public Overridable Default ReadOnly Property Item(ByVal intIndex As Integer) As ImportWizardAction
		Get
			If intIndex <= 0 Or intIndex > mcoll.Count Then
				Return Nothing
			Else
				Return CType(mcoll.Item(intIndex), ImportWizardAction)
			End If
		End Get
	End Property

	''' <summary>
	''' An unknown key returns Nothing instead of raising the Collection's exception.
	''' </summary>
	Public Overridable Default ReadOnly Property Item(ByVal strKey As String) As ImportWizardAction
		Get
			Try
				Item = CType(mcoll.Item(strKey), ImportWizardAction)
			Catch e As Exception
				Item = Nothing
			End Try
		End Get
	End Property

	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		Return mcoll.GetEnumerator()
	End Function

	''' <summary>
	''' The declared return type is the base class, but the object built is an
	''' ImportWizardActionCollection, so callers may cast it back. Only children named
	''' ImportWizardAction are read; other element names are skipped.
	''' </summary>
	Public Shared Function LoadFromXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As ImportWizardActionCollectionGeneratedBase
		Dim objNewCollection As ImportWizardActionCollection
		Dim objNewMember As ImportWizardAction
		Dim xmlChild As System.Xml.XmlElement

		objNewCollection = New ImportWizardActionCollection

		For Each xmlChild In xmlParent.ChildNodes
			Select Case xmlChild.Name
				Case "ImportWizardAction":
					objNewMember = ImportWizardActionGeneratedBase.LoadFromXml(xmlChild, strError)
					' The first failing item ends the load: the half-built collection is dropped
					' and strError keeps the message for the caller.
					If strError <> "" Then GoTo ExitWithError
					' Keyed by ActionName through CollectionKeyValue, so a repeated action name
					' returns an error here and aborts the whole load.
					strError = objNewCollection.Add(objNewMember, objNewMember.CollectionKeyValue)
					If strError <> "" Then GoTo ExitWithError
			End Select

		Next

		Return objNewCollection

ExitWithError:
		objNewCollection = Nothing
		Return Nothing
	End Function

	''' <summary>
	''' Writes the wrapper tag at intIndent and each action one level deeper under the tag
	''' ImportWizardAction, the name LoadFromXml reads back. An empty collection gives just the
	''' opening and closing tags on two lines.
	''' </summary>
	Public Overridable Function ToXmlString(ByVal strXmlTag As String, Optional ByVal intIndent As Integer = 0) As String
		Dim strOutput As String = String.Empty
		Dim strIndent As String

		strIndent = Space(intIndent * 4)

		strOutput = strIndent & "<" & strXmlTag & ">" & vbCrLf

		Dim objNext As ImportWizardAction
		' For Each over Me goes through GetEnumerator, so actions are written in insertion order,
		' which after a load is document order.
		For Each objNext In Me
			strOutput &= objNext.ToXmlString("ImportWizardAction", intIndent + 1)
		Next

		strOutput &= strIndent & "</" & strXmlTag & ">" & vbCrLf

		Return strOutput
	End Function

End Class

Public Class ImportWizardActionFieldGeneratedBase
	Private mvarFieldName As String
	''' <summary>
	''' Alias for FieldName, used as the key when the field collection loads.
	''' </summary>
	Public Overridable Property CollectionKeyValue() As String
		Get
			Return FieldName
		End Get
		Set(ByVal Value As String)
			FieldName = Value
		End Set
	End Property
	Public Overridable Property FieldName() As String
		Get
			Return mvarFieldName
		End Get
		Set(ByVal Value As String)
			mvarFieldName = Value
		End Set
	End Property

	Private mvarFieldNameAlias As String
	Public Overridable Property FieldNameAlias() As String
		Get
			Return mvarFieldNameAlias
		End Get
		Set(ByVal Value As String)
			mvarFieldNameAlias = Value
		End Set
	End Property

	Private mvarValue As String
	Public Overridable Property Value() As String
		Get
			Return mvarValue
		End Get
		Set(ByVal Value As String)
			mvarValue = Value
		End Set
	End Property

	Private mvarIsIncluded As Boolean
	Public Overridable Property IsIncluded() As Boolean
		Get
			Return mvarIsIncluded
		End Get
		Set(ByVal Value As Boolean)
			mvarIsIncluded = Value
		End Set
	End Property

	Private mvarIsUpdateKey As Boolean
	Public Overridable Property IsUpdateKey() As Boolean
		Get
			Return mvarIsUpdateKey
		End Get
		Set(ByVal Value As Boolean)
			mvarIsUpdateKey = Value
		End Set
	End Property

	Private mvarImportEnumAs As String
	Public Overridable Property ImportEnumAs() As String
		Get
			Return mvarImportEnumAs
		End Get
		Set(ByVal Value As String)
			mvarImportEnumAs = Value
		End Set
	End Property

	Private mvarAutoCalcValue As Boolean
	Public Overridable Property AutoCalcValue() As Boolean
		Get
			Return mvarAutoCalcValue
		End Get
		Set(ByVal Value As Boolean)
			mvarAutoCalcValue = Value
		End Set
	End Property

	Private mvarIsTemporary As Boolean
	Public Overridable Property IsTemporary() As Boolean
		Get
			Return mvarIsTemporary
		End Get
		Set(ByVal Value As Boolean)
			mvarIsTemporary = Value
		End Set
	End Property

	''' <summary>
	''' Reads only attributes; a field has no child elements, and strError is never written.
	''' </summary>
	Public Shared Function LoadFromXml(ByVal xmlNode As System.Xml.XmlElement, Optional ByRef strError As String = "") As ImportWizardActionField
		Dim objNewMember As ImportWizardActionField

		objNewMember = New ImportWizardActionField
		objNewMember.FieldName = SwXml.GetAttributeString(xmlNode, "FieldName")
		objNewMember.FieldNameAlias = SwXml.GetAttributeString(xmlNode, "FieldNameAlias")
		objNewMember.Value = SwXml.GetAttributeString(xmlNode, "Value")
		objNewMember.IsIncluded = SwXml.GetAttributeBoolean(xmlNode, "IsIncluded")
		objNewMember.IsUpdateKey = SwXml.GetAttributeBoolean(xmlNode, "IsUpdateKey")
		objNewMember.ImportEnumAs = SwXml.GetAttributeString(xmlNode, "ImportEnumAs")
		objNewMember.AutoCalcValue = SwXml.GetAttributeBoolean(xmlNode, "AutoCalcValue")
		objNewMember.IsTemporary = SwXml.GetAttributeBoolean(xmlNode, "IsTemporary")

		Return objNewMember

	End Function


	''' <summary>
	''' Written as a self-closing element since a field has no children; attribute values go through
	''' SwString.StrXml as for actions.
	''' </summary>
	Public Function ToXmlString(ByVal strXmlTag As String, Optional ByVal intIndent As Integer = 0) As String
		Dim strOutput As String = String.Empty
		Dim strIndent As String

		strIndent = Space(intIndent * 4)

		strOutput = strIndent & "<" & strXmlTag
		strOutput &= " FieldName=""" & SwString.StrXml(FieldName) & """"
		strOutput &= " FieldNameAlias=""" & SwString.StrXml(FieldNameAlias) & """"
		strOutput &= " Value=""" & SwString.StrXml(Value) & """"
		strOutput &= " IsIncluded=""" & SwString.StrXml(IsIncluded) & """"
		strOutput &= " IsUpdateKey=""" & SwString.StrXml(IsUpdateKey) & """"
		strOutput &= " ImportEnumAs=""" & SwString.StrXml(ImportEnumAs) & """"
		strOutput &= " AutoCalcValue=""" & SwString.StrXml(AutoCalcValue) & """"
		strOutput &= " IsTemporary=""" & SwString.StrXml(IsTemporary) & """"
		strOutput &= " />" & vbCrLf

		Return strOutput
	End Function


End Class

''' <summary>
''' Same storage, error reporting and index rules as the action collection, applied to fields.
''' </summary>
Public Class ImportWizardActionFieldCollectionGeneratedBase
	Implements IEnumerable

	Private mcoll As Collection

	Public Sub New()
		mcoll = New Collection
	End Sub

	Public Overridable ReadOnly Property Count() As Integer
		Get
			Count = mcoll.Count()
		End Get
	End Property

	Public Overridable Function Add(ByVal objItem As ImportWizardActionField) As String
		Dim strError As String = String.Empty

		If objItem Is Nothing Then
			strError = "Item cannot be null"
			Return strError
		End If

		Try
			mcoll.Add(objItem, Nothing, Nothing, Nothing)
		Catch e As Exception
			strError = e.Message
		End Try

		Return strError
	End Function

	Public Overridable Function Add(ByVal objItem As ImportWizardActionField, ByVal strKey As String) As String
		Dim strError As String = String.Empty

		If objItem Is Nothing Then
			Return "Item cannot be null"
		End If

		Try
			mcoll.Add(objItem, strKey, Nothing, Nothing)
		Catch e As Exception
			strError = e.Message
		End Try

		Return strError
	End Function

	Public Overridable Function Remove(ByVal objItem As ImportWizardActionField) As Boolean
		Dim intIndex As Integer

		For intIndex = 1 To mcoll.Count()
			If CType(mcoll.Item(intIndex), ImportWizardActionField) Is objItem Then
				mcoll.Remove(intIndex)
				Return True
			End If
		Next

		Return False
	End Function

	Public Overridable Function Remove(ByVal strKey As String) As Boolean
		Try
			mcoll.Remove(strKey)
			Return True
		Catch e As Exception
			Return False
		End Try
	End Function

	Public Overridable Default ReadOnly Property Item(ByVal intIndex As Integer) As ImportWizardActionField
		Get
			If intIndex <= 0 Or intIndex > mcoll.Count Then
				Return Nothing
			Else
				Return CType(mcoll.Item(intIndex), ImportWizardActionField)
			End If
		End Get
	End Property

	Public Overridable Default ReadOnly Property Item(ByVal strKey As String) As ImportWizardActionField
		Get
			Try
				Item = CType(mcoll.Item(strKey), ImportWizardActionField)
			Catch e As Exception
				Item = Nothing
			End Try
		End Get
	End Property

	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		Return mcoll.GetEnumerator()
	End Function

	''' <summary>
	''' Works as the action loader does, but only ImportWizardActionField children are read and each
	''' is keyed by FieldName. Two fields with one name therefore make the load fail and return
	''' Nothing.
	''' </summary>
	Public Shared Function LoadFromXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As ImportWizardActionFieldCollectionGeneratedBase
		Dim objNewCollection As ImportWizardActionFieldCollection
		Dim objNewMember As ImportWizardActionField
		Dim xmlChild As System.Xml.XmlElement

		objNewCollection = New ImportWizardActionFieldCollection

		For Each xmlChild In xmlParent.ChildNodes
			Select Case xmlChild.Name
				Case "ImportWizardActionField":
					objNewMember = ImportWizardActionFieldGeneratedBase.LoadFromXml(xmlChild, strError)
					If strError <> "" Then GoTo ExitWithError
					strError = objNewCollection.Add(objNewMember, objNewMember.CollectionKeyValue)
					If strError <> "" Then GoTo ExitWithError
			End Select

		Next

		Return objNewCollection

ExitWithError:
		objNewCollection = Nothing
		Return Nothing
	End Function

	''' <summary>
	''' Each field is written one level deeper under the tag ImportWizardActionField, matching what
	''' LoadFromXml reads.
	''' </summary>
	Public Overridable Function ToXmlString(ByVal strXmlTag As String, Optional ByVal intIndent As Integer = 0) As String
		Dim strOutput As String = String.Empty
		Dim strIndent As String

		strIndent = Space(intIndent * 4)

		strOutput = strIndent & "<" & strXmlTag & ">" & vbCrLf

		Dim objNext As ImportWizardActionField
		For Each objNext In Me
			strOutput &= objNext.ToXmlString("ImportWizardActionField", intIndent + 1)
		Next

		strOutput &= strIndent & "</" & strXmlTag & ">" & vbCrLf

		Return strOutput
	End Function

End Class
