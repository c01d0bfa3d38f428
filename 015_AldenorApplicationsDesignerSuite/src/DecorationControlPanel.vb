' Draws a controller's control panel face into a Visio shape from attributes read out of an XML
' decoration element. LoadFromXml must run first, since it fills the fields that DrawOnShape
' reads. DrawOnShape always draws a rounded background rectangle and then hands off to the routine
' for the chosen variation. Only variation 1 has a routine: it parses the Lights, Buttons and
' Labels strings as semicolon-separated "{x,y}text" entries, places a light, button or label for
' each one, and ends with a footer bar across the controller's width.
Imports Aldenor.Xml
Imports Aldenor.Office
Imports Aldenor.Types

Public Class DecorationControlPanel
    Inherits Decoration


#Region " Fields "

    ''' <summary>
    ''' Selects the panel layout in DrawOnShape; any value other than 1 gets the background
    ''' rectangle only.
    ''' </summary>
    Private mvarVariation As Integer
    ''' <summary>
    ''' X1, Y1, X2, Y2 are opposite corners of the background rectangle in the parent's coordinates;
    ''' Y1 and X1 also place the footer, and X2 places the footer's right-hand text.
    ''' </summary>
    Private mvarX1 As Double
    Private mvarY1 As Double
    Private mvarX2 As Double
    Private mvarY2 As Double
    Private mvarText As String = String.Empty
    ''' <summary>
    ''' Buttons, Lights and Labels hold entries such as "{0.5,0.3}Power;{1.0,0.3,2}Alarm", one per
    ''' item, which are split on ";" and then on "}".
    ''' </summary>
    Private mvarButtons As String = String.Empty
    Private mvarLights As String = String.Empty
    Private mvarLabels As String = String.Empty

