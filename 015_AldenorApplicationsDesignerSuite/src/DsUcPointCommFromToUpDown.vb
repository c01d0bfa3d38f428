' Builds a communication point that draws two angled wires from one terminal pair: an outer "From"
' wire and an inner "To" wire, each with its own caption and visibility formula. LoadFromXml adds
' four formula attributes on top of the base point data, and DrawLines reads them to drop and
' configure both wire shapes. DrawLines ends by asking the base class to draw the "A" add-on at
' the outer wire's corner. The base class then calls back into DrawAddOnGroundInCircle, which
' places a ground symbol between the two wires and ties its visibility to both wires' formulas.
Imports Visio = Microsoft.Office.Interop.Visio

Public Class DsUcPointCommFromToUpDown
    Inherits DsUcPointTwoTerminalUpDown

#Region " Properties "
    ''' <summary>
    ''' Overrides the base point height with a fixed height of 4.
    ''' </summary>
    Public Overrides Property PointHeight As Double = 4
    ''' <summary>
    ''' These four Visio formula strings start empty and are filled only by LoadFromXml; DrawLines
    ''' splices them into cell formulas.
    ''' </summary>
    Public Property FromTextFormula As String = String.Empty
    Public Property ToTextFormula As String = String.Empty
    Public Property FromShowFormula As String = String.Empty
    Public Property ToShowFormula As String = String.Empty
#End Region

#Region " Methods : Public "
    '*******************************************************************************
    '* Procedure:   LoadFromXml
    '* Purpose:     Load data from xml
    '* Parameter:   xmlPoint As XmlElement - Point element to load
    '*              ptPrevious As DsUcPoint - Previous point
    '* Returns:     Empty
    '* Exceptions:
    '*******************************************************************************
    Public Overrides Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)
        ' A missing attribute yields an empty string, which leaves that wire without caption text
        ' or show formula.
        FromTextFormula = GetAttributeFormula(xmlPoint, "FromTextFormula", "")
        ToTextFormula = GetAttributeFormula(xmlPoint, "ToTextFormula", "")
        FromShowFormula = GetAttributeFormula(xmlPoint, "FromShowFormula", "")
        ToShowFormula = GetAttributeFormula(xmlPoint, "ToShowFormula", "")
    End Sub

    Public Overrides Sub DrawLines(shpParent As Visio.Shape, visStencil As Visio.Document)
        ResolveFormula(FromTextFormula, shpParent)
        ResolveFormula(ToTextFormula, shpParent)
        ResolveFormula(FromShowFormula, shpParent)
        ResolveFormula(ToShowFormula, shpParent)
        ResolveFormula(ShowShieldFormula, shpParent)
        ResolveFormula(ShowShieldWire, shpParent)

        ' Both wires use the same master, dropped at TerminalA's left edge at the point's base Y;
        ' they differ only in the cells set below.
        Dim visMaster As Visio.Master = visStencil.Masters.Item("TopBottomAngledWire")
        Dim shp1 As Visio.Shape = shpParent.Drop(visMaster, Me.TerminalA.TerminalLeft, Me.PinY(0))
        Dim shp2 As Visio.Shape = shpParent.Drop(visMaster, Me.TerminalA.TerminalLeft, Me.PinY(0))

        ' The From wire is the outer one, raised by three terminal heights above the point height;
        ' the To wire below uses one terminal height.
        Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp1, "User.OuterWireHeight", Me.Height + Me.Controller.TerminalHeight * 3)
        Call Aldenor.Office.SwVisioShape.SetCellFormula(shp1, "User.Show", FromShowFormula)
        ' Builds a formula that prefixes "From: " only when the text formula is non-empty, e.g.
        ' User.Name becomes If(NOT(STRSAME(User.Name,"")),"From: "&User.Name,"").
        Call Aldenor.Office.SwVisioShape.SetCellFormula(shp1, "User.Text", "If(NOT(STRSAME(" & FromTextFormula & ",""""))," & Chr(34) & "From: " & Chr(34) & "&" & FromTextFormula & "," & Chr(34) & Chr(34) & ")")
        ' With no shield terminal the margin is 0; otherwise it is ShieldXMargin, plus 0.1 when
        ' the shield lies left of TerminalA.
        Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp1, "User.ShieldXMargin", IIf(Me.ShieldTerminalID = String.Empty, 0, Aldenor.Types.SwDouble.IIf(Me.ShieldX < Me.TerminalA.TerminalLeft, ShieldXMargin, ShieldXMargin + 0.1)))
        Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp1, "User.DiagonalShift", 0)

        Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp2, "User.OuterWireHeight", Me.Height + Me.Controller.TerminalHeight)
        Call Aldenor.Office.SwVisioShape.SetCellFormula(shp2, "User.Show", ToShowFormula)
        Call Aldenor.Office.SwVisioShape.SetCellFormula(shp2, "User.Text", "If(NOT(STRSAME(" & ToTextFormula & ",""""))," & Chr(34) & "To: " & Chr(34) & "&" & ToTextFormula & "," & Chr(34) & Chr(34) & ")")
        Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp2, "User.ShieldXMargin", ShieldXMargin)
        ' The To wire is shifted diagonally by the A-to-B span plus one terminal height, e.g.
        ' lefts 1.0 and 1.6 with terminal height 0.25 give 0.85.
        Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp2, "User.DiagonalShift", Math.Abs(Me.TerminalA.TerminalLeft - Me.TerminalB.TerminalLeft) + Me.Controller.TerminalHeight)

        ' Settings shared by both wires: flips, outer width from the pin to the bent-wire edge
        ' offset, bottom span between A and B, and the shield cells.
        For Each shp As Visio.Shape In {shp1, shp2}
            Call Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp, "FlipX", FlipX())
            Call Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp, "FlipY", FlipY())
            Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp, "User.OuterWireWidth", Math.Abs(Me.PinX(0) - Me.EdgeX(BENT_WIRE_OFFSET_FROM_EDGE)))
            Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp, "User.BottomWireDistance", Math.Abs(Me.TerminalA.TerminalLeft - Me.TerminalB.TerminalLeft))
            Call Aldenor.Office.SwVisioShape.SetCellFormula(shp, "User.ShowShield", Me.ShowShieldFormula)
            Call Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp, "User.ShowShieldWire", Me.ShieldTerminalID <> String.Empty)
            Call Aldenor.Office.SwVisioShape.SetCellFormula(shp, "User.ShowShieldWire", Me.ShowShieldWire)

            ' Stays 0 when there is no shield terminal.
            Dim ShieldX As Double

            If Me.ShieldTerminalID <> String.Empty Then ShieldX = Me.ShieldTerminal.TerminalCenterX
            ' The factor is +1 exactly when FlipX Xor (shield right of pin), so the result is the
            ' distance to the shield, positive unflipped and negative flipped; e.g. shield 2.0,
            ' pin 1.5 gives 0.5, or -0.5 when flipped.
            Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp, "User.ShieldWireXPosition", (ShieldX - Me.PinX(0)) * Aldenor.Types.SwDouble.IIf(FlipX() Xor _
                ShieldX > Me.PinX(0), 1, -1))
        Next

        ' Places add-on "A" at the outer wire's width and at the From wire's height of three
        ' terminal heights.
        Call MyBase.DrawAddOn(shpParent, visStencil, Me.PinX(Math.Abs(PinX(0) - EdgeX(BENT_WIRE_OFFSET_FROM_EDGE))), Me.PinY(Me.Height + Me.Controller.TerminalHeight * 3), "A")
    End Sub

    Public Overrides Sub DrawAddOnGroundInCircle(shpParent As Visio.Shape, shpAddOn As Visio.Shape, Letter As String)
        Call Aldenor.Office.SwVisioShape.SetCellBooleanValue(shpAddOn, "FlipX", FlipX())

        ' The ground symbol sits at the outer wire width, pulled in by the shield margin, and
        ' halfway up at 1.5 terminal heights.
        Dim PinX As Double = Me.PinX(Math.Abs(Me.PinX(0) - EdgeX(BENT_WIRE_OFFSET_FROM_EDGE)) - ShieldXMargin)
        Dim PinY As Double = Me.PinY(Me.Height + Me.Controller.TerminalHeight * 1.5)

        Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpAddOn, "PinX", PinX)
        Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpAddOn, "PinY", PinY)

        Call Aldenor.Office.SwVisioShape.SetCellBooleanValue(shpAddOn, "User.ShowText", False)
        ' The line width grows with the shield margin so the symbol covers the shield spacing.
        Call Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpAddOn, "User.LineWidth", 0.075 + Me.ShieldXMargin)

        ' Two 0.02-long stubs run from the symbol up and down; their direction is swapped under
        ' FlipY so they keep facing the wires.
        Dim shp1 As Visio.Shape = shpParent.DrawLine(PinX, PinY + IIf(FlipY, -0.02, 0.02), PinX, PinY)
        Dim shp2 As Visio.Shape = shpParent.DrawLine(PinX, PinY - IIf(FlipY, -0.02, 0.02), PinX, PinY)

        Call Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp1, "User.Show", True)
        Call Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp2, "User.Show", True)

        ' Hiding the geometry through User.Show lets each stub vanish with the formulas set below.
        Call Aldenor.Office.SwVisioShape.SetCellFormula(shp1, "Geometry1.NoShow", "NOT(User.Show)")
        Call Aldenor.Office.SwVisioShape.SetCellFormula(shp2, "Geometry1.NoShow", "NOT(User.Show)")

        Dim strAddOnShow As String = Me.ResolveFormula(Me.GetAttributeFormula(xml, "AddOn" & Letter & "ShowFormula", ""), shpParent)

        ' An empty add-on show formula counts as always visible.
        If strAddOnShow = String.Empty Then strAddOnShow = "True"
        Call Aldenor.Office.SwVisioShape.SetCellFormula(shpAddOn, "User.Show", "AND(" & Me.FromShowFormula & "," & Me.ToShowFormula & "," & Me.ShowShieldFormula & "," & strAddOnShow & ")")
        ' The upper stub shows when the shield and From wire are shown and either the To wire or
        ' the add-on is shown; the lower stub mirrors this with From and To swapped.
        Call Aldenor.Office.SwVisioShape.SetCellFormula(shp1, "User.Show", "AND(" & Me.ShowShieldFormula & "," & Me.FromShowFormula & ",OR(" & Me.ToShowFormula & "," & strAddOnShow & "))")
        Call Aldenor.Office.SwVisioShape.SetCellFormula(shp2, "User.Show", "AND(" & Me.ShowShieldFormula & "," & Me.ToShowFormula & ",OR(" & Me.FromShowFormula & "," & strAddOnShow & "))")
        Call Aldenor.Office.SwVisioShape.SetCellFormula(shpAddOn, "User.Show", strAddOnShow)
    End Sub
#End Region

End Class
