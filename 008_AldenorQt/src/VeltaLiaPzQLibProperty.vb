' Describes one field of a class definition, along with the lists that hold such fields and their
' allowed values. VeltaLiaPzQLibPropertyList.ParseXml walks a properties element and hands each
' property child to VeltaLiaPzQLibProperty.ParseXml. That parser fills a new object from
' attributes and calls back into the list parser for nested properties. Both parsers report
' failure by returning Nothing with a message left in the ByRef strError. A property reaches its
' owning class through ParentClass, which PropertyFullName and GetPropertyValueTable need in order
' to name it and pull its allowed values from a shared table.
Option Strict Off
Option Explicit On
Imports Aldenor.Types

''' <summary>
''' Holds the metadata of one field: name and caption, data type with size and decimal places, a set
''' of Boolean markers, lookup table settings, and the nested properties and allowed values that
''' hang off it.
''' </summary>
Public Class VeltaLiaPzQLibProperty
    Private mvarPropertyName As String 'local copy
    Private mvarCaption As String 'local copy
    Private mvarType As SwVariantType 'local copy
    Private mvarIsEnum As Boolean 'local copy
    Private mvarIsFlags As Boolean
    Private mvarIsFlagsDisplayText As Boolean
    Private mvarIsPropertyValueCodeList As Boolean
    Private mvarReferenceProperty As VeltaLiaPzQLibProperty
    Private mvarIsFilter As Boolean
    ''' <summary>
    ''' Created with the object, so ContainedProperties is an empty list rather than Nothing until
    ''' ParseXml or a caller assigns another list.
    ''' </summary>
    Private mvarContainedProperties As New VeltaLiaPzQLibPropertyList 'local copy
    Private mvarReferencePropertyForPropertyValues As VeltaLiaPzQLibProperty
    Private mvarPropertyID As Integer
    ''' <summary>
    ''' Owning class, read by PropertyFullName and GetPropertyValueTable; GetPropertyValueTable
    ''' needs it set.
    ''' </summary>
    Private mvarParentClass As VeltaLiaPzQLibClass
    Private mvarPropertyValues As New VeltaLiaPzQLibPropertyValueList 'local copy
    Private mvarSize As Integer 'local copy
    Private mvarDecimalPlaces As Integer 'local copy
    Private mvarPosition As Integer
    Private mvarIsCurrency As Boolean
    Private mvarIsSelector As Boolean
    Private mvarIsCoded As Boolean    'local copy
    Private mvarIsCompany As Boolean
    ''' <summary>
    ''' Bit set combined with Or in ParseXml, so one property can carry both Mfg and Vendor.
    ''' </summary>
    Private mvarCompanyTypes As VeltaLiaPzQLibPropertyCompanyTypes
    Private mvarMemType As VariantType 'local copy
    Private mvarIsSelectList As Boolean
    Private mvarFieldID As Integer
    Private mvarFormatString As String
    Private mvarCreateInTable As Boolean
    Private mvarLookupTableName As String
    Private mvarLookupTableValueField As String
    Private mvarLookupTableDisplayField As String
    Private mvarValidationString As String

    ''' <summary>
    ''' Defaults for a property built in code are String type, Size 16 and DecimalPlaces -1. With
    ''' these, DataTypeForDisplay reports "String (16)" and GetNumericFormatString adds no decimal
    ''' part. The value list from the field initializer is replaced by a new empty one.
    ''' </summary>
    Public Sub New()
        Me.Type = SwVariantType.String
        Me.DecimalPlaces = -1 'Default
        Me.Size = 16 'Default
        Me.PropertyValues = New VeltaLiaPzQLibPropertyValueList
    End Sub

    ''' <summary>
    ''' Only name, caption and type are set here; Size and DecimalPlaces stay 0. An empty strCaption
    ''' leaves the Caption getter falling back to the name.
    ''' </summary>
    Public Sub New(ByVal strPropertyName As String, ByVal strCaption As String, ByVal intType As SwVariantType)
        Me.PropertyName = strPropertyName
        Me.Caption = strCaption
        Me.Type = intType
    End Sub

    Public Property PropertyName() As String
        Get
            Return mvarPropertyName
        End Get
        Set(ByVal Value As String)
            mvarPropertyName = Value
        End Set
    End Property

    ''' <summary>
    ''' Qualifies the name with the owning class: class Part and property Color give "Part.Color",
    ''' and with no parent the result is just "Color". GetPropertyValueTable filters rows by this
    ''' text.
    ''' </summary>
    Public ReadOnly Property PropertyFullName() As String
        Get
            If Me.ParentClass Is Nothing Then
                Return Me.PropertyName
            Else
                Return Me.ParentClass.ClassName & "." & Me.PropertyName
            End If
        End Get
    End Property

    Public Property PropertyID() As Integer
        Get
            Return mvarPropertyID
        End Get
        Set(ByVal Value As Integer)
            mvarPropertyID = Value
        End Set
    End Property

    Public Property PropertyValues() As VeltaLiaPzQLibPropertyValueList
        Get
            Return mvarPropertyValues
        End Get
        Set(ByVal Value As VeltaLiaPzQLibPropertyValueList)
            mvarPropertyValues = Value
        End Set
    End Property

    Public Property ContainedProperties() As VeltaLiaPzQLibPropertyList
        Get
            Return mvarContainedProperties
        End Get
        Set(ByVal Value As VeltaLiaPzQLibPropertyList)
            mvarContainedProperties = Value
        End Set
    End Property

    Public Property Type() As SwVariantType
        Get
            Return mvarType
        End Get
        Set(ByVal Value As SwVariantType)
            mvarType = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a label for the type. String shows its size, so Size 40 gives "String (40)". An
    ''' Integer marked IsEnum shows "List (As Integer)", or strEnumAs in place of Integer when that
    ''' is not empty. Any other type, including a non-enum Integer, shows the enum member name of
    ''' Type.
    ''' </summary>
    Public Function DataTypeForDisplay(Optional ByVal strEnumAs As String = "Integer") As String
        If Me.Type = SwVariantType.String Then
            ' Assigns the function name instead of returning, so control drops to End Function and
            ' this value is returned.
            DataTypeForDisplay = "String (" & Me.Size & ")"
        ElseIf Me.Type = SwVariantType.Integer AndAlso Me.IsEnum Then
            If strEnumAs = String.Empty Then strEnumAs = "Integer"
            Return "List (As " & strEnumAs & ")"
        Else
            Return Me.Type.ToString
        End If
    End Function

    Public Property DecimalPlaces() As Integer
        Get
            Return mvarDecimalPlaces
        End Get
        Set(ByVal Value As Integer)
            mvarDecimalPlaces = Value
        End Set
    End Property

    Public Property Size() As Integer
        Get
            Return mvarSize
        End Get
        Set(ByVal Value As Integer)
            mvarSize = Value
        End Set
    End Property

    Public Property Caption() As String
        Get
            ' The VB string comparison treats Nothing as empty, so an unset or empty caption falls
            ' back to a form derived from the property name by SwString.StrUncram.
            If mvarCaption = "" Then
                Return SwString.StrUncram(mvarPropertyName)
            Else
                Return mvarCaption
            End If
        End Get
        Set(ByVal Value As String)
            mvarCaption = Value
        End Set
    End Property

    Public Property FieldID() As Integer
        Get
            Return mvarFieldID
        End Get
        Set(ByVal Value As Integer)
            mvarFieldID = Value
        End Set
    End Property

    Public Property Position() As Integer
        Get
            Return mvarPosition
        End Get
        Set(ByVal Value As Integer)
            mvarPosition = Value
        End Set
    End Property

    Public Property IsEnum() As Boolean
        Get
            Return mvarIsEnum
        End Get
        Set(ByVal Value As Boolean)
            mvarIsEnum = Value
        End Set
    End Property

    Public Property IsFlags() As Boolean
        Get
            Return mvarIsFlags
        End Get
        Set(ByVal Value As Boolean)
            mvarIsFlags = Value
        End Set
    End Property

    Public Property IsFlagsDisplayText() As Boolean
        Get
            Return mvarIsFlagsDisplayText
        End Get
        Set(ByVal Value As Boolean)
            mvarIsFlagsDisplayText = Value
        End Set
    End Property
    Public Property IsPropertyValueCodeList() As Boolean
        Get
            Return mvarIsPropertyValueCodeList
        End Get
        Set(ByVal Value As Boolean)
            mvarIsPropertyValueCodeList = Value
        End Set
    End Property

    Public Property ReferenceProperty() As VeltaLiaPzQLibProperty
        Get
            Return mvarReferenceProperty
        End Get
        Set(ByVal Value As VeltaLiaPzQLibProperty)
            mvarReferenceProperty = Value
        End Set
    End Property

    Public Property ReferencePropertyForPropertyValues() As VeltaLiaPzQLibProperty
        Get
            Return mvarReferencePropertyForPropertyValues
        End Get
        Set(ByVal Value As VeltaLiaPzQLibProperty)
            mvarReferencePropertyForPropertyValues = Value
        End Set
    End Property

    Public Property IsSelector() As Boolean
        Get
            Return mvarIsSelector
        End Get
        Set(ByVal Value As Boolean)
            mvarIsSelector = Value
        End Set
    End Property

    Public Property IsFilter() As Boolean
        Get
            Return mvarIsFilter
        End Get
        Set(ByVal Value As Boolean)
            mvarIsFilter = Value
        End Set
    End Property

    Public Property IsCoded() As Boolean
        Get
            Return mvarIsCoded
        End Get
        Set(ByVal Value As Boolean)
            mvarIsCoded = Value
        End Set
    End Property

    Public Property IsCompany() As Boolean
        Get
            Return mvarIsCompany
        End Get
        Set(ByVal Value As Boolean)
            mvarIsCompany = Value
        End Set
    End Property

    Public Property CreateInTable() As Boolean
        Get
            Return mvarCreateInTable
        End Get
        Set(ByVal Value As Boolean)
            mvarCreateInTable = Value
        End Set
    End Property

    Public Property CompanyTypes() As VeltaLiaPzQLibPropertyCompanyTypes
        Get
            Return mvarCompanyTypes
        End Get
        Set(ByVal Value As VeltaLiaPzQLibPropertyCompanyTypes)
            mvarCompanyTypes = Value
        End Set
    End Property


    Public Property ParentClass() As VeltaLiaPzQLibClass
        Get
            Return mvarParentClass
        End Get
        Set(ByVal Value As VeltaLiaPzQLibClass)
            mvarParentClass = Value
        End Set
    End Property

    Public Property IsSelectList() As Boolean
        Get
            Return mvarIsSelectList
        End Get
        Set(ByVal value As Boolean)
            mvarIsSelectList = value
        End Set
    End Property

    Public Property FormatString() As String
        Get
            Return mvarFormatString
        End Get
        Set(ByVal value As String)
            mvarFormatString = value
        End Set
    End Property

    Public Property IsCurrency() As Boolean
        Get
            Return mvarIsCurrency
        End Get
        Set(ByVal value As Boolean)
            mvarIsCurrency = value
        End Set
    End Property

    Public Overridable Property LookupTableName() As String
        Get
            Return mvarLookupTableName
        End Get
        Set(ByVal value As String)
            mvarLookupTableName = value
        End Set
    End Property


    Public Overridable Property LookupTableValueField() As String
        Get
            Return mvarLookupTableValueField
        End Get
        Set(ByVal value As String)
            mvarLookupTableValueField = value
        End Set
    End Property

    Public Overridable Property LookupTableDisplayField() As String
        Get
            Return mvarLookupTableDisplayField
        End Get
        Set(ByVal value As String)
            mvarLookupTableDisplayField = value
        End Set
    End Property

    Public Overridable Property ValidationString() As String
        Get
            Return mvarValidationString
        End Get
        Set(ByVal value As String)
            mvarValidationString = value
        End Set
    End Property

    ''' <summary>
    ''' The element comes from a properties list. Nested properties are parsed recursively through
    ''' VeltaLiaPzQLibPropertyList.ParseXml.
    ''' </summary>
    Public Shared Function ParseXml(ByRef xmlProperty As System.Xml.XmlElement, ByRef strError As String) As VeltaLiaPzQLibProperty
        ' Attributes that are absent take the defaults given in each call, so Size and
        ' DecimalPlaces become 0 here, not the constructor's 16 and -1. On success strError is
        ' cleared just before returning.
        Dim xmlChild As System.Xml.XmlElement, retval As New VeltaLiaPzQLibProperty, strType As String
        Dim strCompanyTypes As String
        Dim strNodename As String
        retval.PropertyName = Aldenor.Xml.SwXml.GetAttributeValue(xmlProperty, "name", "unnamed_property")

        strType = Aldenor.Xml.SwXml.GetAttributeValue(xmlProperty, "type", "(unspecified)")
        retval.Type = Aldenor.Data.SwType.GenericToVariant(strType)
        ' Whatever GenericToVariant cannot map comes back as Unknown, and the parse stops with a
        ' message naming the field and the raw type text.
        If retval.Type = SwVariantType.Unknown Then
            strError = "Invalid type for field '" & retval.PropertyName & "': " & strType
            retval = Nothing
            Return Nothing
        End If
        ' The raw type text, compared without regard to case, sets the flags and currency markers
        ' on top of the mapped Type.
        retval.IsFlags = strType.ToLower = "flags"
        If strType.ToLower = "currency" Then retval.IsCurrency = True

        ' An empty caption is stored as is, so the Caption getter later falls back to the name.
        retval.Caption = Aldenor.Xml.SwXml.GetAttributeValue(xmlProperty, "caption", "")
        retval.Size = Aldenor.Xml.SwXml.GetAttributeInteger(xmlProperty, "size", 0)
        retval.DecimalPlaces = Aldenor.Xml.SwXml.GetAttributeInteger(xmlProperty, "decimalplaces", 0)
        retval.IsEnum = Aldenor.Xml.SwXml.GetAttributeBoolean(xmlProperty, "enum", False)
        retval.IsSelector = Aldenor.Xml.SwXml.GetAttributeBoolean(xmlProperty, "selector", False)
        retval.IsFilter = Aldenor.Xml.SwXml.GetAttributeBoolean(xmlProperty, "filter", False)
        retval.IsCoded = Aldenor.Xml.SwXml.GetAttributeBoolean(xmlProperty, "coded", False)
        retval.IsSelectList = Aldenor.Xml.SwXml.GetAttributeBoolean(xmlProperty, "selectlist", False)
        ' CreateInTable is the only marker that defaults to True when its attribute is absent; the
        ' other Boolean markers read here default to False.
        retval.CreateInTable = Aldenor.Xml.SwXml.GetAttributeBoolean(xmlProperty, "createintable", True)
        retval.LookupTableName = Aldenor.Xml.SwXml.GetAttributeValue(xmlProperty, "LookupTableName", "")
        retval.LookupTableValueField = Aldenor.Xml.SwXml.GetAttributeValue(xmlProperty, "LookupTableValueField", "")
        retval.LookupTableDisplayField = Aldenor.Xml.SwXml.GetAttributeValue(xmlProperty, "LookupTableDisplayField", "")
        retval.ValidationString = Aldenor.Xml.SwXml.GetAttributeValue(xmlProperty, "ValidationString", "")
        ' Runs after DecimalPlaces and IsCurrency are read, because the format string is built
        ' from both; moved earlier, it would lack decimals and the currency sign. Other types
        ' leave FormatString unset.
        If retval.Type = SwVariantType.Number Then retval.FormatString = retval.GetNumericFormatString

        ' The company attribute is a semicolon-separated list matched without regard to case, so
        ' "mfg;Vendor" sets IsCompany and makes CompanyTypes Mfg Or Vendor. Tokens are not
        ' trimmed, so " Vendor" with a leading space matches nothing. Unrecognized tokens are
        ' ignored, while IsCompany still becomes True.
        strCompanyTypes = Aldenor.Xml.SwXml.GetAttributeValue(xmlProperty, "company", "")
        Dim objPart As String, objParts() As String, intCount As Integer
        If Not strCompanyTypes = "" Then
            retval.IsCompany = True
            objParts = strCompanyTypes.Split(";"c)
            For intCount = 0 To objParts.Length - 1
                objPart = objParts(intCount)
                Select Case objPart.ToUpper
                    Case "MFG", "MANUFACTURER"
                        retval.CompanyTypes = retval.CompanyTypes Or VeltaLiaPzQLibPropertyCompanyTypes.Mfg
                    Case "VENDOR"
                        retval.CompanyTypes = retval.CompanyTypes Or VeltaLiaPzQLibPropertyCompanyTypes.Vendor
                End Select
            Next
        End If

        ' For each child element, class is skipped, properties is parsed through the list parser
        ' and replaces ContainedProperties, and any other name is passed over silently.
        For Each xmlChild In xmlProperty.SelectNodes("*")
            strNodename = LCase(xmlChild.Name)
            If strNodename = "class" Then
                ' Ignore this table
            ElseIf strNodename = "properties" Then
                retval.ContainedProperties = VeltaLiaPzQLibPropertyList.ParseXml(xmlChild, strError)
                ' The list parser leaves strError untouched when it finds no property children, so
                ' this check relies on strError being empty on entry. On a real failure, the inner
                ' message is replaced by one naming this field.
                If Not strError = "" Then
                    strError = "Unable to read contained properties for field '" & retval.PropertyName
                    GoTo MustQuit
                End If
            Else
                ' Oops!  Unsupported node type
            End If
        Next
        strError = ""
        Return retval
