' A List of VeltaLiaSystemContainerNode given its own type, adding no members.
Imports Aldenor.Qt.Node.Containers

Namespace Node.Containers
Public Class VeltaLiaSystemContainerList
    Inherits List(Of VeltaLiaSystemContainerNode)
End Class
End Namespace
