' Describes one field of a class definition: its data type, size, decimal places, flags marking it
' as an enum, selector, filter, coded, company or select-list field, lookup settings, and an
' optional set of nested properties. ParseXml builds an instance from a property XML element,
' reading its attributes and recursing into a properties child through
' QLibPropertyCollection.ParseXml. GetNumericFormatString derives a display format from
' DecimalPlaces and IsCurrency. GetPropertyValueTable filters the parent class's shared value
' table down to this property's rows. ParseXml leaves ParentClass unset, yet PropertyFullName and
' GetPropertyValueTable depend on it being assigned.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Data
Imports Aldenor.Data.VariantHandling
Imports Microsoft.Office.Interop

''' <summary>
''' class QLibProperty
''' </summary>
''' <remarks>
''' class QLibProperty
''' Each instance of this class represents a property (field,
''' column) of a class (table), and specifies its attributes.
''' </remarks>
Public Class QLibProperty

    'default property values
    Private mvarPropertyName As String
    '*****************************************************************************
    '*****************************************************************************
    'private properties
    Private mvarPropertyID As Integer
		   'Database ID number
	Private mvarParentClass As QLibClass  'pointer to parent class
	Private mvarPropertyValues As QLibPropertyValueCollection 'only used in virtual databases, ie, no DB table
	Private mvarContainedProperties As QLibPropertyCollection
				   'contained properties, if this is an object property
	Private mvarType As SwVariantType
	Private mvarSize As Integer
	Private mvarDecimalPlaces As Integer
	''' <summary>
	''' One-based position among sibling properties, set by QLibPropertyCollection.ParseXml from the
	''' collection count after each add.
	''' </summary>
	Private mvarPosition As Integer
	Private mvarIsCurrency As Boolean

	Private mvarIsEnum As Boolean
	Private mvarIsFlags As Boolean

	Private mvarIsFilter As Boolean
	Private mvarIsSelector As Boolean
	Private mvarIsCoded As Boolean
	Private mvarIsCompany As Boolean
	''' <summary>
	''' Bit flags. ParseXml ORs Mfg and Vendor into this value, so one property can carry both.
	''' </summary>
	Private mvarCompanyTypes As QLibPropertyCompanyTypes
	Private mvarMemType As VariantType
	Private mvarCaption As String
	Private mvarIsSelectList As Boolean


	'object reference variables
	Private mvarFieldID As Integer
	Private mvarFormatString As String
	''' <summary>
	''' Read from the createintable attribute, which defaults to True when it is absent.
	''' </summary>
	Private mvarCreateInTable As Boolean

	'*****************************************************************************************
	'new constructor
	Public Sub New()
		' Constructor defaults: a String of size 16 with DecimalPlaces -1, which
		' GetNumericFormatString treats like zero. ParseXml later overwrites Size and
		' DecimalPlaces with 0 when their attributes are missing.
		Type = SwVariantType.String
		DecimalPlaces = -1
		Size = 16
		' Each property starts with its own empty value collection, so PropertyValues is not
		' Nothing unless a caller replaces it.
		PropertyValues = New QLibPropertyValueCollection
	End Sub

	'*****************************************************************************
	'*****************************************************************************
	'*****************************************************************************
	'property name property
	Public Property PropertyName() As String
		Get
			PropertyName = mvarPropertyName
		End Get
		Set(ByVal newvalue As String)
			mvarPropertyName = newvalue
		End Set
	End Property

	'*****************************************************************************
	'full name property
	Public ReadOnly Property PropertyFullName() As String
		Get
			' Without a parent, only the bare name is returned. With a parent class named Part and
			' a property named Weight, the result is Part.Weight, the form GetPropertyValueTable
			' filters on.
			If ParentClass Is Nothing Then
				PropertyFullName = PropertyName
			Else
				PropertyFullName = ParentClass.ClassName & "." & PropertyName
			End If
		End Get
	End Property
	'*****************************************************************************
	'id  property
	Public Property PropertyID() As Integer
		Get
			PropertyID = mvarPropertyID
		End Get
		Set(ByVal newvalue As Integer)
			mvarPropertyID = newvalue
		End Set
	End Property
	'*****************************************************************************
	'property values property

	Public Property PropertyValues() As QLibPropertyValueCollection
		Get
			PropertyValues = mvarPropertyValues
		End Get
		Set(ByVal newvalue As QLibPropertyValueCollection)
			mvarPropertyValues = newvalue
		End Set
	End Property
	'end property

	'*****************************************************************************

	Public Property ContainedProperties() As QLibPropertyCollection
		Get
			ContainedProperties = mvarContainedProperties
		End Get
		Set(ByVal newvalue As QLibPropertyCollection)
			mvarContainedProperties = newvalue
		End Set
	End Property

	'*****************************************************************************
	'type property
	Public Property Type() As SwVariantType
		Get
			Type = mvarType
		End Get
		Set(ByVal newvalue As SwVariantType)
			mvarType = newvalue
		End Set
	End Property
	'*****************************************************************************
	'type name for display
	Public Function DataTypeForDisplay(Optional ByVal strEnumAs As String = "Integer") As String
		'translate the stored data type to a string value for display
		'(better than using Enum.GetName(), to ensure exact display)

		If Type = SwVariantType.String Then _
			Return "String (" & Size & ")"

		' Strings were already returned above, for example as String (16). The list label applies
		' only to Integer properties; an IsEnum property of another type falls through to its type
		' name. An empty strEnumAs is treated as Integer, giving List (As Integer).
		If Type = SwVariantType.Integer AndAlso IsEnum Then

			If strEnumAs = String.Empty Then strEnumAs = "Integer"
			Return "List (As " & strEnumAs & ")"

		Else
			' Other types show the SwVariantType member name.
			Return Type.ToString
		End If

	End Function
	'*****************************************************************************
	'*****************************************************************************
	'DecimalPlaces property
	Public Property DecimalPlaces() As Integer
		Get
			DecimalPlaces = mvarDecimalPlaces
		End Get
		Set(ByVal newvalue As Integer)
			mvarDecimalPlaces = newvalue
		End Set
	End Property
	'*****************************************************************************
	'size  property
	Public Property Size() As Integer
		Get
			Size = mvarSize
		End Get
		Set(ByVal newvalue As Integer)
			mvarSize = newvalue
		End Set
	End Property


	'*****************************************************************************************
	'caption property
	Public Property Caption() As String
		Get
			' An unset or empty caption falls back to SwString.StrUncram of the property name, so
			' a caption is still produced when none is stored.
			If mvarCaption = "" Then
				Caption = SwString.StrUncram(mvarPropertyName)
			Else
				Caption = mvarCaption
			End If
		End Get
		Set(ByVal newvalue As String)
			mvarCaption = newvalue
		End Set
	End Property

	'*****************************************************************************
	'*****************************************************************************
	'field ID reference
	Public Property FieldID() As Integer
		Get
			FieldID = mvarFieldID
		End Get
		Set(ByVal newvalue As Integer)
			mvarFieldID = newvalue
		End Set
	End Property

	'*****************************************************************************
	'Position property
	Public Property Position() As Integer
		Get
			Position = mvarPosition
		End Get
		Set(ByVal newvalue As Integer)
			mvarPosition = newvalue
		End Set
	End Property

	'*****************************************************************************
	'isenum property
	Public Property IsEnum() As Boolean
		Get
			IsEnum = mvarIsEnum
		End Get
		Set(ByVal newvalue As Boolean)
			mvarIsEnum = newvalue
		End Set
	End Property
	'*****************************************************************************
	'IsFlags property
	Public Property IsFlags() As Boolean
		Get
			IsFlags = mvarIsFlags
		End Get
		Set(ByVal newvalue As Boolean)
			mvarIsFlags = newvalue
		End Set
	End Property
	'*****************************************************************************
	'IsSelector property
	Public Property IsSelector() As Boolean
		Get
			IsSelector = mvarIsSelector
		End Get
		Set(ByVal newvalue As Boolean)
			mvarIsSelector = newvalue
		End Set
	End Property

	'*****************************************************************************
	'isfilter property
	Public Property IsFilter() As Boolean
		Get
			IsFilter = mvarIsFilter
		End Get
		Set(ByVal newvalue As Boolean)
			mvarIsFilter = newvalue
		End Set
	End Property
	'*****************************************************************************
	'IsCoded property
	Public Property IsCoded() As Boolean
		Get
			IsCoded = mvarIsCoded
		End Get
		Set(ByVal newvalue As Boolean)
			mvarIsCoded = newvalue
		End Set
	End Property
	'*****************************************************************************
	'IsCompany property
	Public Property IsCompany() As Boolean
		Get
			IsCompany = mvarIsCompany
		End Get
		Set(ByVal newvalue As Boolean)
			mvarIsCompany = newvalue
		End Set
	End Property

	'*****************************************************************************
	'CreateInTable property
	Public Property CreateInTable() As Boolean
		Get
			CreateInTable = mvarCreateInTable
		End Get
		Set(ByVal newvalue As Boolean)
			mvarCreateInTable = newvalue
		End Set
	End Property
	'*****************************************************************************

	'*****************************************************************************
	'CompanyTypes property
	Public Property CompanyTypes() As QLibPropertyCompanyTypes
		Get
			CompanyTypes = mvarCompanyTypes
		End Get
		Set(ByVal newvalue As QLibPropertyCompanyTypes)
			mvarCompanyTypes = newvalue
		End Set
	End Property

	'*****************************************************************************
	'parent class property
	Public Property ParentClass() As QLibClass
		Get
			ParentClass = mvarParentClass
		End Get
		Set(ByVal newvalue As QLibClass)
			mvarParentClass = newvalue
		End Set
	End Property

	'*****************************************************************************
	'Is selectlist property
	Public Property IsSelectList() As Boolean
		Get
			IsSelectList = mvarIsSelectList
		End Get
		Set(ByVal newvalue As Boolean)
			mvarIsSelectList = newvalue
		End Set
	End Property
	'*****************************************************************************
	'format string property
	Public Property FormatString() As String
		Get
			FormatString = mvarFormatString
		End Get
		Set(ByVal newvalue As String)
			mvarFormatString = newvalue
		End Set
	End Property
	'*****************************************************************************
	'is currency property
    Public Property IsCurrency() As Boolean
        Get
            IsCurrency = mvarIsCurrency
        End Get
        Set(ByVal newvalue As Boolean)
            mvarIsCurrency = newvalue
        End Set
    End Property
    'end property
#Region "New Properties"

    Private mvarLookupTableName As String
    Public Overridable Property LookupTableName() As String
        Get
            LookupTableName = mvarLookupTableName
        End Get
        Set(ByVal value As String)
            mvarLookupTableName = value
        End Set
    End Property
    'end property
    Private mvarLookupTableValueField As String
    Public Overridable Property LookupTableValueField() As String
        Get
            LookupTableValueField = mvarLookupTableValueField
        End Get
        Set(ByVal value As String)
            mvarLookupTableValueField = value
        End Set
    End Property
    'end property
    Private mvarLookupTableDisplayField As String
    Public Overridable Property LookupTableDisplayField() As String
        Get
            LookupTableDisplayField = mvarLookupTableDisplayField
        End Get
        Set(ByVal value As String)
            mvarLookupTableDisplayField = value
        End Set
    End Property
    'end property
    Private mvarValidationString As String
    Public Overridable Property ValidationString() As String
        Get
            ValidationString = mvarValidationString
        End Get
        Set(ByVal value As String)
            mvarValidationString = value
        End Set
    End Property
#End Region


    '*****************************************************************************************
    'populate class from properties
    Public Shared Function ParseXml(ByRef xmlProperty As System.Xml.XmlElement, ByRef strError As String) As QLibProperty
        Dim objProperty As QLibProperty

		Dim strFlags As String
		Dim strType As String
		Dim strCompany As String
		Dim xmlElement As System.Xml.XmlElement
        Dim strName As String
        objProperty = New QLibProperty

        With objProperty

            ' Missing name and type attributes get placeholder values, so a nameless property
            ' still parses and is later keyed as unnamed_property.
            .PropertyName = GetAttributeValue(xmlProperty, "name", "unnamed_property")
            strType = GetAttributeValue(xmlProperty, "type", "(unspecified)")
            .Type = SwType.GenericToVariant(strType)
            ' GenericToVariant returns Null for type text it does not recognise. That aborts the
            ' parse with a message naming the field and the bad type.
            If .Type = SwVariantType.Null Then
                strError = "Invalid type for field '" & .PropertyName & "': " & strType
                GoTo ExitSub
            End If

            ' flags and currency are checked case-insensitively on the raw type text, alongside
            ' the converted Type.
            .IsFlags = (strType.ToLower = "flags")
            If (strType.ToLower = "currency") Then .IsCurrency = True


            ' An absent caption is stored as empty, so the Caption getter falls back to the name.
            .Caption = GetAttributeValue(xmlProperty, "caption", "")

            ' These replace the constructor defaults: a property with no size attribute ends up
            ' with Size 0, not 16.
            .Size = GetAttributeInteger(xmlProperty, "size", 0)
            .DecimalPlaces = GetAttributeInteger(xmlProperty, "decimalplaces", 0)
            .IsEnum = GetAttributeBoolean(xmlProperty, "enum", False)
            .IsSelector = GetAttributeBoolean(xmlProperty, "selector", False)
            .IsFilter = GetAttributeBoolean(xmlProperty, "filter", False)
            .IsCoded = GetAttributeBoolean(xmlProperty, "coded", False)
            .IsSelectList = GetAttributeBoolean(xmlProperty, "selectlist", False)
            .CreateInTable = GetAttributeBoolean(xmlProperty, "createintable", True)

            .LookupTableName = GetAttributeValue(xmlProperty, "LookupTableName", "")
            .LookupTableValueField = GetAttributeValue(xmlProperty, "LookupTableValueField", "")
            .LookupTableDisplayField = GetAttributeValue(xmlProperty, "LookupTableDisplayField", "")
            .ValidationString = GetAttributeValue(xmlProperty, "ValidationString", "")


            ' Must run after DecimalPlaces and IsCurrency are read, because the format is built
            ' from them. Only Double properties receive a FormatString here.
            If .Type = SwVariantType.Double Then
                .FormatString = .GetNumericFormatString()
            End If


            strCompany = GetAttributeValue(xmlProperty, "company", "")
            ' Any non-empty company attribute marks the property as a company field, even if none
            ' of its tokens is recognised.
            If strCompany <> "" Then
                .IsCompany = True
                ' Tokens are split on semicolons and compared in upper case without trimming. So
                ' MFG;VENDOR sets both flags, while MFG; VENDOR sets only Mfg. Unknown tokens are
                ' ignored.
                For Each strFlags In strCompany.Split(";"c)
                    Select Case strFlags.ToUpper
                        Case "MFG", "MANUFACTURER"
                            .CompanyTypes = .CompanyTypes Or QLibPropertyCompanyTypes.Mfg
                        Case "VENDOR"
                            .CompanyTypes = .CompanyTypes Or QLibPropertyCompanyTypes.Vendor
                    End Select
                Next
            End If

            For Each xmlElement In GetChildElements(xmlProperty)
                strName = LCase(xmlElement.Name)
                ' A nested class element is accepted but ignored; only a properties child is
                ' parsed, into ContainedProperties.
                If strName = "class" Then
                ElseIf strName = "properties" Then
                    .ContainedProperties = QLibPropertyCollection.ParseXml(xmlElement, strError)
                    ' The nested parser's own message is replaced by this one, which names the
                    ' field.
                    If strError <> "" Then
                        strError = "Unable to read contained properties for field '" & .PropertyName
                        GoTo ExitSub
                    End If
                Else
                End If
            Next xmlElement

        End With

        ' Cleared on success so that a leftover message from the caller does not read as a
        ' failure.
        strError = ""
        Return objProperty

' Error exit: strError already holds the message, and Nothing is returned.
ExitSub:
        objProperty = Nothing
        Return Nothing


    End Function


	'*****************************************************************************************
	'get formatstring for numeric
    Public Function GetNumericFormatString() As String
        Dim strFormat As String

		' The base format uses a thousands separator and no decimals.
		strFormat = "#,##0"  'Decimal=0, not accounting for cents value
		' Decimal digits are capped at two: DecimalPlaces 3 gives #,##0.00, while 0 or the
		' constructor default -1 adds no decimal part.
		If DecimalPlaces > 0 Then _
			strFormat = strFormat & "." & SwString.StrRepeat("0", Math.Min(DecimalPlaces, 2))
		' Currency adds a dollar prefix, so DecimalPlaces 2 with IsCurrency gives $ #,##0.00.
		If IsCurrency Then _
			strFormat = "$ " & strFormat
		Return strFormat
	End Function
	'*****************************************************************************************
	Public Function GetPropertyValueTable(Optional ByVal strOrderBy As String = "PropertyDisplayOrder") As DataTable
		' Static locals keep one cached table per instance between calls. The cache is reused only
		' while strOrderBy matches the previous call, so a changed PropertyValueTable is not seen
		' until the ordering changes.
		Static mobjPropertyValues As DataTable = Nothing
		Static mstrLastOrderBy As String = String.Empty
		Dim objValues As DataTable
		Dim objFullTable As DataTable
		Dim objView As DataView

        If mobjPropertyValues IsNot Nothing AndAlso strOrderBy = mstrLastOrderBy Then Return mobjPropertyValues

        ' Requires ParentClass and its QLib to be set. A null shared value table returns Nothing,
        ' and that result is not cached.
        objFullTable = ParentClass.QLib.PropertyValueTable
        If objFullTable Is Nothing Then Return Nothing

        ' Selects the rows whose PropertyFullName equals this property's, sorted by strOrderBy.
        ' Single quotes are doubled so that a name containing an apostrophe still forms a valid
        ' filter expression.
        objView = New DataView(objFullTable, "PropertyFullName='" & Replace(PropertyFullName, "'", "''") & "'", strOrderBy, DataViewRowState.CurrentRows)
		' Copies only the four listed columns into a new table; passing False keeps duplicate
		' rows.
		objValues = objView.ToTable(False, "PropertyValue", "PropertyDisplayText", "PropertyDisplayOrder", "PVID")
		mobjPropertyValues = objValues
		mstrLastOrderBy = strOrderBy

		Return objValues

	End Function

End Class
