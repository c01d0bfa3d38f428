' Extends the many-terminal point with a bound terminal ID and a top run length, both read after
' the parent's load. It draws the same per-terminal lines, label and shield oval as its parent,
' with the label and shield following the highest and lowest shown lines through Visio formulas.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio

Imports Aldenor.Data.SwDataRows
Imports Aldenor.Math.SwMath
Imports Aldenor.Office
Imports Aldenor.Types
Imports Aldenor.Xml.SwXml

Imports System.Xml
Imports System.Collections.Generic
Partial Public Class DsUcPointManyTerminalLineCrossLeftRight : Inherits DsUcPointManyTerminalLeftRight

    Public Property TopRunBeforeRise As Double

    Public Property BoundTerminalID As String
    Public Property TerminalIDsToJump As New List(Of String)

    Public Overrides Sub LoadFromXml(ByVal xmlPoint As XmlElement, ByVal ptPrevious As DsUcPoint)
        ' The parent load runs first, so TerminalIDs is filled before its count feeds the
        ' TopRunBeforeRise default.
        MyBase.LoadFromXml(xmlPoint, ptPrevious)

        ' A missing BoundTerminal attribute leaves an empty ID, and the Terminal property returns
        ' Nothing for an empty ID.
        BoundTerminalID = GetAttributeString(xmlPoint, "BoundTerminal", "")
        ' The default is the span from the first terminal to the last, (count - 1) ×
        ' TerminalHeight. For three terminals with a TerminalHeight of 0.25, that is 0.5.
        TopRunBeforeRise = GetAttributeDouble(xmlPoint, "TopRunBeforeRise", (TerminalIDs.Count - 1) * Controller.TerminalHeight)

    End Sub
    Public Overrides Sub DrawLines(ByVal shpParent As Visio.Shape, ByVal visStencil As Visio.Document)

        ' Draw terminal lines
        Dim ashpTerminalLine(TerminalIDs.Count - 1) As Visio.Shape
        Dim strTop As String, strBottom As String

        ' Lines follow TerminalIDs order, highest top first, so index 0 is the top terminal.
        For i As Integer = 0 To TerminalIDs.Count - 1
            Dim objTerminal As DsUcTerminalBase = Me.Terminal(TerminalIDs(i))
            ashpTerminalLine(i) = shpParent.DrawLine(PinX(0), objTerminal.TerminalCenterY, _
                                                    PinX(0.5), objTerminal.TerminalCenterY)

            ' Terminal lines will be shown if Point is Active
            SwVisioShape.SetCellBooleanValue(ashpTerminalLine(i), "User.Show", True)             ' Exists for all points
            ' The later User.Show formula lets one terminal's show formula hide only that
            ' terminal's line.
            SwVisioShape.SetCellFormula(ashpTerminalLine(i), "Geometry1.NoShow", "NOT(User.Show)")

            ' ShowFormula must be TRUE to draw connector
            SwVisioShape.SetCellFormula(ashpTerminalLine(i), "User.Show", _
                                               "AND(" & _
                                               shpParent.NameID & "!User.Active_" & PointID & "," & _
                                               ResolveFormula(ShowFormulas(i), shpParent) & _
                                               ")")
        Next

        ' Comment
        Dim shpLabel As Visio.Shape = shpParent.Drop(visStencil.Masters("DynamicLabel"), PinX(0.52), _
                                                     Me.Terminal(TerminalIDs(0)).TerminalCenterY / 2 + Me.Terminal(TerminalIDs(TerminalIDs.Count - 1)).TerminalCenterY / 2)

        ' Only Right pins the label's left edge; Left and Unknown pin its right edge.
        SwVisioShape.SetCellFormula(shpLabel, "LocPinX", _
                               "Width*" & SwString.IIf(Side = DsUcTerminalSide.Right, "0", "1"))  ' Right is left, left is right
        ' Labels that return blank do not show
        SwVisioShape.SetCellFormula(shpLabel, "User.Show", _
                                shpParent.NameID & "!User.Active_" & PointID)
        ' With lines at 6, 5 and 4, strTop becomes IF(L0…, 6, IF(L1…, 5, IF(L2…, 4, 0))), which
        ' gives the highest shown line. strBottom nests in the opposite order and gives the
        ' lowest.
        strTop = "@"
        strBottom = "0"

        For i As Integer = 0 To ashpTerminalLine.Length - 1
            strTop = strTop.Replace("@", "IF(" & _
            ashpTerminalLine(i).NameID & _
            "!User.Show, " & _
            Me.Terminal(TerminalIDs(i)).TerminalCenterY & _
            ",@)")
            strBottom = "IF(" & _
            ashpTerminalLine(i).NameID & _
            "!User.Show, " & _
            Me.Terminal(TerminalIDs(i)).TerminalCenterY & _
            "," & strBottom & _
            ")"
        Next

        ' Closing the innermost IF with 0 makes "no line shown" yield 0.
        strTop = strTop.Replace("@", "0")

        SwVisioShape.SetCellFormula(shpLabel, "User.Top", strTop)
        SwVisioShape.SetCellFormula(shpLabel, "User.Bottom", strBottom)
        ' If only the lines at 5 and 4 show, the label sits at 4.5.
        SwVisioShape.SetCellFormula(shpLabel, "PinY", "User.Top/2+User.Bottom/2")
        Me.AddTwoTagIoPointTextFormulaToShape(shpParent, shpLabel)

        ' The oval's drawn height and Y are replaced by the formulas below.
        Dim ovlShield As Visio.Shape = shpParent.DrawOval(PinX(0.5 - ShieldXMargin + 0.02), _
                                                          Me.Terminal(TerminalIDs(0)).TerminalCenterY + 0.03, _
                                                          PinX(0.5 - ShieldXMargin - 0.02), _
                                                          Me.Terminal(TerminalIDs(TerminalIDs.Count - 1)).TerminalCenterY - 0.03)

        SwVisioShape.SetCellBooleanValue(ovlShield, "Geometry1.NoFill", True)             ' Only outline
        SwVisioShape.SetCellBooleanValue(ovlShield, "User.Show", True)             ' Exists for all points
        SwVisioShape.SetCellFormula(ovlShield, "Geometry1.NoShow", "NOT(User.Show)")

        SwVisioShape.SetCellFormula(ovlShield, "User.Top", strTop)
        SwVisioShape.SetCellFormula(ovlShield, "User.Bottom", strBottom)
        SwVisioShape.SetCellFormula(ovlShield, "PinY", "User.Top/2+User.Bottom/2")
        ' Adding 0.06 puts 0.03 beyond each outer shown line, so 6 and 4 give 2.06.
        SwVisioShape.SetCellFormula(ovlShield, "Height", "User.Top-User.Bottom+0.06")
        SwVisioShape.SetCellFormula(ovlShield, "User.Show", _
                                 "AND(" & _
                                 shpParent.NameID & "!User.Active_" & PointID & "," & _
                                 shpParent.NameID & "!User.ShowShield_" & PointID & _
                                 ")")

    End Sub

End Class
