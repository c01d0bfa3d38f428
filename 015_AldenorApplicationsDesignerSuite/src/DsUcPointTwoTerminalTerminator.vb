' Drops one Terminator master from the stencil into the parent shape at a point set by terminal
' A's side and the positions of both terminals, then writes its angle, FlipY and User.Show cells.
Imports Aldenor.Office.SwVisioShape
Imports Aldenor.Types

Public Class DsUcPointTwoTerminalTerminator
    Inherits DsUcPointTwoTerminalOld

    Public Overrides Sub DrawLines(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal visStencil As Microsoft.Office.Interop.Visio.Document)
        Dim dblAngle As Double
        Dim dblTerminatorTop As Double
        Dim dblTerminatorLeft As Double
        ' As with the resistor, Debugger.Break only pauses an attached debugger, so both terminals
        ' are still needed past this check.
        If TerminalA Is Nothing OrElse TerminalB Is Nothing _
        OrElse TerminalA.TerminalSide <> TerminalB.TerminalSide Then
            System.Diagnostics.Debugger.Break()
        End If

        ' Top and Bottom leave the angle at its default of zero and share the X midpoint,
        ' differing only in Y; Left and Right take terminal A's right or left edge for X and the
        ' midpoint of the centers for Y.
        Select Case TerminalA.TerminalSide
            Case DsUcTerminalSide.Top
                dblTerminatorLeft = TerminalA.TerminalCenterX / 2 + TerminalB.TerminalCenterX / 2
                dblTerminatorTop = TerminalA.TerminalTop - TerminalA.TerminalHeight

            Case DsUcTerminalSide.Bottom
                dblTerminatorLeft = TerminalA.TerminalCenterX / 2 + TerminalB.TerminalCenterX / 2
                dblTerminatorTop = TerminalA.TerminalTop

            Case DsUcTerminalSide.Left
                dblAngle = 90
                dblTerminatorLeft = TerminalA.TerminalLeft + TerminalA.TerminalWidth
                dblTerminatorTop = TerminalA.TerminalCenterY / 2 + TerminalB.TerminalCenterY / 2

            Case DsUcTerminalSide.Right
                dblAngle = -90
                dblTerminatorLeft = TerminalA.TerminalLeft
                dblTerminatorTop = TerminalA.TerminalCenterY / 2 + TerminalB.TerminalCenterY / 2
        End Select


        Dim visMaster As Microsoft.Office.Interop.Visio.Master = visStencil.Masters("Terminator")
        Dim visShape As Microsoft.Office.Interop.Visio.Shape = shpParent.Drop(visMaster, dblTerminatorLeft, dblTerminatorTop)
        SetCellDoubleValue(visShape, "Angle", SwMath.DegreesToRadians(dblAngle))
        SetCellBooleanValue(visShape, "FlipY", FlipY())
        SetCellFormula(visShape, "User.Show", ResolveFormula(ShowFormula, shpParent))
    End Sub
End Class
