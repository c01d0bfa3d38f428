' Reads a broom decoration's position, mirror flag and User cell name from XML, then drops the
' Broom master from the parent's stencil into the parent shape. LoadFromXml must run first, since
' DrawOnShape only reads the stored properties.
Imports Microsoft.Office.Interop
Imports Aldenor.Office

Public Class DecorationBroom
    Inherits Decoration

    Public Property X As Double

    Public Property Y As Double

    Public Property FlipX As Boolean

    Public Property ShowFormula As String

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        X = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        Y = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
        FlipX = Xml.SwXml.GetAttributeBoolean(xmlDecoration, "FlipX", False)
        ShowFormula = Xml.SwXml.GetAttributeString(xmlDecoration, "ShowFormula", "")
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)
        Dim mstBroom As Visio.Master = GetStencil(shpParent).Masters("Broom")
        Dim shpDecoration As New SwVisioShape(shpParent.Drop(mstBroom, X, Y))
        shpDecoration.SetCellBooleanValue("FlipX", FlipX)
        ' Builds a reference to the parent's cell: parent NameID Sheet.5 and ShowFormula Enabled
        ' give Sheet.5!User.Enabled, so the broom follows that parent cell.
        shpDecoration.SetCellFormula("User.Show", shpParent.NameID & "!User." & ShowFormula)
    End Sub

End Class
