' Groups the settings of a Pz property: its variant type, calculation function, contained
' definitions, a reference property, and a reference table together with the property whose values
' are drawn from it.
Imports Aldenor.Types


Namespace Node.Base
    Public Class VeltaLiaNodePropertyPzInfo
        Public VariantType As SwVariantType = 0
        Public CalcFunction As VeltaLiaNodePropertyPzCalcFunction = VeltaLiaNodePropertyPzCalcFunction.None
        ''' <summary>
        ''' Created with the object and never replaced by SetValues.
        ''' </summary>
        Public ContainedProperties As New VeltaLiaNodePropertyDefinitionList
        Public ReferenceProperty As VeltaLiaNodePropertyDefinition

        Public ReferenceClassForPropertyValues As VeltaLiaPzDataTable
        Public ReferencePropertyForPropertyValues As VeltaLiaNodePropertyDefinition

        ''' <summary>
        ''' Overwrites all five fields, setting each omitted optional one back to Nothing; e.g. a
        ''' later call with only type and function clears an earlier ReferenceProperty.
        ''' </summary>
        Public Sub SetValues(ByVal intVariantType As SwVariantType, ByVal intCalcFunction As VeltaLiaNodePropertyPzCalcFunction,
                             Optional ByVal propReferenceProperty As VeltaLiaNodePropertyDefinition = Nothing,
                             Optional ByVal qtReferenceClassForPropertyValues As VeltaLiaPzDataTable = Nothing,
                             Optional ByVal propReferencePropertyForPropertyValues As VeltaLiaNodePropertyDefinition = Nothing
            )
            VariantType = intVariantType
            CalcFunction = intCalcFunction
            ReferenceProperty = propReferenceProperty
            ReferenceClassForPropertyValues = qtReferenceClassForPropertyValues
            ReferencePropertyForPropertyValues = propReferencePropertyForPropertyValues

        End Sub
    End Class
End Namespace
