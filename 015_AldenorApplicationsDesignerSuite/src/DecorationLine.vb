' Draws one straight line inside the parent shape between two points read from XML, with its
' weight given in points. A locator line additionally gets pattern 23 and a grey colour; otherwise
' the line keeps its default pattern and colour.
Imports System.Xml
Imports Aldenor.Xml
Imports Microsoft.Office.Interop.Visio
Imports Aldenor.Office

Public Class DecorationLine
    Inherits Decoration

    Public Property X1 As Double
    Public Property Y1 As Double
    Public Property X2 As Double
    Public Property Y2 As Double
    Public Property LineWeight As Double
    'Locator property for line to be dotted and gray
    Public Property Locator As Boolean

    Public Sub New()
    End Sub

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As XmlElement)
        Me.X1 = SwXml.GetAttributeDouble(xmlDecoration, "X1", 0)
        Me.Y1 = SwXml.GetAttributeDouble(xmlDecoration, "Y1", 0)
        Me.X2 = SwXml.GetAttributeDouble(xmlDecoration, "X2", 0)
        Me.Y2 = SwXml.GetAttributeDouble(xmlDecoration, "Y2", 0)
        ' A missing LineWeight gives 0.72 pt. Missing coordinates give 0, so a line without any
        ' attributes collapses to a point at the origin.
        Me.LineWeight = SwXml.GetAttributeDouble(xmlDecoration, "LineWeight", 0.72)
        Me.Locator = SwXml.GetAttributeBoolean(xmlDecoration, "Locator", False)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Shape, ByVal CTLR As DsUcController)
        Dim shpLine As Shape
        shpLine = shpParent.DrawLine(X1, Y1, X2, Y2)

        ' The weight is written as a formula with units, for example 0.72 becomes "0.72 pt".
        SwVisioShape.SetCellFormula(shpLine, "LineWeight", LineWeight.ToString & " pt")
        If Locator = True Then
            SwVisioShape.SetCellDoubleValue(shpLine, "LinePattern", 23)
            SwVisioShape.SetCellStringValue(shpLine, "LineColor", "RGB(150,150,150)")
        End If
    End Sub
End Class
