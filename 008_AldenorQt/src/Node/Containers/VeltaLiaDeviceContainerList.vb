' A typed list of device container nodes that adds no members of its own.
Namespace Node.Containers
Public Class VeltaLiaDeviceContainerList
    Inherits List(Of VeltaLiaDeviceContainerNode)


End Class
End Namespace
