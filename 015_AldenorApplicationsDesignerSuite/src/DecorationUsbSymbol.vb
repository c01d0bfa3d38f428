' Loads an X, Y position from XML and drops the UsbSymbol master from the parent's stencil inside
' the parent shape at that point, changing no cells afterwards.
Imports Microsoft.Office.Interop
Imports Aldenor.Office

Public Class DecorationUsbSymbol
    Inherits Decoration

    Public Property X As Double

    Public Property Y As Double

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        X = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        Y = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)
        ' The variable named mstUsbPort here holds the UsbSymbol master.
        Dim mstUsbPort As Visio.Master = GetStencil(shpParent).Masters("UsbSymbol")
        Dim shpDecoration As New SwVisioShape(shpParent.Drop(mstUsbPort, X, Y))
    End Sub

End Class
