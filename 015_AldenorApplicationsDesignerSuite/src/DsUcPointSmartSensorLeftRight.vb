' Models a smart-sensor point spanning terminals A, B and C, whose drawing changes when the
' parent's point type reads "Smart Sensor". LoadFromXml adds terminal C's ID to the base data, and
' DrawLines needs it. DrawLines drops two angled wires: one spans all three terminals and shows
' only for a smart sensor. The other spans B and C and shows whenever the point is active, hiding
' its shield and shifting its text for a smart sensor.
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

Public Class DsUcPointSmartSensorLeftRight
    Inherits DsUcPointTwoTerminalLeftRight

#Region " Properties "
    Property TerminalCID As String = String.Empty

    ''' <summary>
    ''' Resolved from the controller's terminal list on each read rather than cached.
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
        MyBase.LoadFromXml(xmlPoint, ptPrevious)
        ' A missing TerminalC attribute leaves the ID empty.
        TerminalCID = SwXml.GetAttributeString(xmlPoint, "TerminalC", "")
    End Sub ' LoadFromXml
#End Region ' Xml 

#Region " Visio Shapes "
    Public Overrides Sub DrawLines(ByVal shpParent As Visio.Shape, ByVal visStencil As Visio.Document)
        Dim visMaster = visStencil.Masters("LeftRightAngledWire")

        ' The nested BottomTerminal calls pick one terminal from all three for wire 1, while wire
        ' 2 uses only B and C.
        Dim visShape1 = shpParent.Drop(visMaster, Me(0.0), BottomTerminal(TerminalA, BottomTerminal(TerminalB, TerminalC)).TerminalCenterY)
        Dim visShape2 = shpParent.Drop(visMaster, Me(0.0), BottomTerminal(TerminalB, TerminalC).TerminalCenterY)

        For Each shpThis In {visShape1, visShape2}
            SwVisioShape.SetCellBooleanValue(shpThis, "FlipX", FlipX())
            SwVisioShape.SetCellBooleanValue(shpThis, "FlipY", FlipY())
            SwVisioShape.SetCellFormula(shpThis, "User.ShowShield", shpParent.NameID & "!User.ShowShield_" & PointID)
            ' Fixed at zero here, with no link to a parent cell.
            SwVisioShape.SetCellDoubleValue(shpThis, "User.ShowShieldWire", 0)
            SwVisioShape.SetCellDoubleValue(shpThis, "User.ShieldXMargin", ShieldXMargin)
            SwVisioShape.SetCellDoubleValue(shpThis, "User.TopWireRise", 0)
            SwVisioShape.SetCellDoubleValue(shpThis, "User.TopWireRun", 0)
            SwVisioShape.SetCellDoubleValue(shpThis, "User.TotalWidth", 0.5)
            AddTwoTagIoPointTextFormulaToShape(shpParent, shpThis)
        Next

        Dim nLen As Double
        ' No Math.Abs is applied, so the sign follows the picked terminals. With tops 5.0, 3.0 and
        ' 1.0, if TopTerminal picks 5.0 and BottomTerminal picks 1.0, the length is 4.0.
        nLen = TopTerminal(TerminalA, TopTerminal(TerminalB, TerminalC, DsUcPointLineBend.Unknown), DsUcPointLineBend.Unknown).TerminalTop - BottomTerminal(TerminalA, BottomTerminal(TerminalB, TerminalC)).TerminalTop
        SwVisioShape.SetCellDoubleValue(visShape1, "User.RightWireDistance", nLen)
        SwVisioShape.SetCellDoubleValue(visShape1, "User.LeftWireDistance", nLen)
        nLen = Math.Abs(Me.TerminalB.TerminalTop - Me.TerminalC.TerminalTop)
        SwVisioShape.SetCellDoubleValue(visShape2, "User.RightWireDistance", nLen)
        SwVisioShape.SetCellDoubleValue(visShape2, "User.LeftWireDistance", nLen)

        ' Wire 1 needs both the active flag and the "Smart Sensor" type, while wire 2 needs only
        ' the active flag.
        SwVisioShape.SetCellFormula(visShape1, "User.Show", "AND(" & shpParent.NameID & "!User.Active_" & PointID & ", STRSAME(" & shpParent.NameID & "!User.PointType_" & PointID & ",""Smart Sensor""))")
        SwVisioShape.SetCellFormula(visShape2, "User.Show", shpParent.NameID & "!User.Active_" & PointID & "")

        ' For a smart sensor, wire 2's shield is hidden and its TextPosition becomes 3, because
        ' STRSAME yields TRUE, which counts as 1. Any other type gives a TextPosition of 0.
        SwVisioShape.SetCellFormula(visShape2, "User.ShowShield", "AND(" & shpParent.NameID & "!User.ShowShield_" & PointID & ", NOT(STRSAME(" & shpParent.NameID & "!User.PointType_" & PointID & ",""Smart Sensor"")))")
        SwVisioShape.SetCellFormula(visShape2, "User.TextPosition", "3*STRSAME(" & shpParent.NameID & "!User.PointType_" & PointID & ",""Smart Sensor"")")

    End Sub

#Region " AddOns "
#End Region ' AddOns
#End Region ' Visio Shapes

End Class ' DsUcPointSmartSensorLeftRight
