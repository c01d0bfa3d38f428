' A list of wrapped cio shapes that can be reordered by their position cell value.
Imports System.Collections.Generic

Public Class DsUcCioShapeList
    Inherits System.Collections.Generic.List(Of DsUcCioShape)

    Public Sub SortByPosition()
        Me.Sort(New DsUcCioShapeListPositionComparer)
    End Sub
End Class
