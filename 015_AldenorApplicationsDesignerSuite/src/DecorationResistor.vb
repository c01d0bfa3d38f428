' Loads a resistor's position plus three Visio formulas from XML and, when drawn, drops the
' Resistor4 master inside the parent and writes each formula into its Show, TextA and TextB cells.
Imports Microsoft.Office.Interop
Imports Aldenor.Office

Public Class DecorationResistor
    Inherits Decoration

    Public Property X As Double

    Public Property Y As Double

    Public Property ShowFormula As String

    Public Property TextAFormula As String

    Public Property TextBFormula As String

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        X = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        Y = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
        ShowFormula = Xml.SwXml.GetAttributeString(xmlDecoration, "ShowFormula", "")
        TextAFormula = Xml.SwXml.GetAttributeString(xmlDecoration, "TextAFormula", "")
        TextBFormula = Xml.SwXml.GetAttributeString(xmlDecoration, "TextBFormula", "")
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)
        Dim mstResistor As Visio.Master = GetStencil(shpParent).Masters("Resistor4")
        ' The raw Visio shape is kept and the shared SwVisioShape.SetCellFormula helper is called
        ' on it, instead of wrapping it in an SwVisioShape instance.
        Dim shpDecoration As Visio.Shape = shpParent.Drop(mstResistor, X, Y)
        ' Formulas go in verbatim, with no {C} substitution or parent prefix, so any reference to
        ' the parent must already be written into the XML attribute.
        SwVisioShape.SetCellFormula(shpDecoration, "Show", ShowFormula)
        SwVisioShape.SetCellFormula(shpDecoration, "TextA", TextAFormula)
        SwVisioShape.SetCellFormula(shpDecoration, "TextB", TextBFormula)
    End Sub

End Class
