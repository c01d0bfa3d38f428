' Adds behavior to the import-wizard types and models a class definition used to build tables.
' Actions turn their settings into query text, the collections add name lookups, keyed adds and
' clean-up, and a field falls back to its own name when no alias is set. QLibClass links to its
' parent through InheritsClass. ParentClasses, ClassFullName and PropertiesAll walk that chain
' root first, ParseXml fills a class from XML with only the parent's name, and SqlCreateTable
' builds SQL from the class's own properties.
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Xml
Imports Aldenor.Types
Imports System.Xml

Public Class ImportWizardAction
	Inherits ImportWizardActionGeneratedBase
	Public Sub New()
		MyBase.New()
		' Gives each new action an empty field collection, which ToXmlString relies on.
		Me.Fields = New ImportWizardActionFieldCollection
	End Sub

	Public Function TableNameOrQueryForDisplay() As String
		If Me.QueryType = ImportWizardQueryType.Table Then
			Return Me.TableName
		ElseIf Me.QueryType = ImportWizardQueryType.SqlQuery Then
			Return "{SQL Query}"
		Else
			Return String.Empty
		End If
	End Function

	''' <summary>
	''' For a table source, the table name goes in brackets, with "$" added when
	''' FileSpecFileExt(FileName), lowercased, equals "xls". With TableName Sheet1 that yields
	''' SELECT * FROM [Sheet1$], otherwise SELECT * FROM [Sheet1]. A SqlQuery source returns the
	''' stored text unchanged; any other type gives an empty string.
	''' </summary>
	Public Function GetQueryCommand() As String
		If Me.QueryType = ImportWizardQueryType.Table Then
			Return "SELECT * FROM [" & Me.TableName & SwString.IIf(Aldenor.IO.SwFile.FileSpecFileExt(Me.FileName).ToLower = "xls", "$", "") & "]"
		ElseIf Me.QueryType = ImportWizardQueryType.SqlQuery Then
			Return Me.SqlQuery
		Else
			Return String.Empty
		End If
	End Function

End Class

Public Class ImportWizardActionCollection
	Inherits ImportWizardActionCollectionGeneratedBase

	Public Function FindByActionName(ByVal strActionName As String) As ImportWizardAction
		Dim objAction As ImportWizardAction

		For Each objAction In Me
			If objAction.ActionName.ToLower = strActionName.ToLower Then
				Return objAction
			End If
		Next

		Return Nothing
	End Function

	Public Function ContainsActionType(ByVal intActionType As ImportWizardActionType) As Boolean
		Dim objAction As ImportWizardAction

		For Each objAction In Me
			If objAction.ActionType = intActionType Then
				Return True
			End If
		Next

		Return False
	End Function
End Class

