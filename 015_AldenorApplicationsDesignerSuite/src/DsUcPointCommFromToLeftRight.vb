' Draws a left-right communication point as two drops of the angled-wire master at the same pin:
' one labelled "From:" and one labelled "To:". LoadFromXml must run first, because it supplies the
' shield terminal ID and the four text and show formulas that DrawLines splices into ShapeSheet
' cells. DrawLines first sets flip and shield cells on both drops, then gives each drop its own
' text, visibility and top-wire cells, and finally places add-on "A". The DrawAddOnGroundInCircle
' override moves a ground add-on by the shield margin and draws two short ticks, whose visibility
' combines the From, To, shield and add-on formulas.
Imports Visio = Microsoft.Office.Interop.Visio

Public Class DsUcPointCommFromToLeftRight
    Inherits DsUcPointTwoTerminalLeftRight

    ''' <summary>
    ''' An empty ID means the point has no shield terminal, so FlipY reports True and the
    ''' ShowShieldWire cell is seeded with 0.
    ''' </summary>
    Public Property ShieldTerminalID As String = String.Empty
    Public Property FromTextFormula As String = String.Empty
    Public Property ToTextFormula As String = String.Empty
    Public Property FromShowFormula As String = String.Empty
    Public Property ToShowFormula As String = String.Empty


    ''' <summary>
    ''' Looked up by ID on every access, so it is Nothing whenever the ID matches no terminal on the
    ''' controller.
    ''' </summary>
    Public ReadOnly Property ShieldTerminal() As DsUcTerminalBase
        Get
            Return Controller.Terminals.FindTerminalByID(Me.ShieldTerminalID)
        End Get
    End Property
    ''' <summary>
    ''' With a shield terminal present, the result is True only when its top is greater than
    ''' TerminalA's top; for example, tops of 2.0 and 1.5 give True. Without a shield terminal, the
    ''' result defaults to True.
    ''' </summary>
    Public Overrides Function FlipY() As Boolean
        'We can determine whether the point should be flipped based on the relative positions of the first terminal and the shield terminal.
        If ShieldTerminalID = String.Empty OrElse Me.ShieldTerminal Is Nothing Then Return True
        Return Me.ShieldTerminal.TerminalTop > Me.TerminalA.TerminalTop
    End Function


    ''' <summary>
    ''' Missing attributes leave each property as an empty string, which callers treat as "no
    ''' shield" or "no formula".
    ''' </summary>
    Public Overrides Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)

        'Load shielding parameters
        Me.ShieldTerminalID = Aldenor.Xml.SwXml.GetAttributeString(xmlPoint, "ShieldTerminal", "")
        Me.FromTextFormula = Me.GetAttributeFormula(xmlPoint, "FromTextFormula", "")
        Me.ToTextFormula = Me.GetAttributeFormula(xmlPoint, "ToTextFormula", "")
        Me.FromShowFormula = Me.GetAttributeFormula(xmlPoint, "FromShowFormula", "")
        Me.ToShowFormula = Me.GetAttributeFormula(xmlPoint, "ToShowFormula", "")
    End Sub
    Public Overrides Sub DrawLines(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal visStencil As Microsoft.Office.Interop.Visio.Document)
        With Me
            .ResolveFormula(.FromTextFormula, shpParent)
            .ResolveFormula(.ToTextFormula, shpParent)
            .ResolveFormula(.FromShowFormula, shpParent)
            .ResolveFormula(.ToShowFormula, shpParent)
            .ResolveFormula(.ShowShieldFormula, shpParent)
            .ResolveFormula(.ShowShieldWire, shpParent)
        End With
        Dim dblYPosition As Double = Types.SwDouble.IIf(Me.FlipY, Me.TopTerminal(Me.TerminalA, Me.TerminalB, DsUcPointLineBend.Unknown).TerminalCenterY, Me.BottomTerminal(Me.TerminalA, Me.TerminalB).TerminalCenterY)
        Dim mst As Visio.Master = visStencil.Masters("LeftRightAngledWire")
        Dim shp As Visio.Shape = Nothing
        ' Both drops share the same pin, so the two copies differ only in the cells set after the
        ' loop.
        shp = shpParent.Drop(mst, Me.PinX(0), Me.PinY)
        Dim shpFromDummy As Visio.Shape = shpParent.Drop(mst, Me.PinX(0), Me.PinY)
        For Each shpOne As Visio.Shape In New Visio.Shape() {shp, shpFromDummy}
            Office.SwVisioShape.SetCellBooleanValue(shpOne, "FlipX", Me.FlipX)
            Office.SwVisioShape.SetCellBooleanValue(shpOne, "FlipY", Me.FlipY)
            Office.SwVisioShape.SetCellDoubleValue(shpOne, "User.TotalWidth", 0.5)
            Office.SwVisioShape.SetCellFormula(shpOne, "User.ShowShield", Me.ShowShieldFormula)
            Office.SwVisioShape.SetCellIntegerValue(shpOne, "User.ShowShieldWire", Types.SwInteger.IIf(Me.ShieldTerminalID <> String.Empty, 1, 0))
            Office.SwVisioShape.SetCellFormula(shpOne, "User.ShowShieldWire", Me.ShowShieldWire)
            ' Falls back to TerminalA's centre when the shield terminal ID does not resolve.
            Dim dblShieldWireY As Double = Me.TerminalA.TerminalCenterY
            If Me.ShieldTerminal IsNot Nothing Then
                dblShieldWireY = Me.ShieldTerminal.TerminalCenterY
            End If
            ' The offset is relative to PinY and negated under FlipY, so it is measured in the
            ' flipped shape's frame; a shield centre of 3.0 with PinY 2.5 and FlipY True gives
            ' -0.5.
            Office.SwVisioShape.SetCellDoubleValue(shpOne, "User.ShieldWireYPosition", (dblShieldWireY - Me.PinY) * Types.SwDouble.IIf(Me.FlipY, -1, 1))
        Next
        Office.SwVisioShape.SetCellFormula(shp, "User.Show", Me.FromShowFormula)
        ' The formula text is inserted twice inside the IF, so it must be a complete ShapeSheet
        ' expression; an empty result shows nothing, and otherwise the text is prefixed with
        ' "From: ".
        Office.SwVisioShape.SetCellFormula(shp, "User.Text", "If(NOT(STRSAME(" & Me.FromTextFormula & ","""")),""From: ""&" & Me.FromTextFormula & ","""")")
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.ShieldXMargin", Me.ShieldXMargin)
        ' The From copy has no top-wire rise or run, while the To copy below gets the bent-wire
        ' edge offset and a run of 0.3.
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.TopWireRise", 0)
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.TopWireRun", 0)
        Office.SwVisioShape.SetCellFormula(shpFromDummy, "User.Show", Me.ToShowFormula)
        Office.SwVisioShape.SetCellFormula(shpFromDummy, "User.Text", "If(NOT(STRSAME(" & Me.ToTextFormula & ","""")),""To: ""&" & Me.ToTextFormula & ","""")")
        Office.SwVisioShape.SetCellDoubleValue(shpFromDummy, "User.ShieldXMargin", Me.ShieldXMargin)
        Office.SwVisioShape.SetCellDoubleValue(shpFromDummy, "User.TopWireRise", DsUcPoint.BENT_WIRE_OFFSET_FROM_EDGE)
        Office.SwVisioShape.SetCellDoubleValue(shpFromDummy, "User.TopWireRun", 0.3)

        ' The add-on sits halfway across the point, level with the centre of the upper of
        ' TerminalA and TerminalB.
        Me.DrawAddOn(shpParent, visStencil, Me.PinX(1 / 2), Me.TopTerminal(Me.TerminalA, Me.TerminalB, DsUcPointLineBend.Unknown).TerminalCenterY, "A")
    End Sub
    Public Overrides Sub DrawAddOnGroundInCircle(shpParent As Visio.Shape, shpAddOn As Visio.Shape, Letter As String)

        Office.SwVisioShape.SetCellBooleanValue(shpAddOn, "FlipX", Me.FlipX)
        ' Moves the add-on left by ShieldXMargin when not flipped and right when flipped; PinX 4
        ' with a margin of 0.1 and FlipX False gives 3.9. Y drops by one and a half terminal
        ' heights.
        Dim X As Double = Office.SwVisioShape.GetCellDoubleValue(shpAddOn, "PinX") - Types.SwDouble.IIf(Me.FlipX, -1, 1) * Me.ShieldXMargin
        Dim Y As Double = Office.SwVisioShape.GetCellDoubleValue(shpAddOn, "PinY") - 1.5 * Me.Controller.TerminalHeight
        Office.SwVisioShape.SetCellDoubleValue(shpAddOn, "PinX", X)
        Office.SwVisioShape.SetCellDoubleValue(shpAddOn, "PinY", Y)
        Office.SwVisioShape.SetCellBooleanValue(shpAddOn, "User.ShowText", False)

        Office.SwVisioShape.SetCellDoubleValue(shpAddOn, "User.LineWidth", 0.075 + Me.ShieldXMargin)

        ' The two ticks each run 0.02 from Y in opposite directions and end at (X, Y); FlipY swaps
        ' which tick lies above.
        Dim shp1 As Visio.Shape = shpParent.DrawLine(X, Y + Types.SwDouble.IIf(Me.FlipY, 0.02, -0.02), X, Y)
        Dim shp2 As Visio.Shape = shpParent.DrawLine(X, Y - Types.SwDouble.IIf(Me.FlipY, 0.02, -0.02), X, Y)
        ' The attribute name embeds the letter, so letter "A" reads "AddOnAShowFormula". An empty
        ' result is treated as always shown.
        Dim strShowAddOn As String = Me.ResolveFormula(Me.GetAttributeFormula(Me.xml, "AddOn" & Letter & "ShowFormula", ""), shpParent)
        If strShowAddOn = String.Empty Then strShowAddOn = "True"
        Office.SwVisioShape.SetCellFormula(shpAddOn, "User.Show", "AND(" & Me.FromShowFormula & "," & Me.ToShowFormula & "," & Me.ShowShieldFormula & "," & strShowAddOn & ")")


        ' Show is seeded True so the cell exists before Geometry1.NoShow refers to it; it is then
        ' replaced by the formulas below.
        Office.SwVisioShape.SetCellBooleanValue(shp1, "User.Show", True)
        Office.SwVisioShape.SetCellBooleanValue(shp2, "User.Show", True)
        Office.SwVisioShape.SetCellFormula(shp1, "Geometry1.NoShow", "NOT(User.Show)")
        Office.SwVisioShape.SetCellFormula(shp2, "Geometry1.NoShow", "NOT(User.Show)")

        ' The first tick shows when the shield and From are shown and either To or the add-on is
        ' shown; the second tick mirrors this with From and To swapped.
        Office.SwVisioShape.SetCellFormula(shp1, "User.Show", "AND(" & Me.ShowShieldFormula & "," & Me.FromShowFormula & ",OR(" & Me.ToShowFormula & "," & strShowAddOn & "))")
        Office.SwVisioShape.SetCellFormula(shp2, "User.Show", "AND(" & Me.ShowShieldFormula & "," & Me.ToShowFormula & ",OR(" & Me.FromShowFormula & "," & strShowAddOn & "))")
        Office.SwVisioShape.SetCellFormula(shpAddOn, "User.Show", strShowAddOn)

    End Sub

End Class
