' Draws a smart sensor point across terminals A, B and C as two nested bent wires whose
' visibility, shield and text depend on the parent's PointType cell. Wire A spans the outermost of
' the three terminals, and wire B spans B and C. FlipX decides whether the rightmost or the
' leftmost terminal is used. Wire A is drawn two terminal heights out and wire B one, so the two
' wires nest. Wire A shows only for "Smart Sensor", while wire B shows whenever the point is
' active and loses its shield in that mode.
Imports Microsoft.Office.Interop
Imports Aldenor.Office
Imports Aldenor.Types

Public Class DsUcPointSmartSensorUpDown
  Inherits DsUcPointTwoTerminalUpDown

  ''' <summary>
  ''' Overrides the base point height with a default of 3.
  ''' </summary>
  Public Overrides Property PointHeight() As Double = 3
  Public Property TerminalCID() As String = String.Empty

  Public ReadOnly Property TerminalC() As DsUcTerminalBase
    Get
      Return Controller.Terminals.FindTerminalByID(TerminalCID)
    End Get
  End Property

  ''' <summary>
  ''' An absent TerminalC attribute leaves TerminalCID empty.
  ''' </summary>
  Public Overrides Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)
    MyBase.LoadFromXml(xmlPoint, ptPrevious)

    TerminalCID = Aldenor.Xml.SwXml.GetAttributeString(xmlPoint, "TerminalC", "")
  End Sub


  Public Overrides Sub DrawLines(ByVal shpParent As Visio.Shape, ByVal visStencil As Visio.Document)
    ' The nested calls pick the outermost of A, B and C. With centers A 1, B 3 and C 5, X1 is 1
    ' unflipped or 5 flipped, and X2 is 3 or 5.
    Dim X1 As Double = SwDouble.IIf(FlipX, RightTerminal(TerminalA, RightTerminal(TerminalB, TerminalC, DsUcPointLineBend.Unknown), DsUcPointLineBend.Unknown).TerminalCenterX, LeftTerminal(TerminalA, LeftTerminal(TerminalB, TerminalC, DsUcPointLineBend.Unknown), DsUcPointLineBend.Unknown).TerminalCenterX) 'X for first signal
    Dim X2 As Double = SwDouble.IIf(FlipX, RightTerminal(TerminalB, TerminalC, DsUcPointLineBend.Unknown).TerminalCenterX, LeftTerminal(TerminalB, TerminalC, DsUcPointLineBend.Unknown).TerminalCenterX) 'X for second signal

    'draw bent wires
    Dim BentWireMaster As Visio.Master = visStencil.Masters("TopBottomBentWire")

    Dim shpSignalA As Visio.Shape = shpParent.Drop(BentWireMaster, X1, PinY(0))
    Dim shpSignalB As Visio.Shape = shpParent.Drop(BentWireMaster, X2, PinY(0))

    For Each shpSignal As Visio.Shape In {shpSignalA, shpSignalB}
      With shpSignal
        SwVisioShape.SetCellBooleanValue(shpSignal, "FlipX", FlipX)
        SwVisioShape.SetCellBooleanValue(shpSignal, "FlipY", FlipY)
        SwVisioShape.SetCellFormula(shpSignal, "User.ShowShield", shpParent.NameID & "!User.ShowShield_" & PointID)
        SwVisioShape.SetCellDoubleValue(shpSignal, "User.ShowShieldWire", 0)
        SwVisioShape.SetCellDoubleValue(shpSignal, "User.ShieldXMargin", ShieldXMargin)
        SwVisioShape.SetCellDoubleValue(shpSignal, "User.DiagonalShift", DiagonalShift)
        AddTwoTagIoPointTextFormulaToShape(shpParent, shpSignal)

        SwVisioShape.SetCellIntegerValue(shpSignalB, "User.TextPosition", 0)
      End With
    Next shpSignal

    ' Spans from the leftmost to the rightmost left edge of all three terminals, so the result is
    ' never negative.
    SwVisioShape.SetCellDoubleValue(shpSignalA, "User.BottomWireDistance", RightTerminal(TerminalA, RightTerminal(TerminalB, TerminalC, DsUcPointLineBend.Unknown), DsUcPointLineBend.Unknown).TerminalLeft - LeftTerminal(TerminalA, LeftTerminal(TerminalB, TerminalC, DsUcPointLineBend.Unknown), DsUcPointLineBend.Unknown).TerminalLeft)
    ' Wire A runs two terminal heights out so that it clears wire B, which runs at one.
    SwVisioShape.SetCellDoubleValue(shpSignalA, "User.SideWireDistance", Controller.TerminalHeight * 2)
    SwVisioShape.SetCellDoubleValue(shpSignalA, "User.OuterWireHeight", Me.TotalAlfacodeBlockHeight + Controller.TerminalHeight * 2)
    SwVisioShape.SetCellDoubleValue(shpSignalA, "User.OuterWireWidth", Math.Abs(X1 - EdgeX(BENT_WIRE_OFFSET_FROM_EDGE)))
    SwVisioShape.SetCellDoubleValue(shpSignalB, "User.BottomWireDistance", RightTerminal(TerminalB, TerminalC, DsUcPointLineBend.Unknown).TerminalLeft - LeftTerminal(TerminalB, TerminalC, DsUcPointLineBend.Unknown).TerminalLeft)
    SwVisioShape.SetCellDoubleValue(shpSignalB, "User.SideWireDistance", Controller.TerminalHeight)
    ' When X2 equals X1, wire B starts at the same terminal as wire A and gets the same doubled
    ' height; otherwise it uses one terminal height.
    SwVisioShape.SetCellDoubleValue(shpSignalB, "User.OuterWireHeight", Me.TotalAlfacodeBlockHeight + Controller.TerminalHeight * SwDouble.IIf(X2 = X1, 2, 1))
    SwVisioShape.SetCellDoubleValue(shpSignalB, "User.OuterWireWidth", Math.Abs(X2 - EdgeX(BENT_WIRE_OFFSET_FROM_EDGE)))

    ' Wire A appears only while the point is active and PointType is "Smart Sensor"; wire B
    ' appears whenever the point is active.
    SwVisioShape.SetCellFormula(shpSignalA, "User.Show", "AND(" & shpParent.NameID & "!User.Active_" & PointID & ", STRSAME(" & shpParent.NameID & "!User.PointType_" & PointID & ",""Smart Sensor""))")
    SwVisioShape.SetCellFormula(shpSignalB, "User.Show", shpParent.NameID & "!User.Active_" & PointID)
    ' Wire B's shield is hidden in Smart Sensor mode.
    SwVisioShape.SetCellFormula(shpSignalB, "User.ShowShield", "AND(" & shpParent.NameID & "!User.ShowShield_" & PointID & ", NOT(STRSAME(" & shpParent.NameID & "!User.PointType_" & PointID & ",""Smart Sensor"")))")
    ' STRSAME makes this 3 for "Smart Sensor" and 0 otherwise, and this formula replaces the
    ' constant 0 set in the loop.
    SwVisioShape.SetCellFormula(shpSignalB, "User.TextPosition", "3*STRSAME(" & shpParent.NameID & "!User.PointType_" & PointID & ",""Smart Sensor"")")
  End Sub
End Class
