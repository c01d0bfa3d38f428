Imports Microsoft.VisualBasic.PowerPacks

''' <summary>
''' Line drawings made of several PowerPacks shapes on a ShapeContainer.
''' </summary>
Public Class SwShapeDrawing

    ''' <summary>
    ''' Shapes drawn as one figure; each shape's Tag points back to the figure.
    ''' </summary>
    Public Class CompoundShape
        Inherits List(Of Shape)

        Public Property Tag As Object

        Public Sub DeleteShapes()
            For Each shp As Shape In Me
                If shp.Parent IsNot Nothing Then shp.Parent.Shapes.Remove(shp)
                shp.Dispose()
            Next
            Clear()
        End Sub
    End Class

    ''' <summary>
    ''' A line from (x1, y1) to (x2, y2) with a two-stroke head at (x2, y2): each stroke is intHeadLength
    ''' long and dblHeadAngle radians off the line. The line is item 0.
    ''' </summary>
    Public Shared Function DrawArrow(container As ShapeContainer, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer,
                                     dblHeadAngle As Double, intHeadLength As Integer) As CompoundShape
        Dim cs As New CompoundShape
        Dim dblAngle As Double = Math.Atan2(y2 - y1, x2 - x1)
        cs.Add(New LineShape(x1, y1, x2, y2))
        For Each dblSide As Double In New Double() {dblHeadAngle, -dblHeadAngle}
            Dim xHead As Integer = x2 - CInt(Math.Round(intHeadLength * Math.Cos(dblAngle + dblSide)))
            Dim yHead As Integer = y2 - CInt(Math.Round(intHeadLength * Math.Sin(dblAngle + dblSide)))
            cs.Add(New LineShape(x2, y2, xHead, yHead))
        Next
        For Each shp As Shape In cs
            shp.Tag = cs
            container.Shapes.Add(shp)
        Next
        Return cs
    End Function

End Class
