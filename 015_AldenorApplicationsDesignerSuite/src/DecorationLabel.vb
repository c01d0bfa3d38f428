' Draws a text label as a rectangle inside a parent shape. Its settings come either from
' LoadFromXml (the XML path) or from the DrawLabel overloads (the code path). Both paths only fill
' the public properties and then rely on CreateLabel, which reads them all to draw the rectangle,
' set its text, hide it through a cell on the parent, and lay out and optionally rotate the text
' block. Because DrawLabel writes into the instance itself, any property an overload does not set
' keeps whatever value an earlier call left.
Imports System.Xml
Imports Aldenor.Xml
Imports Microsoft.Office.Interop.Visio
Imports Aldenor.Office

Public Class DecorationLabel
    Inherits Decoration

    Public Property Text As String = String.Empty
    Public Property FontSize As Integer
    ''' <summary>
    ''' Bit flags. LoadFromXml ORs SwFontStyleFlags values onto the numeric attribute, and
    ''' CreateLabel passes the result to SetFontSize.
    ''' </summary>
    Public Property FontStyle As Integer = 0
    Public Property X1 As Double
    Public Property Y1 As Double
    Public Property X2 As Double
    Public Property Y2 As Double
    ''' <summary>
    ''' Name suffix of a User cell on the parent shape. CreateLabel makes the label's visibility
    ''' follow the parent's User.&lt;ShowFormula&gt;.
    ''' </summary>
    Public Property ShowFormula As String
    Public Property HorizontalAlignment As LabelHorizontalAlignment = LabelHorizontalAlignment.Center
    Public Property ShowBorder As Boolean
    Public Property RotateText90 As Boolean
    ''' <summary>
    ''' Read only when RotateText90 is true. A new instance starts at 0, while LoadFromXml defaults
    ''' it to 90.
    ''' </summary>
    Public Property Angle As Double
    ''' <summary>
    ''' DrawOnShape copies this into ShowBorder, and CreateLabel also greys the outline when it is
    ''' set.
    ''' </summary>
    Public Property Locator As Boolean

    Public Sub New()
    End Sub

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As XmlElement)
        Me.Text = SwXml.GetAttributeString(xmlDecoration, "Text", "")
        ' A missing FontSize attribute gives size 5.
        Me.FontSize = SwXml.GetAttributeInteger(xmlDecoration, "FontSize", 5)
        Me.FontStyle = SwXml.GetAttributeInteger(xmlDecoration, "FontStyle", 0)
        Me.HorizontalAlignment = SwXml.GetAttributeEnum(Of LabelHorizontalAlignment)(xmlDecoration, "Alignment", LabelHorizontalAlignment.Center)

        Dim boolTemp As Boolean
        ' Each true boolean attribute ORs its flag onto FontStyle. FontStyle="0" with
        ' FontBold="true" yields just the Bold flag, and a flag already present in the numeric
        ' value is not doubled.
        boolTemp = SwXml.GetAttributeBoolean(xmlDecoration, "FontBold", False)
        If boolTemp Then Me.FontStyle = Me.FontStyle Or SwFontStyleFlags.Bold
        boolTemp = SwXml.GetAttributeBoolean(xmlDecoration, "FontItalic", False)
        If boolTemp Then Me.FontStyle = Me.FontStyle Or SwFontStyleFlags.Italic
        boolTemp = SwXml.GetAttributeBoolean(xmlDecoration, "FontUnderline", False)
        If boolTemp Then Me.FontStyle = Me.FontStyle Or SwFontStyleFlags.Underline
        boolTemp = SwXml.GetAttributeBoolean(xmlDecoration, "FontSmallCaps", False)
        If boolTemp Then Me.FontStyle = Me.FontStyle Or SwFontStyleFlags.SmallCaps

        Me.X1 = SwXml.GetAttributeDouble(xmlDecoration, "X1", 0)
        Me.Y1 = SwXml.GetAttributeDouble(xmlDecoration, "Y1", 0)
        Me.X2 = SwXml.GetAttributeDouble(xmlDecoration, "X2", 0)
        ' The default for Y2 is the Y1 just read, so a label without Y2 gets a zero-height
        ' rectangle. X2 still defaults to 0.
        Me.Y2 = SwXml.GetAttributeDouble(xmlDecoration, "Y2", Y1)

        Me.ShowFormula = SwXml.GetAttributeString(xmlDecoration, "ShowFormula", "")
        Me.RotateText90 = SwXml.GetAttributeBoolean(xmlDecoration, "RotateText90", False)
        Me.Angle = SwXml.GetAttributeDouble(xmlDecoration, "Angle", 90)
        Me.Locator = SwXml.GetAttributeBoolean(xmlDecoration, "Locator", False)

    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Shape, ByVal CTLR As DsUcController)
        ' ShowBorder is not read from XML. Locator labels keep their line and fill, and all others
        ' have both patterns turned off in CreateLabel.
        ShowBorder = Locator
        CreateLabel(shpParent)
    End Sub

    ''' <summary>
    ''' Sets only one corner; X2 and Y2 keep their current values (0 on a fresh instance).
    ''' ShowFormula, FontStyle, Locator and Angle are also left as they were.
    ''' </summary>
    Public Function DrawLabel(ByVal shpParent As Shape, ByVal strText As String, ByVal intFontSize As Integer, ByVal X1 As Double, ByVal Y1 As Double, _
            Optional ByVal intHorizontalAlignment As LabelHorizontalAlignment = LabelHorizontalAlignment.Center, Optional ByVal boolBorderOn As Boolean = False, _
            Optional ByVal boolRotateText90 As Boolean = False) As Shape

        Me.Text = strText
        Me.FontSize = intFontSize
        Me.HorizontalAlignment = intHorizontalAlignment
        Me.ShowBorder = boolBorderOn
        Me.RotateText90 = boolRotateText90
        Me.X1 = X1
        Me.Y1 = Y1

        Return CreateLabel(shpParent)

    End Function

    ''' <summary>
    ''' Sets both corners, so the rectangle spans (X1, Y1) to (X2, Y2). The other unlisted
    ''' properties still carry over from earlier use.
    ''' </summary>
    Public Function DrawLabel(ByVal shpParent As Shape, ByVal strText As String, ByVal intFontSize As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, _
            Optional ByVal intHorizontalAlignment As LabelHorizontalAlignment = LabelHorizontalAlignment.Center, Optional ByVal boolBorderOn As Boolean = False, _
            Optional ByVal boolRotateText90 As Boolean = False) As Shape

        Me.Text = strText
        Me.FontSize = intFontSize
        Me.HorizontalAlignment = intHorizontalAlignment
        Me.ShowBorder = boolBorderOn
        Me.RotateText90 = boolRotateText90
        Me.X1 = X1
        Me.X2 = X2
        Me.Y1 = Y1
        Me.Y2 = Y2

        Return CreateLabel(shpParent)
    End Function

    ''' <summary>
    ''' Draws the label from the current property values and returns the new shape for callers such
    ''' as DecorationLinkedLabel to adjust further.
    ''' </summary>
    Public Function CreateLabel(ByVal shpParent As Shape) As Shape
        Dim shpLabel As Shape
        shpLabel = shpParent.DrawRectangle(X1, Y1, X2, Y2)
        shpLabel.Text = Text
        ' User.Show gets a value before Geometry1.NoShow refers to it. Its formula is then pointed
        ' at the parent's User.<ShowFormula>, so the label's geometry hides whenever that parent
        ' cell is false.
        SwVisioShape.SetCellBooleanValue(shpLabel, "User.Show", True)
        SwVisioShape.SetCellFormula(shpLabel, "Geometry1.NoShow", "NOT(User.Show)")
        SwVisioShape.SetCellFormula(shpLabel, "User.Show", shpParent.NameID & "!User." & ShowFormula)

        If Locator Then
            SwVisioShape.SetCellStringValue(shpLabel, "LineColor", "RGB(150,150,150)")
        End If


        Dim ccLabelCover As New SwVisioShape(shpLabel)

        If Not ShowBorder Then
            ' Pattern 0 removes both outline and fill, leaving only the text visible.
            shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowLine, VisCellIndices.visLinePattern).FormulaU = "0"
            shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowFill, VisCellIndices.visFillPattern).FormulaU = "0"
        End If

        ' Zero side margins plus a text block as wide as the shape and pinned at half its width
        ' make the text span the whole rectangle. Alignment then works against the rectangle's own
        ' edges.
        shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowText, VisCellIndices.visTxtBlkLeftMargin).FormulaU = "0 pt"
        shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowText, VisCellIndices.visTxtBlkRightMargin).FormulaU = "0 pt"
        shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowTextXForm, VisCellIndices.visXFormWidth).FormulaU = "Width"
        shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowTextXForm, VisCellIndices.visXFormPinX).FormulaU = "Width*0.5"
        ' Writes the enum's integer (0, 1 or 2) directly into the paragraph alignment cell.
        shpLabel.CellsSRC(VisSectionIndices.visSectionParagraph, 0, VisCellIndices.visHorzAlign).FormulaU = CInt(HorizontalAlignment).ToString()
        ccLabelCover.SetFontSize(FontSize, FontStyle)

        If RotateText90 = True Then
            ' Overwrites the centred pin set above. The text block's width becomes the rectangle's
            ' height and its height becomes the rectangle's width, so the turned block still fills
            ' the box. For example, X1=0, X2=0.2, Y1=0, Y2=1 gives a text width of 1 and a height
            ' of 0.2. Abs allows corners given in either order.
            shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowTextXForm, VisCellIndices.visXFormPinX).FormulaU = "TxtHeight*0.5"
            shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowTextXForm, VisCellIndices.visXFormPinY).FormulaU = "TxtWidth*0.5"
            shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowTextXForm, VisCellIndices.visXFormWidth).FormulaU = System.Math.Abs(Y2 - Y1).ToString()
            shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowTextXForm, VisCellIndices.visXFormHeight).FormulaU = System.Math.Abs(X2 - X1).ToString()
            shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowTextXForm, VisCellIndices.visXFormLocPinX).FormulaU = "TxtWidth*0.5"
            shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowTextXForm, VisCellIndices.visXFormLocPinY).FormulaU = "TxtHeight*0.5"
            If Angle = 90 Then
                shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowTextXForm, VisCellIndices.visXFormAngle).FormulaU = "90 deg"
            Else
                shpLabel.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowTextXForm, VisCellIndices.visXFormAngle).FormulaU = Angle.ToString() & " deg"
            End If
        End If

        Return shpLabel
    End Function

    ''' <summary>
    ''' The values are written unchanged into the paragraph's horizontal alignment cell, so they
    ''' must stay 0, 1 and 2.
    ''' </summary>
    Public Enum LabelHorizontalAlignment As Integer
        Left = 0
        Center = 1
        Right = 2
    End Enum

End Class
