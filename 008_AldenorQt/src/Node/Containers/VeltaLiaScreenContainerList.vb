' Typed list of screen container nodes that adds no members of its own.
Imports Aldenor.Qt.Node.Screens

Namespace Node.Containers

  Public Class VeltaLiaScreenContainerList
    Inherits List(Of VeltaLiaScreenContainerNode)
  End Class

End Namespace
