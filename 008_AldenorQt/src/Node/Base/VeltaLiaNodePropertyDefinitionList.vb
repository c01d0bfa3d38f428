' Ordered list of property definitions with a builder that turns a flag set into definition
' settings, a case-insensitive lookup by name, and a copy constructor. The copy constructor adds
' each definition's Clone() rather than the same object. AddPropertyDefinition both appends the
' new definition and returns it, so callers can set further fields on it.
Namespace Node.Base
    Public Class VeltaLiaNodePropertyDefinitionList
        Inherits List(Of VeltaLiaNodePropertyDefinition)

        ''' <summary>
        ''' Joins each definition's text with '; ', e.g. three definitions give 'A; B; C' with no
        ''' trailing separator; an empty list gives an empty string.
        ''' </summary>
        Public Overrides Function ToString() As String
            With Me
                Dim strbPropertiesList As New System.Text.StringBuilder
                For Each def As VeltaLiaNodePropertyDefinition In Me
                    If strbPropertiesList.Length > 0 Then strbPropertiesList.Append("; ")
                    strbPropertiesList.Append(def.ToString)
                Next
                Return strbPropertiesList.ToString()
            End With
        End Function

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal listPropertyDefinitions As VeltaLiaNodePropertyDefinitionList)
            MyBase.New()
            For Each propdef As VeltaLiaNodePropertyDefinition In listPropertyDefinitions
                Me.Add(propdef.Clone())
            Next
        End Sub

        Public Function AddPropertyDefinition(ByVal strPropertyName As String, ByVal strPropertyLabel As String,
                                              Optional ByVal intFlags As VeltaLiaNodePropertyFlags = VeltaLiaNodePropertyFlags.None,
                                              Optional ByVal strDatabaseFieldName As String = "",
                                              Optional ByVal strColumnHeading As String = "",
                                              Optional ByVal strGroupHeading As String = ""
                                              ) As VeltaLiaNodePropertyDefinition

            Dim propdef As New VeltaLiaNodePropertyDefinition(strPropertyName, strPropertyLabel)
            ' The single LoadSaveToXml flag sets both XML load and save, while database load and
            ' save are set by separate flags.
            propdef.LoadFromXml = (intFlags And VeltaLiaNodePropertyFlags.LoadSaveToXml) > 0
            propdef.SaveToXml = (intFlags And VeltaLiaNodePropertyFlags.LoadSaveToXml) > 0
            propdef.LoadFromDatabase = (intFlags And VeltaLiaNodePropertyFlags.LoadSaveFromDatabase) > 0
            propdef.SaveToDatabase = (intFlags And VeltaLiaNodePropertyFlags.LoadSaveToDatabase) > 0
            propdef.IsPrimaryKey = (intFlags And VeltaLiaNodePropertyFlags.PrimaryKey) > 0
            propdef.DontAllowUserEdit = (intFlags And VeltaLiaNodePropertyFlags.DontAllowUserEdit) > 0
            propdef.IsQtnid = (intFlags And VeltaLiaNodePropertyFlags.IsQtnid) > 0
            propdef.AllowFreeForm = (intFlags And VeltaLiaNodePropertyFlags.AllowFreeForm) > 0

            ' Empty defaults are stored as given; nothing here falls back to the property name.
            propdef.DatabaseFieldName = strDatabaseFieldName
            propdef.ColumnHeading = strColumnHeading
            propdef.GroupHeading = strGroupHeading
            ' No check for an existing name is made, so duplicates can be added, and
            ' FindByPropertyName then returns the first.
            Me.Add(propdef)
            Return propdef
        End Function

        Public Function FindByPropertyName(ByVal strPropertyName As String) As VeltaLiaNodePropertyDefinition
            With Me
                ' Both sides are lower-cased so lookups ignore case; Nothing comes back when no
                ' definition matches.
                strPropertyName = strPropertyName.ToLower()
                For Each propdef As VeltaLiaNodePropertyDefinition In Me
                    If propdef.PropertyName.ToLower() = strPropertyName Then Return propdef
                Next
                Return Nothing
            End With
        End Function

    End Class

End Namespace
