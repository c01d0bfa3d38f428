' Stand-in for the PowerPacks ShapeContainer: draws its shapes on the control it is put into, and passes a clicked shape the keys.
Imports System.Drawing
Imports System.Windows.Forms

Public Class ShapeContainer
    Inherits Control

    Private mvarHost As Control
    Private mvarSelected As Shape

    Public Sub New()
        Shapes = New ShapeCollection(Me)
        ' This container stays 1 by 1 pixel and paints its shapes on the host control through the
        ' host's Paint event, offset by its own Left and Top, whereas the PowerPacks
        ' ShapeContainer paints them on its own surface.
        Size = New Size(1, 1)
    End Sub

    Public ReadOnly Property Shapes As ShapeCollection

    Friend Sub Redraw()
        If mvarHost IsNot Nothing Then mvarHost.Invalidate()
    End Sub

    Friend Sub Deselect(ByVal shp As Shape)
        If mvarSelected Is shp Then mvarSelected = Nothing
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
        If mvarHost IsNot Nothing Then
            RemoveHandler mvarHost.Paint, AddressOf Host_Paint
            RemoveHandler mvarHost.MouseDown, AddressOf Host_MouseDown
        End If
        mvarHost = Parent
        If mvarHost IsNot Nothing Then
            AddHandler mvarHost.Paint, AddressOf Host_Paint
            AddHandler mvarHost.MouseDown, AddressOf Host_MouseDown
        End If
        MyBase.OnParentChanged(e)
    End Sub

    Private Sub Host_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        e.Graphics.TranslateTransform(Left, Top)
        For Each shp As Shape In Shapes
            If shp.Visible Then shp.Draw(e.Graphics, shp Is mvarSelected)
        Next
        e.Graphics.ResetTransform()
    End Sub

    Private Sub Host_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        mvarSelected = Nothing
        For intIndex As Integer = Shapes.Count - 1 To 0 Step -1
            If Shapes(intIndex).Visible AndAlso Shapes(intIndex).HitTest(e.X - Left, e.Y - Top) Then
                mvarSelected = Shapes(intIndex)
                Focus()
                Exit For
            End If
        Next
        Redraw()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If mvarSelected IsNot Nothing Then mvarSelected.RaiseKeyDown(e)
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        mvarSelected = Nothing
        Redraw()
        MyBase.OnLostFocus(e)
    End Sub
End Class
