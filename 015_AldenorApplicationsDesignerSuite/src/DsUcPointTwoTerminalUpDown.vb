' Draws a two-terminal point on a top or bottom controller side. LoadFromXml reads the second
' terminal and the shield settings around the base load. DrawLines drops one wire master from the
' stencil, sets its geometry cells from the point's terminals and height, and ties its show cells
' by formula to per-point User cells on the parent shape. It then places the A and B add-on
' symbols at the bent-wire edge. PointHeight defaults to 2 terminal heights instead of the base's
' 1, which doubles the base height that Item computes.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Aldenor.Office.SwVisioShape
Imports Aldenor.Types
Imports Aldenor.Xml.SwXml

''' <summary>
''' Bent wire from terminal A to terminal B on a top or bottom side, with an optional shield
''' terminal and add-on symbols on each terminal, driven by cells on the parent shape.
''' </summary>
Public Class DsUcPointTwoTerminalUpDown
    Inherits DsUcPointUpDown

    Public Overrides Property PointHeight As Double = 2
    Public Property ShieldTerminalID As String = String.Empty
    Public Property ShieldXMargin As Double
    Public Property ShowShieldFormula As String = String.Empty
    Public Property ShowShieldWire As String = String.Empty

    Public ReadOnly Property ShieldTerminal() As DsUcTerminalBase
        Get
            ' The terminal is looked up by ID on each access, so it always reflects the
            ' controller's current terminal list.
            Return Controller.Terminals.FindTerminalByID(ShieldTerminalID)
        End Get
    End Property

    Public ReadOnly Property ShieldX() As Double
        Get
            Return ShieldTerminal.TerminalCenterX
        End Get
    End Property

    Public Overrides Sub LoadFromXml(ByVal xmlPoint As XmlElement, ByVal ptPrevious As DsUcPoint)
        ' Read before the base load, so the shared-terminal offset sees terminal B.
        TerminalBID = GetAttributeString(xmlPoint, "TerminalB", String.Empty)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)
        ShieldTerminalID = GetAttributeString(xmlPoint, "ShieldTerminal", "")
        ' When the attribute is absent, the margin is PNEUMATIC_CAP_THICKNESS.
        ShieldXMargin = GetAttributeDouble(xmlPoint, "ShieldXMargin", PNEUMATIC_CAP_THICKNESS)
        ShowShieldFormula = GetAttributeFormula(xmlPoint, "ShowShieldFormula", "ShowShield")
        ShowShieldWire = GetAttributeFormula(xmlPoint, "ShowShieldWire", "ShowShieldWire")
    End Sub

    Public Overrides Sub DrawLines(ByVal shpParent As Visio.Shape, ByVal visStencil As Visio.Document)
        Dim mst As Visio.Master = visStencil.Masters(DsUcPointLineType.TopBottomBentWire)
        ' Any positive DiagonalShift swaps in the angled master; zero or negative keeps the bent
        ' one.
        If DiagonalShift > 0 Then mst = visStencil.Masters(DsUcPointLineType.TopBottomAngledWire)
        Dim termInner As DsUcTerminalBase = LeftTerminal(TerminalA, TerminalB, LineBend)
        ' termInner is whichever terminal LeftTerminal picks for this bend; termOuter is the other
        ' one, and the wire shape is anchored at termInner's centre X.
        Dim termOuter As DsUcTerminalBase = If(termInner Is TerminalA, TerminalB, TerminalA)
        Dim shp As Visio.Shape = shpParent.Drop(mst, termInner.TerminalCenterX, PinY(0))

        SetCellBooleanValue(shp, "FlipX", FlipX)
        SetCellBooleanValue(shp, "FlipY", FlipY)
        If ShowFormula = String.Empty Then
            ' With no ShowFormula, visibility follows the parent's per-point cell, e.g. PointID 3
            ' gives the parent's NameID followed by "!User.Active_3".
            SetCellFormula(shp, "User.Show", shpParent.NameID & "!User.Active_" & PointID)
        Else
            SetCellFormula(shp, "User.Show", ResolveFormula(ShowFormula, shpParent))
        End If
        SetCellFormula(shp, "User.ShowShield", shpParent.NameID & "!User.ShowShield_" & PointID)
        SetCellDoubleValue(shp, "User.ShowShieldWire", 0)
        SetCellFormula(shp, "User.ShowShieldWire", shpParent.NameID & "!User.ShowShieldWire_" & PointID)
        SetCellDoubleValue(shp, "User.ShieldXMargin", ShieldXMargin)
        SetCellDoubleValue(shp, "User.DiagonalShift", DiagonalShift)
        ' The outer wire reaches one terminal height beyond Height: with TerminalHeight 0.1 and
        ' PointHeight 2 and no shared offset, Height is 0.2 and this cell is 0.3.
        SetCellDoubleValue(shp, "User.OuterWireHeight", Height + Controller.TerminalHeight)
        ' Abs keeps the width positive whichever way the wire bends, since EdgeX lies on opposite
        ' sides of the terminal for left and right bends.
        SetCellDoubleValue(shp, "User.OuterWireWidth", System.Math.Abs(termInner.TerminalCenterX - EdgeX(BENT_WIRE_OFFSET_FROM_EDGE)))
        ' The spacing between the two terminals' left edges, positive whichever of A or B is
        ' further left.
        SetCellDoubleValue(shp, "User.BottomWireDistance", System.Math.Abs(TerminalA.TerminalLeft - TerminalB.TerminalLeft))
        SetCellDoubleValue(shp, "User.SideWireDistance", Controller.TerminalHeight)
        If TextFormula = String.Empty Then
            AddTwoTagIoPointTextFormulaToShape(shpParent, shp)
        Else
            SetCellFormula(shp, "User.Text", ResolveFormula(TextFormula, shpParent))
        End If
        SetCellIntegerValue(shp, "User.TextPosition", PointTextPosition)

        ' Add-ons sit at the bent-wire edge, A and B each level with its own wire.
        DrawAddOn(shpParent, visStencil, EdgeX(BENT_WIRE_OFFSET_FROM_EDGE), PinY(Height + SwDouble.IIf(TerminalA Is termOuter, 0, Controller.TerminalHeight)), "A")
        DrawAddOn(shpParent, visStencil, EdgeX(BENT_WIRE_OFFSET_FROM_EDGE), PinY(Height + SwDouble.IIf(TerminalB Is termOuter, 0, Controller.TerminalHeight)), "B")
    End Sub

End Class
