' Draws an unfilled rectangle inside the parent shape from two corners read from XML. It uses the
' same visibility scheme as the labels: a User.Show cell whose formula points at the parent's
' User.<ShowFormula>, driving Geometry1.NoShow.
Imports System.Xml
Imports Aldenor.Xml
Imports Microsoft.Office.Interop.Visio
Imports Aldenor.Office

Public Class DecorationRectangle
    Inherits Decoration

    Public Property X1 As Double
    Public Property Y1 As Double
    Public Property X2 As Double
    Public Property Y2 As Double
    Public Property ShowFormula As String

    Public Sub New()
    End Sub

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As XmlElement)
        Me.X1 = SwXml.GetAttributeDouble(xmlDecoration, "X1", 0)
        Me.Y1 = SwXml.GetAttributeDouble(xmlDecoration, "Y1", 0)
        Me.X2 = SwXml.GetAttributeDouble(xmlDecoration, "X2", 0)
        ' Missing corner attributes default to 0, so a rectangle without them has no size.
        Me.Y2 = SwXml.GetAttributeDouble(xmlDecoration, "Y2", 0)
        Me.ShowFormula = SwXml.GetAttributeString(xmlDecoration, "ShowFormula", "")
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Shape, ByVal CTLR As DsUcController)
        Dim shpLine As Shape
        shpLine = shpParent.DrawRectangle(X1, Y1, X2, Y2)


        ' NoFill leaves only the outline drawn.
        SwVisioShape.SetCellBooleanValue(shpLine, "Geometry1.NoFill", True)
        ' User.Show gets a value before NoShow refers to it. Its formula is then replaced by the
        ' reference to the parent, so visibility follows that parent cell.
        SwVisioShape.SetCellBooleanValue(shpLine, "User.Show", True)
        SwVisioShape.SetCellFormula(shpLine, "Geometry1.NoShow", "NOT(User.Show)")
        SwVisioShape.SetCellFormula(shpLine, "User.Show", shpParent.NameID & "!User." & ShowFormula)

    End Sub
End Class
