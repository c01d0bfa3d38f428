' Wraps a Visio shape whose direct sub-shapes act as components, and provides shared factories
' that draw text (label, terminal) or graphics rectangles inside a parent shape, wiring their
' text, visibility and pins to ShapeSheet properties through formulas. The parameter classes carry
' default sizes and formulas into those factories, and CreateLabelComponent and
' CreateTerminalComponent build on CreateTextComponent. GetComponents filters the direct
' sub-shapes with IsDsComponent, and ClearCustomComponents deletes the user-defined ones among
' them. LockComponents rebuilds the parent's control rows after the first five, adds one parent
' handle per label or terminal that shows handles, and rewrites that component's pin or handle
' cells so it follows the new parent handle.
Imports System
Imports System.Drawing
Imports System.Globalization
Imports Visio = Microsoft.Office.Interop.Visio
Imports Aldenor.Office

Public Class DsComplexShape
    Inherits DsShape

#Region "Constructors"

    Public Sub New(ByVal visShape As Visio.Shape)
        MyBase.New(visShape)
    End Sub

#End Region

#Region "Structures"

    ''' <summary>
    ''' CreateGraphicsComponent applies the local pin formulas only when they are not empty, so
    ''' leaving them unset keeps the rectangle's drawn local pin.
    ''' </summary>
    Public Class CreateGraphicsComponentParameters
        Inherits DsComplexShape.CreateComponentParameters
        Public LocPinXFormula As String
        Public LocPinYFormula As String
    End Class

    Public Class CreateTextComponentParameters
        Inherits DsComplexShape.CreateComponentParameters
        Public FontSize As Integer ' in pt
        ''' <summary>
        ''' CreateTextComponent writes this into Prop.DsCpTextValueCalculated, and the text shows it
        ''' while Prop.DsCpTextValueShowWhat is 0.
        ''' </summary>
        Public TextFormula As String = "=""""" ' calculated text is empty
        ''' <summary>
        ''' The placeholder is written as a plain string value, not as a formula.
        ''' </summary>
        Public TextPlaceholder As String = Chr(216) ' zero with slash passed through
        ''' <summary>
        ''' This default keeps the text visible, because HideText takes this value whenever the
        ''' show/hide selector is not 1.
        ''' </summary>
        Public HideTextFormula As String = "=False"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Leaves PinXFormula and PinYFormula unset and HideTextFormula at its default, so the
        ''' component keeps the pin of the drawn rectangle.
        ''' </summary>
        Public Sub New(ByVal strName As String, _
                       ByVal intFontSize As Integer, _
                       ByVal strTextFormula As String, _
                       ByVal strTextPlaceholder As String, _
                       ByVal strShapeClassName As String)
            Name = strName
            FontSize = intFontSize
            TextFormula = strTextFormula
            TextPlaceholder = strTextPlaceholder
            ShapeClassName = strShapeClassName
        End Sub

        ''' <summary>
        ''' Pins are tied to another shape's control handle and wrapped in GUARD; for example, owner
        ''' "Sheet.3" with index 2 gives "=GUARD(Sheet.3!Controls.X2)".
        ''' </summary>
        Public Sub New(ByVal strName As String, _
            ByVal intFontSize As Integer, _
            ByVal strTextFormula As String, _
            ByVal strTextPlaceholder As String, _
            ByVal strHideTextFormula As String, _
            ByVal strAttachToControlHandleOwnerNameID As String, _
            ByVal intAttachToControlHandleIndex As Integer, _
            ByVal strShapeClassName As String)
            Name = strName
            FontSize = intFontSize
            TextFormula = strTextFormula
            TextPlaceholder = strTextPlaceholder
            HideTextFormula = strHideTextFormula
            ShapeClassName = strShapeClassName

            PinXFormula = "=GUARD(" & strAttachToControlHandleOwnerNameID & "!Controls.X" & intAttachToControlHandleIndex.ToString & ")"
            PinYFormula = "=GUARD(" & strAttachToControlHandleOwnerNameID & "!Controls.Y" & intAttachToControlHandleIndex.ToString & ")"
        End Sub
    End Class

    ''' <summary>
    ''' The width and height go straight to DrawRectangle, so the defaults give a 1.725 by 0.15 box
    ''' in the parent's drawing units.
    ''' </summary>
    Public Class CreateComponentParameters
        Public Sub New()

        End Sub
        Public Sub New(ByVal dblWidth As Double, ByVal dblHeight As Double)
            Width = dblWidth
            Height = dblHeight
        End Sub
        Public Sub New(ByVal dblWidth As Double, ByVal dblHeight As Double, ByVal dblPinX As Double, ByVal dblPinY As Double)
            Me.New(dblWidth, dblHeight)
            ' Invariant culture keeps a dot as the decimal separator, so 0.5 becomes "0.5" and not
            ' "0,5" under a comma locale, which would break the Visio formula.
            PinXFormula = dblPinX.ToString(CultureInfo.InvariantCulture)
            PinYFormula = dblPinY.ToString(CultureInfo.InvariantCulture)
        End Sub
        Public Name As String
        Public Width As Double = 1.725
        Public Height As Double = 0.15
        Public ShapeClassName As String
        Public PinXFormula As String
        Public PinYFormula As String
    End Class

#End Region

#Region "Methods"

    ''' <summary>
    ''' The full collection is built before deleting, so the deletions do not alter Shape.Shapes
    ''' while it is being enumerated.
    ''' </summary>
    Public Sub ClearCustomComponents()
        ' delete components
        Dim colComponents As Collection = GetComponents(True)
        For Each objComponent As DsShape In colComponents
            objComponent.Delete()
        Next
    End Sub

    ''' <summary>
    ''' Each sub-shape is wrapped in a new plain DsShape, and only direct children are visited. The
    ''' result is an empty Collection when there are no matches, and like any VB Collection it is
    ''' indexed from 1.
    ''' </summary>
    Public Function GetComponents(Optional ByVal boolUserDefinedOnly As Boolean = False) As Collection
        Dim colDsComponents As New Collection
        Dim dsDsShapeItem As DsShape
        For Each shpVisShapeItem As Visio.Shape In Shape.Shapes
            dsDsShapeItem = New DsShape(shpVisShapeItem)
            If (dsDsShapeItem.IsDsComponent(boolUserDefinedOnly)) Then
                colDsComponents.Add(dsDsShapeItem)
            End If
        Next
        Return colDsComponents
    End Function

    Public Sub LockComponents()
        ' starting index is 5 due to Line and Corner
        Dim intRowCount As Integer = Shape.RowCount(CShort(Visio.VisSectionIndices.visSectionControls)) - 5
        For intRow As Integer = 1 To intRowCount
            Shape.DeleteRow(CShort(Visio.VisSectionIndices.visSectionControls), 5)
        Next

        Dim dblLabelPinX As Double
        Dim dblLabelPinY As Double
        Dim dblTerminalPinX As Double
        Dim dblTerminalPinY As Double
        Dim dblTerminalLocPinX As Double
        Dim dblTerminalLocPinY As Double
        Dim dblTerminalHandlePosX As Double
        Dim dblTerminalHandlePosY As Double
        Dim strNameID As String = Shape.NameID
        ' The counter is incremented before each use, so with five rows kept the first new handle
        ' is named Controls.X6/Y6, the second X7/Y7, and so on.
        Dim intX As Integer = 5
        Dim colDsComponents As Collection = GetComponents()
        Dim strShapeClassName As String
        For Each objDsComponent As DsShape In colDsComponents
            ' Components without Prop.DsCpShowControlHandles, and any class name other than the
            ' two cases, are left untouched.
            If (objDsComponent.GetCellBooleanValue("Prop.DsCpShowControlHandles")) Then
                strShapeClassName = objDsComponent.GetShapeClassName()
                Select Case (strShapeClassName)
                    Case "Ds.Component.Label"
                        dblLabelPinX = objDsComponent.GetCellDoubleValue("PinX")
                        dblLabelPinY = objDsComponent.GetCellDoubleValue("PinY")
                        intX += 1
                        ' The new parent handle starts where the label's pin is now, expressed
                        ' through the ratio formulas of the parent's width and height.
                        CreateControlRow(RatioToWidthFormula(dblLabelPinX), RatioToHeightFormula(dblLabelPinY), _
                                         "Controls.X" & intX.ToString(), _
                                         "Controls.Y" & intX.ToString(), _
                                         "=If(" & objDsComponent.Shape.NameID & "!HideText,5,0)", _
                                         "=If(" & objDsComponent.Shape.NameID & "!HideText,5,0)")
                        ' From here on the label's pin is driven by the parent's handle, so
                        ' dragging that handle moves the label.
                        objDsComponent.SetCellFormula("PinX", "=" & strNameID & "!Controls.X" & intX.ToString())
                        objDsComponent.SetCellFormula("PinY", "=" & strNameID & "!Controls.Y" & intX.ToString())
                        objDsComponent.LockDown(True)
                    Case "Ds.Component.Terminal"
                        dblTerminalPinX = objDsComponent.GetCellDoubleValue("PinX")
                        dblTerminalPinY = objDsComponent.GetCellDoubleValue("PinY")
                        dblTerminalLocPinX = objDsComponent.GetCellDoubleValue("LocPinX")
                        dblTerminalLocPinY = objDsComponent.GetCellDoubleValue("LocPinY")
                        ' This converts the terminal's own handle from local to parent
                        ' coordinates; for example, Controls.X1 0.3, PinX 1.0 and LocPinX 0.4 give
                        ' 0.9.
                        dblTerminalHandlePosX = objDsComponent.GetCellDoubleValue(SwVisioCellNames.Controls.X(1)) + _
                            (dblTerminalPinX - dblTerminalLocPinX)

                        If objDsComponent.GetCellBooleanValue("FlipX") Then
                            ' When flipped, the same values give -(0.3 + (-1.0 - 0.4)) = 1.1.
                            dblTerminalHandlePosX = -1 * (objDsComponent.GetCellDoubleValue(SwVisioCellNames.Controls.X(1)) + (-dblTerminalPinX - dblTerminalLocPinX))
                        End If

                        dblTerminalHandlePosY = objDsComponent.GetCellDoubleValue(SwVisioCellNames.Controls.Y(1)) + _
                            (dblTerminalPinY - dblTerminalLocPinY)
                        intX += 1
                        CreateControlRow(RatioToWidthFormula(dblTerminalHandlePosX), RatioToHeightFormula(dblTerminalHandlePosY), _
                                         "Controls.X" & intX.ToString(), _
                                         "Controls.Y" & intX.ToString(), _
                                         "=If(" & objDsComponent.Shape.NameID & "!HideText,9,4)", _
                                         "=If(" & objDsComponent.Shape.NameID & "!HideText,6,1)")
                        ' These are the inverses of the conversions above, so the terminal's
                        ' handle stays where it was but is now derived from the parent handle. The
                        ' flipped formula replaces the unflipped one.
                        objDsComponent.SetCellFormula(SwVisioCellNames.Controls.X(1), "=" & strNameID & "!Controls.X" & intX.ToString() & "-(PinX-LocPinX)")
                        If objDsComponent.GetCellBooleanValue("FlipX") Then
                            objDsComponent.SetCellFormula(SwVisioCellNames.Controls.X(1), "=-1 * (" & strNameID & "!Controls.X" & intX.ToString() & "+(-PinX-LocPinX))")
                        End If
                        objDsComponent.SetCellFormula(SwVisioCellNames.Controls.Y(1), "=" & strNameID & "!Controls.Y" & intX.ToString() & "-(PinY-LocPinY)")
                        objDsComponent.LockDown(True)
                End Select
            End If
        Next
    End Sub

    Public Overloads Shared Function CreateTextComponent(ByVal shpParent As Visio.Shape, _
        ByVal params As CreateTextComponentParameters) As DsComponentShape
        Dim shpComponent As Visio.Shape
        shpComponent = shpParent.DrawRectangle(0, 0, params.Width, params.Height)
        Dim dsLabelComponent As New DsComponentShape(shpComponent)
        ' In VB a Nothing string compares equal to String.Empty, so unset names and pins are
        ' skipped.
        If (params.Name <> String.Empty) Then dsLabelComponent.Shape.Name = params.Name
        If (params.PinXFormula <> String.Empty) Then dsLabelComponent.SetCellFormula("PinX", params.PinXFormula)
        If (params.PinYFormula <> String.Empty) Then dsLabelComponent.SetCellFormula("PinY", params.PinYFormula)
        ' A font size of zero or less leaves the character size as drawn.
        If (params.FontSize > 0) Then dsLabelComponent.SetCellStringValue("Char.Size", params.FontSize & " pt")
        dsLabelComponent.SetCellFormula("Prop.DsCpTextValueCalculated", params.TextFormula)
        dsLabelComponent.SetCellStringValue("Prop.DsCpTextValuePlaceholder", params.TextPlaceholder)
        dsLabelComponent.SetCellIntegerValue("Prop.DsCpTextValueShowWhat", 0) ' calculated|formatted|placeholder
        dsLabelComponent.SetTextFormula("=IF(Prop.DsCpTextValueShowWhat=0,Prop.DsCpTextValueCalculated,Prop.DsCpTextValuePlaceholder)")
        dsLabelComponent.SetCellBooleanValue("Prop.DsCpTextShowBoundingRect", False)

        dsLabelComponent.SetCellFormula("Prop.DsCpShowHideCalculated", params.HideTextFormula)
        dsLabelComponent.SetCellIntegerValue("Prop.DsCpShowHideSelector", 0) ' auto|simple|advanced
        ' A selector of 1 forces the text visible; any other value uses the calculated hide
        ' formula.
        dsLabelComponent.SetCellFormula("HideText", "=If(Prop.DsCpShowHideSelector=1,0,Prop.DsCpShowHideCalculated)")
        ' The first geometry is unfilled, outlined only when the bounding rectangle is shown (set
        ' False above), and hidden together with the text.
        dsLabelComponent.Shape.CellsSRC(CShort(Visio.VisSectionIndices.visSectionFirstComponent), CShort(Visio.VisRowIndices.visRowComponent), CShort(Visio.VisCellIndices.visCompNoFill)).Formula = "=TRUE"
        dsLabelComponent.Shape.CellsSRC(CShort(Visio.VisSectionIndices.visSectionFirstComponent), CShort(Visio.VisRowIndices.visRowComponent), CShort(Visio.VisCellIndices.visCompNoLine)).Formula = "=NOT(Prop.DsCpTextShowBoundingRect)"
        dsLabelComponent.Shape.CellsSRC(CShort(Visio.VisSectionIndices.visSectionFirstComponent), CShort(Visio.VisRowIndices.visRowComponent), CShort(Visio.VisCellIndices.visCompNoShow)).Formula = "=HideText"
        dsLabelComponent.LockDown(True)
        dsLabelComponent.SetCellStringValue("Prop.DsShapeClassName", params.ShapeClassName)
        Return dsLabelComponent
    End Function

    ' a DsComponentShape, if added has to obey following rules
    ' 1. The shapes width and/or height is determined by its text dimensions.
    '     We do basically not allow for changes of width or heigth of the shape 
    '     once the text is defined.
    ' 2. The shapes pin-position can be determined by a terminal connector

    Public Overloads Shared Function CreateLabelComponent(ByVal shpParent As Visio.Shape) As DsComponentShape
        ' Label text is the literal "Label" at 6 pt, and its class name is what LockComponents
        ' matches.
        Dim params As New CreateTextComponentParameters( _
                            "Label", 6, "=""Label""", "Label", "Ds.Component.Label")

        Dim dsLabelComponent As DsComponentShape = CreateTextComponent(shpParent, params)

        Dim strNameID As String = shpParent.NameID
        ' These override any pin from the parameters and center the label on the parent.
        dsLabelComponent.SetCellFormula("PinX", "=" & strNameID & "!Width*0.5")
        dsLabelComponent.SetCellFormula("PinY", "=" & strNameID & "!Height*0.5")
        ' GUARD keeps the width tied to the text width even when the shape is resized.
        dsLabelComponent.SetCellFormula("Width", "=GUARD(TEXTWIDTH(TheText))")

        dsLabelComponent.SetCellBooleanValue("Prop.DsCpShowControlHandles", True)
        dsLabelComponent.SetCellIntegerValue("Prop.DsCpTextValueType", 1) ' object property
        dsLabelComponent.SetCellStringValue("Prop.DsCpTextValueParameter", "Label") ' a label and a terminal have a label text field
        dsLabelComponent.SetCellIntegerValue("Prop.DsCpTextAlign", 1) ' center
        dsLabelComponent.SetCellFormula("EventDblClick", "=""""")
        ' The label's own handle starts at its local pin.
        dsLabelComponent.CreateControlRow("=LocPinX", "=LocPinY", "=Controls.X1", "=Controls.Y1", "=1", "=1")
        dsLabelComponent.LockDown(False)
        Return dsLabelComponent
    End Function

    Public Overloads Shared Function CreateTerminalComponent(ByVal shpParent As Visio.Shape) As DsComponentShape
        Dim params As New CreateTextComponentParameters( _
                            "Terminal", 6, "=""Terminal""", "Terminal", "Ds.Component.Terminal")
        Dim dsTerminalComponent As DsComponentShape = CreateTextComponent(shpParent, params)
        Dim strNameID As String = shpParent.NameID
        dsTerminalComponent.SetCellFormula("PinX", "=" & strNameID & "!Width*0.5")
        dsTerminalComponent.SetCellFormula("PinY", "=" & strNameID & "!Height*0.5")
        ' stylize terminals
        dsTerminalComponent.SetCellFormula("LocPinX", "=Width*1")
        dsTerminalComponent.SetCellFormula("LocPinY", "=Height*0.5")
        ' Width depends on text
        dsTerminalComponent.SetCellFormula("Width", "=GUARD(TEXTWIDTH(TheText))")
        dsTerminalComponent.SetCellBooleanValue("Prop.DsCpShowControlHandles", True)
        dsTerminalComponent.SetCellIntegerValue("Prop.DsCpTextValueType", 1) ' object property
        dsTerminalComponent.SetCellStringValue("Prop.DsCpTextValueParameter", "Terminal") ' a label and a terminal have a label text field
        dsTerminalComponent.SetCellIntegerValue("Prop.DsCpTextAlign", 2) ' left bottom
        dsTerminalComponent.SetCellFormula("EventDblClick", "=""""")
        ' The handle starts half a width beyond the right edge, and LockComponents later reads
        ' this Controls.X1/Y1 position.
        dsTerminalComponent.CreateControlRow("=Width*1.5", "=Height*0.5", "=Controls.X1", "=Controls.Y1", "=4", "=1")
        ' Lets do some line section
        Dim intRow As Short = SwVisioShape.CreateGeometrySectionWithLine(dsTerminalComponent.Shape, "Width*1", "Height*0.5", _
                                                                        "Controls.X1", "Controls.Y1")
        dsTerminalComponent.Shape.CellsSRC(intRow, Visio.VisRowIndices.visRowComponent, Visio.VisCellIndices.visCompNoFill).Formula = "=TRUE"
        dsTerminalComponent.Shape.CellsSRC(intRow, Visio.VisRowIndices.visRowComponent, Visio.VisCellIndices.visCompNoShow).Formula = "=HideText"

        dsTerminalComponent.LockDown(False)
        Return dsTerminalComponent
    End Function

    ''' <summary>
    ''' The graphics geometry is unfilled and outlined but starts hidden. The pin and local pin
    ''' formulas are applied only when they are given.
    ''' </summary>
    Public Overloads Shared Function CreateGraphicsComponent(ByVal shpParent As Visio.Shape, _
        ByVal params As CreateGraphicsComponentParameters) As DsComponentShape
        Dim shpComponent As Visio.Shape
        shpComponent = shpParent.DrawRectangle(0, 0, params.Width, params.Height)
        Dim dsGraphicsComponent As New DsComponentShape(shpComponent)
        If (params.Name <> String.Empty) Then dsGraphicsComponent.Shape.Name = params.Name
        If (params.LocPinXFormula <> String.Empty) Then dsGraphicsComponent.SetCellFormula("LocPinX", params.LocPinXFormula)
        If (params.LocPinYFormula <> String.Empty) Then dsGraphicsComponent.SetCellFormula("LocPinY", params.LocPinYFormula)
        If (params.PinXFormula <> String.Empty) Then dsGraphicsComponent.SetCellFormula("PinX", params.PinXFormula)
        If (params.PinYFormula <> String.Empty) Then dsGraphicsComponent.SetCellFormula("PinY", params.PinYFormula)
        ' geometry: no fill
        dsGraphicsComponent.Shape.CellsSRC(CShort(Visio.VisSectionIndices.visSectionFirstComponent), _
                                         CShort(Visio.VisRowIndices.visRowComponent), _
                                         CShort(Visio.VisCellIndices.visCompNoFill)).Formula = "=TRUE"
        ' geometry: show line
        dsGraphicsComponent.Shape.CellsSRC(CShort(Visio.VisSectionIndices.visSectionFirstComponent), _
                                         CShort(Visio.VisRowIndices.visRowComponent), _
                                         CShort(Visio.VisCellIndices.visCompNoLine)).Formula = "=FALSE"
        ' geometry: hidden
        dsGraphicsComponent.Shape.CellsSRC(CShort(Visio.VisSectionIndices.visSectionFirstComponent), _
                                         CShort(Visio.VisRowIndices.visRowComponent), _
                                         CShort(Visio.VisCellIndices.visCompNoShow)).Formula = "=TRUE"
        ' lock
        dsGraphicsComponent.LockDown(True)
        dsGraphicsComponent.SetCellStringValue("Prop.DsShapeClassName", params.ShapeClassName)
        Return dsGraphicsComponent
    End Function

#End Region

End Class 'end of class DsComplexShape
