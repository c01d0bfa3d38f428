Imports System.ComponentModel
Imports Aldenor.Data
Imports Aldenor.Types

''' <summary>
''' Adds support for adding attributes and/or attribute values to enumerated values 
''' and provides functionality for writing routines to operate on these attributes and 
''' values in a generic way.
''' </summary>
''' <remarks>
''' <para>
''' In .NET, Enum is both a class and an enumerated type.   As a class, it provides a range
''' of support functions that can be used by methods written to work with enumerated types.
''' This class implements a generic set of methods for working with enumerated types using
''' Reflection to retrieve custom attributes and their values.
''' </para>
''' 
''' <para>
''' To enhance functionality and support code readability, an enumerted type can be defined
''' to be capable of producing an associated value or data type through the use of Custom
''' Attributes in .NET;  Extension Methods used with this class provide direct support for
''' two types of Custom Attributes that can be used to assign information to Enum values:
''' </para>
'''
''' <para>
''' <list type="bullet">
''' <item>DescriptionAttribute can be applied to an Enum value to define an Enum description.
'''       The built-in Enum.GetName method names will be adequate for most uses of enumerations.
'''       The DescriptionAttribute can be used to specify an alternative format when presenting
'''       an Enum value to the client or to support parsing the Enum value from the text returned
'''       from the client.</item>
'''
''' <item>SwMappedTypeAttribute can be applied to an Enum value to specify the System.Type to be
'''       associated with a given Enum value.  This can be used, for instance, to associate a specific
'''       customized System.Attribute with each possible Enum value.  Extension methods in this class
'''       permit a direct mapping between an Enum value and a corresponding instance of the associated
'''       System.Type through Reflection.</item>
''' </list>
''' </para>
'''
''' <para>
''' For other enumerated types, any type can be specified for the "mapped" Custom Attribute by
''' applying the SwAttributeAttribute Custom Attribute to that Custom Attribute and specifying
''' a unique Attribute Usage Id for the Enum value (see the code comments for SwAttributeAttribute
''' for more information).  Methods in this class will recognize these attributes as "mapped"
''' Custom Attributes and create instances of the "mappedtype" associated with an Enum value.
''' </para>
'''
''' <para>
''' In addition, the SwSortOrderAttribute Custom Attribute can be applied to an Enumerated
''' type to allow the type to specify whether the GetValues functions should sort the returned
''' values (by default, they are returned in order by Value).  Note that use of this attribute
''' does require some additional sorting code on the part of the functions in this class. If used
''' with a large enumeration, consider performance before implementation.
'''
''' The Enum class tests whether a value is defined by "Enum.IsDefined".  This is based on a single test
''' of whether a supplied value is defined within the enumerated.  If the enumeration is defined with the
''' DeveloperMode flag (see SwDisplayInDeveloperMode), then the IsValueDeveloperModeOnly function will
''' perform additional processing on the Enum value to determine whether the specified value is defined.
'''
''' </para>
'''
''' <seealso cref="SwMappedTypeAttribute"/>
'''
''' <para>
''' In general, enumerated types that contain values with spaces must be specified with "cramming" (i.e.,
''' "hard assignment" of values) or using "DescriptionAttribute" specification of each non-cramming
''' Custom Attribute.   Ordinarily, improper specification will cause a failure to compile the module. But
''' it is possble to cause errors during runtime using this class by failing to define a Custom Attribute
''' for specific Enum values.  The validity/completeness of this class of functions should be tested at compile
''' time.
''' </para>
''' </remarks>
Public Class SwEnum

#Region "Enumerated Type data retrieval and conversion"
    ''' <summary>
    ''' Converts an Enum definition to its associated value (from its name).
    ''' </summary>
    ''' <param name="enumType">The enumerated type to retrieve an Enum value</param>
    ''' <param name="strValue">The name of a value within the enumerated type to be returned.</param>
    ''' <param name="intDefault">The default value to be returned if the specified Enum name does not exist.</param>
    ''' <returns>If not defined in the enumerated type, returns the default value.</returns>
    ''' <remarks><para>No other checks are performed for NotSet values.  If the Enum value is not set or is
    ''' specified as an empty string, then the default value is returned without attempting to assign a value.</para></remarks>
    Public Shared Function Parse(ByVal enumType As Type, ByVal strValue As String, ByVal intDefault As Integer) As Integer
        Try
            ' Enum.Parse matches names case-sensitively and also accepts comma-separated names and
            ' numeric text. A number is returned even when no member has it, so "99" yields 99.
            ' The generic Parse checks numbers against the defined values instead.
            Return CType([Enum].Parse(enumType, strValue), Integer)
        Catch ex As Exception
            ' Any failure lands here: Nothing, empty or unmatched text, enumType not being an
            ' enum, or a value that does not fit in Integer.
            Return intDefault
        End Try
    End Function

    ''' <summary>
    ''' Converts an Enum definition to its associated value (from its name).
    ''' </summary>
    ''' <typeparam name="T">The type to be retrieved.</typeparam>
    ''' <param name="strValue">The name of a value within the enumerated type to be returned.</param>
    ''' <param name="tDefaultValue">The default value to be returned if the specified Enum name does not exist.</param>
    ''' <param name="boolNotFound">True, if the value was not found</param>
    ''' <returns>If not defined in the enumerated type, returns the default value.</returns>
    ''' <remarks>No other checks are performed for NotSet values.  If the Enum value is not set or is specified
    ''' as an empty string, then the default value is returned.</remarks>
    Public Shared Function Parse(Of T As {Structure, IConvertible})(ByVal strValue As String, ByVal tDefaultValue As T, Optional ByRef boolNotFound As Boolean = False) As T
        ' A non-enum T is not an error here. It drops to NotFound, so boolNotFound becomes True
        ' and tDefaultValue is returned.
        If Not GetType(T).IsEnum Then
        Else
            ' Nothing, empty and whitespace-only text go to NotFound without any reflection.
            If Not String.IsNullOrWhiteSpace(strValue) Then
                Dim intVal As Integer

                ' FYI: tDefaultValue is required in order to test for NotSet conditions
                ' and exit early.

                ' Test the name and description of each value defined for this enumeration...
                For Each info As System.Reflection.FieldInfo In GetType(T).GetFields

                    ' GetFields also returns the enum's instance field value__, whose type is the
                    ' underlying integer type. Only the static member fields have type T.
                    If info.FieldType IsNot GetType(T) Then
                        ' enum values are static and will not be of the enum type - this check avoids three costly reflection calls
                        Continue For
                    End If

                    Dim da As DescriptionAttribute = DirectCast(Attribute.GetCustomAttribute(info, GetType(DescriptionAttribute)), DescriptionAttribute)

                    If da IsNot Nothing Then
                        ' Descriptions compare ordinally and ignore case. If two members share a
                        ' description, whichever GetFields yields first wins, and GetFields does
                        ' not promise declaration order.
                        If String.Equals(da.Description, strValue, StringComparison.OrdinalIgnoreCase) Then
                            ' .. Found Description match

                            Dim objVal As Object = [Enum].Parse(GetType(T), info.Name)
                            If objVal IsNot Nothing Then
                                Return CType(objVal, T)
                            End If
                        End If
                    End If
                Next

                ' Test the Values of defined fields (i.e. by name)
                For Each info As System.Reflection.FieldInfo In GetType(T).GetFields
                    If info.FieldType IsNot GetType(T) Then
                        ' enum values are static and will not be of the enum type - this check avoids three costly reflection calls
                        Continue For
                    End If

                    ' Names are tried only after every description has failed, so a description
                    ' beats a name. For example, if member Red has Description "Blue" and a member
                    ' Blue also exists, "Blue" parses to Red.
                    Dim objVal As Object = [Enum].Parse(GetType(T), info.Name)
                    If objVal IsNot Nothing Then
                        Dim tEnum As T = CType(objVal, T)

                        If String.Equals(objVal.ToString(), strValue, StringComparison.OrdinalIgnoreCase) Then
                            Return tEnum
                        End If
                    End If
                Next

                ' Not found in definition, test if a string containing an integer value
                If Not IsNumeric(strValue) Then GoTo NotFound
                ' IsNumeric accepts more forms than a plain integer. Whatever SwInteger.Parse
                ' cannot turn into an Integer is expected to come back as Int32.MinValue.
                intVal = SwInteger.Parse(strValue, Int32.MinValue, "")
                ' Int32.MinValue doubles as the failure marker, so a member whose value is
                ' Int32.MinValue can never be found by number.
                If intVal = Int32.MinValue Then GoTo NotFound

                ' Test if the value is matched to a defined enumerated value (without conferring special status)           
                If [Enum].IsDefined(GetType(T), intVal) Then
                    ' Reached only when Enum.IsDefined accepted intVal. A combination of flags
                    ' that no single member declares is not defined and falls to NotFound.
                    ' Enum.IsDefined throws ArgumentException when given an Integer for an enum
                    ' whose underlying type is not Integer.
                    Return CType([Enum].ToObject(GetType(T), intVal), T)
                End If

            End If
        End If

NotFound:
        ' Then return the default value.
        boolNotFound = True
        ' boolNotFound is set only here and is never reset to False on success, so callers must
        ' pass it in as False.
        Return tDefaultValue
    End Function

    ''' <summary>
    ''' Converts an underlying integer value definition for an Enum to its Enum type.
    ''' </summary>
    ''' <typeparam name="T">The type to be retrieved.</typeparam>
    ''' <param name="intValue">The integer value to be converted into the enumerated type.</param>
    ''' <param name="intDefault">The default value to be returned if there is no match for the Enum value.</param>
    ''' <returns>If not defined in the enumerated type, returns the default value.</returns>
    ''' <remarks>No other checks are performed for NotSet values.</remarks>
    Public Shared Function ParseInt(Of T)(intValue As Integer, Optional intDefault As T = Nothing) As T

        ' First, test whether the supplied value is defined for the enumeration
        If [Enum].IsDefined(GetType(T), intValue) Then

            ' Convert the integer value to the enum type
            Return CType([Enum].ToObject(GetType(T), intValue), T)
        End If

        ' When intDefault is omitted this is T's zero value, which may itself be a defined member,
        ' so it cannot signal failure. A non-enum T makes Enum.IsDefined throw before this point.
        Return intDefault
    End Function

    ''' <summary>
    ''' Converts an Enum definition to its associated value (from its name).
    ''' </summary>
    ''' <typeparam name="T">The type to be retrieved.</typeparam>
    ''' <param name="strName">The name of a value within the enumerated type to be returned.</param>
    ''' <returns>If not defined in the enumerated type, returns the default value.If specified as an empty string, then the default value is returned.</returns>
    ''' <remarks>No other checks are performed for NotSet values.  If the Enum value is not set or is specified
    ''' as an empty string, then the default value is returned.</remarks>
    Public Shared Function GetEnumByName(Of T)(strName As String) As T
        ' First, test whether the supplied name is defined for the enumeration
        If SwObjectExtensions.ToLower([Enum].GetNames(GetType(T)).ToList()).Contains(strName?.ToLower) Then

            ' Convert the name to the enum type
            Return CType([Enum].Parse(GetType(T), strName, True), T)
        End If

        ' If no enumerated value is associated, then return the default value.
        Return Nothing
    End Function

    ''' <summary>
    ''' Converts an enumerated type integer value within a specific enumerated type into its Enum name.
    ''' </summary>
    ''' <typeparam name="T">The enumerated type.</typeparam>
    ''' <param name="intValue">An integer value within the enumerated type.</param>
    ''' <returns>The enumerated type value (as a name).</returns>
    ''' <remarks>Optionally, a read-only integer can be defined and used to represent a not set or not converted value.</remarks>
    Public Shared Function GetEnumName(Of T)(ByVal intValue As Integer) As String
        ' Undefined values give String.Empty here, unlike the T overload, which never checks
        ' definition.
        Return GetEnumName(GetType(T), intValue)
    End Function

    ''' <summary>
    ''' Converts an enumerated type value within a specified enumerated type into its Enum name.
    ''' </summary>
    ''' <typeparam name="T">The enumerated type (may also be specified using a generic type parameter).</typeparam>
    ''' <param name="intValue">A value within the enumerated type.</param>
    ''' <returns>The enumerated text value (as a name).</returns>
    ''' <remarks>Optionally, a read-only integer can be defined and used to represent a not set or not converted value.</remarks>
    Public Shared Function GetEnumName(Of T)(intValue As T) As String
        ' There is no definition check, so an undefined value gives its number as text, such as
        ' "42". The Integer overloads give String.Empty instead.
        Return intValue.ToString
    End Function

    ''' <summary>
    ''' Converts an enumerated type integer value within a specific enumerated type into its Enum name.
    ''' </summary>
    ''' <param name="enumType">The enumerated Type.</param>
    ''' <param name="intValue">An integer value within the enumerated type.</param>
    ''' <returns>The enumerated type value (as a name).</returns>
    Public Shared Function GetEnumName(ByVal enumType As Type, ByVal intValue As Integer) As String
        ' Flag combinations that no single member declares count as undefined and return
        ' String.Empty.
        If [Enum].IsDefined(enumType, intValue) Then
            ' When two members share this value, which of their names is returned is not
            ' specified.
            Return [Enum].ToObject(enumType, intValue).ToString
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Converts an Enum definition to its associated value (from its Description).
    ''' </summary>
    ''' <typeparam name="T">The enumerated type.</typeparam>
    ''' <param name="strDesc">The name of a value within the enumerated type to be returned.</param>
    ''' <param name="tDefaultValue">The default value to be returned if the specified Enum name does not exist.</param>
    ''' <returns>If not defined in the enumerated type, returns the default value.If specified as an empty string, then the default value is returned.</returns>
    ''' <remarks>No other checks are performed for NotSet values.  If the Enum value is not set or is specified
    ''' as an empty string, then the default value is returned.</remarks>
    Public Shared Function GetEnumByDescription(Of T As {Structure, IConvertible})(strDesc As String, tDefaultValue As T) As T
        ' This is the full Parse, so names and numeric text match as well as descriptions, with
        ' descriptions tried first.
        Return Parse(Of T)(strDesc, tDefaultValue)
    End Function

#End Region

#Region "Enumerated Type SwDisplayAttribute usage"
    ''' <summary>
    ''' Retrieves the Smart String SwDisplayAttribute associated with a specific Enumerated Type value as an Enum description.
    ''' </summary>
    ''' <typeparam name="T">The Enumerated Type</typeparam>
    ''' <param name="tValue">A value within the Enumerated type</param>
    ''' <param name="intIfNotFound">Option indicating which string to return if there is no Smart String enumerated type attribute specified for Enum Value "tValue".
    ''' Takes a value of SwEnum.EnumDescriptionDefaultOptions. If not specified, then the ".ToString" function is used as the default.</param>
    ''' <returns>The String specified in the DescriptionAttribute for a given enumeration property if it exists or the DefaultValue 
    ''' based on the specified option.</returns>
    ''' <remarks>If a DescriptionAttribute is not present for the enumeration property, then the DefaultValue based on the specified
    ''' option is returned.  If a description is specified as an empty string and the default is to use the default string, then
    ''' the default string is used.</remarks>
    Public Shared Function GetEnumDescription(Of T As {Structure, IConvertible})(ByVal tValue As T, Optional ByVal intIfNotFound As EnumDescriptionDefaultOptions = EnumDescriptionDefaultOptions.ToString) As String
        ' Non-enum T returns String.Empty whatever intIfNotFound is.
        If Not GetType(T).IsEnum Then
            Return String.Empty
        End If

        Try

            ' Undefined values, including undeclared flag combinations, yield Nothing and take the
            ' intIfNotFound path below.
            Dim s As DescriptionAttribute = GetAttributeForEnumValue(Of T, DescriptionAttribute)(tValue)

            If s IsNot Nothing Then
                ' A present attribute is returned as is, even when its Description is empty.
                Return s.Description
            Else
                ' Any value other than ToString and UncramToString returns String.Empty.
                Select Case intIfNotFound
                    Case EnumDescriptionDefaultOptions.ToString
                        Return CObj(tValue).ToString
                    Case EnumDescriptionDefaultOptions.UncramToString
                        Return SwString.StrUncram(CObj(tValue).ToString)
                    Case Else
                        Return String.Empty
                End Select
            End If


        Catch ex As Exception
            ' Every failure also returns String.Empty, so an empty result does not tell a missing
            ' description from an error.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Retrieves a SwDisplayOrderAttribute associated with a specific Enumerated Type value as a double.
    ''' </summary>
    ''' <typeparam name="T">The Enumerated Type</typeparam>
    ''' <param name="tValue">A value within the Enumerated type</param>
    ''' <returns>The Display Order value, if defined, else the underlying Enum value</returns>
    Public Shared Function GetEnumDisplayOrder(Of T As {Structure, IConvertible})(ByVal tValue As T) As Double
        If Not GetType(T).IsEnum Then
            ' Non-enum T and failures both return 0, the same as a member with DisplayOrder 0 or
            ' value 0.
            Return 0
        End If

        Try

            Dim displayOrderAttr As SwDisplayOrder = GetAttributeForEnumValue(Of T, SwDisplayOrder)(tValue)

            If displayOrderAttr IsNot Nothing Then
                Return displayOrderAttr.DisplayOrder
            Else
                ' Without the attribute, the order is the underlying value, so a member equal to 3
                ' sorts at 3.0. Explicit orders therefore share one number line with plain values.
                Return SwEnum(Of T).ValueAsDouble(tValue)
            End If

        Catch ex As Exception
            Return 0
        End Try
    End Function

#End Region

#Region "Enumerated Types utilizing SwMappedTypeAttribute"
    ''' <summary>
    ''' Constructs an instance of the "mapped" System.Type for a specific Enumerated Type value.
    ''' 
    ''' </summary>
    ''' <typeparam name="TEnum">The Enumerated Type</typeparam>
    ''' <typeparam name="TResult">The Mapped Type type</typeparam>
    ''' <param name="value">A value within the Enumerated type to be mapped to a Mapped Type</param>
    ''' <returns>The calculation proceeds as in GetMappedTypeForEnumValue(), after which an instance of the mapped type is created
    ''' using Activator.CreateInstance(System.Type) and assigned to the return object if its type is consistent with the generic
    ''' type parameter TResult.</returns>
    ''' <exception cref="System.ApplicationException">Generated if any of the conditions applicable to 
    ''' <c>GetMappedTypeForEnumValue(Of TEnum)(TEnum, String)</c> apply</exception>
    Public Shared Function CreateInstanceForMappedEnumValue(Of TEnum As {Structure, IConvertible}, TResult)(value As TEnum, ByRef strError As String) As TResult

        Try

            Dim enumType As Type = GetType(TEnum)
            If Not enumType.IsEnum Then
                Throw New ApplicationException("TEnum is not an enumeration type")
            End If

            ' Get the associated mapped type
            Dim mappedType As Type = GetMappedTypeForEnumValue(Of TEnum)(value, strError)
            ' A non-empty strError means failure. Nothing compares equal to String.Empty in Visual
            ' Basic, so callers may pass Nothing. Any text already present on entry is read as an
            ' error, and Nothing is returned.
            If Not strError = String.Empty Then Return Nothing

            ' Get the requested return type
            Dim returnType As Type = GetType(TResult)

            ' Checked before creating the instance, so an incompatible mapping reports both type
            ' names rather than failing inside the cast.
            If Not returnType.IsAssignableFrom(mappedType) Then
                Throw New ApplicationException(String.Concat("The type mapped to """, enumType.Name, ".", CObj(value).ToString, """ is """, mappedType.Name, """ which is not assignment compatible with the requested return type """, returnType.Name, """"))
            End If

            ' Activator.CreateInstance needs a public parameterless constructor on mappedType.
            ' Without one, the exception is caught below and its message goes to strError.
            Return CType(Activator.CreateInstance(mappedType), TResult)


        Catch ex As Exception
            strError = ex.Message
            ' For a value-type TResult, Nothing is its default value, so callers should test
            ' strError rather than the result.
            Return Nothing
        Finally
            If Not strError = String.Empty Then
                ' This also runs after the early return at the mapping step. That message already
                ' carries GetMappedTypeForEnumValue's prefix, so it ends up with two prefixes.
                strError = String.Concat(GetType(SwEnum).Name, ".", SwObjectExtensions.GetMethodName(Sub() CreateInstanceForMappedEnumValue(Of TEnum, TResult)(Nothing, Nothing)), ": ", strError)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns the System.Type associated with specific Enumerated Type value where the Enumerated Type has an associated
    ''' SwMappedTypeAttribute (unique attribute usage value 102 or Subtype attribute usage value 102XX).
    ''' 
    ''' </summary>
    ''' <typeparam name="T">The Enumerated Type</typeparam>
    ''' <param name="value">A value within the Enumerated type specifiying the type to be returned.</param>
    ''' <returns>The System.Type definition for enumerated value "TValue" within enumerated type "T".</returns>
    ''' <exception cref="System.ApplicationException">Thrown if no SwMappedTypeAttribute type is specified for enumerated value TValue.
    ''' <br />or<br />
    ''' Generated if any of the conditions applicable to 
    ''' <c>GetAttributeForEnumValue(Of T, SwMappedTypeAttribute)(Nothing)</c> apply</exception>
    Public Shared Function GetMappedTypeForEnumValue(Of T As {Structure, IConvertible})(value As T, ByRef strError As String) As Type

        If Not GetType(T).IsEnum Then
            ' Non-enum T returns Nothing without setting strError, so this case is visible only
            ' through the result.
            Return Nothing
        End If

        Try
            Dim sma As SwMappedTypeAttribute = GetAttributeForEnumValue(Of T, SwMappedTypeAttribute)(value)
            ' An undefined value also ends here, because GetAttributeForEnumValue returns Nothing
            ' for it.
            If sma Is Nothing Then
                Throw New ApplicationException(String.Concat("No mapped type specified for value: ", CObj(value).ToString))
            End If

            Return sma.MappedType

        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        Finally
            If Not strError = String.Empty Then
                strError = String.Concat(GetType(SwEnum).Name, ".", SwObjectExtensions.GetMethodName(Sub() GetMappedTypeForEnumValue(Of T)(Nothing, Nothing)), ": ", strError)
            End If
        End Try
    End Function

#End Region

#Region "Support for reading attributes associated with enumerated types"
    ''' <summary>
    ''' Gets a specific attribute defined for a specific value in a numerated type.
    ''' </summary>
    ''' <typeparam name="TEnum">The enumerated type.</typeparam>
    ''' <typeparam name="TAttribute">The type of attribute to be retrieved.</typeparam>
    ''' <param name="enumValue">The value of the enumerated type</param>
    ''' <returns>The attribute of type "TAttribute", if it exists, else Nothing.</returns>
    Public Shared Function GetAttributeForEnumValue(Of TEnum As {Structure, IConvertible}, TAttribute As Attribute)(enumValue As TEnum) As TAttribute

        Dim enumType As Type = GetType(TEnum)

        If Not enumType.IsEnum Then
            Return Nothing
        End If

        ' IsDefined rejects undeclared flag combinations, so they get Nothing even when every
        ' single flag carries the attribute.
        If Not [Enum].IsDefined(enumType, enumValue) Then
            Return Nothing
        End If

        ' When members share one value, GetName picks one name, so only that member's attributes
        ' are read.
        Dim strName As String = [Enum].GetName(enumType, enumValue)
        If strName Is Nothing Then
            Return Nothing
        End If

        Dim info As System.Reflection.FieldInfo = enumType.GetField(strName)

        ' FYI - This gets the attribute for the matched value
        If info Is Nothing Then
            Return Nothing
        Else
            ' Attribute.GetCustomAttribute also matches subclasses of TAttribute. It throws
            ' AmbiguousMatchException when more than one matching attribute is applied to the
            ' member.
            Return TryCast(Attribute.GetCustomAttribute(info, GetType(TAttribute)), TAttribute)
        End If

    End Function

    ''' <summary>
    ''' Tests whether a given enumerated value is defined as developer mode only.
    ''' </summary>
    ''' <typeparam name="T">The enumerated type</typeparam>
    ''' <param name="enumVal">An enumerated value</param>
    ''' <param name="strError">Contains an error message</param>
    ''' <returns>Returns True if the Enum value is defined as "SwDeveloperModeOnly".
    ''' If an error occurs, then "strError" contains the message and False is returned.</returns>
    Public Shared Function IsValueDeveloperModeOnly(Of T As {Structure, IConvertible})(ByVal enumVal As T, ByRef strError As String) As Boolean

        ' Non-enum T sets strError and returns False.
        If Not GetType(T).IsEnum Then
            strError = "Method EnumFunctions.IsValueDeveloperModeOnly only supports enumerated types"
        Else

            ' An undefined value makes Enum.GetName return Nothing and GetField throw. It is
            ' therefore reported through strError rather than as False with no error.
            Try

                ' Get the SwDeveloperModeAttribute
                Dim fieldInfo As System.Reflection.FieldInfo = GetType(T).GetField([Enum].GetName(GetType(T), enumVal))
                Dim swDevModeAtt As SwDeveloperModeAttribute = DirectCast(Attribute.GetCustomAttribute(fieldInfo, GetType(SwDeveloperModeAttribute)), SwDeveloperModeAttribute)

                Return swDevModeAtt IsNot Nothing

            Catch ex As Exception
                strError = ex.Message
                GoTo ExitFunction
            End Try
        End If

ExitFunction:
        ' Reached only on error. strError is never cleared on success, so it must be empty on
        ' entry for callers that test it.
        Return False
    End Function

    ''' <summary>
    ''' Retrives a list of the values defined for a specific Enumerated type as maximized.
    ''' </summary>
    ''' <typeparam name="T">The Enumerated Type</typeparam>
    ''' <param name="boolIncludeIfDeveloperMode">If true, then developer mode only items will be included</param>
    ''' <param name="strError">Contains an error message.</param>
    ''' <param name="listRequiredAttributes">If present, then each Enum value must have one of each Attribute to be included.</param>
    ''' <returns>A list of type "T" with Enumerated values defined in type "T".</returns>
    Public Shared Function GetValues(Of T As {Structure, IConvertible})(boolIncludeIfDeveloperMode As Boolean,
                                                                      ByRef strError As String,
                                                                      Optional listRequiredAttributes As IEnumerable(Of Type) = Nothing) As List(Of T)

        If Not GetType(T).IsEnum Then
            strError = "Method EnumFunctions.GetValuesAsList only supports enumerated types"
        Else

            Dim listInclude As New List(Of T)

            Try

                ' Enum.GetValues orders by the unsigned magnitude of the values, so negative
                ' members come last: -1, 0, 1 come back as 0, 1, -1. Members that share a value
                ' each appear.
                For Each eValue As T In [Enum].GetValues(GetType(T))

                    ' Need to check if it should be handled as developer mode only
                    Dim boolDeveloperMode As Boolean = IsValueDeveloperModeOnly(eValue, strError)
                    ' strError is shared with the loop, so any text already in it on entry ends
                    ' the call at the first value.
                    If Not strError = String.Empty Then GoTo ErrorExit

                    ' True for boolIncludeIfDeveloperMode keeps every value; False drops the
                    ' developer-mode-only ones.
                    If Not boolDeveloperMode OrElse boolIncludeIfDeveloperMode Then
                        Dim boolOk As Boolean = True

                        If listRequiredAttributes IsNot Nothing Then
                            Dim fieldInfo As System.Reflection.FieldInfo = GetType(T).GetField([Enum].GetName(GetType(T), eValue))

                            ' Every listed type must be present, and one missing attribute
                            ' excludes the value. An empty list excludes nothing.
                            For Each tRequired As Type In listRequiredAttributes
                                Dim attrib As Attribute = Attribute.GetCustomAttribute(fieldInfo, tRequired)
                                If attrib Is Nothing Then
                                    boolOk = False
                                End If
                            Next
                        End If

                        If boolOk Then
                            listInclude.Add(eValue)
                        End If
                    End If
                Next

                ' Now see if we need to look for an sort order attribute...
                Dim tattSort As SwEnumSortOrderAttribute = SwObjectExtensions.GetAttribute(Of SwEnumSortOrderAttribute)(GetType(T))
                ' Without SwEnumSortOrderAttribute, the GetValues order above is kept.
                If tattSort IsNot Nothing Then
                    Select Case tattSort.SortOrder

                        Case SwEnumSortOrderTypes.Value
                            ' We already sort in this order...

                        Case SwEnumSortOrderTypes.Description
                            ' First, build a sorted dictionary (since the list is probably already sorted,
                            ' convert to a SortedDictionary by Description).
                            Dim sortedDictionary As New SortedDictionary(Of String, T)

                            For Each enumValue As T In listInclude
                                ' Keys are the descriptions, falling back to ToString, and are
                                ' compared by the default string comparer. Two values with the
                                ' same description make Add throw, and the whole call then returns
                                ' Nothing with strError set.
                                sortedDictionary.Add(GetEnumDescription(enumValue), enumValue)
                            Next

                            ' Then, rebuild the sorted list...
                            listInclude.Clear()

                            For Each enumValue As T In sortedDictionary.Values
                                listInclude.Add(enumValue)
                            Next

                        Case SwEnumSortOrderTypes.DisplayOrder
                            ' First, build a sorted dictionary (since the list is probably already sorted,
                            ' convert to a SortedDictionary by DisplayOrder).
                            Dim sortedDictionary As New SortedDictionary(Of Double, T)

                            For Each enumValue As T In listInclude
                                ' Keys must be unique. A member with value 1 and no attribute and
                                ' another with DisplayOrder 1.0 both give key 1.0, so Add throws
                                ' and the call returns Nothing with strError set.
                                sortedDictionary.Add(GetEnumDisplayOrder(enumValue), enumValue)
                            Next

                            ' Then, rebuild the sorted list...
                            listInclude.Clear()

                            For Each enumValue As T In sortedDictionary.Values
                                listInclude.Add(enumValue)
                            Next

                    End Select
                End If

                ' (If no SwEnumSortOrder specified, then the order is dependent on the underlying value).

                Return listInclude

            Catch ex As Exception
                strError = ex.Message
                GoTo ErrorExit
            End Try

        End If

ErrorExit:
        ' Nothing signals an error; an empty list means nothing passed the filters.
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns a List of values defined in Developer Mode according to SwDeveloperModeOnly attribute.
    ''' The method assume that "T" is an enumerated type and all values in "T" have descriptions 
    ''' specified via SwDesc.
    ''' 
    ''' </summary>
    ''' <typeparam name="T">The enumerated type</typeparam>
    ''' <param name="boolIncludeIfDeveloperMode">If true, then developer mode only items will be included. If false, then excluded.</param>
    ''' <param name="strError">Returned with an error message if an error occurs.</param>
    ''' <returns>A list of Enumerated values of type "T" as designated as 
    ''' dev-mode only by the SwDeveloperMode attribute or a list of enumerated
    ''' values without this attribute.</returns>
    Public Shared Function GetDeveloperModeList(Of T As {Structure, IConvertible})(boolIncludeIfDeveloperMode As Boolean, ByRef strError As String) As List(Of T)

        If Not GetType(T).IsEnum Then
            strError = "Method EnumFunctions.GetDeveloperModeList only supports enumerated types"
        Else

            Dim listInclude As New List(Of T)

            Try

                For Each eValue As T In [Enum].GetValues(GetType(T))

                    ' Need to check if it should be handled as developer mode only
                    Dim boolDeveloperMode As Boolean = IsValueDeveloperModeOnly(eValue, strError)
                    If Not strError = String.Empty Then GoTo ErrorExit

                    ' Unlike GetValues, True returns only developer-mode values and False only the
                    ' others. This list is never sorted by SwEnumSortOrderAttribute.
                    If boolDeveloperMode = boolIncludeIfDeveloperMode Then
                        listInclude.Add(eValue)
                    End If

                Next

                Return listInclude

            Catch ex As Exception
                strError = ex.Message
                GoTo ErrorExit
            End Try

        End If

ErrorExit:
        Return Nothing

    End Function


#End Region


#Region "Combo/ListBox utility functions"

    ''' <summary>
    ''' Returns a List of SwListBoxItems containing values and descriptions for a 
    ''' specifed Enumerated Type.  The method assume that "T" is an enumerated type.
    ''' 
    ''' </summary>
    ''' <typeparam name="T">The enumerated type</typeparam>
    ''' <param name="strError">Contains an error message</param>
    ''' <param name="intExclude">If set, then the specified value will not be admitted to the list.</param>
    ''' <returns>A list of SwListBoxItems of enumerated values of type "T".</returns>
    Public Shared Function BuildSwListItems(Of T As {Structure, IConvertible})(ByRef strError As String,
                                                                               Optional intExclude As Integer = Integer.MinValue) As List(Of Aldenor.Windows.Forms.SwListBoxItem)

        If Not GetType(T).IsEnum Then
            strError = "Method EnumFunctions.BuildSwListItems only supports enumerated types"
        Else

            Dim listKeyValuePair As New List(Of Aldenor.Windows.Forms.SwListBoxItem)

            For Each eValue As T In [Enum].GetValues(GetType(T))

                Try
                    ' Integer.MinValue means no exclusion, so a member with that value can never
                    ' be excluded. A value that does not fit in Integer throws, and the whole call
                    ' then returns Nothing.
                    If Not intExclude = Integer.MinValue AndAlso CInt(CObj(eValue)) = intExclude Then Continue For

                    ' Items follow the Enum.GetValues order. Neither SwEnumSortOrderAttribute nor
                    ' the developer-mode flags are applied here.
                    Dim lbItem As New Aldenor.Windows.Forms.SwListBoxItem(GetEnumDescription(eValue), CInt(CObj(eValue)))
                    listKeyValuePair.Add(lbItem)
                Catch ex As Exception
                    strError = ex.Message
                    GoTo ErrorExit
                End Try

            Next

            Return listKeyValuePair

        End If

ErrorExit:
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the enumerated value for a specific enumerated type corresponding to
    ''' an End of List Item.
    ''' </summary>
    ''' <typeparam name="T">The enumerated type</typeparam>
    ''' <param name="listBoxItem">A ListBoxItem built using 
    ''' "BuildSwListItems(Of T)(ByRef String, Integer) As List(Of SwListBoxItem)"
    ''' </param>
    ''' <param name="defaultVal">A default value the enumerated type.</param>
    ''' <param name="strError">Contains an error message.</param>
    ''' <returns></returns>
    Public Shared Function GetEnumValFromListBoxItem(Of T As {Structure, IConvertible})(listBoxItem As Aldenor.Windows.Forms.SwListBoxItem,
                                                                                       defaultVal As T,
                                                                                       ByRef strError As String) As T

        If Not GetType(T).IsEnum Then
            strError = "Method EnumFunctions.BuildSwListItems only supports enumerated types"
        Else

            ' Return the default value if no first column item has been selected...
            If listBoxItem Is Nothing Then
                ' A missing item is not an error, and strError stays untouched.
                Return defaultVal
            End If

            Try
                ' The integer is not checked against the defined values here.
                Return CType(CObj(listBoxItem.ValueInteger), T)
            Catch ex As Exception
                strError = ex.Message
            End Try

        End If

        ' Returned both for non-enum T and for a failed conversion; only strError tells these
        ' apart from a real default.
        Return defaultVal
    End Function

#End Region

    ''' <summary>
    ''' Generic method similar to the F# implementation.
    ''' </summary>
    ''' <typeparam name="T">The enumerated type</typeparam>
    ''' <param name="boolCondition">If boolCondition is true, then tTrue is returned, else tFalse.</param>
    ''' <param name="tTrue">The value of "tTrue" is returned if boolCondition is true.</param>
    ''' <param name="tFalse">The value of "tFalse" is returned if boolCondition is false.</param>
    ''' <returns>tTrue if "boolCondition" is true, else tFalse</returns>
    ''' <remarks>In F#, the implementation of the "if/else" statement is by way of a command if/then/else that returns
    ''' a value.  If the return value is an enumerated type, it would be convenient to have a function that works
    ''' similarly.   The name is taken from the equivalent in VBA and due to the inconvenient cammel case of the F# named function.</remarks>
    Public Shared Function IIf(Of T As {Structure, IConvertible})(boolCondition As Boolean, tTrue As T, tFalse As T) As T
        ' Both tTrue and tFalse are evaluated by the caller before the call, unlike with the If
        ' operator.
        Return If(boolCondition, tTrue, tFalse)
    End Function

    ''' <summary>
    ''' Options for the string returned by GetEnumDescription when no description is defined.
    ''' </summary>
    Public Enum EnumDescriptionDefaultOptions As Integer
        ''' <summary>
        ''' When no description exists, GetEnumDescription returns String.Empty for any value not
        ''' listed here.
        ''' </summary>
        ToString = 0
        UncramToString = 1
    End Enum

End Class
