' Wraps a Visio group shape and draws schematic and instrument symbols into it.
' CreateDrawingGroupShape builds the group around a hidden-outline rectangle, names it, adds one
' inner rectangle (GraphicsShape) and locks the group. The path, line and circle methods then add
' geometry sections to GraphicsShape. DrawMoveTo or DrawLine opens a section, and DrawLineTo or
' DrawArcTo append rows to it through the shared LastGeometrySection and NextVertex fields, so the
' symbol routines always issue them in that order. Text labels and arrows are added as separate
' shapes inside the group rather than as geometry, each positioned from the point it is given.
Imports Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio
Imports Aldenor.Office

Namespace Aldenor.Office
Public Class SwVisioDrawingGroupShape
    Inherits SwVisioShape

#Region " Properties and Member Variables "

    ''' <summary>
    ''' Set once by CreateDrawingGroupShape. Every geometry-drawing method writes into this shape,
    ''' so it must not be Nothing when they run.
    ''' </summary>
    Public GraphicsShape As Visio.Shape            ' Visio shape that holds the lines and circles drawing
    ''' <summary>
    ''' Applied only to GraphicsShape's LineColor cell when it is created, so text shapes and arrows
    ''' drawn later do not pick it up. An empty value leaves LineColor untouched.
    ''' </summary>
    Public LineColorFormula As String

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Private, so instances come only from CreateDrawingGroupShape, which passes the finished
    ''' group shape as the wrapped shape.
    ''' </summary>
    Private Sub New(visExistingDrawingGroupShape As Visio.Shape, Optional strLineColorFormula As String = "")
        MyBase.New(visExistingDrawingGroupShape)
        LineColorFormula = strLineColorFormula
    End Sub

#End Region

#Region " Shared Methods for Creating Drawing Group Shapes "

    ''' <summary>
    ''' Chooses which point of a text shape's box sits on the PinX passed to DrawText: Left puts the
    ''' box's left edge there, so the text extends to the right of the point.
    ''' </summary>
    Public Enum HorizontalAlignment
        Left
        Right
        Center
    End Enum

    ''' <summary>
    ''' Middle is an alias with the same value as Center, so the Center case in DrawTextByFormula
    ''' also handles Middle.
    ''' </summary>
    Public Enum VerticalAlignment
        Top
        Bottom
        Center
        Middle = Center
    End Enum

    ''' <summary>
    ''' Describes the group to create. The default size of 1.725 by 0.15 applies only when the
    ''' parameterless constructor or field defaults are used.
    ''' </summary>
    Public Class CreateParameters
        Public Name As String
        Public Width As Double = 1.725
        Public Height As Double = 0.15
        Public PinX As Double
        Public PinY As Double
        ''' <summary>
        ''' Copied into the new instance's LineColorFormula and later applied to GraphicsShape.
        ''' </summary>
        Public LineColorFormula As String

        Public Sub New()
        End Sub

        Public Sub New(dblWidth As Double, dblHeight As Double)
            Width = dblWidth
            Height = dblHeight
        End Sub

        ''' <summary>
        ''' Chains to the width and height constructor before setting pin and name, so all four
        ''' geometry fields are filled.
        ''' </summary>
        Public Sub New(dblWidth As Double, dblHeight As Double, dblPinX As Double, dblPinY As Double, Optional strName As String = "SwVisioDrawingGroupShape")
            MyClass.New(dblWidth, dblHeight)
            PinX = dblPinX
            PinY = dblPinY
            Name = strName
        End Sub
    End Class

    ''' <summary>
    ''' Returns a locked group positioned by its bottom-left corner at params.PinX and params.PinY
    ''' in shpParent's coordinates, with GraphicsShape already added inside it.
    ''' </summary>
    Public Shared Function CreateDrawingGroupShape(shpParent As Visio.Shape, params as CreateParameters) As SwVisioDrawingGroupShape
        Dim shp As Visio.Shape              ' Later holds the final group shape

        ' Visio needs to retry after an error when creating a drawing group shape
        Dim boolTriedOnErrorResumeNext As Boolean
        ' Each pass draws a fresh rectangle, and Group is tried at most twice. A rectangle that
        ' fails to group is deleted, and a second failure passes the error on to the caller.
        Do
            ' The rectangle is drawn at the parent's origin with the requested size. The pin cells
            ' set below move it, and with LocPinX and LocPinY at 0 the pin is the rectangle's
            ' bottom-left corner.
            shp = shpParent.DrawRectangle(0, 0, params.Width, params.Height)
            SetCellDoubleValue(shp, "LocPinX", 0)
            SetCellDoubleValue(shp, "LocPinY", 0)
            SetCellDoubleValue(shp, "PinX", params.PinX)
            SetCellDoubleValue(shp, "PinY", params.PinY)
            ' Turning off fill and line keeps the rectangle invisible while NoShow stays FALSE, so
            ' the geometry still counts toward the shape's extent.
            shp.CellsSRC(VisSectionIndices.visSectionFirstComponent, VisRowIndices.visRowComponent, VisCellIndices.visCompNoFill).Formula = "=TRUE"
            shp.CellsSRC(VisSectionIndices.visSectionFirstComponent, VisRowIndices.visRowComponent, VisCellIndices.visCompNoLine).Formula = "=TRUE"
            shp.CellsSRC(VisSectionIndices.visSectionFirstComponent, VisRowIndices.visRowComponent, VisCellIndices.visCompNoShow).Formula = "=FALSE"

            Try
                ' Group returns the new group, which replaces the rectangle in shp. From here on
                ' shp is the group, and the rectangle becomes its member.
                shp = shp.Group()
                Exit Do
            Catch ex As Exception
                ' The ungrouped rectangle is removed before the retry, so a failed pass leaves no
                ' stray shape on the parent.
                shp.Delete()
                If Not boolTriedOnErrorResumeNext Then
                    boolTriedOnErrorResumeNext = True
                Else
                    Throw
                End If
            End Try
        Loop

        ' The wrapper is built around the group, not the rectangle, so Shape, Width and Height
        ' used by the drawing methods refer to the group.
        Dim swShape As New SwVisioDrawingGroupShape(shp, params.LineColorFormula)

        ' In VB a Nothing string compares equal to String.Empty, so a Name left unset by the
        ' parameterless constructor leaves Visio's default name in place.
        If params.Name <> String.Empty Then shp.Name = params.Name

        ' Must run before LockDown so the graphics rectangle can still be added to the group.
        swShape.GraphicsShape = swShape.AddGraphicsShape()

        swShape.LockDown(True)
        Return swShape
    End Function

    ''' <summary>
    ''' Draws a rectangle the same size as this wrapper inside the group and pins its bottom-left
    ''' corner to the group's local origin. Coordinates passed to the drawing methods are therefore
    ''' measured from the group's bottom-left corner.
    ''' </summary>
    Private Function AddGraphicsShape() As Visio.Shape
        Dim swGraphicsShape As New SwVisioShape(Shape.DrawRectangle(0, 0, Width, Height))
        swGraphicsShape.LocPinX = 0
        swGraphicsShape.LocPinY = 0
        swGraphicsShape.PinX = 0
        swGraphicsShape.PinY = 0
        swGraphicsShape.Shape.CellsSRC(VisSectionIndices.visSectionFirstComponent, VisRowIndices.visRowComponent, VisCellIndices.visCompNoFill).Formula = "=TRUE"
        swGraphicsShape.Shape.CellsSRC(VisSectionIndices.visSectionFirstComponent, VisRowIndices.visRowComponent, VisCellIndices.visCompNoLine).Formula = "=TRUE"
        swGraphicsShape.Shape.CellsSRC(VisSectionIndices.visSectionFirstComponent, VisRowIndices.visRowComponent, VisCellIndices.visCompNoShow).Formula = "=FALSE"
        ' Only a non-empty formula is written, so the rectangle otherwise keeps whatever line
        ' colour it was drawn with.
        If LineColorFormula <> String.Empty Then swGraphicsShape.SetCellFormula("LineColor", LineColorFormula)
        Return swGraphicsShape.Shape
    End Function

