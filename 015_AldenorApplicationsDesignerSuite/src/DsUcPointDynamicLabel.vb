''' <summary>
''' Reads a label's box, font and text settings from an XML element, then drops a "DynamicLabel"
''' master from a Visio stencil onto a parent shape and writes those settings into the dropped
''' shape's cells. LoadFromXml must run before DrawLines, which reads the properties it fills.
''' DrawLines also uses the base class's ShowFormula and TextFormula, resolved against the parent
''' shape.
''' </summary>
Public Class DsUcPointDynamicLabel
    Inherits DsUcPoint

    ''' <summary>
    ''' Corners of the label's box. DrawLines derives both the drop point and the size from these
    ''' four values.
    ''' </summary>
    Public Property X1 As Double
    Public Property X2 As Double
    Public Property Y1 As Double
    Public Property Y2 As Double

    Public Property FontSize As Double
    Public Property FontBold As Boolean

    Public Property TextXAlignment As Double
    Public Property ShowTextBorder As Boolean

    Public Overrides Overloads Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)

        ' The base load runs first, so TerminalA is already set when the check below reads it.
        MyBase.LoadFromXml(xmlPoint, ptPrevious)

        ' Box and font are read only when there is no TerminalA. Otherwise they keep 0 and
        ' False, so the label is dropped at 0,0 with no size.
        If Me.TerminalA Is Nothing Then
            Me.X1 = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "X1", 0.0)
            Me.X2 = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "X2", 0.0)
            Me.Y1 = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "Y1", 0.0)
            Me.Y2 = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "Y2", 0.0)

            ' Defaults apply when an attribute is absent: font size 5, bold on, alignment 0 and
            ' border off.
            Me.FontSize = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "FontSize", 5.0)
            Me.FontBold = Aldenor.Xml.SwXml.GetAttributeBoolean(xmlPoint, "FontBold", True)

            Me.TextXAlignment = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "TextXAlignment", 0.0)
            Me.ShowTextBorder = Aldenor.Xml.SwXml.GetAttributeBoolean(xmlPoint, "ShowTextBorder", False)
        End If
    End Sub

    Public Overrides Overloads Sub DrawLines(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal visStencil As Microsoft.Office.Interop.Visio.Document)

        Dim mstDynamicLabel As Microsoft.Office.Interop.Visio.Master = visStencil.Masters.Item("DynamicLabel")

        ' Dropped at the centre of the box: X1 = 1 and X2 = 3 give 2.
        Dim shpChild As Microsoft.Office.Interop.Visio.Shape = shpParent.Drop(mstDynamicLabel, (Me.X1 / 2) + (Me.X2 / 2), (Me.Y1 / 2) + (Me.Y2 / 2))

        ' Show and text are written as cell formulas, each passed through ResolveFormula with
        ' shpParent first. The remaining settings below are written as fixed values.
        Aldenor.Office.SwVisioShape.SetCellFormula(shpChild, "User.Show", Me.ResolveFormula(Me.ShowFormula, shpParent))
        Aldenor.Office.SwVisioShape.SetCellFormula(shpChild, "User.Text", Me.ResolveFormula(Me.TextFormula, shpParent))

        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpChild, "User.TextXAlignment", Me.TextXAlignment)
        Aldenor.Office.SwVisioShape.SetCellBooleanValue(shpChild, "User.BoldText", Me.FontBold)
        Aldenor.Office.SwVisioShape.SetCellBooleanValue(shpChild, "User.ShowTextBorder", Me.ShowTextBorder)

        ' Absolute, so corners may come in either order: X1 = 3 and X2 = 1 give a width of 2.
        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpChild, "Width", Math.Abs(Me.X2 - Me.X1))
        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpChild, "Height", Math.Abs(Me.Y2 - Me.Y1))

        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpChild, "User.FontSize", Me.FontSize)
    End Sub

End Class
