' Pairs a node property definition with the runtime type of its value.
Imports Aldenor.Qt.Node.Base

Public Class VeltaLiaReflectionProperty
    Public PropertyDefinition As VeltaLiaNodePropertyDefinition
    Public DxType As Type
    Public Sub New(ByVal def As VeltaLiaNodePropertyDefinition, ByVal typeDx As Type)
        PropertyDefinition = def
        DxType = typeDx
    End Sub
End Class
