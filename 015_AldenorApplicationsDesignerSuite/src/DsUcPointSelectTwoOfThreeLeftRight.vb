' Models a point that joins three terminals, A, B and C, and shows one of two wires depending on a
' text value held on the parent shape. LoadFromXml must run before DrawLines, because it fills the
' terminal C ID, the value name and the two match values that DrawLines reads. DrawLines drops one
' wire spanning A and C and another spanning B and C. Each wire gets a Show formula tied to its
' own match value, and add-ons are then placed at all three terminals.
Imports System.Xml.XPath
Imports System.Xml
Imports Aldenor.Xml
Imports Aldenor.Office
Imports Aldenor.Applications
Imports Aldenor.Data
Imports Aldenor.Security
Imports Aldenor.Converters
Imports Visio = Microsoft.Office.Interop.Visio

Imports SwMenuItemCollection = Aldenor.Windows.Forms.SwMenuItemCollection
Imports System.Windows.Forms

Public Class DsUcPointSelectTwoOfThreeLeftRight
    Inherits DsUcPointTwoTerminalLeftRight

#Region " Properties "
    Property TerminalCID As String = String.Empty
    Property AddOnC As DsUcPointTerminalAddOn = DsUcPointTerminalAddOn.None
    Property AddOnCTextFormulaA As String = String.Empty
    Property AddOnCTextFormulaB As String = String.Empty
    Property AddOnCShowFormula As String = String.Empty
    Property ValueID As String = String.Empty
    Property ValueA As String = String.Empty
    Property ValueB As String = String.Empty

    ''' <summary>
    ''' Looked up in the controller's terminal list on every read, so a changed TerminalCID takes
    ''' effect at once.
    ''' </summary>
    ReadOnly Property TerminalC As DsUcTerminalBase
        Get
            Return Controller.Terminals.FindTerminalByID(TerminalCID)
        End Get
    End Property
#End Region '  Properties 

#Region " Xml "

    ' *************************************************************************
    ' LoadFromXml
    ' *************************************************************************
    Public Overrides Sub LoadFromXml(ByVal xmlPoint As XmlElement, ByVal ptPrevious As DsUcPoint)
        ' Base attributes load first; each attribute below falls back to empty or None when
        ' missing.
        MyBase.LoadFromXml(xmlPoint, ptPrevious)
        TerminalCID = SwXml.GetAttributeString(xmlPoint, "TerminalC", "")

        ' These attributes are obsolete, replaced by PointText
        '  as of version 3
        AddOnC = SwXml.GetAttributeEnum(Of DsUcPointTerminalAddOn)(xmlPoint, "AddOnC", DsUcPointTerminalAddOn.None)
        AddOnCTextFormulaA = GetAttributeFormula(xmlPoint, "AddOnCTextFormulaA", "")
        AddOnCTextFormulaB = GetAttributeFormula(xmlPoint, "AddOnCTextFormulaB", "")
        AddOnCShowFormula = GetAttributeFormula(xmlPoint, "AddOnCShowFormula", "")

        ValueID = SwXml.GetAttributeString(xmlPoint, "ValueID", "")
        ValueA = SwXml.GetAttributeString(xmlPoint, "ValueA", "")
        ValueB = SwXml.GetAttributeString(xmlPoint, "ValueB", "")

    End Sub ' LoadFromXml
#End Region ' Xml 

