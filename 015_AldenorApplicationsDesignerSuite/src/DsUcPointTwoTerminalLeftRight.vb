''' <summary>
''' Reads a two-terminal point's wiring settings from its XML element and drops one bent-wire Visio
''' shape, filling its user cells from those settings. LoadFromXml must run before DrawLines, which
''' relies on the loaded terminals, formulas and distances and reads the add-on attributes again
''' from Me.xml. PinY places the shape at the centre of the top or bottom terminal, depending on
''' FlipY. Most cells get either a literal value or a formula that points at a per-point cell on the
''' parent shape, named with the PointID suffix.
''' </summary>
Public Class DsUcPointTwoTerminalLeftRight
    Inherits DsUcPointLeftRight

    Public Property AddOnB As DsUcPointTerminalAddOn = DsUcPointTerminalAddOn.None
    Public Property AddOnBTextFormulaA As String = String.Empty
    Public Property AddOnBTextFormulaB As String = String.Empty
    Public Property AddOnBShowFormula As String = String.Empty

    Public Property ShieldXMargin As Double
    Public Property ShowShieldFormula As String = String.Empty
    Public Property ShowShieldWire As String = String.Empty
    Public Property ShieldWireYPosition As Double
    Public Property RightWireDistance As Double
    Public Property TopWireRise As Double
    Public Property TopWireRun As Double

    Public Overrides Overloads Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)

        ' Set before the base load, so it is already present while MyBase.LoadFromXml runs; a
        ' missing attribute leaves it empty.
        Me.TerminalBID = Aldenor.Xml.SwXml.GetAttributeString(xmlPoint, "TerminalB", String.Empty)

        MyBase.LoadFromXml(xmlPoint, ptPrevious)

        Me.ShieldXMargin = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "ShieldXMargin", DsUcPoint.PNEUMATIC_CAP_THICKNESS)

        Me.ShowShieldFormula = GetAttributeFormula(xmlPoint, "ShowShieldFormula", "ShowShield")
        Me.ShowShieldWire = GetAttributeFormula(xmlPoint, "ShowShieldWire", "ShowShieldWire")
        Me.ShieldWireYPosition = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "ShieldWireYPosition", 0.0)

        Me.AddOnB = Aldenor.Xml.SwXml.GetAttributeEnum(Of DsUcPointTerminalAddOn)(xmlPoint, "AddOnB", DsUcPointTerminalAddOn.None)
        Me.AddOnBTextFormulaA = GetAttributeFormula(xmlPoint, "AddOnBTextFormulaA", String.Empty)
        Me.AddOnBTextFormulaB = GetAttributeFormula(xmlPoint, "AddOnBTextFormulaB", String.Empty)
        Me.AddOnBShowFormula = GetAttributeFormula(xmlPoint, "AddOnBShowFormula", String.Empty)

        ' Controller is read after the base load; without the attribute, the right wire spans one
        ' terminal height.
        Me.RightWireDistance = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "RightWireDistance", Me.Controller.TerminalHeight)
        Me.TopWireRise = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "TopWireRise", 0.0)
        Me.TopWireRun = Aldenor.Xml.SwXml.GetAttributeDouble(xmlPoint, "TopWireRun", DsUcPoint.BENT_WIRE_OFFSET_FROM_EDGE)

    End Sub

    Public Overrides Property PinY() As Double
        Get
            ' With both terminals known, a flipped point sits on the top terminal's centre and an
            ' unflipped one on the bottom terminal's centre; otherwise the value stored by the
            ' setter is used, so setting it has no visible effect while both terminals exist.
            Return If((Me.TerminalA IsNot Nothing) AndAlso (Me.TerminalB IsNot Nothing), If(Me.FlipY(), Me.TopTerminal(Me.TerminalA, Me.TerminalB, DsUcPointLineBend.Unknown).TerminalCenterY, Me.BottomTerminal(Me.TerminalA, Me.TerminalB).TerminalCenterY), Me.mvarY)
        End Get
        Set(ByVal value As Double)
            Me.mvarY = value
        End Set
    End Property

    Public Overrides Overloads Sub DrawLines(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal visStencil As Microsoft.Office.Interop.Visio.Document)
        Me.DrawLines(shpParent, visStencil, "LeftRightAngledWire")
    End Sub

    Public Overloads Sub DrawLines(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal visStencil As Microsoft.Office.Interop.Visio.Document, ByVal strMaster As String)

        Dim mstBent As Microsoft.Office.Interop.Visio.Master = visStencil.Masters.Item(strMaster)
        ' The shape is dropped at Item(0) horizontally and at the PinY height.
        Dim shpBent As Microsoft.Office.Interop.Visio.Shape = shpParent.Drop(mstBent, Me.Item(0), Me.PinY)

        Aldenor.Office.SwVisioShape.SetCellBooleanValue(shpBent, "FlipX", Me.FlipX())
        Aldenor.Office.SwVisioShape.SetCellBooleanValue(shpBent, "FlipY", Me.FlipY())

        ' Without a ShowFormula, visibility follows the parent's per-point Active cell, e.g.
        ' PointID P3 gives "<NameID>!User.Active_P3".
        If Me.ShowFormula.Equals(String.Empty) Then
            Aldenor.Office.SwVisioShape.SetCellFormula(shpBent, "User.Show", shpParent.NameID & "!User.Active_" & Me.PointID)
        Else
            Aldenor.Office.SwVisioShape.SetCellFormula(shpBent, "User.Show", Me.ResolveFormula(Me.ShowFormula, shpParent))
        End If

        Aldenor.Office.SwVisioShape.SetCellFormula(shpBent, "User.ShowShield", shpParent.NameID & "!User.ShowShield_" & Me.PointID)
        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpBent, "User.ShowShieldWire", 0)

        If Me.ShowShieldWire <> String.Empty Then
            Aldenor.Office.SwVisioShape.SetCellFormula(shpBent, "User.ShowShieldWire", Me.ResolveFormula(Me.ShowShieldWire, shpParent))
        Else
            Aldenor.Office.SwVisioShape.SetCellFormula(shpBent, "User.ShowShieldWire", shpParent.NameID & "!User.ShowShieldWire_" & Me.PointID)
        End If

        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpBent, "User.ShieldWireYPosition", Me.ShieldWireYPosition)

        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpBent, "User.ShieldXMargin", Me.ShieldXMargin)

        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpBent, "User.TopWireRise", Me.TopWireRise)
        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpBent, "User.TopWireRun", Me.TopWireRun)

        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpBent, "User.TotalWidth", 0.5)

        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpBent, "User.RightWireDistance", Me.RightWireDistance)

        ' Vertical gap between the terminal tops, e.g. tops 3.0 and 2.25 give 0.75 in either
        ' order; both terminals must be set here.
        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shpBent, "User.LeftWireDistance", Math.Abs(Me.TerminalA.TerminalTop - Me.TerminalB.TerminalTop))

        Dim AddOnA As DsUcPointTerminalAddOn = Aldenor.Xml.SwXml.GetAttributeEnum(Of DsUcPointTerminalAddOn)(Me.xml, "AddOnA", DsUcPointTerminalAddOn.None)
        Dim AddOnB As DsUcPointTerminalAddOn = Aldenor.Xml.SwXml.GetAttributeEnum(Of DsUcPointTerminalAddOn)(Me.xml, "AddOnB", DsUcPointTerminalAddOn.None)

        ' Three cases: no add-ons changes nothing here, add-ons without any Text clear User.Text,
        ' and at least one Text add-on picks the text side.
        If (AddOnA = DsUcPointTerminalAddOn.None) AndAlso (AddOnB = DsUcPointTerminalAddOn.None) Then

        ElseIf Not ((AddOnA = DsUcPointTerminalAddOn.Text) OrElse (Me.AddOnB = DsUcPointTerminalAddOn.Text)) Then
            Aldenor.Office.SwVisioShape.SetCellStringValue(shpBent, "User.Text", "")
        Else
            ' Puts the text on the side of the terminal carrying the Text add-on: A Text and A at
            ' the bottom gives True Xor True, so Bottom; B Text with A at the bottom gives False
            ' Xor True, so Top.
            If (AddOnA = DsUcPointTerminalAddOn.Text) Xor (Me.TerminalA.Equals(Me.BottomTerminal(Me.TerminalA, Me.TerminalB))) Then
                Me.PointTextPosition = DsUcPointTextPosition.Top
            Else
                Me.PointTextPosition = DsUcPointTextPosition.Bottom
            End If
        End If

        ' Both add-ons sit at the wire's midpoint; each takes its own centre when it is the top
        ' terminal, otherwise the other terminal's centre minus RightWireDistance, e.g. B centre
        ' 4.0 and distance 0.5 give 3.5, before TopWireRise is added.
        Me.DrawAddOn(shpParent, visStencil, Me.Item(0.5), Me.TopWireRise + Aldenor.Types.SwDouble.IIf(Me.TerminalA Is Me.TopTerminal(Me.TerminalA, Me.TerminalB, DsUcPointLineBend.Unknown), Me.TerminalA.TerminalCenterY, Me.TerminalB.TerminalCenterY - Me.RightWireDistance), "A")
        Me.DrawAddOn(shpParent, visStencil, Me.Item(0.5), Me.TopWireRise + Aldenor.Types.SwDouble.IIf(Me.TerminalB Is Me.TopTerminal(Me.TerminalA, Me.TerminalB, DsUcPointLineBend.Unknown), Me.TerminalB.TerminalCenterY, Me.TerminalA.TerminalCenterY - Me.RightWireDistance), "B")

        ' A TextFormula replaces all generated text and text-position cells.
        If Me.TextFormula = String.Empty Then

            If (AddOnA = DsUcPointTerminalAddOn.None) AndAlso (AddOnB = DsUcPointTerminalAddOn.None) Then

                Me.AddTwoTagIoPointTextFormulaToShape(shpParent, shpBent)
                Aldenor.Office.SwVisioShape.SetCellIntegerValue(shpBent, "User.TextPosition", Me.PointTextPosition)

            ElseIf Not ((AddOnA = DsUcPointTerminalAddOn.Text) OrElse (Me.AddOnB = DsUcPointTerminalAddOn.Text)) Then

            Else
                Me.AddTwoTagIoPointTextFormulaToShape(shpParent, shpBent)
                Aldenor.Office.SwVisioShape.SetCellIntegerValue(shpBent, "User.TextPosition", Me.PointTextPosition)

                Dim AddOnAShowFormula As String = GetAttributeFormula(xml, "AddOnAShowFormula", "")
                Dim AddOnBShowFormula As String = GetAttributeFormula(xml, "AddOnBShowFormula", "")

                ' Only when exactly one show formula is set does the concatenation equal that
                ' formula, so the text position is multiplied by it; with both or neither set, the
                ' plain value written above stays.
                If (AddOnAShowFormula.Length = 0) Xor (AddOnBShowFormula.Length = 0) Then
                    Aldenor.Office.SwVisioShape.SetCellFormula(shpBent, "User.TextPosition", Me.PointTextPosition & "*" & Me.ResolveFormula(AddOnAShowFormula & AddOnBShowFormula, shpParent))
                End If
            End If

        Else
            Aldenor.Office.SwVisioShape.SetCellFormula(shpBent, "User.Text", Me.TextFormula)
        End If

        ' The line is drawn dotted when the parent's per-point ActuatorType text equals
        ' "Integrated".
        Aldenor.Office.SwVisioShape.SetCellFormula(shpBent, "User.DottedLine", "STRSAME(" & shpParent.NameID & "!User.ActuatorType_" & Me.PointID & ",""Integrated"")")

    End Sub

End Class
