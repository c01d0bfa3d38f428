' Reads the resistor's layout settings from a point's XML element and later drops one Resistor3
' master into the parent shape, placed and sized from two terminals. LoadFromXml lets the base
' class read its attributes first and then adds this class's offsets, height and flags. DrawLines
' expects TerminalA and TerminalB to be on the same side. It then either passes the work to
' DrawLinesSideways or works out the angle, drop point and width for each side itself. Both paths
' write the same User cells on the new shape.
Imports Aldenor.Xml
Imports Aldenor.Office.SwVisioShape
Imports Aldenor.Types

Partial Public Class DsUcPointTwoTerminalResistor
    Inherits DsUcPoint

    Public Property TextXOffset As Double
    Public Property TextYOffset As Double
    ''' <summary>
    ''' Falls back to PNEUMATIC_LINE_THICKNESS when the XML has no ResistorHeight attribute; both
    ''' layouts copy it unchanged into User.ResistorHeight.
    ''' </summary>
    Public Property ResistorHeight As Double
    Public Property ResistorXOffset As Double
    Public Property Sideways As Boolean
    Public Property TextOnTop As Boolean

    Public Overrides Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)
        TerminalBID = SwXml.GetAttributeString(xmlPoint, "TerminalB", "")
        TextXOffset = SwXml.GetAttributeDouble(xmlPoint, "TextXOffset", 0)
        TextYOffset = SwXml.GetAttributeDouble(xmlPoint, "TextYOffset", 0)
        ResistorHeight = SwXml.GetAttributeDouble(xmlPoint, "ResistorHeight", PNEUMATIC_LINE_THICKNESS)
        ResistorXOffset = SwXml.GetAttributeDouble(xmlPoint, "ResistorXOffset", 0)
        Sideways = SwXml.GetAttributeBoolean(xmlPoint, "Sideways", False)
        TextOnTop = SwXml.GetAttributeBoolean(xmlPoint, "TextOnTop", False)
    End Sub


    Public Overrides Sub DrawLines(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal visStencil As Microsoft.Office.Interop.Visio.Document)
        Dim dblAngle As Double
        Dim dblResistorLeft As Double
        Dim dblResistorTop As Double
        Dim dblResistorWidth As Double
        Dim dblTextYOffset As Double = TextYOffset
        ' Debugger.Break only pauses when a debugger is attached and drawing then goes on, so
        ' TerminalA must not be Nothing or reading its side below throws.
        If TerminalA Is Nothing OrElse TerminalB Is Nothing _
        OrElse TerminalA.TerminalSide <> TerminalB.TerminalSide Then
            System.Diagnostics.Debugger.Break()
        End If

        ' Sideways drawing goes entirely through DrawLinesSideways. The separate If below skips the
        ' vertical layout, so only one symbol is dropped.
        If Sideways Then
            DrawLinesSideways(shpParent, visStencil)
        End If
        If Not Sideways Then 'Going Vertical
            ' Angle, drop point and width come from terminal A's side; a side outside these four
            ' cases leaves all three at zero, so the shape lands unrotated at the parent's origin.
            Select Case TerminalA.TerminalSide
                Case DsUcTerminalSide.Top
                    dblAngle = 180
                    ' The drop X is the midpoint of the two centers and the width is the gap
                    ' between the terminals' left edges; for example, centers 2 and 6 with lefts
                    ' 1.5 and 5.5 give X 4 and width 4.
                    dblResistorLeft = TerminalA.TerminalCenterX / 2 + TerminalB.TerminalCenterX / 2
                    ' Top drops one terminal height below terminal A's top, while Bottom uses that
                    ' top itself.
                    dblResistorTop = TerminalA.TerminalTop - TerminalA.TerminalHeight
                    dblResistorWidth = System.Math.Abs(TerminalA.TerminalLeft - TerminalB.TerminalLeft)
                    ' The loaded offset stays as read, so every call places the text alike. Only
                    ' Top and Bottom move the text off the line.
                    dblTextYOffset = TextYOffset - PNEUMATIC_LINE_THICKNESS

                Case DsUcTerminalSide.Bottom
                    dblAngle = 0
                    dblResistorLeft = TerminalA.TerminalCenterX / 2 + TerminalB.TerminalCenterX / 2
                    dblResistorTop = TerminalA.TerminalTop
                    dblResistorWidth = System.Math.Abs(TerminalA.TerminalLeft - TerminalB.TerminalLeft)
                    dblTextYOffset = TextYOffset + PNEUMATIC_LINE_THICKNESS

                Case DsUcTerminalSide.Left
                    dblAngle = -90
                    ' Left drops at terminal A's right edge and Right at its left edge, with Y at
                    ' the midpoint of the two centers and the width equal to the gap between the
                    ' terminals' tops; neither side changes the text offset.
                    dblResistorLeft = TerminalA.TerminalLeft + TerminalA.TerminalWidth
                    dblResistorTop = TerminalA.TerminalCenterY / 2 + TerminalB.TerminalCenterY / 2
                    dblResistorWidth = System.Math.Abs(TerminalA.TerminalTop - TerminalB.TerminalTop)

                Case DsUcTerminalSide.Right
                    dblAngle = 90
                    dblResistorLeft = TerminalA.TerminalLeft
                    dblResistorTop = TerminalA.TerminalCenterY / 2 + TerminalB.TerminalCenterY / 2
                    dblResistorWidth = System.Math.Abs(TerminalA.TerminalTop - TerminalB.TerminalTop)
            End Select


            Dim visMaster As Microsoft.Office.Interop.Visio.Master = visStencil.Masters("Resistor3")
            ' Drop places the master's pin at the given coordinates in the parent shape's frame;
            ' the angle cell is then written in radians, so 180 becomes pi.
            Dim visShape As Microsoft.Office.Interop.Visio.Shape = shpParent.Drop(visMaster, dblResistorLeft, dblResistorTop)
            SetCellDoubleValue(visShape, "Angle", SwMath.DegreesToRadians(dblAngle))
            ' In Visual Basic a Nothing string compares equal to String.Empty, so an unset
            ' TextFormula also takes the plain PointText branch; otherwise the formula is resolved
            ' against the parent before it is written.
            If TextFormula = String.Empty Then
                SetCellStringValue(visShape, "User.Text", PointText)
            Else
                SetCellFormula(visShape, "User.Text", ResolveFormula(TextFormula, shpParent))
            End If
            SetCellDoubleValue(visShape, "User.TextXOffset", TextXOffset)
            SetCellDoubleValue(visShape, "User.TextYOffset", dblTextYOffset)
            SetCellDoubleValue(visShape, "User.ResistorHeight", ResistorHeight)
            SetCellDoubleValue(visShape, "User.ResistorWidth", dblResistorWidth)
            SetCellDoubleValue(visShape, "User.ResistorXOffset", ResistorXOffset)
            SetCellFormula(visShape, "User.Show", ResolveFormula(ShowFormula, shpParent))
        End If
    End Sub

    ''' <summary>
    ''' The sideways layout: the resistor is turned a quarter from the vertical layout, dropped
    ''' midway between the two terminal centers and as long as their distance; TextOnTop puts the
    ''' text above it, else below.
    ''' </summary>
    Private Sub DrawLinesSideways(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal visStencil As Microsoft.Office.Interop.Visio.Document)
        Dim dblAngle As Double
        Select Case TerminalA.TerminalSide
            Case DsUcTerminalSide.Top : dblAngle = 90
            Case DsUcTerminalSide.Bottom : dblAngle = -90
            Case DsUcTerminalSide.Left : dblAngle = 0
            Case DsUcTerminalSide.Right : dblAngle = 180
        End Select
        ' The width is the straight-line distance between the centers and the drop point is their
        ' midpoint; for example, centers (1,2) and (4,6) give width 5 and drop point (2.5,4).
        Dim dblResistorWidth As Double = System.Math.Sqrt((TerminalA.TerminalCenterX - TerminalB.TerminalCenterX) ^ 2 + (TerminalA.TerminalCenterY - TerminalB.TerminalCenterY) ^ 2)
        Dim visShape As Microsoft.Office.Interop.Visio.Shape = shpParent.Drop(visStencil.Masters("Resistor3"), _
            TerminalA.TerminalCenterX / 2 + TerminalB.TerminalCenterX / 2, TerminalA.TerminalCenterY / 2 + TerminalB.TerminalCenterY / 2)
        SetCellDoubleValue(visShape, "Angle", SwMath.DegreesToRadians(dblAngle))
        If TextFormula = String.Empty Then
            SetCellStringValue(visShape, "User.Text", PointText)
        Else
            SetCellFormula(visShape, "User.Text", ResolveFormula(TextFormula, shpParent))
        End If
        SetCellDoubleValue(visShape, "User.TextXOffset", TextXOffset)
        ' The stored sign of TextYOffset is ignored: its size plus PNEUMATIC_LINE_THICKNESS is
        ' used, positive when TextOnTop and negative otherwise, so an offset of -0.2 with
        ' TextOnTop True gives 0.2 plus the thickness.
        SetCellDoubleValue(visShape, "User.TextYOffset", If(TextOnTop, 1, -1) * (System.Math.Abs(TextYOffset) + PNEUMATIC_LINE_THICKNESS))
        SetCellDoubleValue(visShape, "User.ResistorHeight", ResistorHeight)
        SetCellDoubleValue(visShape, "User.ResistorWidth", dblResistorWidth)
        SetCellDoubleValue(visShape, "User.ResistorXOffset", ResistorXOffset)
        SetCellFormula(visShape, "User.Show", ResolveFormula(ShowFormula, shpParent))
    End Sub

End Class