#Region " Visio Shapes "
    Public Overrides Sub DrawLines(ByVal shpParent As Visio.Shape, ByVal visStencil As Visio.Document)
        Dim visMaster = visStencil.Masters("LeftRightAngledWire")

        ' Both wires start at the X given by Me(0.0) and at the center Y of whichever of their two
        ' terminals BottomTerminal returns.
        Dim visShape1 = shpParent.Drop(visMaster, Me(0.0), BottomTerminal(TerminalA, TerminalC).TerminalCenterY)
        Dim visShape2 = shpParent.Drop(visMaster, Me(0.0), BottomTerminal(TerminalB, TerminalC).TerminalCenterY)

        For Each shpThis In {visShape1, visShape2}
            SwVisioShape.SetCellBooleanValue(shpThis, "FlipX", FlipX())
            SwVisioShape.SetCellBooleanValue(shpThis, "FlipY", FlipY())
            SwVisioShape.SetCellFormula(shpThis, "User.ShowShield", shpParent.NameID & "!User.ShowShield_" & PointID)
            ' The next line replaces this zero with a link to the parent's per-point
            ' ShowShieldWire cell; a non-empty ShowShieldWire then replaces that link with its
            ' resolved formula.
            SwVisioShape.SetCellDoubleValue(shpThis, "User.ShowShieldWire", 0)
            SwVisioShape.SetCellFormula(shpThis, "User.ShowShieldWire", shpParent.NameID & "!User.ShowShieldWire_" & PointID)
            If ShowShieldWire <> String.Empty Then SwVisioShape.SetCellFormula(shpThis, "User.ShowShieldWire", ResolveFormula(ShowShieldWire, shpParent))
            SwVisioShape.SetCellDoubleValue(shpThis, "User.ShieldXMargin", ShieldXMargin)
            SwVisioShape.SetCellDoubleValue(shpThis, "User.TopWireRise", 0)
            SwVisioShape.SetCellDoubleValue(shpThis, "User.TopWireRun", 0)
            SwVisioShape.SetCellDoubleValue(shpThis, "User.TotalWidth", 0.5)
            AddTwoTagIoPointTextFormulaToShape(shpParent, shpThis)
        Next

        ' This is the offset from the returned terminal's top to C's top. For example, C's top at
        ' 4.0 and the other top at 2.5 give 1.5, and the offset is 0 when BottomTerminal returns C
        ' itself.
        SwVisioShape.SetCellDoubleValue(visShape1, "User.ShieldWireYPosition", (Me.TerminalC.TerminalTop - BottomTerminal(TerminalA, TerminalC).TerminalTop))
        SwVisioShape.SetCellDoubleValue(visShape2, "User.ShieldWireYPosition", (Me.TerminalC.TerminalTop - BottomTerminal(TerminalB, TerminalC).TerminalTop))

        Dim nLen As Double
        ' Math.Abs makes the order of terminals irrelevant: tops 2.0 and 5.0 give 3.0 either way.
        nLen = Math.Abs(Me.TerminalA.TerminalTop - Me.TerminalC.TerminalTop)
        SwVisioShape.SetCellDoubleValue(visShape1, "User.RightWireDistance", nLen)
        SwVisioShape.SetCellDoubleValue(visShape1, "User.LeftWireDistance", nLen)
        nLen = Math.Abs(Me.TerminalB.TerminalTop - Me.TerminalC.TerminalTop)
        SwVisioShape.SetCellDoubleValue(visShape2, "User.RightWireDistance", nLen)
        SwVisioShape.SetCellDoubleValue(visShape2, "User.LeftWireDistance", nLen)

        ' Wire 1 shows only while the point is active and the parent's User.<ValueID>_<PointID>
        ' text equals ValueA. With NameID Sheet.5, PointID P1, ValueID Mode and ValueA Left, the
        ' formula is AND(Sheet.5!User.Active_P1, STRSAME(Sheet.5!User.Mode_P1,"Left")). Wire 2
        ' uses ValueB.
        SwVisioShape.SetCellFormula(visShape1, "User.Show", "AND(" & shpParent.NameID & "!User.Active_" & PointID & ", STRSAME(" & shpParent.NameID & "!User." & ValueID & "_" & PointID & ",""" & ValueA & """))")
        SwVisioShape.SetCellFormula(visShape2, "User.Show", "AND(" & shpParent.NameID & "!User.Active_" & PointID & ", STRSAME(" & shpParent.NameID & "!User." & ValueID & "_" & PointID & ",""" & ValueB & """))")

        ' Each add-on sits at the X given by Me(0.5) and at the center Y of the terminal named by
        ' the letter passed.
        DrawAddOn(shpParent, visStencil, Me(0.5), TerminalA.TerminalCenterY, "A")
        DrawAddOn(shpParent, visStencil, Me(0.5), TerminalB.TerminalCenterY, "B")
        DrawAddOn(shpParent, visStencil, Me(0.5), TerminalC.TerminalCenterY, "C")
    End Sub

#Region " AddOns "
#End Region ' AddOns
#End Region ' Visio Shapes

End Class ' DsUcPointSelectTwoOfThreeLeftRight
