' Lists labor item nodes, finds the first one whose LaborItemType value matches a type (Nothing if
' none), and copies the list by cloning each node into a new list.
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base

Namespace Node.Labor

Public Class VeltaLiaLaborItemList
    Inherits List(Of VeltaLiaLaborItemNode)

    Public Overloads Function FindByLaborItemType(ByVal intLaborItemType As VeltaLiaLaborItemType) As VeltaLiaLaborItemNode
        For Each n As VeltaLiaLaborItemNode In Me
            If n.LaborItemType.Value = intLaborItemType Then
                Return n
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Shadows the base member so the copy comes back typed as this list.
    ''' </summary>
    Public Shadows Function Clone() As VeltaLiaLaborItemList
        Dim listLaborItems As New VeltaLiaLaborItemList
        For Each oLaborItem As VeltaLiaLaborItemNode In Me
            listLaborItems.Add(oLaborItem.Clone(Of VeltaLiaLaborItemNode)())
        Next
        Return listLaborItems
    End Function

End Class

End Namespace
