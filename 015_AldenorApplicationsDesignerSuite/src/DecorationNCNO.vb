Imports Visio = Microsoft.Office.Interop.Visio
Imports Aldenor.Xml
Imports Aldenor.Office
Imports Aldenor.Types

Partial Public Class DecorationNCNO
    Inherits Decoration

    Public Property TerminalAID As String = String.Empty
    Public Property TerminalBID As String = String.Empty
    Public Property Text As String = String.Empty

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        TerminalAID = SwXml.GetAttributeString(xmlDecoration, "TerminalA", "")
        TerminalBID = SwXml.GetAttributeString(xmlDecoration, "TerminalB", "")
        Text = SwXml.GetAttributeString(xmlDecoration, "Text", "")
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)

        Dim Terminals As DsUcTerminalList = CTLR.Terminals
        Dim Terminal As DsUcTerminalBase = Terminals.FindTerminalByID(Me.TerminalAID)
        Dim BaseTerminal As DsUcTerminalBase = Terminals.FindTerminalByID(Me.TerminalBID)

        ' Both terminals must exist and share one side, or no span along that side can be
        ' measured.
        If Terminal Is Nothing OrElse BaseTerminal Is Nothing Then Exit Sub
        If Terminal.TerminalSide <> BaseTerminal.TerminalSide Then Exit Sub

        ' D (0.05) is the gap from the terminal, and x (0.15) is the shape's thickness. When the
        ' side is Left or Right, x is later overwritten with the vertical span.
        Dim D = 0.05 : Dim x = 0.15 : Dim y#, w#, h#, angle#, X_TA#, X_TB#, Y_TA#, Y_TB#

        ' Only one edge is fixed here: y (upper edge) for Top and Bottom, w (left edge) for Right
        ' and Left. The other coordinates come from the terminals' centers below.
        Select Case Terminal.TerminalSide
            Case DsUcTerminalSide.Top : angle = 0 : y = Terminal.TerminalTop - Terminal.TerminalHeight - D
            Case DsUcTerminalSide.Bottom : angle = 180 : y = Terminal.TerminalTop + x + D
            Case DsUcTerminalSide.Right : angle = 90 : w = Terminal.TerminalLeft + Terminal.TerminalWidth + D
            Case DsUcTerminalSide.Left : angle = -90 : w = Terminal.TerminalLeft - x - D
            Case Else : Exit Sub
        End Select

        If angle = 0 OrElse angle = 180 Then
            X_TA = Terminal.TerminalLeft + ((Terminal.TerminalWidth / 2))
            X_TB = BaseTerminal.TerminalLeft + ((BaseTerminal.TerminalWidth / 2))
            w = Math.Min(X_TA, X_TB)
            h = Math.Max(X_TA, X_TB) - w
        Else
            h = x
            Y_TA = Terminal.TerminalTop - (Terminal.TerminalHeight / 2)
            Y_TB = BaseTerminal.TerminalTop - (BaseTerminal.TerminalHeight / 2)
            y = Math.Max(Y_TA, Y_TB)
            x = y - Math.Min(Y_TA, Y_TB)
        End If

        Dim master As Visio.Master
        Dim shpWishbone As Visio.Shape
        Dim shpWishboneE2 As SwVisioShape

        master = DirectCast(GetStencil(shpParent).Masters, Visio.IVMasters)("NCNO")

        ' The drop point is the center of the box from (w, y) extending h across and x down.
        shpWishbone = DirectCast(shpParent, Visio.IVShape).Drop(master, w + (h / 2), y - (x / 2))
        shpWishboneE2 = New SwVisioShape(shpWishbone)

        ' Bottom uses the same geometry as Top, then mirrors with FlipX and rotates 180 degrees.
        If angle = 0 OrElse angle = 180 Then shpWishboneE2.SetCellDoubleValue("Width", h)
        If angle = 180 Then shpWishboneE2.SetCellBooleanValue("FlipX", True)
        If angle = 90 OrElse angle = -90 Then shpWishboneE2.SetCellDoubleValue("Width", x)

        shpWishboneE2.SetCellDoubleValue("Angle", SwMath.DegreesToRadians(angle))
        shpWishbone.Name = String.Format("Stc_DoublePbsHead_{0}", Terminal.TerminalID)
        shpWishbone.Text = Text
    End Sub

End Class
