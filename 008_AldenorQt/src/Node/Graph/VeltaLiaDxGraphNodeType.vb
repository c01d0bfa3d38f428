Option Strict On

Imports Aldenor.Qt.Dx

Namespace Node.Graph

''' <summary>
''' Value holder typed to the VeltaLiaGraphNodeType enum, with no members of its own.
''' </summary>
Public Class VeltaLiaDxGraphNodeType
    Inherits VeltaLiaDxEnum(Of VeltaLiaGraphNodeType)

End Class


End Namespace