' Reached only from the nested properties failure; the partly filled object is dropped.
MustQuit:
        retval = Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts from a grouped whole-number pattern and appends at most two decimal zeros.
    ''' DecimalPlaces 1 gives "#,##0.0", 5 gives "#,##0.00", and 0 or -1 gives "#,##0". For currency
    ''' a dollar sign and space are then prefixed, as in "$ #,##0.00".
    ''' </summary>
    Public Function GetNumericFormatString() As String
        Dim retval As String = "#,##0"
        If Me.DecimalPlaces > 0 Then
            retval = retval & "." & SwString.StrRepeat("0", Math.Min(Me.DecimalPlaces, 2))
        End If
        If Me.IsCurrency Then
            retval = "$ " & retval
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Returns this property's allowed values as a four-column table, taken from the shared
    ''' PropertyValueTable and sorted by strOrderBy. ParentClass must be set, since its QLib is
    ''' read.
    ''' </summary>
    Public Function GetPropertyValueTable(Optional ByVal strOrderBy As String = "PropertyDisplayOrder") As DataTable
        ' Static locals in an instance method belong to each object, so each property keeps its
        ' own cached table along with the sort order used to build it.
        Static _dtblPropertyValues As DataTable = Nothing
        Static _strLastOrderBy As String = String.Empty
        Dim dv As DataView, dtblPvTable As DataTable

        ' A call with the same sort order as the last build returns the cached table, even if the
        ' source table has changed since; a different order rebuilds it.
        If Not _dtblPropertyValues Is Nothing AndAlso (strOrderBy = _strLastOrderBy) Then
            Return _dtblPropertyValues
        End If

        dtblPvTable = Me.ParentClass.QLib.PropertyValueTable
        ' Nothing is returned without touching the cache, so a later call tries again.
        If dtblPvTable Is Nothing Then Return Nothing

        ' Keeps current rows whose PropertyFullName column equals this property's full name, e.g.
        ' the filter PropertyFullName='Part.Color'.
        dv = New DataView(dtblPvTable, "PropertyFullName='" & Me.PropertyFullName & "'", strOrderBy, DataViewRowState.CurrentRows)
        ' ToTable with distinct False copies the matching rows into a new table holding only the
        ' listed columns, in the view's sort order.
        _dtblPropertyValues = dv.ToTable(False, {"PropertyValue", "PropertyDisplayText", "PropertyDisplayOrder", "PVID"})
        _strLastOrderBy = strOrderBy
        Return _dtblPropertyValues
    End Function
