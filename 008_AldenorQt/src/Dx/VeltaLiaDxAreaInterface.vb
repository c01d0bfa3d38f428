Namespace Dx
''' <summary>
''' Gives read and write access to the area node being edited.
''' </summary>
Public Interface VeltaLiaDxAreaInterface

    Property CurrentAreaNode() As Area.VeltaLiaAreaNode
End Interface
End Namespace
