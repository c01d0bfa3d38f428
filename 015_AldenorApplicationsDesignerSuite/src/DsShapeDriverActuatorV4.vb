' Holds the settings of a multi-section actuator symbol, moves them between a data row, the Visio
' shape's cells and these public fields, and redraws the symbol from those fields. LoadFromDataRow
' or LoadFromShape fills the fields, and SaveToShape writes them back to the shape. DrawShape
' reads only the fields, so one of the loads has to run before a draw. A draw removes the previous
' drawing group, sizes the shape to the summed height of the included sections, and stacks those
' sections from the top down, handing each DrawSection call the top edge left by the one before.
' SectionHeight is shared by TotalHeight and the drawing code, so the shape size and the section
' layout come from the same figures.
Imports System.Drawing
Imports Aldenor.Office
Imports Aldenor.Data
Imports Aldenor

Public Class DsShapeDriverActuatorV4
    Inherits DsShapeDriver

    ''' <summary>
    ''' Sizes are in drawing units. One segment of DBL_SECTION_SEGMENTHEIGHT is the height of one
    ''' terminal row, and terminal lines run left from x = 0 to -DBL_TERMINAL_EXTENT.
    ''' </summary>
    Private Const DBL_WIDTH As Double = 0.65
    Private Const DBL_SECTION_SEGMENTHEIGHT As Double = 0.1
    Private Const DBL_TERMINAL_EXTENT As Double = 0.4
    Private Const DBL_TERMINALTEXT_MARGINS As Int32 = 1
    Private Const DBL_GROUND_ASPECT As Double = 0.08
    Private Const DBL_GROUND_PROJECTION_HEIGHT As Double = 0.05
    Private Const DBL_GROUND_PROJECTION_WIDTH As Double = 0.1
    Private Const DBL_SWITCH_INDENT As Double = 0.1
    Private Const DBL_SWITCH_WIDTH As Double = 0.1
    Private Const DBL_POTENTIOMETER_WIDTH As Double = 0.2
    Private Const DBL_SLIDERSWITCH_HEIGHTRATIO As Double = 0.7

    ''' <summary>
    ''' Every array is used from index 1, so index 0 is never read. C* arrays describe section 1's
    ''' terminals 1 to 7. SLabel and SNoShow 1 to 3 belong to section 2 and 4 to 6 to section 3, and
    ''' only indexes 1 to 6 of SNoShow are read. SText(1) and SText(2) label the switches of
    ''' sections 2 and 3.
    ''' </summary>
    Public IsValidPart As Boolean, _
    IncludeSection(6) As Boolean, _
    CLabel(7) As String, _
    CText(7) As String, _
    CGround(7) As Boolean, _
    SLabel(6) As String, _
    SText(2) As String, _
    SNoShow(7) As Boolean, _
    SConnect As Boolean, _
    VLabel(3) As String, _
    VText(3) As String, _
    RLabel(2) As String, _
    RShow(2) As Boolean

    ''' <summary>
    ''' Each field is read from a column named after its array and index, for example C3, C3Text and
    ''' C3Ground. IsValidPart is set to True whatever the row holds.
    ''' </summary>
    Public Overrides Sub LoadFromDataRow(ByVal dr As System.Data.DataRow)
        Dim n As Int32

        For n = 1 To 6
            IncludeSection(n) = _
                SwDataRow.GetBooleanValue(dr, "HasSection" & n.ToString)
        Next

        For n = 1 To 7
            CText(n) = _
                SwDataRow.GetStringValue(dr, "C" & n.ToString & "Text", _
                "", "")
            CLabel(n) = _
                SwDataRow.GetStringValue(dr, "C" & n.ToString, _
                "", "")
            CGround(n) = _
                SwDataRow.GetBooleanValue(dr, "C" & n.ToString & "Ground")
        Next

        For n = 1 To 6
            SLabel(n) = _
                SwDataRow.GetStringValue(dr, "S" & n.ToString, _
                "", "")
            SNoShow(n) = _
                SwDataRow.GetBooleanValue(dr, "S" & n.ToString & "NoShow")
        Next

        SText(1) = SwDataRow.GetStringValue(dr, "S1Text", "", "")
        ' SText(2) comes from the S4Text column because section 3's switch terminals are numbered
        ' from S4.
        SText(2) = SwDataRow.GetStringValue(dr, "S4Text", "", "")

        SConnect = SwDataRow.GetBooleanValue(dr, "SConnect")

        For n = 1 To 3
            VLabel(n) = SwDataRow.GetStringValue(dr, "V" & n.ToString, "", "")
            ' Columns V1 to V3 fill the terminal labels, and V4 to V6 fill VText(1) to VText(3),
            ' which label the potentiometer.
            VText(n) = SwDataRow.GetStringValue(dr, "V" & (n + 3).ToString, "", "")
        Next

        For n = 1 To 2
            RLabel(n) = SwDataRow.GetStringValue(dr, "R" & n.ToString & "Text", "", "")
            RShow(n) = SwDataRow.GetBooleanValue(dr, "R" & n.ToString & "Show")
        Next

        IsValidPart = True
    End Sub

    ''' <summary>
    ''' Reads the same fields from the shape's cells, named through DsCellNames, with SConnect and
    ''' IsValidPart taken from literal User cells. Unlike LoadFromDataRow, IsValidPart keeps
    ''' whatever value the shape stored.
    ''' </summary>
    Public Overrides Sub LoadFromShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape)
        Dim dsh As New DsShape(shpParent)
        Dim n As Int32

        For n = 1 To 6
            IncludeSection(n) = _
                dsh.GetCellBooleanValue(DsCellNames.Actuator.IncludeSection(n))
        Next

        For n = 1 To 7
            CText(n) = dsh.GetCellStringValue(DsCellNames.Actuator.CText(n))
            CLabel(n) = dsh.GetCellStringValue(DsCellNames.Actuator.CLabel(n))
            CGround(n) = dsh.GetCellBooleanValue(DsCellNames.Actuator.CGround(n))
        Next

        For n = 1 To 6
            SLabel(n) = dsh.GetCellStringValue(DsCellNames.Actuator.SLabel(n))
            SNoShow(n) = dsh.GetCellBooleanValue(DsCellNames.Actuator.SNoShow(n))
        Next

        SText(1) = dsh.GetCellStringValue(DsCellNames.Actuator.SText(1))
        SText(2) = dsh.GetCellStringValue(DsCellNames.Actuator.SText(2))

        SConnect = dsh.GetCellBooleanValue("User.SConnect")

        For n = 1 To 3
            VLabel(n) = dsh.GetCellStringValue(DsCellNames.Actuator.VLabel(n))
            VText(n) = dsh.GetCellStringValue(DsCellNames.Actuator.VText(n))
        Next

        For n = 1 To 2
            RLabel(n) = dsh.GetCellStringValue(DsCellNames.Actuator.RLabel(n))
            RShow(n) = dsh.GetCellBooleanValue(DsCellNames.Actuator.RShow(n))
        Next

        IsValidPart = dsh.GetCellBooleanValue("User.IsValidPart")
    End Sub

    ''' <summary>
    ''' Writes each cell that LoadFromShape reads, so saving and then loading gives back the same
    ''' field values.
    ''' </summary>
    Public Overrides Sub SaveToShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape)
        Dim dsh As New DsShape(shpParent)
        Dim n As Int32

        For n = 1 To 6
            dsh.SetCellBooleanValue(DsCellNames.Actuator.IncludeSection(n), IncludeSection(n))
        Next

        For n = 1 To 7
            dsh.SetCellStringValue(DsCellNames.Actuator.CText(n), CText(n))
            dsh.SetCellStringValue(DsCellNames.Actuator.CLabel(n), CLabel(n))
            dsh.SetCellBooleanValue(DsCellNames.Actuator.CGround(n), CGround(n))
        Next

        For n = 1 To 6
            dsh.SetCellStringValue(DsCellNames.Actuator.SLabel(n), SLabel(n))
            dsh.SetCellBooleanValue(DsCellNames.Actuator.SNoShow(n), SNoShow(n))
        Next

        dsh.SetCellStringValue(DsCellNames.Actuator.SText(1), SText(1))
        dsh.SetCellStringValue(DsCellNames.Actuator.SText(2), SText(2))

        dsh.SetCellBooleanValue("User.SConnect", SConnect)

        For n = 1 To 3
            dsh.SetCellStringValue(DsCellNames.Actuator.VLabel(n), VLabel(n))
            dsh.SetCellStringValue(DsCellNames.Actuator.VText(n), VText(n))
        Next

        For n = 1 To 2
            dsh.SetCellStringValue(DsCellNames.Actuator.RLabel(n), RLabel(n))
            dsh.SetCellBooleanValue(DsCellNames.Actuator.RShow(n), RShow(n))
        Next

        dsh.SetCellBooleanValue("User.IsValidPart", IsValidPart)
    End Sub

    Public Overrides Sub DrawShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape)
        Dim dshp As New DsComplexShape(shpParent)
        Dim dblTotalHeight As Double, _
            dblLeft As Double, _
            dblSectionTop As Double, _
            dshp2 As Microsoft.Office.Interop.Visio.Shape, _
            intRowCount As Int32, n As Int32, _
            objDwg As SwVisioDrawingGroupShape

        ' Removes the drawing group left by an earlier draw. When the shape has none yet, as on a
        ' first draw, the lookup throws and the error is ignored.
        Try
            dshp2 = shpParent.Shapes("DrawingGroup")
            dshp2.Delete()
        Catch ex As Exception

        End Try

        'Delete any control rows that may exist.
        intRowCount = shpParent.RowCount(CShort(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionControls)) - 5
        ' Row 5 is deleted repeatedly because each deletion moves the next row up into that index,
        ' so rows 0 to 4 are kept. For example, 8 control rows give 3 deletions. With 5 rows or
        ' fewer the count is zero or negative and nothing is deleted.
        For n = 1 To intRowCount
            shpParent.DeleteRow(CShort(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionControls), _
                5)
        Next

        ' PinX is saved before the resize and drawing and is put back at the end, so the shape
        ' keeps its horizontal position.
        dblLeft = dshp.GetCellDoubleValue("PinX")
        dblTotalHeight = TotalHeight()

        dshp.SetSize(DBL_WIDTH, dblTotalHeight)

        objDwg = SwVisioDrawingGroupShape.CreateDrawingGroupShape(shpParent, _
            New _
            SwVisioDrawingGroupShape.CreateParameters(DBL_WIDTH, _
                dblTotalHeight, 0, 0, "DrawingGroup"))

        ' Y grows upward from the bottom of the group, so the first included section sits at the
        ' top. For example, with sections 1 (5 segments), 2 and 6, the tops are 1.05, 0.55 and
        ' 0.25, and section 6 ends at 0.
        dblSectionTop = dblTotalHeight
        For n = 1 To 6
            If IncludeSection(n) Then
                DrawSection(shpParent, objDwg, n, dblSectionTop)
                dblSectionTop -= SectionHeight(n)
            End If
        Next

        dshp.SetCellDoubleValue("PinX", dblLeft)
    End Sub

    ''' <summary>
    ''' Section 1 shows terminals 1 to 5 at minimum. It grows to 6 or 7 segments when terminal 6 or
    ''' 7 has a label, a text or a ground. Terminal 7 alone decides 7, so a set C7 with empty C6
    ''' still gives 7 segments.
    ''' </summary>
    Private Function SectionOneSegmentCount() As Int32
        If CLabel(7) = String.Empty AndAlso _
                CText(7) = String.Empty AndAlso _
                Not CGround(7) Then
            If CLabel(6) = String.Empty AndAlso _
                    CText(6) = String.Empty AndAlso _
                    Not CGround(6) Then Return 5 Else Return 6
        Else
            Return 7
        End If
    End Function

    ''' <summary>
    ''' Sections 2 to 5 are three segments tall, which is 0.3. Section 6 has a fixed 0.25, and
    ''' section 1 runs from 0.5 to 0.7 depending on its segment count. The Case Else value is not
    ''' reached by the callers here, since they pass only 1 to 6.
    ''' </summary>
    Private Function SectionHeight(ByVal intSection As Int32) As Double
        Select Case intSection
            Case 1
                Return DBL_SECTION_SEGMENTHEIGHT * SectionOneSegmentCount()
            Case 2, 3, 4, 5
                Return DBL_SECTION_SEGMENTHEIGHT * 3
            Case 6
                Return 0.25
            Case Else
                Return 0.3
        End Select
    End Function

    ''' <summary>
    ''' Adds up the heights of the included sections only, so with every section off the result is
    ''' 0. For example, sections 1 (6 segments) and 4 give 0.6 + 0.3 = 0.9.
    ''' </summary>
    Private Function TotalHeight() As Double
        Dim n As Int32, _
            s As Double = 0

        For n = 1 To 6
            If IncludeSection(n) Then s += SectionHeight(n)
        Next

        Return s
    End Function

    ''' <summary>
    ''' Sections 2 and 3 share one routine that tells them apart by intSection. Any number outside 1
    ''' to 6 draws nothing.
    ''' </summary>
    Private Sub DrawSection(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal intSection As Int32, _
            ByVal dblTop As Double)
        Select Case intSection
            Case 1
                DrawSectionOne(shpParent, shpDrawingGroup, dblTop)
            Case 2, 3
                DrawSectionTwoThree(shpParent, shpDrawingGroup, intSection, dblTop)
            Case 4
                DrawSectionFour(shpParent, shpDrawingGroup, dblTop)
            Case 5
                DrawSectionFive(shpParent, shpDrawingGroup, dblTop)
            Case 6
                DrawSectionSix(shpParent, shpDrawingGroup, dblTop)
        End Select
    End Sub

    ''' <summary>
    ''' Draws one horizontal terminal per segment, with its text above the line on the right end and
    ''' its label below it.
    ''' </summary>
    Private Sub DrawSectionOne(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal dblTop As Double)
        Dim intSegments As Int32
        intSegments = SectionOneSegmentCount()

        For n As Int32 = 1 To intSegments
            Dim dblY As Double

            ' Only terminals with a non-blank text are drawn. A terminal with just a label or a
            ' ground flag is skipped here, although it still counts toward the segment count.
            If Not CText(n).Trim = String.Empty Then
                ' Puts the line at the middle of its segment. For example, top 1.05 and n = 2 give
                ' 1.05 - 1.5 * 0.1 = 0.9.
                dblY = dblTop - (n - 0.5) * DBL_SECTION_SEGMENTHEIGHT

                ' A grounded terminal gets a plain line with a ground symbol at its left end.
                ' Every other terminal gets a control handle at that end instead.
                If CGround(n) Then
                    shpDrawingGroup.DrawLine(0, dblY, -DBL_TERMINAL_EXTENT, dblY)
                Else
                    shpDrawingGroup.DrawLineWithControlHandle(0, dblY, -DBL_TERMINAL_EXTENT, dblY, _
                        shpParent, -DBL_TERMINAL_EXTENT, dblY, "0", "1")
                End If

                shpDrawingGroup.DrawText(CText(n), 0, dblY, SwVisioDrawingGroupShape.HorizontalAlignment.Right, SwVisioDrawingGroupShape.VerticalAlignment.Bottom, _
                    4, 2)
                If Not CLabel(n).Trim = String.Empty Then
                    shpDrawingGroup.DrawText(CLabel(n), 0, dblY, SwVisioDrawingGroupShape.HorizontalAlignment.Left, SwVisioDrawingGroupShape.VerticalAlignment.Top, 4, DBL_TERMINALTEXT_MARGINS)
                End If

                If CGround(n) Then
                    shpDrawingGroup.DrawGroundSymbol(-DBL_TERMINAL_EXTENT, dblY, _
                        DBL_GROUND_ASPECT, DBL_SECTION_SEGMENTHEIGHT, DBL_GROUND_PROJECTION_HEIGHT)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws three terminal rows and a switch symbol for section 2 or 3, and can link the two
    ''' switches with vertical lines.
    ''' </summary>
    Private Sub DrawSectionTwoThree(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal intSection As Int32, _
            ByVal dblTop As Double)
        With shpDrawingGroup
            For n As Int32 = 1 To 3
                ' The IIf offset of 3 moves section 3 onto terminal indexes 4 to 6, while section
                ' 2 uses 1 to 3. A terminal flagged as hidden gets neither a line nor a label.
                If Not SNoShow(n + Types.SwInteger.IIf(intSection = 3, 3, 0)) Then
                    Dim dblY As Double, strText As String

                    dblY = dblTop - (n - 0.5) * DBL_SECTION_SEGMENTHEIGHT

                    shpDrawingGroup.DrawLineWithControlHandle(0, dblY, _
                        -DBL_TERMINAL_EXTENT, dblY, shpParent, _
                        -DBL_TERMINAL_EXTENT, dblY, "0", "1")

                    strText = SLabel(n + Types.SwInteger.IIf(intSection = 3, 3, 0)).Trim
                    If Not strText = String.Empty Then
                        shpDrawingGroup.DrawText(strText, 0, dblY, _
                            SwVisioDrawingGroupShape.HorizontalAlignment.Left, _
                            SwVisioDrawingGroupShape.VerticalAlignment.Top, _
                            4, 1)
                    End If
                End If
            Next

            ' The switch sits DBL_SWITCH_INDENT from the left edge and
            ' DBL_GROUND_PROJECTION_HEIGHT above the section's bottom. Its width and height are
            ' both DBL_SWITCH_WIDTH.
            Dim drssp As New SwVisioDrawingGroupShape.DrawSwitchSymbolParameters( _
                DBL_SWITCH_INDENT, _
                dblTop - SectionHeight(intSection) + DBL_GROUND_PROJECTION_HEIGHT, _
                DBL_SWITCH_WIDTH, _
                DBL_SWITCH_WIDTH)

            drssp.ShowConnectA = True
            ' Hiding terminal 2 or 5 sets ExtentA to zero, and hiding 3 or 6 sets ExtentB to zero.
            ' Hiding terminal 1 or 4 sets both ExtentHeight and ExtentWidth to zero.
            drssp.ExtentA = Types.SwDouble.IIf(SNoShow(Types.SwInteger.IIf(intSection = 2, 2, 5)), _
                0, DBL_SWITCH_WIDTH)
            drssp.ExtentB = Types.SwDouble.IIf(SNoShow(Types.SwInteger.IIf(intSection = 2, 3, 6)), _
                0, DBL_SWITCH_WIDTH)
            drssp.ExtentHeight = Types.SwDouble.IIf(SNoShow(Types.SwInteger.IIf(intSection = 2, 1, 4)), _
                0, DBL_SWITCH_WIDTH * 1.5)
            drssp.ExtentWidth = Types.SwDouble.IIf(SNoShow(Types.SwInteger.IIf(intSection = 2, 1, 4)), _
                0, DBL_POTENTIOMETER_WIDTH)
            drssp.SwitchTerminalRadius = 0.015
            drssp.LabelA = "NC"
            drssp.LabelB = "NO"
            ' intSection - 1 maps section 2 to SText(1) and section 3 to SText(2).
            drssp.LabelC = SText(intSection - 1)
            drssp.FontSizeAB = 3
            drssp.FontSizeC = 4
            drssp.LabelMarginAB = 0

            shpDrawingGroup.DrawSwitchSymbol(drssp)
            ' Section 2's line runs down to its own bottom, and section 3's line runs up to its
            ' own top. When both sections are included they are stacked next to each other, so the
            ' two lines meet at the same y. For example, a section 2 top of 0.9 puts section 3's
            ' top at 0.6, which is section 2's bottom.
            If SConnect Then
                If intSection = 2 Then
                    shpDrawingGroup.DrawLine( _
                        drssp.PinX + drssp.Width, _
                        drssp.PinY + (drssp.Height / 2) - drssp.SwitchTerminalRadius, _
                        drssp.PinX + drssp.Width, _
                        dblTop - SectionHeight(intSection))
                ElseIf intSection = 3 Then
                    shpDrawingGroup.DrawLine( _
                        drssp.PinX + drssp.Width, _
                        drssp.PinY + (drssp.Height / 2) + drssp.SwitchTerminalRadius, _
                        drssp.PinX + drssp.Width, _
                        dblTop)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Draws three terminal rows labeled from VLabel and a potentiometer symbol labeled from VText.
    ''' Unlike the switch sections, no terminal here can be hidden.
    ''' </summary>
    Private Sub DrawSectionFour(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal dblTop As Double)
        With shpDrawingGroup
            For n As Int32 = 1 To 3
                Dim dblY As Double

                dblY = dblTop - (n - 0.5) * DBL_SECTION_SEGMENTHEIGHT

                shpDrawingGroup.DrawLineWithControlHandle(0, dblY, _
                    -DBL_TERMINAL_EXTENT, dblY, shpParent, _
                    -DBL_TERMINAL_EXTENT, dblY, "0", "1")

                Dim strText As String

                strText = VLabel(n).Trim
                If Not strText = String.Empty Then
                    shpDrawingGroup.DrawText(strText, 0, dblY, _
                        SwVisioDrawingGroupShape.HorizontalAlignment.Left, _
                        SwVisioDrawingGroupShape.VerticalAlignment.Top, _
                        4, 1)
                End If
            Next

            ' The potentiometer sits at the left edge of the section, DBL_GROUND_PROJECTION_HEIGHT
            ' above its bottom, and is DBL_POTENTIOMETER_WIDTH square.
            Dim drspsp As New SwVisioDrawingGroupShape.DrawPotentiometerSymbolParameters( _
                0, _
                dblTop - SectionHeight(4) + DBL_GROUND_PROJECTION_HEIGHT, _
                DBL_POTENTIOMETER_WIDTH, DBL_POTENTIOMETER_WIDTH)
            drspsp.LabelA = VText(1)
            drspsp.LabelB = VText(2)
            drspsp.LabelC = VText(3)
            drspsp.FontSize = 4
            drspsp.EndArrowSize = 1
            drspsp.ShowCommonTerminal = True

            shpDrawingGroup.DrawPotentiometerSymbol(drspsp)
        End With
    End Sub

    ''' <summary>
    ''' Draws up to two dial circles side by side at fixed x positions. RShow(1) and RShow(2) switch
    ''' each one on independently, so this section can be included and still draw nothing.
    ''' </summary>
    Private Sub DrawSectionFive(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal dblTop As Double)
        Dim dblY As Double, _
            dblX As Double, _
            dblRadius As Double, _
            dblAngle As Double, _
            ptf1 As PointF, _
            ptf2 As PointF

        ' Both circles are centered vertically in the section. For example, a top of 0.3 gives a
        ' center y of 0.15.
        dblY = dblTop - SectionHeight(5) / 2
        dblRadius = 0.078

        If RShow(1) Then
            dblX = 0.22100000000000003
            shpDrawingGroup.DrawCircle(dblX, dblY, dblRadius, False)
            dblAngle = 40
            ' The arrow's ends are 180 degrees apart on the circle, so it passes through the
            ' center as a pointer at dblAngle.
            ptf1 = Types.SwMath.PointOnACircle(dblX, dblY, dblRadius, dblAngle + 180)
            ptf2 = Types.SwMath.PointOnACircle(dblX, dblY, dblRadius, dblAngle)
            shpDrawingGroup.DrawArrow(ptf1.X, ptf1.Y, ptf2.X, ptf2.Y, 1)
            shpDrawingGroup.DrawTextOnCircle(RLabel(1), dblX, dblY, dblRadius, -45, 4, 1)
            shpDrawingGroup.DrawTextOnCircle(RLabel(2), dblX, dblY, dblRadius, 45, 4, 1)
        End If

        If RShow(2) Then
            ' The six scale labels are placed from index 0 to 5, so "1" lands at angle 0 and "0"
            ' at angle 180.
            Dim strLabels() As String = {"1", ".8", ".6", ".4", ".2", "0"}

            dblX = 0.46799999999999997
            shpDrawingGroup.DrawCircle(dblX, dblY, dblRadius, False)
            dblAngle = 135
            ptf1 = Types.SwMath.PointOnACircle(dblX, dblY, dblRadius, dblAngle + 180)
            ptf2 = Types.SwMath.PointOnACircle(dblX, dblY, dblRadius, dblAngle)
            shpDrawingGroup.DrawArrow(ptf1.X, ptf1.Y, ptf2.X, ptf2.Y, 1)

            For n As Int32 = 0 To 5
                ' Steps of 36 degrees spread the six labels evenly over 0 to 180, that is 0, 36,
                ' 72, 108, 144 and 180.
                dblAngle = n * 36
                shpDrawingGroup.DrawTextOnCircle(strLabels(n), dblX, dblY, dblRadius, dblAngle, 4, 0)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Draws a single slider switch labeled A and B. Its height is 0.7 of the section's 0.25, which
    ''' is 0.175, and its width is that height times the fixed ratio.
    ''' </summary>
    Private Sub DrawSectionSix(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal dblTop As Double)
        With shpDrawingGroup
            Dim drss As New SwVisioDrawingGroupShape.DrawSliderSwtichSymbolParameters()
            drss.Height = SectionHeight(6) * DBL_SLIDERSWITCH_HEIGHTRATIO
            drss.Width = drss.Height * 0.45454545454545453
            drss.PinX = 0.169 - (drss.Width / 2)
            ' PinY does not use dblTop, only fixed figures: 0.25 * 0.3 / 2 = 0.0375. Section 6 is
            ' always the last section stacked, so it always spans y 0 to 0.25, and this point
            ' falls inside it.
            drss.PinY = SectionHeight(6) * (DBL_SECTION_SEGMENTHEIGHT * 3) / 2
            drss.LabelA = "A"
            drss.LabelB = "B"
            drss.FontSize = 4

            shpDrawingGroup.DrawSliderSwitchSymbol(drss)
        End With
    End Sub
End Class