End Class

''' <summary>
''' List of properties with helpers to add typed entries, look one up by name, test whether any
''' entry is an enum or company field, and build the list from XML.
''' </summary>
Public Class VeltaLiaPzQLibPropertyList
    Inherits List(Of VeltaLiaPzQLibProperty)

    ''' <summary>
    ''' Uses the three-argument constructor, so the new entry has Size and DecimalPlaces 0. The
    ''' entry is appended and also returned so the caller can set more fields; AddIntegerProperty
    ''' works the same way.
    ''' </summary>
    Public Function AddBooleanProperty(ByVal strPropertyName As String, Optional ByVal strCaption As String = "") As VeltaLiaPzQLibProperty
        Dim retval As VeltaLiaPzQLibProperty
        retval = New VeltaLiaPzQLibProperty(strPropertyName, strCaption, SwVariantType.Boolean)
        Me.Add(retval)
        Return retval
    End Function

    Public Function AddIntegerProperty(ByVal strPropertyName As String, Optional ByVal strCaption As String = "") As VeltaLiaPzQLibProperty
        Dim retval As VeltaLiaPzQLibProperty
        retval = New VeltaLiaPzQLibProperty(strPropertyName, strCaption, SwVariantType.Integer)
        Me.Add(retval)
        Return retval
    End Function

    ''' <summary>
    ''' Uses an exact, case-sensitive comparison; the first match wins, and Nothing means no entry
    ''' has that name.
    ''' </summary>
    Public Function FindByPropertyName(ByVal strPropertyName As String) As VeltaLiaPzQLibProperty
        Dim objProp As VeltaLiaPzQLibProperty
        For Each objProp In Me
            If objProp.PropertyName = strPropertyName Then Return objProp
        Next
        Return Nothing
    End Function

    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As VeltaLiaPzQLibPropertyList
        Dim objNewProperty As VeltaLiaPzQLibProperty, retval As New VeltaLiaPzQLibPropertyList, xmlChild As System.Xml.XmlElement, strName As String
        ' Reads only child elements named property, in any case, and ignores other children. This
        ' parser never clears strError itself, so the caller should pass it empty.
        For Each xmlChild In xmlParent.SelectNodes("*")
            strName = LCase(xmlChild.Name)
            If strName = "property" Then
                objNewProperty = VeltaLiaPzQLibProperty.ParseXml(xmlChild, strError)
                ' One bad property discards the whole list, leaving that property's message in
                ' strError.
                If Not strError = "" Then GoTo MustQuit
                retval.Add(objNewProperty)
                ' Set after Add, so positions are 1-based in document order: the first property
                ' gets 1 and the third gets 3.
                objNewProperty.Position = retval.Count
            End If
        Next
        Return retval
MustQuit:
        retval = Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' Stops at the first enum, and an empty list gives False. AnyCompanies below does the same
    ''' with IsCompany.
    ''' </summary>
    Public Function AnyEnums() As Boolean
        Dim objProp As VeltaLiaPzQLibProperty
        For Each objProp In Me
            If objProp.IsEnum Then Return True
        Next
        Return False
    End Function

    Public Function AnyCompanies() As Boolean
        Dim objProp As VeltaLiaPzQLibProperty
        For Each objProp In Me
            If objProp.IsCompany Then Return True
        Next
        Return False
    End Function
End Class

''' <summary>
''' One allowed value of a property, with optional display text, display order, master values and
''' table identifiers.
''' </summary>
Public Class VeltaLiaPzQLibPropertyValue
    Private mvarPropertyValue As String 'local copy
    Private mvarPropertyText As String 'local copy
    Private mvarParentProperty As VeltaLiaPzQLibProperty 'local copy
    Private mvarPropertyValueInteger As Integer 'local copy
    Private mvarPropertyDisplayOrder As Integer 'local copy
    Private mvarMasterValueInteger As Integer
    Private mvarMasterValueString As String
    Private mvarPvTable As String
    Private mvarPVID As Integer 'local copy

    ''' <summary>
    ''' Reads the propertytext and propertyvalue attributes, each defaulting to empty; the other
    ''' fields keep their defaults.
    ''' </summary>
    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As VeltaLiaPzQLibPropertyValue
        Dim retval As New VeltaLiaPzQLibPropertyValue
        retval.PropertyText = Aldenor.Xml.SwXml.GetAttributeValue(xmlParent, "propertytext", "")
        retval.PropertyValue = Aldenor.Xml.SwXml.GetAttributeValue(xmlParent, "propertyvalue", "")
        strError = ""
        Return retval
    End Function

    Public Property PropertyValue() As String
        Get
            Return mvarPropertyValue
        End Get
        Set(ByVal Value As String)
            mvarPropertyValue = Value
        End Set
    End Property

    ''' <summary>
    ''' PropertyText, PropertyDisplayValue and PropertyDisplayText all read and write the same text
    ''' field, and each falls back to the raw value when that field is empty. Value "R" with no text
    ''' reads as "R", and setting any one of the three changes all of them.
    ''' </summary>
    Public Property PropertyText() As String
        Get
            If mvarPropertyText = "" Then Return mvarPropertyValue Else Return mvarPropertyText
        End Get
        Set(ByVal value As String)
            mvarPropertyText = value
        End Set
    End Property

    Public Property PropertyDisplayValue() As String
        Get
            If mvarPropertyText = "" Then Return mvarPropertyValue Else Return mvarPropertyText
        End Get
        Set(ByVal value As String)
            mvarPropertyText = value
        End Set
    End Property

    Public Property PropertyDisplayText() As String
        Get
            If mvarPropertyText = "" Then Return mvarPropertyValue Else Return mvarPropertyText
        End Get
        Set(ByVal value As String)
            mvarPropertyText = value
        End Set
    End Property

    Public Property PropertyDisplayOrder() As Integer
        Get
            Return mvarPropertyDisplayOrder
        End Get
        Set(ByVal value As Integer)
            mvarPropertyDisplayOrder = value
        End Set
    End Property

    Public Property MasterValueInteger() As Integer
        Get
            Return mvarMasterValueInteger
        End Get
        Set(ByVal value As Integer)
            mvarMasterValueInteger = value
        End Set
    End Property

    Public Property MasterValueString() As String
        Get
            Return mvarMasterValueString
        End Get
        Set(ByVal value As String)
            mvarMasterValueString = value
        End Set
    End Property

    Public Property ParentProperty() As VeltaLiaPzQLibProperty
        Get
            Return mvarParentProperty
        End Get
        Set(ByVal value As VeltaLiaPzQLibProperty)
            mvarParentProperty = value
        End Set
    End Property

    Public Property PvTable() As String
        Get
            Return mvarPvTable
        End Get
        Set(ByVal value As String)
            mvarPvTable = value
        End Set
    End Property

    Public Property PVID() As Integer
        Get
            Return mvarPVID
        End Get
        Set(ByVal value As Integer)
            mvarPVID = value
        End Set
    End Property