Public Class ImportWizardActionField
	Inherits ImportWizardActionFieldGeneratedBase
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' The default Value "{UseFieldName}" means copy the field name. New
	''' ImportWizardActionField("Qty") gives Value "Qty", IsIncluded True and an empty stored alias,
	''' while passing strValue "" keeps Value empty.
	''' </summary>
	Public Sub New(ByVal strFieldName As String, Optional ByVal boolIsIncluded As Boolean = True, Optional ByVal strValue As String = "{UseFieldName}", Optional ByVal strFieldNameAlias As String = "")
		Me.New()
		Me.FieldName = strFieldName
		Me.FieldNameAlias = strFieldNameAlias
		Me.IsIncluded = boolIsIncluded
		Me.Value = SwString.IIf(strValue = "{UseFieldName}", strFieldName, strValue)
	End Sub

	''' <summary>
	''' An unset or empty alias reads as FieldName. Because the base ToXmlString reads this
	''' overridable property, a field with no alias is saved with FieldName as its alias.
	''' </summary>
	Public Overrides Property FieldNameAlias() As String
		Get
			If MyBase.FieldNameAlias = String.Empty Then Return Me.FieldName
			Return MyBase.FieldNameAlias
		End Get
		Set(ByVal Value As String)
			MyBase.FieldNameAlias = Value
		End Set
	End Property

End Class

Public Class ImportWizardActionFieldCollection
	Inherits ImportWizardActionFieldCollectionGeneratedBase

	''' <summary>
	''' Keys the field by FieldName even when no key is given, so it can be found and removed by
	''' name; a repeated name returns an error string.
	''' </summary>
	Public Overloads Function Add(ByVal field As ImportWizardActionField) As String
		Return MyBase.Add(field, field.FieldName)
	End Function

	Public Function AddField(ByVal field As ImportWizardActionField) As ImportWizardActionField
		MyBase.Add(field, field.FieldName)
		Return field
	End Function

	Public Sub RemoveTemporaryFields()
		Dim intIndex As Integer
		Dim objField As ImportWizardActionField
		' Walks from the end so a removal does not shift items still to visit. With three items
		' and the second temporary, indexes 3, 2 and 1 are each checked once.
		For intIndex = Me.Count To 1 Step -1
			objField = Me.Item(intIndex)
			If objField.IsTemporary Then Me.Remove(objField)
		Next
	End Sub

End Class

Public Class QLibClass
	Private mvarQLib As QLibrary
	Private mvarClassName As String
	Private mvarClassID As Integer
	Private mvarVersion As String
	Private mvarInheritsClassName As String
	Private mvarInheritsClass As QLibClass
	Private mvarProperties As QLibPropertyCollection

	Public Sub New()
		mvarProperties = New QLibPropertyCollection
	End Sub

	Public Property QLib() As QLibrary
		Get
			Return mvarQLib
		End Get
		Set(ByVal Value As QLibrary)
			mvarQLib = Value
		End Set
	End Property

	Public Property ClassName() As String
		Get
			Return mvarClassName
		End Get
		Set(ByVal Value As String)
			mvarClassName = Value
		End Set
	End Property

	''' <summary>
	''' Recurses up the chain root first, so C inheriting B inheriting A gives A.B.C.
	''' </summary>
	Public ReadOnly Property ClassFullName() As String
		Get
			If InheritsClass Is Nothing Then
				Return ClassName
			Else
				Return InheritsClass.ClassFullName & "." & ClassName
			End If
		End Get
	End Property

	Public Property ClassID() As Integer
		Get
			Return mvarClassID
		End Get
		Set(ByVal Value As Integer)
			mvarClassID = Value
		End Set
	End Property

	Public Property Version() As String
		Get
			Return mvarVersion
		End Get
		Set(ByVal Value As String)
			mvarVersion = Value
		End Set
	End Property

	Public Property InheritsClassName() As String
		Get
			If Not mvarInheritsClass Is Nothing Then
				Return mvarInheritsClass.ClassName
			Else
				Return mvarInheritsClassName
			End If
		End Get
		Set(ByVal Value As String)
			mvarInheritsClassName = Value
		End Set
	End Property

	Public Property InheritsClass() As QLibClass
		Get
			Return mvarInheritsClass
		End Get
		Set(ByVal Value As QLibClass)
			mvarInheritsClass = Value
		End Set
	End Property

	''' <summary>
	''' The stack reverses the upward walk, so the result runs from the root to the direct parent
	''' and excludes this class. For C under B under A, B and A are pushed and come back as A then
	''' B.
	''' </summary>
	Public Function ParentClasses() As QLibClassCollection
		Dim colParents As QLibClassCollection
		Dim objClass As QLibClass
		Dim stkParents As New Stack

		objClass = InheritsClass
		Do While Not objClass Is Nothing
			stkParents.Push(objClass)
			objClass = objClass.InheritsClass
		Loop

		colParents = New QLibClassCollection
		Do While stkParents.Count > 0
			colParents.Add(CType(stkParents.Pop(), QLibClass))
		Loop

		Return colParents
	End Function

	Public Function IsRootClass() As Boolean
		Return InheritsClass Is Nothing
	End Function

	Public Property Properties() As QLibPropertyCollection
		Get
			Return mvarProperties
		End Get
		Set(ByVal Value As QLibPropertyCollection)
			mvarProperties = Value
		End Set
	End Property

	''' <summary>
	''' Adds this class after its ancestors, so properties are collected root first and the class's
	''' own come last.
	''' </summary>
	Public Function PropertiesAll() As QLibPropertyCollection
		Dim colClasses As QLibClassCollection = ParentClasses()
		colClasses.Add(Me)
		Dim colProperties As New QLibPropertyCollection
		Dim objClass As QLibClass

		For Each objClass In colClasses
			colProperties.Add(objClass.Properties)
		Next

		Return colProperties
	End Function

	''' <summary>
	''' Uses only this class's own properties and returns an empty string when there are none. The
	''' default table name drops dots from ClassName, so Order.Line becomes [OrderLine].
	''' boolAddComma turns True after the first column, so commas fall only between columns.
	''' </summary>
	Public Function SqlCreateTable(Optional ByVal strTableName As String = "") As String
		Dim boolAddComma As Boolean
		Dim strSql As String
		Dim objProperty As QLibProperty

		If Properties Is Nothing OrElse Properties.Count = 0 Then
			Return String.Empty
		Else
			If strTableName = "" Then strTableName = ClassName.Replace(".", "")
			strSql = "CREATE TABLE [" & strTableName & "] ("

			For Each objProperty In Properties
				If objProperty.CreateInTable Then
					If boolAddComma Then strSql &= ", "
					strSql = strSql & "[" & objProperty.PropertyName & "] " & SwType.VariantToSql(objProperty.Type, objProperty.Size)
					Select Case objProperty.Type
						Case SwVariantType.Boolean
							strSql &= " DEFAULT 0"
						Case SwVariantType.Integer
							strSql &= " DEFAULT 0"
						Case SwVariantType.String
					End Select
					boolAddComma = True
				End If
			Next

			strSql &= ")"
			Return strSql
		End If
	End Function

	''' <summary>
	''' Missing attributes fall back to unnamed_class, 1.0 and no parent name, and the parent is
	''' kept by name only. Only children named properties, in any case, are read. Contained
	''' properties join the same collection under their own names, with this class as ParentClass.
	''' </summary>
	Public Shared Function ParseXml(ByVal xmlClass As System.Xml.XmlElement, ByRef strError As String) As QLibClass
		Dim colProperties As QLibPropertyCollection
		Dim objClass As New QLibClass

		objClass.ClassName = SwXml.GetAttributeValue(xmlClass, "name", "unnamed_class")
		objClass.Version = SwXml.GetAttributeValue(xmlClass, "version", "1.0")
		objClass.InheritsClassName = SwXml.GetAttributeValue(xmlClass, "inherits", "")

		Dim xmlChild As System.Xml.XmlElement
		Dim objProperty As QLibProperty
		Dim objContained As QLibProperty

		For Each xmlChild In GetChildElements(xmlClass)
			Select Case LCase(xmlChild.Name)
				Case "properties"
					colProperties = QLibPropertyCollection.ParseXml(xmlChild, strError)
					If strError <> "" Then GoTo ExitWithError
					If Not colProperties Is Nothing Then
						For Each objProperty In colProperties
							objProperty.ParentClass = objClass
							If Not objProperty.ContainedProperties Is Nothing Then
								For Each objContained In objProperty.ContainedProperties
									colProperties.Add(objContained, objContained.PropertyName)
									objContained.ParentClass = objClass
								Next
							End If
						Next
					End If
					' With several properties elements, the last one read replaces the earlier
					' ones.
					objClass.Properties = colProperties
			End Select
		Next

		strError = ""
		Return objClass

ExitWithError:
		objClass = Nothing
		Return Nothing
	End Function
End Class
