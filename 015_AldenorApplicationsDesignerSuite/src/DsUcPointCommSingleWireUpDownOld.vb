' Draws a single-wire up/down point with one "TopBottomSingleWire" master, whose width runs from
' the point out to a controller edge, then places add-on "A" at the wire's far corner. Loading
' reads the X position and side from XML only when TerminalA does not resolve.
Imports Visio = Microsoft.Office.Interop.Visio

Public Class DsUcPointCommSingleWireUpDownOld
    Inherits DsUcPointUpDown

    ''' <summary>
    ''' Height is zero unless set elsewhere.
    ''' </summary>
    Public Overrides Property PointHeight() As Double = 0

    Public Overrides Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)
        ' Only points without a resolved TerminalA take PinX from the "X" attribute, with Side
        ' defaulting to Unknown.
        If TerminalA Is Nothing Then
            PinX = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "X")
            Side = Aldenor.Xml.SwXml.GetAttributeEnum(Of DsUcTerminalSide)(xmlPoint, "Side", DsUcTerminalSide.Unknown)
        End If
    End Sub
    ''' <summary>
    ''' Always 0, so this point never shifts to make room for other up/down points.
    ''' </summary>
    Public Overrides Function SharesTerminalOffset(ByVal ptOther As DsUcPointUpDown) As Double
        Return 0
    End Function
    Public Overrides Sub DrawLines(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal visStencil As Microsoft.Office.Interop.Visio.Document)
        Dim mst As Visio.Master = visStencil.Masters("TopBottomSingleWire")
        Dim shp As Visio.Shape = shpParent.Drop(mst, PinX, PinY)
        Office.SwVisioShape.SetCellBooleanValue(shp, "FlipX", FlipX)
        Office.SwVisioShape.SetCellBooleanValue(shp, "FlipY", FlipY)
        Office.SwVisioShape.SetCellFormula(shp, "User.Show", ResolveFormula(ShowFormula, shpParent))
        ' An empty text formula writes an empty string value instead of a formula.
        If TextFormula = String.Empty Then
            Office.SwVisioShape.SetCellStringValue(shp, "User.Text", String.Empty)
        Else
            Office.SwVisioShape.SetCellFormula(shp, "User.Text", ResolveFormula(TextFormula, shpParent))
        End If
        ' For a Right bend the width is the distance to the right edge; for any other bend it is
        ' PinX itself. A controller width of 10 with PinX 3 and a Right bend gives 7 plus the edge
        ' offset.
        Dim dblWidth As Double = PinX
        If LineBend = DsUcPointLineBend.Right Then
            dblWidth = Controller.Width - dblWidth
        End If
        dblWidth += BENT_WIRE_OFFSET_FROM_EDGE
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.WireHeight", Height)
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.WireWidth", dblWidth)

        ' The add-on lands at the wire's far end: X moves by the width and Y by the height, each
        ' signed by its flip.
        DrawAddOn(shpParent, visStencil, PinX + dblWidth * Types.SwDouble.IIf(FlipX, -1, 1), PinY + Height * Types.SwDouble.IIf(FlipY, -1, 1), "A")

    End Sub

End Class