#End Region

    ''' <summary>
    ''' Reads every field from the element's attributes, passing zero or an empty string as each
    ''' fallback.
    ''' </summary>
    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        mvarVariation = SwXml.GetAttributeInteger(xmlDecoration, "Variation", 0)
        mvarX1 = SwXml.GetAttributeDouble(xmlDecoration, "X1", 0)
        mvarY1 = SwXml.GetAttributeDouble(xmlDecoration, "Y1", 0)
        mvarX2 = SwXml.GetAttributeDouble(xmlDecoration, "X2", 0)
        mvarY2 = SwXml.GetAttributeDouble(xmlDecoration, "Y2", 0)
        mvarText = SwXml.GetAttributeString(xmlDecoration, "Text", "")
        mvarButtons = SwXml.GetAttributeString(xmlDecoration, "Buttons", "")
        mvarLights = SwXml.GetAttributeString(xmlDecoration, "Lights", "")
        mvarLabels = SwXml.GetAttributeString(xmlDecoration, "Labels", "")
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim shpBack As Microsoft.Office.Interop.Visio.Shape = shpParent.DrawRectangle(mvarX1, mvarY1, mvarX2, mvarY2)
        SwVisioShape.SetCellFormula(shpBack, "Rounding", "0.0625 in")
        SwVisioShape.SetCellFormula(shpBack, "LineWeight", "0.24 pt")
        ' Moves the background one step back in the parent's stacking order.
        shpBack.SendBackward()

        Select Case mvarVariation
            Case 1 : Me.DrawControlPanelVar1(shpParent, CTLR)
        End Select
    End Sub

    Private Sub DrawControlPanelVar1(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim dblFooterY As Double
        Dim shpRect As Microsoft.Office.Interop.Visio.Shape
        Dim shpLabel As Microsoft.Office.Interop.Visio.Shape
        Dim _text As DecorationLabel = New DecorationLabel

        Dim s As String = mvarLights
        ' Empty entries, such as the one after a trailing ";" or from an empty attribute, are
        ' skipped below.
        Dim v() As String = s.Split(CChar(";"))
        For i As Integer = 0 To v.GetUpperBound(0)
            If String.IsNullOrEmpty(v(i)) = True Then Continue For
            Dim sLight() As String = v(i).Split(CChar("}"))
            ' For "{1.0,0.3,2}Alarm", splitting on "}" gives "{1.0,0.3,2" and "Alarm"; removing
            ' "{" and then splitting on "," gives the location parts 1.0, 0.3 and 2.
            Dim sLocation() As String = sLight(0).Replace("{", "").Split(CChar(","))
            Dim sType As String = sLight(1)
            Dim lightX As Double = SwDouble.Parse(sLocation(0), 0)
            Dim lightY As Double = SwDouble.Parse(sLocation(1), 0)

            Dim shpLight As Microsoft.Office.Interop.Visio.Shape
            ' The CPLight master is looked up again from the parent's stencil for each light.
            Dim shpMaster As Microsoft.Office.Interop.Visio.Master = GetStencil(shpParent).Masters.Item("CPLight")

            shpLight = shpParent.Drop(shpMaster, lightX, lightY)

            ' Power, Comm and Status map to fixed color values. Any other type takes a third
            ' location number as its color, so "{1.0,0.3,2}Alarm" gets 2, and it falls back to 8,
            ' the Status value, when only two numbers are given.
            Dim lightType As Integer = 0
            Select Case sType
                Case "Power" : lightType = 3
                Case "Comm" : lightType = 5
                Case "Status" : lightType = 8
                Case Else
                    If sLocation.GetLength(0) = 3 Then
                        lightType = SwInteger.Parse(sLocation(2), 0, "")
                    Else
                        lightType = 8
                    End If
            End Select
            SwVisioShape.SetCellFormula(shpLight, "User.Color", lightType.ToString)
            ' The type name becomes the light's text, for the fixed types as well.
            shpLight.Text = sType
        Next

        s = mvarButtons
        Dim buttons() As String = s.Split(CChar(";"))
        For i As Integer = 0 To buttons.GetUpperBound(0)
            If String.IsNullOrEmpty(buttons(i)) = True Then Continue For
            Dim sButton() As String = buttons(i).Split(CChar("}"))
            Dim sLocation() As String = sButton(0).Replace("{", "").Split(CChar(","))
            Dim sLabel As String = sButton(1)

            ' Each button is a 0.5 by 0.2 rounded rectangle whose lower-left corner is the entry's
            ' point, so "{1,0.5}Reset" spans x 1 to 1.5 and y 0.5 to 0.7, with its label in 4 pt
            ' text.
            shpRect = shpParent.DrawRectangle(SwDouble.Parse(sLocation(0), 0), SwDouble.Parse(sLocation(1), 0), SwDouble.Parse(sLocation(0), 0) + 0.5, SwDouble.Parse(sLocation(1), 0) + 0.2)
            SwVisioShape.SetCellFormula(shpRect, "Rounding", "0.0625 in")
            shpRect.Characters.Text = sLabel
            shpRect.CellsSRC(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionCharacter, Microsoft.Office.Interop.Visio.VisRowIndices.visRowCharacter, Microsoft.Office.Interop.Visio.VisCellIndices.visCharacterSize).FormulaU = String.Format("{0} pt", 4)

        Next

        s = mvarLabels
        Dim labels() As String = s.Split(CChar(";"))
        For i As Integer = 0 To labels.GetUpperBound(0)
            If String.IsNullOrEmpty(labels(i)) = True Then Continue For
            Dim sLabel() As String = labels(i).Split(CChar("}"))
            Dim sLocation() As String = sLabel(0).Replace("{", "").Split(CChar(","))
            Dim sText As String = sLabel(1)
            ' Each label is drawn centered at the entry's point; one DecorationLabel instance
            ' serves all the labels and both footer texts.
            _text.DrawLabel(shpParent, sText, 4, SwDouble.Parse(sLocation(0), 0), SwDouble.Parse(sLocation(1), 0), DecorationLabel.LabelHorizontalAlignment.Center, False, False)
        Next

        ' The footer bar is 0.15 high, starts 0.075 above the panel's bottom edge Y1 and spans the
        ' whole controller width from x 0. With Y1 = 1 it covers y 1.075 to 1.225, and both footer
        ' texts sit at y 1.125.
        dblFooterY = mvarY1 + 0.075
        shpRect = shpParent.DrawRectangle(0, dblFooterY, CTLR.Width, dblFooterY + 0.15)
        shpLabel = _text.DrawLabel(shpParent, "RenvodexControls", 8, mvarX1 + 0.02, dblFooterY + 0.05, DecorationLabel.LabelHorizontalAlignment.Left, False, False)
        ' The first footer label gets a fixed font cell value, written directly on the shape that
        ' DrawLabel returns.
        shpLabel.CellsSRC(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionCharacter, Microsoft.Office.Interop.Visio.VisRowIndices.visRowCharacter, Microsoft.Office.Interop.Visio.VisCellIndices.visCharacterFont).FormulaU = String.Format("102")
        ' The panel's Text attribute starts three quarters of the way along X2, so for X2 = 4 it
        ' starts at x 3.
        _text.DrawLabel(shpParent, Me.mvarText, 8, mvarX2 * 0.75, dblFooterY + 0.05, DecorationLabel.LabelHorizontalAlignment.Left, False, False)

    End Sub

End Class
