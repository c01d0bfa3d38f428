' Draws a point whose signal runs from terminal A or terminal B to a shared terminal C, with the
' parent shape's value cell choosing which of the two wires is visible. LoadFromXml must run
' first, because it reads C's ID, the value cell name and the two match values that the drawing
' code builds into Visio formulas. DrawLines drops one bent-wire shape per signal and sizes each
' from terminal positions. It makes each wire visible only when the point is active and the value
' cell matches that wire's value, then places add-ons and text. DrawAddOnDoublePowerBlock gives
' each add-on the same value test as its wire.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Aldenor.Data
Imports Aldenor.Office
Imports Aldenor.Types
Imports Aldenor.Xml

Public Class DsUcPointSelectTwoOfThreeUpDown
  Inherits DsUcPointTwoTerminalUpDown

  ''' <summary>
  ''' ID of the terminal that both wires share; an absent TerminalC attribute leaves it empty.
  ''' </summary>
  Public Property TerminalCID() As String = String.Empty
  ''' <summary>
  ''' Used in formulas as "User." &amp; ValueID &amp; "_" &amp; PointID on the parent shape, so it
  ''' names the cell whose text is compared with ValueA and ValueB.
  ''' </summary>
  Public Property ValueID() As String = String.Empty
  ''' <summary>
  ''' Placed between double quotes in the STRSAME test of wire A's User.Show formula.
  ''' </summary>
  Public Property ValueA() As String = String.Empty
  Public Property ValueB() As String = String.Empty
  ''' <summary>
  ''' Stay Center unless DrawLines finds an add-on other than None or Text for that side.
  ''' </summary>
  Private TextPositionA As DsUcPointTextPosition = DsUcPointTextPosition.Center
  Private TextPositionB As DsUcPointTextPosition = DsUcPointTextPosition.Center


  ''' <summary>
  ''' Looked up through the controller's terminal list on every access, so it follows TerminalCID as
  ''' it is now.
  ''' </summary>
  Public ReadOnly Property TerminalC() As DsUcTerminalBase
    Get
      Return Controller.Terminals.FindTerminalByID(TerminalCID)
    End Get
  End Property


  ''' <summary>
  ''' The base class loads first, and then the extra attributes are read; any that are missing
  ''' become empty strings.
  ''' </summary>
  Public Overrides Sub LoadFromXml(ByVal xmlPoint As XmlElement, ByVal ptPrevious As DsUcPoint)
    MyBase.LoadFromXml(xmlPoint, ptPrevious)

    TerminalCID = SwXml.GetAttributeString(xmlPoint, "TerminalC", "")
    ValueID = SwXml.GetAttributeString(xmlPoint, "ValueID", "")
    ValueA = SwXml.GetAttributeString(xmlPoint, "ValueA", "")
    ValueB = SwXml.GetAttributeString(xmlPoint, "ValueB", "")
  End Sub


  Public Overrides Sub DrawLines(ByVal shpParent As Visio.Shape, ByVal visStencil As Visio.Document)
    Dim BentWireMaster As Visio.Master = visStencil.Masters("TopBottomBentWire")
    ' A positive DiagonalShift switches both wires to the angled master.
    If DiagonalShift > 0 Then BentWireMaster = visStencil.Masters("TopBottomAngledWire")

    ' Each wire is dropped at the center X of whichever of its terminal and C is the left one for
    ' the current LineBend.
    Dim shpSignalA As Visio.Shape = shpParent.Drop(BentWireMaster, LeftTerminal(TerminalA, TerminalC, LineBend).TerminalCenterX, PinY(0))
    Dim shpSignalB As Visio.Shape = shpParent.Drop(BentWireMaster, LeftTerminal(TerminalB, TerminalC, LineBend).TerminalCenterX, PinY(0))

    For Each shpSignal As Visio.Shape In {shpSignalA, shpSignalB}
      With shpSignal
        SwVisioShape.SetCellBooleanValue(shpSignal, "FlipX", FlipX)
        SwVisioShape.SetCellBooleanValue(shpSignal, "FlipY", FlipY)
        SwVisioShape.SetCellDoubleValue(shpSignal, "User.OuterWireHeight", Me.TotalAlfacodeBlockHeight + Controller.TerminalHeight)
        SwVisioShape.SetCellDoubleValue(shpSignal, "User.DiagonalShift", DiagonalShift)
        SwVisioShape.SetCellFormula(shpSignal, "User.ShowShield", shpParent.NameID & "!User.ShowShield_" & PointID)

        SwVisioShape.SetCellDoubleValue(shpSignal, "User.ShowShieldWire", 0)
        SwVisioShape.SetCellFormula(shpSignal, "User.ShowShieldWire", shpParent.NameID & "!User.ShowShieldWire_" & PointID)
        SwVisioShape.SetCellDoubleValue(shpSignal, "User.ShieldXMargin", ShieldXMargin)

        AddTwoTagIoPointTextFormulaToShape(shpParent, shpSignal)
      End With
    Next shpSignal

    ' For example, NameID "Sheet.5", ValueID "Mode", PointID "3" and ValueA "Auto" give
    ' AND(Sheet.5!User.Active_3, STRSAME(Sheet.5!User.Mode_3,"Auto")); when ValueA and ValueB
    ' differ, at most one wire shows.
    SwVisioShape.SetCellFormula(shpSignalA, "User.Show", "AND(" & shpParent.NameID & "!User.Active_" & PointID & ", STRSAME(" & shpParent.NameID & "!User." & ValueID & "_" & PointID & ",""" & ValueA & """))")
    SwVisioShape.SetCellFormula(shpSignalB, "User.Show", "AND(" & shpParent.NameID & "!User.Active_" & PointID & ", STRSAME(" & shpParent.NameID & "!User." & ValueID & "_" & PointID & ",""" & ValueB & """))")
    ' The offset is C's left edge minus the wire terminal's left edge, negated under FlipX; C at 4
    ' and A at 1 give 3, or -3 when flipped.
    SwVisioShape.SetCellDoubleValue(shpSignalA, "User.ShieldWireXPosition", (TerminalC.TerminalLeft - TerminalA.TerminalLeft) * SwDouble.IIf(FlipX, -1, 1))
    SwVisioShape.SetCellDoubleValue(shpSignalB, "User.ShieldWireXPosition", (TerminalC.TerminalLeft - TerminalB.TerminalLeft) * SwDouble.IIf(FlipX, -1, 1))
    SwVisioShape.SetCellDoubleValue(shpSignalA, "User.SideWireDistance", Controller.TerminalHeight)
    SwVisioShape.SetCellDoubleValue(shpSignalB, "User.SideWireDistance", Controller.TerminalHeight)

    'Chage bend wire to outer wire width
    SwVisioShape.SetCellDoubleValue(shpSignalA, "User.OuterWireWidth", Math.Abs(LeftTerminal(TerminalA, TerminalC, LineBend).TerminalCenterX - EdgeX(BENT_WIRE_OFFSET_FROM_EDGE)))
    SwVisioShape.SetCellDoubleValue(shpSignalB, "User.OuterWireWidth", Math.Abs(LeftTerminal(TerminalB, TerminalC, LineBend).TerminalCenterX - EdgeX(BENT_WIRE_OFFSET_FROM_EDGE)))
    ' Abs makes the gap independent of which terminal lies further left: left edges 2 and 5 give
    ' 3.
    SwVisioShape.SetCellDoubleValue(shpSignalA, "User.BottomWireDistance", Math.Abs(TerminalA.TerminalLeft - TerminalC.TerminalLeft))
    SwVisioShape.SetCellDoubleValue(shpSignalB, "User.BottomWireDistance", Math.Abs(TerminalB.TerminalLeft - TerminalC.TerminalLeft))

    Dim AddOnA As DsUcPointTerminalAddOn = SwXml.GetAttributeEnum(Of DsUcPointTerminalAddOn)(xml, "AddOnA", DsUcPointTerminalAddOn.None)
    Dim AddOnB As DsUcPointTerminalAddOn = SwXml.GetAttributeEnum(Of DsUcPointTerminalAddOn)(xml, "AddOnB", DsUcPointTerminalAddOn.None)

    ' Add-ons of kind None or Text keep a centered text position; any other kind puts the text at
    ' the Bottom when A is itself the left terminal of the A–C pair, otherwise at the Top.
    If AddOnA <> DsUcPointTerminalAddOn.None AndAlso AddOnA <> DsUcPointTerminalAddOn.Text Then
      If TerminalA Is LeftTerminal(TerminalA, TerminalC, LineBend) Then TextPositionA = DsUcPointTextPosition.Bottom Else TextPositionA = DsUcPointTextPosition.Top
    End If

    If AddOnB <> DsUcPointTerminalAddOn.None AndAlso AddOnB <> DsUcPointTerminalAddOn.Text Then
      If TerminalB Is LeftTerminal(TerminalB, TerminalC, LineBend) Then TextPositionB = DsUcPointTextPosition.Bottom Else TextPositionB = DsUcPointTextPosition.Top
    End If

    ' Both add-ons use the same edge X; the Y given to PinY gains one terminal height only when
    ' the add-on's terminal is the left one of its pair with C.
    DrawAddOn(shpParent, visStencil, EdgeX(BENT_WIRE_OFFSET_FROM_EDGE), PinY(Me(False) + SwDouble.IIf(TerminalA.Equals(LeftTerminal(TerminalA, TerminalC, LineBend)), Controller.TerminalHeight, 0)), "A")
    DrawAddOn(shpParent, visStencil, EdgeX(BENT_WIRE_OFFSET_FROM_EDGE), PinY(Me(False) + SwDouble.IIf(TerminalB.Equals(LeftTerminal(TerminalB, TerminalC, LineBend)), Controller.TerminalHeight, 0)), "B")

    ' The text position is multiplied by the resolved AddOnAShowFormulaB formula, so the position
    ' moves with that formula's value.
    SwVisioShape.SetCellFormula(shpSignalA, "User.TextPosition", CStr(TextPositionA) & "*" & ResolveFormula(GetAttributeFormula(xml, "AddOnAShowFormulaB", ""), shpParent))
    SwVisioShape.SetCellFormula(shpSignalB, "User.TextPosition", CStr(TextPositionB) & "*" & ResolveFormula(GetAttributeFormula(xml, "AddOnBShowFormulaB", ""), shpParent))

  End Sub


  ''' <summary>
  ''' After the base class draws the block, its User.Show is replaced by an AND of the add-on's own
  ''' show formula and the value test for its letter. ShowFormula is used when
  ''' AddOn&lt;Letter&gt;ShowFormula is empty. The match value comes from the Value&lt;Letter&gt;
  ''' XML attribute.
  ''' </summary>
  Public Overrides Sub DrawAddOnDoublePowerBlock(ByVal shpParent As Visio.Shape, ByVal shpAddOn As Visio.Shape, ByVal Letter As String)
    MyBase.DrawAddOnDoublePowerBlock(shpParent, shpAddOn, Letter)

    SwVisioShape.SetCellFormula(shpAddOn, "User.Show", "AND(" & _
                   ResolveFormula(SwString.IIf(SwXml.GetAttributeString(xml, "AddOn" & Letter & "ShowFormula", "") = String.Empty, ShowFormula, GetAttributeFormula(xml, "AddOn" & Letter & "ShowFormula", "")), shpParent) & ",STRSAME(" & shpParent.NameID & "!User." & ValueID & "_" & PointID & ",""" & SwXml.GetAttributeString(xml, "Value" & Letter, "") & """))")
  End Sub
End Class
