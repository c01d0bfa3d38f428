Imports Visio = Microsoft.Office.Interop.Visio
Imports Aldenor.Xml
Imports Aldenor.Office
Imports Aldenor.Types

Partial Public Class DecorationPbsHead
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

        ' Without both terminals on one common side there is no span to draw.
        If Terminal Is Nothing OrElse BaseTerminal Is Nothing Then Exit Sub
        If Terminal.TerminalSide <> BaseTerminal.TerminalSide Then Exit Sub

        ' D (0.02) separates the bar from the terminal, and x (0.07) is the bar's thickness until
        ' the vertical branch reuses x for the span.
        Dim D = 0.02 : Dim x = 0.07 : Dim y#, w#, h#, angle#, X_TA#, X_TB#, Y_TA#, Y_TB#

        ' Example for the Bottom side: A at Left 0.5, Width 0.2, Top 1.0, and B at Left 1.5, Width
        ' 0.2. Then y = 1.0 + 0.07 + 0.02 = 1.09, the midpoints are 0.6 and 1.6, w=0.6 and h=1.0,
        ' and the drop is at (1.1, 1.055) with FlipX and 180 degrees.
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
            ' A vertical span runs from the higher terminal midpoint y down to the lower one, and
            ' its length goes into x.
            Y_TA = Terminal.TerminalTop - (Terminal.TerminalHeight / 2)
            Y_TB = BaseTerminal.TerminalTop - (BaseTerminal.TerminalHeight / 2)
            y = Math.Max(Y_TA, Y_TB)
            x = y - Math.Min(Y_TA, Y_TB)
        End If

        Dim master As Visio.Master
        Dim shpWishbone As Visio.Shape
        Dim shpWishboneE2 As SwVisioShape

        master = DirectCast(GetStencil(shpParent).Masters, Visio.IVMasters)("PbsHead")

        ' The point is the center of the box with left edge w, top edge y, width h and height x.
        shpWishbone = DirectCast(shpParent, Visio.IVShape).Drop(master, w + (h / 2), y - (x / 2))
        shpWishboneE2 = New SwVisioShape(shpWishbone)

        If angle = 0 OrElse angle = 180 Then shpWishboneE2.SetCellDoubleValue("Width", h)
        If angle = 180 Then shpWishboneE2.SetCellBooleanValue("FlipX", True)
        If angle = 90 OrElse angle = -90 Then shpWishboneE2.SetCellDoubleValue("Width", x)

        shpWishboneE2.SetCellDoubleValue("Angle", SwMath.DegreesToRadians(angle))
        ' The name is keyed on terminal A's ID, so one name is produced per first terminal.
        shpWishbone.Name = String.Format("Stc_PbsHead_{0}", Terminal.TerminalID)
        shpWishbone.Text = Text
    End Sub

End Class
