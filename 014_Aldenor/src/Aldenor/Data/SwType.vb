Imports Aldenor.Types

Namespace Aldenor.Data
Public Class SwType
  Public Shared Function VariantToSql(swvType As SwVariantType, Optional intSize As Integer = 32) As String
    Select Case swvType
      Case SwVariantType.Integer : Return "INTEGER"
      Case SwVariantType.Double : Return "FLOAT"
      Case SwVariantType.Boolean : Return "BIT"
      ' Only strings use intSize. With the default of 32, this gives "VARCHAR(32)".
      Case SwVariantType.String : Return "VARCHAR(" & intSize & ")"
      Case SwVariantType.DateTime : Return "DATETIME"
      ' An unmapped kind returns the text "ERROR" instead of throwing, so callers must check for
      ' it.
      Case Else : Return "ERROR"
    End Select
  End Function

  Public Shared Function GenericToVariant(strTypeName As String) As SwVariantType
    ' LCase gives Nothing for a Nothing name, which matches no case here, so the result is None
    ' rather than an exception.
    Select Case LCase(strTypeName)
      Case "int", "integer", "long", "flags" : Return Types.SwVariantType.Integer
      Case "single", "double", "real", "float", "currency", "decimal" : Return Types.SwVariantType.Double
      Case "bool", "boolean" : Return Types.SwVariantType.Boolean
      Case "text", "string" : Return Types.SwVariantType.String
      Case "date", "datetime" : Return Types.SwVariantType.DateTime
      Case Else : Return SwVariantType.None
    End Select
  End Function

  Public Shared Function GenericToHungarianPrefix(strTypeName As String) As String
    Select Case LCase(strTypeName)
      Case "int", "integer", "long" : Return "int"
      Case "single" : Return "sng"
      Case "double", "real", "float", "currency" : Return "dbl"
      Case "decimal" : Return "dec"
      Case "bool", "boolean" : Return "bool"
      Case "text", "string" : Return "str"
      Case "date", "datetime" : Return "dt"
      Case Else : Return "obj"
    End Select
  End Function

  ''' <summary>
  ''' Converts a .net type name to a SwVariantType
  ''' </summary>
  ''' <param name="strTypeName"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function CtsNameToVariant(strTypeName As String) As SwVariantType
    ' Here a Nothing name throws, because ToLower is called on it.
    Select Case strTypeName.ToLower
      Case "system.int16", "system.int32", "system.byte", "system.char" : Return SwVariantType.Integer
      Case "system.string" : Return SwVariantType.String
      ' Int64 maps to Double, not Integer, and CtsNameToMsAccess follows the same rule with
      ' DOUBLE.
      Case "system.single", "system.double", "system.int64", "system.decimal" : Return SwVariantType.Double
      Case "system.datetime" : Return SwVariantType.DateTime
      Case "system.boolean" : Return SwVariantType.Boolean
      Case Else : Return SwVariantType.None
    End Select
  End Function

  ''' <summary>
  ''' Returns an empty Variant given a .net type name
  ''' </summary>
  ''' <param name="strTypeName">Example: System.Int32, System.String,...</param>
  ''' <remarks></remarks>
  Public Shared Function CtsNameToEmptyVariant(strTypeName As String) As SwVariant
    Select Case CtsNameToVariant(strTypeName)
      Case Types.SwVariantType.Boolean : Return New SwVariant(False)
      Case Types.SwVariantType.Integer : Return New SwVariant(0)
      Case Types.SwVariantType.String : Return New SwVariant(String.Empty)
      Case Types.SwVariantType.Double : Return New SwVariant(0.0)
      Case Types.SwVariantType.DateTime : Return New SwVariant(SwDate.EmptyDate)
      ' Unknown type names get an empty string variant, not a None variant.
      Case Else : Return New SwVariant(String.Empty)
    End Select
  End Function

  Public Shared Function CtsNameToMsAccess(strTypeName As String) As String
    ' Matching ignores case, but the name must be the full name with "system." in front. Unknown
    ' names return an empty string.
    Select Case strTypeName.ToLower
      Case "system.int16", "system.int32", "system.byte", "system.char" : Return "INTEGER"
      Case "system.string" : Return "VARCHAR(255)"
      Case "system.single", "system.double", "system.int64", "system.decimal" : Return "DOUBLE"
      Case "system.datetime" : Return "DATETIME"
      Case "system.boolean" : Return "BIT"
      Case Else : Return String.Empty
    End Select
  End Function

  Public Shared Function CtsValueToVariant(objValue As Object) As SwVariantType
    If objValue Is Nothing Then Return SwVariantType.None
    ' GetType.ToString yields the full name, for example "System.Int32". An enum yields its own
    ' type name and so gets None.
    Return CtsNameToVariant(objValue.GetType.ToString)
  End Function

  ''' <summary>
  ''' Tells if the given type belongs to the integers
  ''' </summary>
  ''' <param name="strTypeName">Can be the complete name (for example: "System.Int32") or only the type name (for example: "int32")</param>
  ''' <remarks></remarks>
  Public Shared Function CtsNameIsInteger(strTypeName As String) As Boolean
    ' Replace removes "system." wherever it occurs, so both "System.Int32" and "int32" match. Char
    ' counts as an integer here, but Int64 does not.
    strTypeName = strTypeName.ToLower.Replace("system.", "")
    Select Case strTypeName
      Case "int16", "int32", "byte", "char" : Return True
      Case Else : Return False
    End Select
  End Function

  ''' <summary>
  ''' Tells if the given type is double-based
  ''' </summary>
  ''' <param name="strTypeName">Can be the complete name (for example: "System.Int32") or only the type name (for example: "int32")</param>
  ''' <remarks></remarks>
  Public Shared Function CtsNameIsDouble(strTypeName As String) As Boolean
    strTypeName = strTypeName.ToLower.Replace("system.", "")
    Select Case strTypeName
      Case "double" : Return True
      Case Else : Return False
    End Select
  End Function

  Public Shared Function CtsNameIsString(strTypeName As String) As Boolean
    strTypeName = strTypeName.ToLower.Replace("system.", "")
    Select Case strTypeName
      Case "string" : Return True
      Case Else : Return False
    End Select
  End Function

  Public Shared Function CtsNameIsBoolean(strTypeName As String) As Boolean
    strTypeName = strTypeName.ToLower.Replace("system.", "")
    Select Case strTypeName
      Case "boolean" : Return True
      Case Else : Return False
    End Select
  End Function

  ''' <summary>
  '''   Determines if an object is of the same class or subclass of the provided class.
  ''' </summary>
  ''' <param name="obj">
  '''   Object <c>object</c> for which to check if its class is the same or a subclass of the provided class.
  ''' </param>
  ''' <param name="c">
  ''' Class <c>Class</c> to check of the object is of this class or a subclass of it.
  ''' </param>
  ''' <returns>
  ''' Returns <c>true</c> if the class of the object is the same or a subclass of the provided class <c>c</c>.
  ''' </returns>
  Public Shared Function IsSameClassOrSubclass(obj As Object, c As System.Type) As Boolean
    If obj Is Nothing Then Return False
    ' IsSubclassOf only follows the base class chain, so a class that only implements an interface
    ' c returns False here.
    Return obj.GetType Is c.UnderlyingSystemType OrElse obj.GetType.IsSubclassOf(c)
  End Function

  ''' <summary>
  '''   Determines if a type is the same class or subclass of the provided class.
  ''' </summary>
  ''' <param name="t">
  '''   Type <c>Type</c> for which to check if its class is the same or a subclass of the provided class.
  ''' </param>
  ''' <param name="c">
  ''' Class <c>Class</c> to check of the type is of this class or a subclass of it.
  ''' </param>
  ''' <returns>
  ''' Returns <c>true</c> if the class of the type is the same or a subclass of the provided class <c>c</c>.
  ''' </returns>
  ''' <example>
  '''    <code language="vb">Dim booIsWm As Boolean = SwType.IsSameClassOrSubclass(MyVariant.GetType, GetType(SwForm))</code>
  ''' </example>
  Public Shared Function IsSameClassOrSubclass(t As System.Type, c As System.Type) As Boolean
    If t Is Nothing Then Return False
    ' An interface c gives False here, because IsSubclassOf does not look at implemented
    ' interfaces.
    Return t Is c.UnderlyingSystemType OrElse t.IsSubclassOf(c)
  End Function

  ''' <summary>
  ''' Tells if the class of a given System.Type object implements a given interface
  ''' </summary>
  ''' <param name="obj">the object to verify</param>
  ''' <param name="tInterface">the interface to look for. Example: Gettype(ISwEntityTableAdapter)</param>
  ''' <returns>True if the interface is implemented, false otherwise</returns>
  ''' <remarks></remarks>
  Public Shared Function ImplementsInterface(obj As Object, tInterface As Type) As Boolean
    If obj Is Nothing Then Return False
    Dim tObject As Type = obj.GetType
    Return ImplementsInterface(tObject, tInterface)
  End Function

  ''' <summary>
  ''' Tells if the class of a given System.Type object implements a given interface
  ''' </summary>
  ''' <param name="tObject">the System.Type object of the object to verify</param>
  ''' <param name="tInterface">the interface to look for. Example: Gettype(ISwEntityTableAdapter)</param>
  ''' <returns>True if the interface is implemented, false otherwise</returns>
  ''' <remarks></remarks>
  Public Shared Function ImplementsInterface(tObject As Type, tInterface As Type) As Boolean
    ' An interface type is itself abstract, so passing the interface as tObject returns False, as
    ' does any abstract class that implements it.
    Return tInterface.IsAssignableFrom(tObject) AndAlso Not tObject.IsAbstract
  End Function

  Public Shared Function IsStruct(t As Type) As Boolean
    ' This is true for structures such as System.DateTime or System.Decimal, which are value types
    ' but not primitives, and false for Int32 or an enum.
    Return t.IsValueType AndAlso Not t.IsPrimitive AndAlso Not t.IsEnum
  End Function
End Class

End Namespace
