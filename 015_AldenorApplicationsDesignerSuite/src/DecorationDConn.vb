' Places a DConn decoration inside the parent shape at X, Y, with Side read from XML deciding
' whether the dropped shape's Angle is overwritten.
Imports Microsoft.Office.Interop
Imports Aldenor.Types
Imports Aldenor.Office

Public Class DecorationDConn
    Inherits Decoration

    Public Property X As Double
    Public Property Y As Double
    ''' <summary>
    ''' Unknown holds only until LoadFromXml runs; an absent Side attribute loads as Bottom instead.
    ''' </summary>
    Public Property Side As DsUcTerminalSide = DsUcTerminalSide.Unknown

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        X = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        Y = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
        Side = Xml.SwXml.GetAttributeEnum(Of DsUcTerminalSide)(xmlDecoration, "Side", DsUcTerminalSide.Bottom)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)
        Dim mstDConn As Visio.Master = GetStencil(shpParent).Masters("DConn")
        Dim shpDecoration As New SwVisioShape(shpParent.Drop(mstDConn, X, Y))
        ' Only Left writes Angle, setting it to zero radians; every other side keeps whatever
        ' angle the DConn master carries.
        If Side = DsUcTerminalSide.Left Then
            shpDecoration.SetCellDoubleValue("Angle", SwMath.DegreesToRadians(0))
        End If
    End Sub

End Class
