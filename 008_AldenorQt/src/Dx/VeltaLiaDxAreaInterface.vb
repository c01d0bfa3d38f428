' Exposes one read/write property holding the current area node for implementers.
Namespace Dx
Public Interface VeltaLiaDxAreaInterface

    Property CurrentAreaNode() As Node.Engineering.VeltaLiaAreaNode
End Interface
End Namespace