End Class

''' <summary>
''' List of property values, with a lookup by raw value and a parser for propertyvalue children.
''' </summary>
Public Class VeltaLiaPzQLibPropertyValueList
    Inherits List(Of VeltaLiaPzQLibPropertyValue)

    Private mvarParentProperty As VeltaLiaPzQLibProperty 'local copy
    Public Property ParentProperty() As VeltaLiaPzQLibProperty
        Get
            Return mvarParentProperty
        End Get
        Set(ByVal value As VeltaLiaPzQLibProperty)
            mvarParentProperty = value
        End Set
    End Property

    ''' <summary>
    ''' Uses an exact, case-sensitive match on the raw value, not the display text; the first match
    ''' wins, and Nothing means none.
    ''' </summary>
    Public Function FindByPropertyValue(ByVal strPropertyValue As String) As VeltaLiaPzQLibPropertyValue
        Dim retval As VeltaLiaPzQLibPropertyValue
        For Each retval In Me
            If retval.PropertyValue = strPropertyValue Then Return retval
        Next
        Return Nothing
    End Function

    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As VeltaLiaPzQLibPropertyValueList
        ' ParentProperty is left unset here, both on the list and on each value read.
        Dim retval As New VeltaLiaPzQLibPropertyValueList, objNewPropertyValue As VeltaLiaPzQLibPropertyValue, xmlChild As System.Xml.XmlElement, strName As String
        For Each xmlChild In xmlParent.SelectNodes("*")
            strName = LCase(xmlChild.Name)
            ' Only propertyvalue elements, matched without regard to case, are read.
            ' VeltaLiaPzQLibPropertyValue.ParseXml always clears strError, so this loop never takes
            ' the MustQuit path.
            If strName = "propertyvalue" Then
                objNewPropertyValue = VeltaLiaPzQLibPropertyValue.ParseXml(xmlChild, strError)
                If Not strError = "" Then GoTo MustQuit
                retval.Add(objNewPropertyValue)
            End If
        Next
        Return retval
MustQuit:
        retval = Nothing
        Return Nothing
    End Function

End Class
