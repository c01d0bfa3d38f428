' Loads a bubble's position and label from XML and, when drawn, drops the Bubble master inside the
' parent shape at X, Y.
Imports Microsoft.Office.Interop
Imports Aldenor.Office

Public Class DecorationBubble
    Inherits Decoration

    Public Property X As Double

    Public Property Y As Double

    Public Property Text As String

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        X = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        Y = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
        Text = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "")
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)
        Dim mstJumper As Visio.Master = GetStencil(shpParent).Masters("Bubble")
        Dim shpDecoration As New SwVisioShape(shpParent.Drop(mstJumper, X, Y))
        ' The label is written with the string setter rather than SetCellFormula, and an absent
        ' Text attribute loads as an empty label.
        shpDecoration.SetCellStringValue("User.Text", Text)
    End Sub

End Class
