' Compares two wrapped shapes by their position cell values, which are read from each shape on
' every comparison, so a list can be sorted by position.
Imports System.Collections.Generic
Imports Aldenor.Types.SwInteger

Public Class DsUcCioShapeListPositionComparer
    Implements System.Collections.Generic.IComparer(Of DsUcCioShape)
    Public Function Compare(x As DsUcCioShape, y As DsUcCioShape) As Integer Implements System.Collections.Generic.IComparer(Of DsUcCioShape).Compare
        Return Aldenor.Types.SwInteger.CompareGood(x.Position, y.Position)
    End Function
End Class
