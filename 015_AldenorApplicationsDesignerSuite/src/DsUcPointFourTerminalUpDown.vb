' Draws a point whose wire joins four terminals: each terminal gets its own single-wire shape, and
' the shapes are sized so they meet one vertical run placed just past the outermost terminal.
' LoadFromXml adds the IDs of terminals C and D to the base point's A and B. DrawLines picks the
' terminal farthest toward the bend side and measures all wire widths from it. It uses Position to
' stack the wire heights in steps of one terminal height.
Imports Visio = Microsoft.Office.Interop.Visio

Public Class DsUcPointFourTerminalUpDown
    Inherits DsUcPointTwoTerminalUpDown

#Region " Properties "
    ''' <summary>
    ''' Overrides the base point height with a fixed height of 4.
    ''' </summary>
    Public Overrides Property PointHeight As Double = 4
    Public Property TerminalCID As String = String.Empty
    Public Property TerminalDID As String = String.Empty

    ''' <summary>
    ''' Each access looks the terminal up again by ID in the controller's terminal list.
    ''' </summary>
    Public ReadOnly Property TerminalC As DsUcTerminalBase
        Get
            Return Controller.Terminals.FindTerminalByID(TerminalCID)
        End Get
    End Property

    Public ReadOnly Property TerminalD As DsUcTerminalBase
        Get
            Return Controller.Terminals.FindTerminalByID(TerminalDID)
        End Get
    End Property

#End Region

#Region " Methods : Public "
    '*******************************************************************************
    '* Procedure:   LoadFromXml
    '* Purpose:     Load data from xml
    '* Parameter:   xmlPoint As XmlElement - Point XML
    '*              ptPrevious As DsUcPoint - Previous point
    '* Returns:     Empty
    '* Exceptions:
    '*******************************************************************************
    Public Overrides Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)
        TerminalCID = Aldenor.Xml.SwXml.GetAttributeString(xmlPoint, "TerminalC", "")
        TerminalDID = Aldenor.Xml.SwXml.GetAttributeString(xmlPoint, "TerminalD", "")
    End Sub

    Public Overrides Sub DrawLines(shpParent As Visio.Shape, visStencil As Visio.Document)
        Dim visMaster As Visio.Master = visStencil.Masters.Item("TopBottomSingleWire")
        Dim Term As DsUcTerminalBase = Nothing

        ' Picks the outermost of the four terminals by nesting pairwise comparisons: the rightmost
        ' when bending left, otherwise the leftmost.
        If LineBend = DsUcPointLineBend.Left Then
            Term = Me.RightTerminal(Me.TerminalA, Me.RightTerminal(Me.TerminalB, Me.RightTerminal(Me.TerminalC, Me.TerminalD, DsUcPointLineBend.Unknown), DsUcPointLineBend.Unknown), DsUcPointLineBend.Unknown)
        Else
            Term = Me.LeftTerminal(Me.TerminalA, Me.LeftTerminal(Me.TerminalB, Me.LeftTerminal(Me.TerminalC, Me.TerminalD, DsUcPointLineBend.Unknown), DsUcPointLineBend.Unknown), DsUcPointLineBend.Unknown)
        End If

        ' The base width is that terminal's center X; for a right bend it is measured from the
        ' controller's right edge instead.
        Dim iWireWidth As Double = Term.TerminalLeft + Term.TerminalWidth / 2

        If LineBend = DsUcPointLineBend.Right Then iWireWidth = Me.Controller.Width - iWireWidth

        iWireWidth += BENT_WIRE_OFFSET_FROM_EDGE

        For Each Term1 As DsUcTerminal In New DsUcTerminal() {Me.TerminalA, Me.TerminalB, Me.TerminalC, Me.TerminalD}
            Dim shp As Visio.Shape = shpParent.Drop(visMaster, Term1.TerminalCenterX, Me.PinY(0))

            Call Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp, "FlipX", FlipX())
            Call Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp, "FlipY", FlipY())
            ' Each wire is shortened by its terminal's horizontal distance from the outermost one,
            ' e.g. base 1.3 with lefts 1.0 and 0.4 gives 0.7.
            Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp, "User.WireWidth", iWireWidth - Math.Abs(Term.TerminalLeft - Term1.TerminalLeft))
            ' Heights step by one terminal height per rank, so rank 1 uses the point height alone
            ' and rank 4 adds three terminal heights.
            Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp, "User.WireHeight", Me.Height + Me.Controller.TerminalHeight * (Me.Position(Term1) - 1))

            Call Aldenor.Office.SwVisioShape.SetCellFormula(shp, "User.Show", Me.ResolveFormula(Me.ShowFormula, shpParent))
            ' Text is cleared on every wire, and only TerminalC's wire gets the caption, placed at
            ' text position 1 for a right bend and 2 otherwise.
            Call Aldenor.Office.SwVisioShape.SetCellStringValue(shp, "User.Text", String.Empty)

            If Term1 Is TerminalC Then
                Call Aldenor.Office.SwVisioShape.SetCellFormula(shp, "User.Text", Me.ResolveFormula(Me.TextFormula, shpParent))
                Call Aldenor.Office.SwVisioShape.SetCellIntegerValue(shp, "User.TextPosition", Aldenor.Types.SwInteger.IIf(LineBend = DsUcPointLineBend.Right, 1, 2))
            End If
        Next
    End Sub
#End Region

#Region " Methods : Private "
    '*******************************************************************************
    '* Procedure:   Position
    '* Purpose:     Position of terminal in point
    '* Parameter:   term As DsUcTerminalBase - Terminal
    '* Returns:     Integer - Position
    '* Exceptions:
    '*******************************************************************************
    Private Function Position(ByVal term1 As DsUcTerminalBase) As Integer
        ' Counts the terminals that LeftTerminal ranks at or beyond term1 under the current bend.
        ' Comparing term1 with itself also counts, so results run from 1 to 4.
        For Each Term2 As DsUcTerminalBase In New DsUcTerminalBase() {Me.TerminalA, Me.TerminalB, Me.TerminalC, Me.TerminalD}
            If term1 Is LeftTerminal(term1, Term2, Me.LineBend) Then Position += 1
        Next
    End Function

#End Region

End Class
