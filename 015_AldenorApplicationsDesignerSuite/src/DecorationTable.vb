' Drops a stencil master chosen by name from XML inside the parent shape at X, Y, setting no cells
' afterwards.
Imports Microsoft.Office.Interop

Public Class DecorationTable
    Inherits Decoration

    Public Property X As Double

    Public Property Y As Double

    Public Property Table As String

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        X = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        Y = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
        Table = Xml.SwXml.GetAttributeString(xmlDecoration, "Table", "")
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)
        ' The master name comes straight from the Table attribute, so the parent's stencil must
        ' contain a master with exactly that name.
        Dim mstTable As Visio.Master = GetStencil(shpParent).Masters(Table)
        Dim shpDecoration As Visio.Shape = shpParent.Drop(mstTable, X, Y)
    End Sub

End Class
