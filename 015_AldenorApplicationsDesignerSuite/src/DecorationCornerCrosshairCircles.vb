' Draws four small circles, one near each corner of the parent shape, each with a horizontal and a
' vertical line through its centre. Positions come from a fixed radius and from the controller's
' Width and Height, so they track the controller's size rather than the shape's own cells.
' LoadFromXml reads nothing, so no attribute can change this decoration. Every circle and line
' gets a 0.24 pt weight, and within each corner the two lines get patterns 6 and 7.
Imports System.Xml
Imports Aldenor.Xml
Imports Microsoft.Office.Interop.Visio
Imports Aldenor.Office

Public Class DecorationCornerCrosshairCircles
    Inherits Decoration


    Public Sub New()
    End Sub

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As XmlElement)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Shape, ByVal CTLR As DsUcController)
        ' Each circle's bounding box runs from r to 2.5r from its corner. With r = 0.065 that is
        ' 0.065 to 0.1625, a diameter of 0.0975 and a centre 1.75r = 0.11375 in from both edges.
        ' Changing r scales circles and lines together.
        Dim dblOuterRadius As Double = 0.065

        Dim shpCircle As Shape
        ' Corner at the origin. Each later circle mirrors this box by subtracting its offsets from
        ' Width, Height or both.
        shpCircle = shpParent.DrawOval(dblOuterRadius, dblOuterRadius, dblOuterRadius * 2.5, dblOuterRadius * 2.5)
        SwVisioShape.SetCellFormula(shpCircle, "LineWeight", "0.24 pt")

        ' Corner at (0, Height). The y offsets are subtracted from CTLR.Height.
        shpCircle = shpParent.DrawOval(dblOuterRadius, CTLR.Height - dblOuterRadius * 2.5, dblOuterRadius * 2.5, CTLR.Height - dblOuterRadius)
        SwVisioShape.SetCellFormula(shpCircle, "LineWeight", "0.24 pt")

        ' Corner at (Width, Height).
        shpCircle = shpParent.DrawOval(CTLR.Width - dblOuterRadius * 2.5, CTLR.Height - dblOuterRadius * 2.5, CTLR.Width - dblOuterRadius, CTLR.Height - dblOuterRadius)
        SwVisioShape.SetCellFormula(shpCircle, "LineWeight", "0.24 pt")

        ' Corner at (Width, 0).
        shpCircle = shpParent.DrawOval(CTLR.Width - dblOuterRadius * 2.5, dblOuterRadius, CTLR.Width - dblOuterRadius, dblOuterRadius * 2.5)
        SwVisioShape.SetCellFormula(shpCircle, "LineWeight", "0.24 pt")

        Dim shpLine As Shape
        ' Each crosshair line runs from r/2 to 3r (0.0325 to 0.195) through the centre at 1.75r.
        ' It therefore overshoots the circle on both sides.
        shpLine = shpParent.DrawLine(dblOuterRadius / 2, dblOuterRadius * 1.75, dblOuterRadius * 3, dblOuterRadius * 1.75)
        SwVisioShape.SetCellFormula(shpLine, "LineWeight", "0.24 pt")
        ' The origin corner gets pattern 6 on its horizontal line and 7 on its vertical one.
        ' Corner (0, Height) swaps them, and diagonally opposite corners share the same
        ' assignment.
        SwVisioShape.SetCellFormula(shpLine, "LinePattern", "6")

        shpLine = shpParent.DrawLine(dblOuterRadius * 1.75, dblOuterRadius / 2, dblOuterRadius * 1.75, dblOuterRadius * 3)
        SwVisioShape.SetCellFormula(shpLine, "LineWeight", "0.24 pt")
        SwVisioShape.SetCellFormula(shpLine, "LinePattern", "7")

        ' Crosshair for the (0, Height) corner, mirrored in y.
        shpLine = shpParent.DrawLine(dblOuterRadius / 2, CTLR.Height - (dblOuterRadius * 1.75), dblOuterRadius * 3, CTLR.Height - (dblOuterRadius * 1.75))
        SwVisioShape.SetCellFormula(shpLine, "LineWeight", "0.24 pt")
        SwVisioShape.SetCellFormula(shpLine, "LinePattern", "7")

        shpLine = shpParent.DrawLine(dblOuterRadius * 1.75, CTLR.Height - (dblOuterRadius * 3), dblOuterRadius * 1.75, CTLR.Height - (dblOuterRadius / 2))
        SwVisioShape.SetCellFormula(shpLine, "LineWeight", "0.24 pt")
        SwVisioShape.SetCellFormula(shpLine, "LinePattern", "6")


        ' Crosshair for the (Width, Height) corner, mirrored in both axes.
        shpLine = shpParent.DrawLine(CTLR.Width - (dblOuterRadius * 3), CTLR.Height - (dblOuterRadius * 1.75), CTLR.Width - (dblOuterRadius / 2), CTLR.Height - (dblOuterRadius * 1.75))
        SwVisioShape.SetCellFormula(shpLine, "LineWeight", "0.24 pt")
        SwVisioShape.SetCellFormula(shpLine, "LinePattern", "6")

        shpLine = shpParent.DrawLine(CTLR.Width - (dblOuterRadius * 1.75), CTLR.Height - (dblOuterRadius * 3), CTLR.Width - (dblOuterRadius * 1.75), CTLR.Height - (dblOuterRadius / 2))
        SwVisioShape.SetCellFormula(shpLine, "LineWeight", "0.24 pt")
        SwVisioShape.SetCellFormula(shpLine, "LinePattern", "7")


        ' Crosshair for the (Width, 0) corner, mirrored in x.
        shpLine = shpParent.DrawLine(CTLR.Width - (dblOuterRadius * 3), dblOuterRadius * 1.75, CTLR.Width - (dblOuterRadius / 2), dblOuterRadius * 1.75)
        SwVisioShape.SetCellFormula(shpLine, "LineWeight", "0.24 pt")
        SwVisioShape.SetCellFormula(shpLine, "LinePattern", "7")

        shpLine = shpParent.DrawLine(CTLR.Width - (dblOuterRadius * 1.75), dblOuterRadius / 2, CTLR.Width - (dblOuterRadius * 1.75), dblOuterRadius * 3)
        SwVisioShape.SetCellFormula(shpLine, "LineWeight", "0.24 pt")
        SwVisioShape.SetCellFormula(shpLine, "LinePattern", "6")


    End Sub
End Class