#End Region

#Region " Drawing Methods "

    ''' <summary>
    ''' Index of the geometry section that DrawLineTo and DrawArcTo append to. It is set by
    ''' DrawMoveTo, DrawLine and DrawCircle.
    ''' </summary>
    Private LastGeometrySection As Int16
    ''' <summary>
    ''' Row number the next DrawLineTo or DrawArcTo writes, incremented after each one. It starts at
    ''' 1 after DrawMoveTo and at 2 after DrawLine, because the line's end already occupies row 1.
    ''' </summary>
    Private NextVertex As Int16

    Public Sub DrawMoveTo(dblX As Double, dblY As Double)
        ' Opens a new section starting at the point, so any previous path is left as it was and
        ' later LineTo calls build from here.
        LastGeometrySection = CreateGeometrySection(GraphicsShape, dblX, dblY)
        NextVertex = 1
    End Sub

    Public Sub DrawLine(dblX1 As Double, dblY1 As Double, dblX2 As Double, dblY2 As Double)
        ' Because NextVertex becomes 2, a DrawLineTo right after this continues from the line's
        ' end point. DrawPotentiometerSymbol uses that to draw an L-shaped path.
        LastGeometrySection = CreateGeometrySectionWithLine(GraphicsShape, dblX1, dblY1, dblX2, dblY2)
        NextVertex = 2
    End Sub

    ''' <summary>
    ''' Adds a control handle to shpToAddControlTo and draws a line in GraphicsShape whose end point
    ''' is a ShapeSheet formula tied to that handle, so moving the handle moves the line's end.
    ''' LastGeometrySection and NextVertex are not changed, so a following DrawLineTo continues
    ''' whatever path was open before.
    ''' </summary>
    Public Sub DrawLineWithControlHandle(dblX1 As Double, dblY1 As Double, dblX2 As Double, dblY2 As Double, shpToAddControlTo As Visio.Shape, dblControlX2 As Double, dblControlY2 As Double, strXBehaviorFormula As String, strYBehaviorFormula As String)
        ' Go to the central top-level shape and draw a curve with a control handle in it
        Dim intRow As Integer = shpToAddControlTo.RowCount(VisSectionIndices.visSectionControls)
        ' The row count taken before CreateControlRow runs is used to build the behaviour address
        ' names passed to it.
        Dim strXBehaviorAddressArg As String = "Controls.X" & intRow.ToString()
        Dim strYBehaviorAddressArg As String = "Controls.Y" & intRow.ToString()
        Dim intControlRow As Integer = CreateControlRow(shpToAddControlTo, dblControlX2.ToString(), dblControlY2.ToString(), strXBehaviorAddressArg, strYBehaviorAddressArg, strXBehaviorFormula, strYBehaviorFormula)

        '                x1, y1
        '                   \
        '          cx2, cy2-->o
        '                      \
        '             x2, y2    \
        '

        ' The fixed points that reside on the graphical shape
        Dim strNameID = shpToAddControlTo.NameID
        ' The end X is the handle's X minus the fixed offset between handle and intended end
        ' point. For example, with dblControlX2 = 1.0 and dblX2 = 0.8 the formula subtracts (0.2),
        ' so the end stays 0.2 left of the handle. When the handle is placed at the end point, as
        ' both wrappers below do, the offset is 0.
        Dim strToAddX1 As String = strNameID & "!Controls.X" & (intControlRow + 1).ToString() & " - (" & (dblControlX2 - dblX2).ToString() & ")"
        Dim strToAddY1 As String = strNameID & "!Controls.Y" & (intControlRow + 1).ToString() & " - (" & (dblControlY2 - dblY2).ToString() & ")"

        ' A new section starting at the fixed first point, with the formula-driven end written as
        ' row 1.
        Dim intLastGeometrySection As Int16 = GeometryAddSection(GraphicsShape, dblX1, dblY1)
        Dim intVertex = GeometryAddLineTo(GraphicsShape, intLastGeometrySection, 1, strToAddX1, strToAddY1)
    End Sub

    Public Sub DrawLineWithControlHandleHorizontal(dblX1 As Double, dblY1 As Double, dblX2 As Double, dblY2 As Double, shpToAddControlTo As Visio.Shape)
        ' Places the handle exactly on the end point with behaviour values "0" for X and "1" for
        ' Y. The vertical variant swaps these two values.
        DrawLineWithControlHandle(dblX1, dblY1, dblX2, dblY2, shpToAddControlTo, dblX2, dblY2, "0", "1")
    End Sub

    Public Sub DrawLineWithControlHandleVertical(dblX1 As Double, dblY1 As Double, dblX2 As Double, dblY2 As Double, shpToAddControlTo As Visio.Shape)
        DrawLineWithControlHandle(dblX1, dblY1, dblX2, dblY2, shpToAddControlTo, dblX2, dblY2, "1", "0")
    End Sub


    ''' <summary>
    ''' Relies on an earlier DrawMoveTo or DrawLine on this instance to have set the section and
    ''' row; it appends to whichever section that was.
    ''' </summary>
    Public Sub DrawLineTo(dblX As Double, dblY As Double)
        GeometryAddLineTo(GraphicsShape, LastGeometrySection, NextVertex, dblX, dblY)
        NextVertex += 1
    End Sub

    ''' <summary>
    ''' Same section and row rules as DrawLineTo. The radius argument is passed through with its
    ''' sign, and the duct averaging symbol alternates that sign between consecutive arcs.
    ''' </summary>
    Public Sub DrawArcTo(dblX As Double, dblY As Double, dblRadius As Double)
        GeometryAddArcTo(GraphicsShape, LastGeometrySection, NextVertex, dblX, dblY, dblRadius)
        NextVertex += 1
    End Sub

    ''' <summary>
    ''' Traces the corners in the order (x1,y1), (x1,y2), (x2,y2), (x2,y1) and back to the start,
    ''' giving a closed four-row path in one section.
    ''' </summary>
    Public Sub DrawRectangle(dblX1 As Double, dblY1 As Double, dblX2 As Double, dblY2 As Double)
        DrawMoveTo(dblX1, dblY1)
        DrawLineTo(dblX1, dblY2)
        DrawLineTo(dblX2, dblY2)
        DrawLineTo(dblX2, dblY1)
        DrawLineTo(dblX1, dblY1)
    End Sub

    Public Sub DrawCircle(dblCX As Double, dblCY As Double, dblRadius As Double, Optional boolFill As Boolean = False)
        ' Updates LastGeometrySection but not NextVertex, so callers start a new path with
        ' DrawMoveTo or DrawLine after a circle, as DrawOutsideAirSymbol does.
        LastGeometrySection = CreateGeometrySectionWithCircle(GraphicsShape, dblCX, dblCY, dblRadius, boolFill)
    End Sub

    ''' <summary>
    ''' Draws a lead left by dblProjectionWidth, then down by dblProjectionHeight, then three bars
    ''' centred under the lead of widths 2a, about 1.33a and about 0.67a, spaced a/3 apart. For
    ''' example, aspect 0.06 gives bars about 0.12, 0.08 and 0.04 wide, 0.02 apart. Each piece is
    ''' its own section.
    ''' </summary>
    Public Sub DrawGroundSymbol(dblX As Double, dblY As Double, dblAspect As Double, dblProjectionWidth As Double, dblProjectionHeight As Double)
        DrawLine(dblX, dblY, dblX - dblProjectionWidth, dblY)
        ' The running point is moved after each segment so the next segment starts where the last
        ' one ended.
        dblX -= dblProjectionWidth
        DrawLine(dblX, dblY, dblX, dblY - dblProjectionHeight)
        dblY -= dblProjectionHeight
        DrawLine(dblX - dblAspect, dblY, dblX + dblAspect, dblY)
        dblY -= dblAspect / 3
        DrawLine(dblX - dblAspect * 0.666, dblY, dblX + dblAspect * 0.666, dblY)
        dblY -= dblAspect / 3
        DrawLine(dblX - dblAspect * 0.333, dblY, dblX + dblAspect * 0.333, dblY)
    End Sub

    ''' <summary>
    ''' Terminal A sits at (PinX, PinY + Height), B at (PinX, PinY) and the common terminal C at
    ''' (PinX + Width, PinY + Height / 2). The Extent fields are lead lengths, and a lead is drawn
    ''' only when its value is above 0.
    ''' </summary>
    Public Class DrawSwitchSymbolParameters
        Public PinX As Double
        Public PinY As Double
        Public Width As Double
        Public Height As Double
        Public LabelA As String
        Public LabelB As String
        Public LabelC As String
        Public FontSizeAB As Integer = 6
        Public FontSizeC As Integer = 6
        Public LabelMarginAB As Integer = 2
        Public ShowConnectA As Boolean
        Public ShowConnectB As Boolean
        Public ExtentA As Double
        Public ExtentB As Double
        Public ExtentHeight As Double
        Public ExtentWidth As Double
        Public SwitchTerminalRadius As Double = 0.02
        Public Sub New(dblPinX As Double, dblPinY As Double, dblWidth As Double, dblHeight As Double)
            Width = dblWidth
            Height = dblHeight
            PinX = dblPinX
            PinY = dblPinY
        End Sub
    End Class

    ''' <summary>
    ''' Lines are drawn first and the filled terminal circles last, so leads that stop at a circle's
    ''' edge meet it cleanly. Labels are separate text shapes placed last.
    ''' </summary>
    Public Sub DrawSwitchSymbol(params As DrawSwitchSymbolParameters)
        If params.ExtentA > 0 Then
            ' The lead starts at the left edge of terminal A's circle (PinX minus the radius) and
            ' runs left to PinX - ExtentA.
            DrawLine(params.PinX - params.SwitchTerminalRadius, params.PinY + params.Height, params.PinX - params.ExtentA, params.PinY + params.Height)
        End If

        If params.ExtentB > 0 Then
            DrawLine(params.PinX - params.SwitchTerminalRadius, params.PinY, params.PinX - params.ExtentB, params.PinY)
        End If

        If params.ShowConnectA Then
            ' The blade runs from just below terminal A toward C, stopping one radius short of C's
            ' centre in X.
            DrawLine(params.PinX, params.PinY + params.Height - params.SwitchTerminalRadius, params.PinX + params.Width - params.SwitchTerminalRadius, params.PinY + params.Height / 2)
        End If

        If params.ShowConnectB Then
            DrawLine(params.PinX, params.PinY + params.SwitchTerminalRadius, params.PinX + params.Width - params.SwitchTerminalRadius, params.PinY + params.Height / 2)
        End If

        If params.ExtentHeight > 0 Then
            ' A vertical lead rising from the top of terminal C by ExtentHeight.
            DrawLine(params.PinX + params.Width, params.PinY + params.Height / 2 + params.SwitchTerminalRadius, params.PinX + params.Width, params.PinY + params.Height / 2 + params.ExtentHeight)
        End If

        If params.ExtentWidth > 0 Then
            ' A horizontal lead drawn at the height reached by the ExtentHeight lead and running
            ' left by ExtentWidth. With ExtentHeight at 0 it is drawn at C's height instead.
            DrawLine(params.PinX + params.Width, params.PinY + params.Height / 2 + params.ExtentHeight, params.PinX + params.Width - params.ExtentWidth, params.PinY + params.Height / 2 + params.ExtentHeight)
        End If

        DrawCircle(params.PinX, params.PinY, params.SwitchTerminalRadius, True)
        DrawCircle(params.PinX, params.PinY + params.Height, params.SwitchTerminalRadius, True)
        DrawCircle(params.PinX + params.Width, params.PinY + params.Height / 2, params.SwitchTerminalRadius, True)

        If params.LabelA <> "" Then
            ' Bottom alignment at one radius above A's centre places the label just above terminal
            ' A.
            DrawText(params.LabelA, params.PinX, params.PinY + params.Height + params.SwitchTerminalRadius, HorizontalAlignment.Center, VerticalAlignment.Bottom, params.FontSizeAB, params.LabelMarginAB)
        End If

        If params.LabelB <> "" Then
            DrawText(params.LabelB, params.PinX, params.PinY + params.SwitchTerminalRadius, HorizontalAlignment.Center, VerticalAlignment.Bottom, params.FontSizeAB, params.LabelMarginAB)
        End If

        If params.LabelC <> "" Then
            ' Left alignment one radius right of C starts the label beside the common terminal,
            ' with a fixed margin of 2.
            DrawText(params.LabelC, params.PinX + params.Width + params.SwitchTerminalRadius, params.PinY + params.Height / 2, HorizontalAlignment.Left, VerticalAlignment.Center, params.FontSizeC, 2)
        End If
    End Sub

    ''' <summary>
    ''' Draws a zigzag of intCycles cycles rising from (dblX, dblY) over dblHeight. Each cycle goes
    ''' right at 1/4, left at 3/4 and back to centre at 4/4 of its height. For example, a height of
    ''' 0.6 with 6 cycles gives a step of 0.025 and a cycle height of 0.1. With 0 cycles the loop
    ''' does not run, so only the move-to section is opened.
    ''' </summary>
    Public Sub DrawResistorVerticalSymbol(dblX As Double, dblY As Double, dblHeight As Double, dblAmplitude As Double, intCycles As Integer)
        Dim dblYDelta As Double = dblHeight / intCycles / 4
        DrawMoveTo(dblX, dblY)
        For i As Integer = 1 To intCycles
            DrawLineTo(dblX + dblAmplitude, dblY + dblYDelta)
            DrawLineTo(dblX - dblAmplitude, dblY + dblYDelta * 3)
            DrawLineTo(dblX, dblY + dblYDelta * 4)
            ' Moves the base up by one full cycle so the next cycle starts where this one ended on
            ' the centre line.
            dblY += dblYDelta * 4
        Next
    End Sub

    ''' <summary>
    ''' The horizontal twin of the vertical resistor: the zigzag advances along X and swings
    ''' ±dblAmplitude in Y.
    ''' </summary>
    Public Sub DrawResistorHorizontalSymbol(dblX As Double, dblY As Double, dblWidth As Double, dblAmplitude As Double, intCycles As Integer)
        Dim dblXDelta As Double = dblWidth / intCycles / 4
        DrawMoveTo(dblX, dblY)
        For i As Integer = 1 To intCycles
            DrawLineTo(dblX + dblXDelta, dblY + dblAmplitude)
            DrawLineTo(dblX + dblXDelta * 3, dblY - dblAmplitude)
            DrawLineTo(dblX + dblXDelta * 4, dblY)
            dblX += dblXDelta * 4
        Next
    End Sub

    Public Class DrawPotentiometerSymbolParameters
        Public PinX As Double
        Public PinY As Double
        Public Width As Double
        Public Height As Double
        Public LabelA As String
        Public LabelB As String
        Public LabelC As String
        Public FontSize As Integer = 6
        Public EndArrowSize As Integer = 2
        Public ShowCommonTerminal As Boolean
        Public Sub New(dblPinX As Double, dblPinY As Double, dblWidth As Double, dblHeight As Double)
            Width = dblWidth
            Height = dblHeight
            PinX = dblPinX
            PinY = dblPinY
        End Sub
    End Class

    ''' <summary>
    ''' Draws a bracket of two L-shaped leads at the right edge: the top lead runs down to 80% of
    ''' the height and the bottom lead comes up to 20%. A six-cycle zigzag fills the 60% between
    ''' them.
    ''' </summary>
    Public Sub DrawPotentiometerSymbol(params As DrawPotentiometerSymbolParameters)
        DrawLine(params.PinX, params.PinY + params.Height, params.PinX + params.Width, params.PinY + params.Height)

        ' Continues the section opened by the previous DrawLine, running from its end point down
        ' the right edge.
        DrawLineTo(params.PinX + params.Width, params.PinY + params.Height * 0.8)

        DrawLine(params.PinX + params.Width, params.PinY + params.Height * 0.2, params.PinX + params.Width, params.PinY)
        ' Continues from (PinX + Width, PinY) back left to PinX, forming the bottom lead.
        DrawLineTo(params.PinX, params.PinY)

        ' Where we start drawing the resistor ribbon
        DrawResistorVerticalSymbol(params.PinX + params.Width, params.PinY + params.Height * 0.2, params.Height * 0.6, params.Height * 0.075, 6)

        If params.ShowCommonTerminal Then
            ' The wiper arrow stops 0.08 × Height short of the right edge. The zigzag swings 0.075
            ' × Height, so the tip lands just outside its leftmost reach; with Height 1 the tip is
            ' at Width - 0.08 and the zigzag reaches Width - 0.075.
            DrawArrow(params.PinX, params.PinY + params.Height * 0.5, params.PinX + params.Width - params.Height * 0.08, params.PinY + params.Height * 0.5, params.EndArrowSize)
        End If

        If params.LabelA <> "" Then
            DrawText(params.LabelA, params.PinX + params.Width, params.PinY + params.Height, HorizontalAlignment.Left, VerticalAlignment.Center, params.FontSize, 2)
        End If

        If params.LabelB <> "" Then
            DrawText(params.LabelB, params.PinX + params.Width, params.PinY, HorizontalAlignment.Left, VerticalAlignment.Center, params.FontSize, 2)
        End If

        If params.LabelC <> "" Then
            DrawText(params.LabelC, params.PinX + params.Width, params.PinY + params.Height * 0.5, HorizontalAlignment.Left, VerticalAlignment.Center, params.FontSize, 2)
        End If
    End Sub

    Public Class DrawSliderSwtichSymbolParameters
        Public PinX As Double
        Public PinY As Double
        Public Width As Double
        Public Height As Double
        Public LabelA As String
        Public LabelB As String
        Public FontSize As Integer = 6
        Public Sub New()
        End Sub
        Public Sub New(dblPinX As Double, dblPinY As Double, dblWidth As Double, dblHeight As Double, Optional strLabelA As String = "", Optional strLabelB As String = "")
            Width = dblWidth
            Height = dblHeight
            PinX = dblPinX
            PinY = dblPinY
            LabelA = strLabelA
            LabelB = strLabelB
        End Sub
    End Class

    ''' <summary>
    ''' Ridges are drawn at 2, 4, 6, 16, 18 and 20 twenty-seconds of the height, leaving a gap
    ''' around the centre for the knob circle of radius 3/22. For example, with Height 0.22 the
    ''' ridges are at 0.02 to 0.06 and 0.16 to 0.20, and the circle spans 0.08 to 0.14.
    ''' </summary>
    Public Sub DrawSliderSwitchSymbol(params As DrawSliderSwtichSymbolParameters)
        DrawRectangle(params.PinX, params.PinY, params.PinX + params.Width, params.PinY + params.Height)
        ' dblX2 is the left end (20% of the width) and dblX1 the right end (80%), so each ridge
        ' runs left to right.
        Dim dblX2 As Double = params.PinX + params.Width * 0.2
        Dim dblX1 As Double = params.PinX + params.Width * 0.8
        Dim dblY As Double

        dblY = params.PinY + params.Height * 2 / 22
        DrawLine(dblX2, dblY, dblX1, dblY)

        dblY = params.PinY + params.Height * 4 / 22
        DrawLine(dblX2, dblY, dblX1, dblY)

        dblY = params.PinY + params.Height * 6 / 22
        DrawLine(dblX2, dblY, dblX1, dblY)

        dblY = params.PinY + params.Height * 16 / 22
        DrawLine(dblX2, dblY, dblX1, dblY)

        dblY = params.PinY + params.Height * 18 / 22
        DrawLine(dblX2, dblY, dblX1, dblY)

        dblY = params.PinY + params.Height * 20 / 22
        DrawLine(dblX2, dblY, dblX1, dblY)

        Dim dblC1 As Double = params.PinX + params.Width / 2
        Dim dblC2 As Double = params.PinY + params.Height / 2
        Dim dblRadius As Double = params.Height * (3 / 22)
        DrawCircle(dblC1, dblC2, dblRadius)

        If params.LabelA <> "" Then
            ' Both labels are left-aligned at the right edge, LabelA level with the top and LabelB
            ' level with the bottom.
            DrawText(params.LabelA, params.PinX + params.Width, params.PinY + params.Height, HorizontalAlignment.Left, VerticalAlignment.Center, params.FontSize, 2)
        End If

        If params.LabelB <> "" Then
            DrawText(params.LabelB, params.PinX + params.Width, params.PinY, HorizontalAlignment.Left, VerticalAlignment.Center, params.FontSize, 2)
        End If
    End Sub

    Public Class DrawHorizontalSliderSwitchSymbolParameters
        Public PinX As Double
        Public PinY As Double
        Public Width As Double
        Public Height As Double
        Public LabelTitle As String
        Public LabelOn As String
        Public LabelOff As String
        Public FontSize As Integer = 6
        Public Sub New()
        End Sub
        Public Sub New(dblPinX As Double, dblPinY As Double, dblWidth As Double, dblHeight As Double, Optional strLabelTitle As String = "", Optional strLabelOn As String = "", Optional strLabelOff As String = "")
            Width = dblWidth
            Height = dblHeight
            PinX = dblPinX
            PinY = dblPinY
            LabelTitle = strLabelTitle
            LabelOn = strLabelOn
            LabelOff = strLabelOff
        End Sub
    End Class

    ''' <summary>
    ''' A copy of the vertical slider rotated a quarter turn: the ridges are vertical at the same
    ''' twenty-second fractions of the width, and the knob radius is 3/22 of the width.
    ''' </summary>
    Public Sub DrawHorizontalSliderSwitchSymbol(params As DrawHorizontalSliderSwitchSymbolParameters)
        DrawRectangle(params.PinX, params.PinY, params.PinX + params.Width, params.PinY + params.Height)
        Dim dblY2 As Double = params.PinY + params.Height * 0.2
        Dim dblY1 As Double = params.PinY + params.Height * 0.8
        Dim dblX As Double

        dblX = params.PinX + params.Width * 2 / 22
        DrawLine(dblX, dblY2, dblX, dblY1)

        dblX = params.PinX + params.Width * 4 / 22
        DrawLine(dblX, dblY2, dblX, dblY1)

        dblX = params.PinX + params.Width * 6 / 22
        DrawLine(dblX, dblY2, dblX, dblY1)

        dblX = params.PinX + params.Width * 16 / 22
        DrawLine(dblX, dblY2, dblX, dblY1)

        dblX = params.PinX + params.Width * 18 / 22
        DrawLine(dblX, dblY2, dblX, dblY1)

        dblX = params.PinX + params.Width * 20 / 22
        DrawLine(dblX, dblY2, dblX, dblY1)

        Dim dblC1 As Double = params.PinX + params.Width / 2
        Dim dblC2 As Double = params.PinY + params.Height / 2
        Dim dblRadius As Double = params.Width * (3 / 22)
        DrawCircle(dblC1, dblC2, dblRadius)

        If params.LabelTitle <> "" Then
            ' Centred at 1.5 × Height above PinY, so the title sits half a height above the box's
            ' top edge.
            DrawText(params.LabelTitle, params.PinX + params.Width / 2, params.PinY + params.Height * 1.5, HorizontalAlignment.Center, VerticalAlignment.Center, params.FontSize, 2)
        End If

        If params.LabelOn <> "" Then
            DrawText(params.LabelOn, params.PinX + params.Width, params.PinY + params.Height / 2, HorizontalAlignment.Left, VerticalAlignment.Center, params.FontSize, 1)
        End If

        If params.LabelOff <> "" Then
            ' Right alignment at PinX puts the off label to the left of the box, mirroring the on
            ' label to the right. Both use a margin of 1.
            DrawText(params.LabelOff, params.PinX, params.PinY + params.Height / 2, HorizontalAlignment.Right, VerticalAlignment.Center, params.FontSize, 1)
        End If
    End Sub

    Public Sub DrawArrow(dblX1 As Double, dblY1 As Double, dblX2 As Double, dblY2 As Double, Optional intEndArrowSize As Integer = 2)
        ' Draws a separate line shape inside the group rather than a geometry row, so it has its
        ' own line formatting and does not receive LineColorFormula.
        Dim shp As Visio.Shape = Shape.DrawLine(dblX1, dblY1, dblX2, dblY2)
        SetCellIntegerValue(shp, "EndArrow", 2)
        SetCellIntegerValue(shp, "EndArrowSize", intEndArrowSize)
    End Sub

    Public Function DrawText(strText As String, dblPinX As Double, dblPinY As Double, halign As HorizontalAlignment, valign As VerticalAlignment, Optional intFontSize As Integer = 0, Optional intTextMargins As Integer = 2) As SwVisioShape
        ' Wraps the literal text as a string formula of the form ="text" and delegates all layout
        ' to DrawTextByFormula.
        Return DrawTextByFormula("=""" & strText & """", dblPinX, dblPinY, halign, valign, intFontSize, intTextMargins)
    End Function

    ''' <summary>
    ''' Builds a borderless, fill-less text box that sizes itself to its text and is anchored at the
    ''' given point according to the alignment. Returns the wrapper so callers such as
    ''' DrawTextOnCircle can adjust its pin cells afterwards.
    ''' </summary>
    Public Function DrawTextByFormula(strTextFormula As String, dblPinX As Double, dblPinY As Double, halign As HorizontalAlignment, valign As VerticalAlignment, Optional intFontSize As Integer = 0, Optional intTextMargins As Integer = 2) As SwVisioShape
        ' The 1 × 1 size is temporary; the Width and Height formulas set below replace it with the
        ' text's measured size.
        Dim shpText As Visio.Shape = Shape.DrawRectangle(0, 0, 1, 1)
        Dim swShapeText As New SwVisioShape(shpText)
        swShapeText.Shape.CellsSRC(VisSectionIndices.visSectionFirstComponent, VisRowIndices.visRowComponent, VisCellIndices.visCompNoFill).Formula = "=TRUE"
        swShapeText.Shape.CellsSRC(VisSectionIndices.visSectionFirstComponent, VisRowIndices.visRowComponent, VisCellIndices.visCompNoLine).Formula = "=TRUE"
        swShapeText.SetTextMargins(intTextMargins)
        ' A size of 0, the default, keeps the shape's inherited character size.
        If intFontSize > 0 Then swShapeText.SetCellStringValue("Char.Size", intFontSize & " pt")

        Select Case (halign)
            Case HorizontalAlignment.Left
                swShapeText.SetCellDoubleValue("LocPinX", 0)
            Case HorizontalAlignment.Right
                ' With LocPinX tied to Width, the pin is the box's right edge, so the text ends at
                ' dblPinX.
                swShapeText.SetCellFormula("LocPinX", "Width")
            Case HorizontalAlignment.Center
                swShapeText.SetCellFormula("LocPinX", "Width / 2")
        End Select

        Select Case (valign)
            Case VerticalAlignment.Top
                swShapeText.SetCellFormula("LocPinY", "Height")
            Case VerticalAlignment.Bottom
                ' LocPinY 0 puts the pin on the box's bottom edge, so the text sits above dblPinY.
                swShapeText.SetCellDoubleValue("LocPinY", 0)
            Case VerticalAlignment.Center
                swShapeText.SetCellFormula("LocPinY", "Height / 2")
        End Select

        swShapeText.SetTextFormula(strTextFormula)
        ' GUARD keeps these size formulas from being replaced when the shape is resized in the
        ' Visio UI, so the box keeps following its text.
        swShapeText.SetCellFormula("Width", "=GUARD(TEXTWIDTH(TheText))")
        swShapeText.SetCellFormula("Height", "=GUARD(TEXTHEIGHT(TheText, TEXTWIDTH(TheText)))")

        ' The pin is set last, after LocPin and size are in place, so the alignment point lands
        ' exactly on the requested coordinates.
        swShapeText.SetCellDoubleValue("PinX", dblPinX)
        swShapeText.SetCellDoubleValue("PinY", dblPinY)
        swShapeText.LockDown(True)
        Return swShapeText
    End Function

    ''' <summary>
    ''' The angle is measured clockwise from straight up, since sin gives X and cos gives Y. The
    ''' label is pinned on the circle and its LocPin is shifted so the box lies outside the circle.
    ''' At 90° the pin is (cX + r, cY), LocPinX becomes 0 and LocPinY becomes 0.5, so the text
    ''' starts at the circle and runs to the right. At 0° the pin is the top point with LocPinX 0.5
    ''' and LocPinY 0, so the text sits above it.
    ''' </summary>
    Public Function DrawTextOnCircle(strText As String, dblCX As Double, dblCY As Double, dblRadius As Double, dblThetaDegrees As Double, Optional intFontSize As Integer = 0, Optional intTextMargins As Integer = 2) As SwVisioShape
        Dim dblTheta As Double = dblThetaDegrees / 180 * Math.PI
        Dim dblPinX As Double = dblCX + Math.Sin(dblTheta) * dblRadius
        Dim dblPinY As Double = dblCY + Math.Cos(dblTheta) * dblRadius
        Dim txt As SwVisioShape = DrawText(strText, dblPinX, dblPinY, HorizontalAlignment.Center, VerticalAlignment.Center, intFontSize, intTextMargins)
        Dim dblLocPinX As Double = (1 - Math.Sin(dblTheta)) / 2
        ' These formulas overwrite the centre alignment that DrawText just set.
        txt.SetCellFormula("LocPinX", "=Width * " & dblLocPinX.ToString())
        Dim dblLocPinY As Double = (1 - Math.Cos(dblTheta)) / 2
        txt.SetCellFormula("LocPinY", "=Height * " & dblLocPinY.ToString())
        Return txt
    End Function

    Public Class DrawIoPointSymbolParameters
        Public PinX As Double
        Public PinY As Double
        Public Width As Double = 0.5
        Public Height As Double = 0.4
        Public SoftwareTagTextFormula As String
        Public DeviceTextFormula As String
        Public PointP1TextFormula As String
        Public PointP2TextFormula As String
        Public FontSize As Integer = 6
    End Class

    ''' <summary>
    ''' The box spans 25% to 100% of the height and is split into rows at 50% and 75%, with the
    ''' bottom row halved at mid-width. Two legs drop from 30% and 70% of the width to PinY. Each
    ''' text is centred in its cell: the tag at 87.5%, the device at 62.5%, and P1 and P2 at 37.5%
    ''' height and 25% and 75% width.
    ''' </summary>
    Public Sub DrawIoPointSymbol(params As DrawIoPointSymbolParameters)

        DrawRectangle(params.PinX, params.PinY + params.Height * 0.25, params.PinX + params.Width, params.PinY + params.Height)
        DrawLine(params.PinX, params.PinY + params.Height * 0.5, params.PinX + params.Width, params.PinY + params.Height * 0.5)
        DrawLine(params.PinX, params.PinY + params.Height * 0.75, params.PinX + params.Width, params.PinY + params.Height * 0.75)
        DrawLine(params.PinX + params.Width * 0.5, params.PinY + params.Height * 0.5, params.PinX + params.Width * 0.5, params.PinY + params.Height * 0.25)
        DrawLine(params.PinX + params.Width * 0.3, params.PinY + params.Height * 0.25, params.PinX + params.Width * 0.3, params.PinY)
        DrawLine(params.PinX + params.Width * 0.7, params.PinY + params.Height * 0.25, params.PinX + params.Width * 0.7, params.PinY)
        DrawTextByFormula(params.SoftwareTagTextFormula, params.PinX + params.Width * 0.5, params.PinY + params.Height * 0.875, HorizontalAlignment.Center, VerticalAlignment.Center, params.FontSize, 2)
        DrawTextByFormula(params.DeviceTextFormula, params.PinX + params.Width * 0.5, params.PinY + params.Height * 0.625, HorizontalAlignment.Center, VerticalAlignment.Center, params.FontSize, 2)
        DrawTextByFormula(params.PointP1TextFormula, params.PinX + params.Width * 0.25, params.PinY + params.Height * 0.375, HorizontalAlignment.Center, VerticalAlignment.Center, params.FontSize, 2)
        DrawTextByFormula(params.PointP2TextFormula, params.PinX + params.Width * 0.75, params.PinY + params.Height * 0.375, HorizontalAlignment.Center, VerticalAlignment.Center, params.FontSize, 2)

    End Sub

    Public Class DrawPowerConnectionsSymbolParameters
        Public PinX As Double
        Public PinY As Double
        Public Width As Double = 0.5
        Public Height As Double = 0.4
        ''' <summary>
        ''' The bounds of 2 give indices 0 to 2 in each dimension. DrawPowerConnectionsSymbol reads
        ''' the first index as row (1 top, 2 bottom) and the second as column (1 left, 2 right).
        ''' </summary>
        Public TextFormulas As String(,) = New String(2, 2) {}
        Public FontSize As Integer = 6
    End Class

    ''' <summary>
    ''' The vertical divider sits at 4/9 of the width. The text centres are the middles of the two
    ''' columns: 2/9 for the left and 13/18 (0.7222…), halfway between 4/9 and 1, for the right.
    ''' Rows are centred at 75% and 25% of the height.
    ''' </summary>
    Public Sub DrawPowerConnectionsSymbol(params As DrawPowerConnectionsSymbolParameters)

        DrawRectangle(params.PinX, params.PinY, params.PinX + params.Width, params.PinY + params.Height)
        DrawLine(params.PinX, params.PinY + params.Height * 0.5, params.PinX + params.Width, params.PinY + params.Height * 0.5)
        DrawLine(params.PinX + params.Width * 0.4444444444444444, params.PinY, params.PinX + params.Width * 0.4444444444444444, params.PinY + params.Height)
        DrawTextByFormula(params.TextFormulas(1, 1), params.PinX + params.Width * 0.2222222222222222, params.PinY + params.Height * 0.75, HorizontalAlignment.Center, VerticalAlignment.Center, params.FontSize, 2)
        DrawTextByFormula(params.TextFormulas(1, 2), params.PinX + params.Width * 0.7222222222222222, params.PinY + params.Height * 0.75, HorizontalAlignment.Center, VerticalAlignment.Center, params.FontSize, 2)
        DrawTextByFormula(params.TextFormulas(2, 1), params.PinX + params.Width * 0.2222222222222222, params.PinY + params.Height * 0.25, HorizontalAlignment.Center, VerticalAlignment.Center, params.FontSize, 2)
        DrawTextByFormula(params.TextFormulas(2, 2), params.PinX + params.Width * 0.7222222222222222, params.PinY + params.Height * 0.25, HorizontalAlignment.Center, VerticalAlignment.Center, params.FontSize, 2)
    End Sub

    ''' <summary>
    ''' All of the sensor symbols scale from a unit s = 0.05 × dblScale. This one draws a bracket 2s
    ''' wide and s deep hanging below the pin, then a stem from the bracket down to 6s below the
    ''' pin.
    ''' </summary>
    Public Sub DrawDuctMountedSymbol(dblPinX As Double, dblPinY As Double, Optional dblScale As Double = 1.0)
        Dim s = 0.05 * dblScale
        DrawMoveTo(dblPinX - 1 * s, dblPinY)
        DrawLineTo(dblPinX - 1 * s, dblPinY - 1 * s)
        DrawLineTo(dblPinX + 1 * s, dblPinY - 1 * s)
        DrawLineTo(dblPinX + 1 * s, dblPinY)
        DrawMoveTo(dblPinX, dblPinY - 1 * s)
        DrawLineTo(dblPinX, dblPinY - 6 * s)
    End Sub

    ''' <summary>
    ''' Same bracket and stem start as the duct-mounted symbol, but below 1.5s the stem becomes
    ''' three arcs of 2s each, ending 7.5s below the pin.
    ''' </summary>
    Public Sub DrawDuctAveragingSymbol(dblPinX As Double, dblPinY As Double, Optional dblScale As Double = 1.0)
        Dim s = 0.05 * dblScale
        DrawMoveTo(dblPinX - 1 * s, dblPinY)
        DrawLineTo(dblPinX - 1 * s, dblPinY - 1 * s)
        DrawLineTo(dblPinX + 1 * s, dblPinY - 1 * s)
        DrawLineTo(dblPinX + 1 * s, dblPinY)
        DrawMoveTo(dblPinX, dblPinY - 1 * s)
        DrawLineTo(dblPinX, dblPinY - 1.5 * s)
        DrawArcTo(dblPinX, dblPinY - 3.5 * s, -s)
        DrawArcTo(dblPinX, dblPinY - 5.5 * s, s)
        DrawArcTo(dblPinX, dblPinY - 7.5 * s, -s)

    End Sub

    ''' <summary>
    ''' Only the bracket, with no stem.
    ''' </summary>
    Public Sub DrawPipeMountedSymbol(dblPinX As Double, dblPinY As Double, Optional dblScale As Double = 1.0)
        Dim s = 0.05 * dblScale
        DrawMoveTo(dblPinX - 1 * s, dblPinY)
        DrawLineTo(dblPinX - 1 * s, dblPinY - 1 * s)
        DrawLineTo(dblPinX + 1 * s, dblPinY - 1 * s)
        DrawLineTo(dblPinX + 1 * s, dblPinY)
    End Sub

    ''' <summary>
    ''' The bracket and a stem to 6s, then a separate path outlining a well: flanges from ±2s at 3s
    ''' down, walls at ±0.6s, and a bottom at 7s down.
    ''' </summary>
    Public Sub DrawPipeImmersionSymbol(dblPinX As Double, dblPinY As Double, Optional dblScale As Double = 1.0)
        Dim s = 0.05 * dblScale
        DrawMoveTo(dblPinX - 1 * s, dblPinY)
        DrawLineTo(dblPinX - 1 * s, dblPinY - 1 * s)
        DrawLineTo(dblPinX + 1 * s, dblPinY - 1 * s)
        DrawLineTo(dblPinX + 1 * s, dblPinY)
        DrawMoveTo(dblPinX, dblPinY - 1 * s)
        DrawLineTo(dblPinX, dblPinY - 6 * s)
        DrawMoveTo(dblPinX - 2 * s, dblPinY - 3 * s)
        DrawLineTo(dblPinX - 0.6 * s, dblPinY - 3 * s)
        DrawLineTo(dblPinX - 0.6 * s, dblPinY - 7 * s)
        DrawLineTo(dblPinX + 0.6 * s, dblPinY - 7 * s)
        DrawLineTo(dblPinX + 0.6 * s, dblPinY - 3 * s)
        DrawLineTo(dblPinX + 2 * s, dblPinY - 3 * s)
    End Sub

    ''' <summary>
    ''' The bracket and a stem to 4s, ending in a short arc to (x + 2s, y − 4.6s). The radius
    ''' argument is s/10.
    ''' </summary>
    Public Sub DrawStrapOnSymbol(dblPinX As Double, dblPinY As Double, Optional dblScale As Double = 1.0)
        Dim s = 0.05 * dblScale
        DrawMoveTo(dblPinX - 1 * s, dblPinY)
        DrawLineTo(dblPinX - 1 * s, dblPinY - 1 * s)
        DrawLineTo(dblPinX + 1 * s, dblPinY - 1 * s)
        DrawLineTo(dblPinX + 1 * s, dblPinY)
        DrawMoveTo(dblPinX, dblPinY - 1 * s)
        DrawLineTo(dblPinX, dblPinY - 4 * s)
        DrawArcTo(dblPinX + 2 * s, dblPinY - 4.6 * s, s / 10)
    End Sub

    ''' <summary>
    ''' A lead runs up s and left 5s to two concentric circles of radius s and 1.5s centred 6s left
    ''' of the pin. Two closed outlines follow, one above the lead from 2s to 12s and one below it
    ''' down to 9s, both between 2s and 4s left of the pin. Each circle and outline starts with its
    ''' own DrawMoveTo, so no path continues into a circle section.
    ''' </summary>
    Public Sub DrawOutsideAirSymbol(dblPinX As Double, dblPinY As Double, Optional dblScale As Double = 1.0)
        Dim s = 0.05 * dblScale
        DrawMoveTo(dblPinX, dblPinY)
        DrawLineTo(dblPinX, dblPinY + 1 * s)
        DrawLineTo(dblPinX - 5 * s, dblPinY + 1 * s)
        DrawCircle(dblPinX - 6 * s, dblPinY + 1 * s, 1 * s)
        DrawCircle(dblPinX - 6 * s, dblPinY + 1 * s, 1.5 * s)
        DrawMoveTo(dblPinX - 2 * s, dblPinY + 2 * s)
        DrawLineTo(dblPinX - 2 * s, dblPinY + 12 * s)
        DrawLineTo(dblPinX - 3 * s, dblPinY + 10 * s)
        DrawLineTo(dblPinX - 3 * s, dblPinY + 8 * s)
        DrawLineTo(dblPinX - 4 * s, dblPinY + 10 * s)
        DrawLineTo(dblPinX - 4 * s, dblPinY + 2 * s)
        DrawLineTo(dblPinX - 2 * s, dblPinY + 2 * s)
        DrawMoveTo(dblPinX - 2 * s, dblPinY)
        DrawLineTo(dblPinX - 2 * s, dblPinY - 7 * s)
        DrawLineTo(dblPinX - 3 * s, dblPinY - 8 * s)
        DrawLineTo(dblPinX - 3 * s, dblPinY - 7 * s)
        DrawLineTo(dblPinX - 4 * s, dblPinY - 9 * s)
        DrawLineTo(dblPinX - 4 * s, dblPinY)
        DrawLineTo(dblPinX - 2 * s, dblPinY)
    End Sub

#End Region

End Class
End Namespace
