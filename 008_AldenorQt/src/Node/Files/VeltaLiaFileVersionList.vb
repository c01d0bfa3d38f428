Namespace Node.Files

''' <summary>
''' Typed list of file version nodes; it adds nothing to List(Of VeltaLiaFileVersionNode).
''' </summary>
Public Class VeltaLiaFileVersionList
    Inherits List(Of VeltaLiaFileVersionNode)

End Class

End Namespace
