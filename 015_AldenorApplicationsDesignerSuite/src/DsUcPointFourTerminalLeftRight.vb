' Draws a point that spans four terminals. One angled wire is dropped at the lowest terminal and
' sized to reach the highest, and straight stubs are drawn to the terminals in between.
' Visibility, shield display and dotted styling are formulas that refer to the parent shape's
' cells, named by PointID, so they follow the parent shape's values. TerminalC and TerminalD IDs
' come from XML on top of the two-terminal load.
Imports Visio = Microsoft.Office.Interop.Visio

Public Class DsUcPointFourTerminalLeftRight
    Inherits DsUcPointTwoTerminalLeftRight

    Public Property TerminalCID As String = String.Empty
    Public Property TerminalDID As String = String.Empty

    ''' <summary>
    ''' Resolved by ID on each access, so it yields Nothing for an unknown ID, like TerminalD below.
    ''' </summary>
    Public ReadOnly Property TerminalC() As DsUcTerminalBase
        Get
            Return Controller.Terminals.FindTerminalByID(Me.TerminalCID)
        End Get
    End Property
    Public ReadOnly Property TerminalD() As DsUcTerminalBase
        Get
            Return Controller.Terminals.FindTerminalByID(Me.TerminalDID)
        End Get
    End Property

    Public Overrides Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)

        TerminalCID = Aldenor.Xml.SwXml.GetAttributeString(xmlPoint, "TerminalC", "")
        TerminalDID = Aldenor.Xml.SwXml.GetAttributeString(xmlPoint, "TerminalD", "")
    End Sub
    Public Overrides Sub DrawLines(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal visStencil As Microsoft.Office.Interop.Visio.Document)
        ' Compares the pairs first and then their winners, so the topmost and bottommost of all
        ' four terminals are found.
        Dim tTopMost As DsUcTerminalBase = Me.TopTerminal(Me.TopTerminal(Me.TerminalA, Me.TerminalB), Me.TopTerminal(Me.TerminalC, Me.TerminalD))
        Dim tBottomMost As DsUcTerminalBase = Me.BottomTerminal(Me.BottomTerminal(Me.TerminalA, Me.TerminalB), Me.BottomTerminal(Me.TerminalC, Me.TerminalD))
        Dim mst As Visio.Master = visStencil.Masters("LeftRightAngledWire")
        ' The wire is anchored at the bottommost terminal's centre, and its height comes from the
        ' distance cells set below.
        Dim shp As Visio.Shape = shpParent.Drop(mst, Me.PinX(0), tBottomMost.TerminalCenterY)

        Office.SwVisioShape.SetCellBooleanValue(shp, "FlipX", Me.FlipX)
        Office.SwVisioShape.SetCellBooleanValue(shp, "FlipY", Me.FlipY)

        ' Links to the parent's "User.ShowShield_" cell for this PointID through the parent's
        ' NameID, so the parent cell drives the shield display.
        Office.SwVisioShape.SetCellFormula(shp, "User.ShowShield", shpParent.NameID.ToString & "!User.ShowShield_" & Me.PointID)
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.ShowShieldWire", 0)
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.ShieldXMargin", Me.ShieldXMargin)
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.TopWireRise", 0)
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.TopWireRun", 0)
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.TotalWidth", 0.5)
        ' Both distances equal the gap between the top edges of the extreme terminals.
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.RightWireDistance", tTopMost.TerminalTop - tBottomMost.TerminalTop)
        Office.SwVisioShape.SetCellDoubleValue(shp, "User.LeftWireDistance", tTopMost.TerminalTop - tBottomMost.TerminalTop)
        Office.SwVisioShape.SetCellFormula(shp, "User.Show", shpParent.NameID.ToString & "!User.Active_" & Me.PointID)
        Me.AddTwoTagIoPointTextFormulaToShape(shpParent, shp)


        For Each tOneTerminal As DsUcTerminalBase In New DsUcTerminalBase() {Me.TerminalA, Me.TerminalB, Me.TerminalC, Me.TerminalD}
            ' Extremes are skipped by object identity, so only terminals strictly between them get
            ' a stub; if two IDs resolve to the same extreme terminal, both are skipped.
            If tOneTerminal Is tTopMost OrElse tOneTerminal Is tBottomMost Then Continue For

            ' A horizontal stub runs from PinX(0) to PinX(1/2) at the terminal's centre height.
            Dim shpLine As Visio.Shape = shpParent.DrawLine(Me.PinX(0), tOneTerminal.TerminalCenterY, Me.PinX(1 / 2), tOneTerminal.TerminalCenterY)
            Office.SwVisioShape.SetCellBooleanValue(shpLine, "User.Show", True)
            ' Show is seeded True so that NoShow can reference it before the parent-linked formula
            ' replaces it.
            Office.SwVisioShape.SetCellFormula(shpLine, "Geometry1.NoShow", "NOT(User.Show)")

            Office.SwVisioShape.SetCellFormula(shpLine, "User.Show", shpParent.NameID.ToString & "!User.Active_" & Me.PointID)
            Office.SwVisioShape.SetCellBooleanValue(shpLine, "User.DottedLine", False)
            ' A true DottedLine adds 1, switching the pattern from 1 to 2.
            Office.SwVisioShape.SetCellFormula(shpLine, "LinePattern", "1+User.DottedLine")
            ' Stubs turn dotted when the parent's "ActuatorType_" cell for this point equals
            ' "Integrated"; the main wire gets the same rule after the loop.
            Office.SwVisioShape.SetCellFormula(shpLine, "User.DottedLine", "STRSAME(" & shpParent.NameID.ToString & "!User.ActuatorType_" & Me.PointID & ",""Integrated"")")
        Next
        Office.SwVisioShape.SetCellFormula(shp, "User.DottedLine", "STRSAME(" & shpParent.NameID & "!User.ActuatorType_" & Me.PointID & ",""Integrated"")")
    End Sub

End Class
