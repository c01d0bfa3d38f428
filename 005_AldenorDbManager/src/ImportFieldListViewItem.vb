''' <summary>
''' Represents one import field as a checkable list row. The constructor stores alias, description,
''' data type and value as sub-items 1 to 4 after the item's own text, the check box marks
''' inclusion, and DataType reads and writes sub-item 3. The property object and enum-import setting
''' are kept in public fields.
''' </summary>
Public Class ImportFieldListViewItem
  Inherits ListViewItem

  Public qlProp As QLibProperty
  Public ImportEnumAs As String

  Public Sub New(ByVal strFieldNameAlias As String, _
                 ByVal strFieldDescription As String, _
                 ByVal strDataType As String, _
                 ByVal strValue As String, _
                 ByVal boolIsIncluded As Boolean, _
                 ByVal qlProp As QLibProperty, _
                 ByVal strImportEnumAs As String)
    MyBase.New()
    SubItems.Add(strFieldNameAlias)
    SubItems.Add(strFieldDescription)
    SubItems.Add(strDataType)
    SubItems.Add(strValue)
    Checked = boolIsIncluded
    Me.qlProp = qlProp
    ImportEnumAs = strImportEnumAs
  End Sub

  Public Property DataType() As String
    Get
      Return SubItems(3).Text
    End Get
    Set(ByVal Value As String)
      SubItems(3).Text = Value
    End Set
  End Property

End Class
