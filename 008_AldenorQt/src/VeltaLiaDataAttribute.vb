''' <summary>
''' Marks a property with four Boolean flags, all starting True, for cloning, saving to a database,
''' saving to XML and using the property name. It also holds a column name that stays Nothing unless
''' set. The class only stores these values and applies none of them itself; they are given as named
''' arguments where the attribute is used.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class VeltaLiaDataAttribute
  Inherits Attribute
  Private strColumnName As String
  Private boolUsePropertyName As Boolean = True
  Private boolClone As Boolean = True
  Private boolSaveToXml As Boolean = True


  Private boolSaveToDb As Boolean = True

  Public Property Clone() As Boolean
    Get
      Return boolClone
    End Get
    Set(ByVal Value As Boolean)
      boolClone = Value
    End Set
  End Property

  Public Property SaveToDb() As Boolean
    Get
      Return boolSaveToDb
    End Get
    Set(ByVal Value As Boolean)
      boolSaveToDb = Value
    End Set
  End Property

  Public Property SaveToXml() As Boolean
    Get
      Return boolSaveToXml
    End Get
    Set(ByVal Value As Boolean)
      boolSaveToXml = Value
    End Set
  End Property


  

  Public Property UsePropertyName() As Boolean
    Get
      Return boolUsePropertyName
    End Get
    Set(ByVal Value As Boolean)
      boolUsePropertyName = Value
    End Set
  End Property
  Public Property ColumnName() As String
    Get
      Return strColumnName
    End Get
    Set(ByVal Value As String)
      strColumnName = Value
    End Set
  End Property
End Class
