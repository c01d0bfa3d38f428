' Attaches a display text to enum fields and reads it back by reflection, from either a field name
' or a value. The value overload turns the value into its name and passes it to the name overload.
Imports System.Reflection

<AttributeUsage(AttributeTargets.Field)> _
Public Class VeltaLiaEnumDescriptionAttribute
  Inherits Attribute
  Private mvarDescription As String

  Public ReadOnly Property Description() As String
    Get
      Return mvarDescription
    End Get
  End Property

  Public Sub New(ByVal strDescription As String)
    mvarDescription = strDescription
  End Sub


  Public Shared Function GetEnumDescription(Of T)(ByVal strEnumValueName As String, Optional strDefaultIfNotFound As String = "") As String
    ' The name must match a field of T exactly; otherwise fi is Nothing and the next line throws.
    Dim fi As FieldInfo = GetType(T).GetField(strEnumValueName)
    Dim attributes As Object() = fi.GetCustomAttributes(GetType(VeltaLiaEnumDescriptionAttribute), True)

    If (attributes.Length > 0) Then
      Dim da As VeltaLiaEnumDescriptionAttribute = CType(attributes(0), VeltaLiaEnumDescriptionAttribute)
      Return da.Description
    Else
      Return strDefaultIfNotFound
    End If
  End Function


  Public Shared Function GetEnumDescription(Of T)(ByVal intEnumValue As T, Optional strDefaultIfNotFound As String = "") As String
    ' A value with no named member gives Nothing here, which GetField rejects.
    Dim strEnumValueName As String = System.Enum.GetName(GetType(T), intEnumValue)
    Return GetEnumDescription(Of T)(strEnumValueName, strDefaultIfNotFound)
  End Function
End Class
