Imports Visio = Microsoft.Office.Interop.Visio
Imports Aldenor.Xml
Imports Aldenor.Office
Imports Aldenor.Types

Partial Public Class DecorationWishbone
    Inherits Decoration

    Public Property TerminalAID As String = String.Empty
    Public Property TerminalBID As String = String.Empty
    ''' <summary>
    ''' When set, the span is shortened at that terminal's end by a sixth of the terminal's width,
    ''' or of its height when the span is vertical.
    ''' </summary>
    Public Property SharedA As Boolean
    Public Property SharedB As Boolean
    Public Property Text As String = String.Empty
    ''' <summary>
    ''' FontStyle is a bit set: 1 bold, 2 italic, 4 underline, 8 small caps. It is passed with
    ''' FontSize to SetFontSize.
    ''' </summary>
    Public Property FontSize As Double
    Public Property FontStyle As Integer
    ''' <summary>
    ''' X1, X2, Y1 and Y2 are used only in coordinate mode. Y2 is read only for vertical spans, and
    ''' X2 only for horizontal ones.
    ''' </summary>
    Public Property X1 As Double
    Public Property X2 As Double
    Public Property Y1 As Double
    Public Property Y2 As Double
    Public Property Direction As DsUcTerminalSide = DsUcTerminalSide.Unknown
    Public Property Condition As String = String.Empty
    Public Property Offset As Double
    Public Property ExtraWidth As Double

    ''' <summary>
    ''' Any Direction outside the four sides gives -1, which matches no drawing case, so nothing is
    ''' drawn.
    ''' </summary>
    Public ReadOnly Property Angle As Double
        Get
            Select Case Direction
                Case DsUcTerminalSide.Top : Return 0           ' Visio angle convention
                Case DsUcTerminalSide.Bottom : Return 180
                Case DsUcTerminalSide.Right : Return 90
                Case DsUcTerminalSide.Left : Return -90
                Case Else : Return -1
            End Select
        End Get
    End Property

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        TerminalAID = SwXml.GetAttributeString(xmlDecoration, "TerminalA", "")
        TerminalBID = SwXml.GetAttributeString(xmlDecoration, "TerminalB", "")
        SharedA = SwXml.GetAttributeBoolean(xmlDecoration, "SharedA", False)
        SharedB = SwXml.GetAttributeBoolean(xmlDecoration, "SharedB", False)
        ' The two-character sequence backslash-n in the attribute becomes a real line feed, which
        ' allows multi-line labels.
        Text = SwXml.GetAttributeString(xmlDecoration, "Text", "").Replace("\n", vbLf)
        ' The size is read as an integer (default 5) and stored as a Double.
        FontSize = SwXml.GetAttributeInteger(xmlDecoration, "FontSize", 5)

        ' Each true flag ORs its bit into FontStyle.
        Dim FontBold As Boolean = SwXml.GetAttributeBoolean(xmlDecoration, "FontBold", False)
        If FontBold Then FontStyle = FontStyle Or 1

        Dim FontItalic As Boolean = SwXml.GetAttributeBoolean(xmlDecoration, "FontItalic", False)
        If FontItalic Then FontStyle = FontStyle Or 2

        Dim FontUnderline As Boolean = SwXml.GetAttributeBoolean(xmlDecoration, "FontUnderline", False)
        If FontUnderline Then FontStyle = FontStyle Or 4

        Dim FontSmallCaps As Boolean = SwXml.GetAttributeBoolean(xmlDecoration, "FontSmallCaps", False)
        If FontSmallCaps Then FontStyle = FontStyle Or 8

        X1 = SwXml.GetAttributeDouble(xmlDecoration, "X1", 0)
        X2 = SwXml.GetAttributeDouble(xmlDecoration, "X2", 0)
        Y1 = SwXml.GetAttributeDouble(xmlDecoration, "Y1", 0)
        Y2 = SwXml.GetAttributeDouble(xmlDecoration, "Y2", 0)
        ' An absent or unrecognised Direction keeps Unknown, which makes coordinate mode draw
        ' nothing.
        Direction = SwXml.GetAttributeEnum(Of DsUcTerminalSide)(xmlDecoration, "Direction", DsUcTerminalSide.Unknown)
        Condition = SwXml.GetAttributeString(xmlDecoration, "Condition", "")
        Offset = SwXml.GetAttributeDouble(xmlDecoration, "Offset", 0)
        ExtraWidth = SwXml.GetAttributeDouble(xmlDecoration, "ExtraWidth", 0)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)
        Dim strErrorSource As String = String.Empty

        ' D is the gap from the terminal and H is the thickness (0.06) for horizontal spans. For
        ' vertical spans H becomes the span length and w the thickness.
        Dim x#, y#, w#, D#, H# : D = 0.02 : H = 0.06 ' Decoration coordinates, constant parameters
        Dim X_TA#, X_TB#, Y_TA#, Y_TB# ' Terminals coordinates

        ' If either terminal ID is empty, the shape is placed from X1, X2, Y1 and Y2 instead of
        ' from terminals.
        If TerminalAID = String.Empty OrElse TerminalBID = String.Empty Then
            ' -------------------------------------------
            ' Draw the wishbone from explicit coordinates
            ' -------------------------------------------

            Select Case Angle

                ' Horizontal: x is the left end, w the length and Y1 the top edge, while H stays
                ' 0.06.
                Case 0 ' Angle convention for Visio Shapes (degrees clockwise)
                    x = Math.Min(X1, X2)
                    w = Math.Max(X1, X2) - x
                    y = Y1

                Case 180
                    x = Math.Min(X1, X2)
                    w = Math.Max(X1, X2) - x
                    y = Y1

                ' Vertical: y is the upper end and H the length. w stays 0, so X1 is the center
                ' line of the dropped shape.
                Case 90
                    y = Math.Max(Y1, Y2)
                    H = y - Math.Min(Y1, Y2)
                    x = X1

                Case -90
                    y = Math.Max(Y1, Y2)
                    H = y - Math.Min(Y1, Y2)
                    x = X1

                Case Else
                    Exit Sub

            End Select

        Else
            ' -------------------------------------------
            ' Draw the wishbone spanning two terminals
            ' -------------------------------------------

            Dim Terminals As DsUcTerminalList = CTLR.Terminals
            Dim Terminal As DsUcTerminalBase = Terminals.FindTerminalByID(Me.TerminalAID)
            Dim BaseTerminal As DsUcTerminalBase = Terminals.FindTerminalByID(Me.TerminalBID)

            ' Both terminals must exist on the same side, because their midpoints along that side
            ' define the span.
            If Terminal Is Nothing OrElse BaseTerminal Is Nothing Then Exit Sub

            If Terminal.TerminalSide <> BaseTerminal.TerminalSide Then Exit Sub

            ' Direction is taken from the terminals, which means any Direction attribute is
            ' ignored in this mode.
            Me.Direction = Terminal.TerminalSide

            Select Case Direction
                Case DsUcTerminalSide.Top
                    y = Terminal.TerminalTop - Terminal.TerminalHeight - D

                Case DsUcTerminalSide.Bottom
                    y = Terminal.TerminalTop + H + D

                Case DsUcTerminalSide.Right
                    x = Terminal.TerminalLeft + Terminal.TerminalWidth + D

                Case DsUcTerminalSide.Left
                    x = Terminal.TerminalLeft - H - D

                Case Else
                    Exit Sub
            End Select

            ' Example: midpoints 1.0 (A) and 2.0 (B), each terminal 0.3 wide, with SharedA set. w
            ' = 1.0 - 0.05 = 0.95, and because x equals X_TA it moves to 1.05, so the span runs
            ' from 1.05 to 2.0.
            If Angle = 0 OrElse Angle = 180 Then
                ' Calcolo coordinate orizzontali:
                X_TA = Terminal.TerminalLeft + ((Terminal.TerminalWidth / 2))
                X_TB = BaseTerminal.TerminalLeft + ((BaseTerminal.TerminalWidth / 2))
                x = Math.Min(X_TA, X_TB)
                w = Math.Max(X_TA, X_TB) - x
                If SharedA Then w -= Terminal.TerminalWidth / 6
                If SharedB Then w -= BaseTerminal.TerminalWidth / 6
                If SharedA AndAlso x = X_TA Then x += Terminal.TerminalWidth / 6
                If SharedB AndAlso x = X_TB Then x += BaseTerminal.TerminalWidth / 6
            Else
                ' Calcolo coordinate verticali:
                w = H
                Y_TA = Terminal.TerminalTop - (Terminal.TerminalHeight / 2)
                Y_TB = BaseTerminal.TerminalTop - (BaseTerminal.TerminalHeight / 2)
                y = Math.Max(Y_TA, Y_TB)
                H = y - Math.Min(Y_TA, Y_TB)
                If SharedA Then H -= Terminal.TerminalHeight / 6
                If SharedB Then H -= BaseTerminal.TerminalHeight / 6
                If SharedA AndAlso y = Y_TA Then y -= Terminal.TerminalHeight / 6
                If SharedB AndAlso y = Y_TB Then y -= BaseTerminal.TerminalHeight / 6
            End If
        End If

        Dim master As Visio.Master
        Dim shpWishbone As Visio.Shape
        Dim shpWishboneE2 As SwVisioShape

        master = DirectCast(GetStencil(shpParent).Masters, Visio.IVMasters)("Wishbone")

        ' In coordinate mode with a vertical span, w is 0, so the center x equals X1.
        shpWishbone = DirectCast(shpParent, Visio.IVShape).Drop(master, x + (w / 2), y - (H / 2))   ' Position wishbone center
        shpWishboneE2 = New SwVisioShape(shpWishbone)

        If Angle = 0 OrElse Angle = 180 Then
            shpWishboneE2.SetCellDoubleValue("Width", w)
        End If
        ' Vertical spans put their length into Width and rely on the 90 or -90 rotation to stand
        ' upright.
        If Angle = 90 OrElse Angle = -90 Then
            shpWishboneE2.SetCellDoubleValue("Width", H)
        End If

        shpWishboneE2.SetCellDoubleValue("Angle", SwMath.DegreesToRadians(Angle)) ' Angle convention for Visio Shapes (degrees clockwise)
        ' The name uses the decoration's own ID rather than a terminal ID, so it works in both
        ' modes.
        shpWishbone.Name = String.Format("Stc_Wishbone_{0}", Me.DecorationID)
        shpWishbone.Text = Text
        shpWishboneE2.SetFontSize(FontSize, FontStyle)

        ' Only coordinate-mode labels with a line feed get the TxtPinY formula. Height*0 makes the
        ' pin 0.1 below the local origin whatever the shape's height.
        If TerminalAID = String.Empty OrElse TerminalBID = String.Empty Then
            If Text.Contains(vbLf) Then
                shpWishboneE2.SetCellFormula("TxtPinY", "Height*0-0.1")
            End If
        End If

        ' "{C}" in the condition is replaced by the parent's NameID before the text is written as
        ' the formula of the User.Condition cell.
        shpWishboneE2.SetCellFormula("User.Condition", Condition.Replace("{C}", shpParent.NameID))
        shpWishboneE2.SetCellDoubleValue("User.Offset", Offset)
        shpWishboneE2.SetCellDoubleValue("User.ExtraWidth", ExtraWidth)

    End Sub

End Class
