' Stand-in for the PowerPacks ShapeCollection: the shapes of one ShapeContainer, in drawing order.
Imports System.Collections.ObjectModel

Public Class ShapeCollection
    Inherits Collection(Of Shape)

    Private ReadOnly mvarOwner As ShapeContainer

    Friend Sub New(ByVal owner As ShapeContainer)
        mvarOwner = owner
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Shape)
        If item.Parent IsNot Nothing AndAlso item.Parent IsNot mvarOwner Then item.Parent.Shapes.Remove(item)
        MyBase.InsertItem(index, item)
        item.SetContainer(mvarOwner)
        mvarOwner.Redraw()
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim item As Shape = Me(index)
        MyBase.RemoveItem(index)
        item.SetContainer(Nothing)
        mvarOwner.Deselect(item)
        mvarOwner.Redraw()
    End Sub
End Class
