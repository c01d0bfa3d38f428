' Redraws a sensor or transmitter symbol inside an existing Visio shape from public fields set
' beforehand, then keeps the companion I/O point shapes on the page in step with it. DrawShape is
' the entry point. It removes the previous "DrawingGroup" sub-shape and surplus rows, sizes the
' shape to one 0.6-wide section per I/O point (plus one for communication terminals), and builds a
' new drawing group. Sections run right to left, with section 1 at the right. DrawSectionZero lays
' down the whole terminal strip and the power symbols. The per-section routines route leads from
' terminal posts up to I/O symbol connections, or out to the power symbols past the right edge.
' SectionTerminalCount and SectionRelayIndex turn Configuration, IoType and IoContacts into post
' counts and relay choices. Last, DrawIoPoints finds, drops, deletes or re-links the separate I/O
' point shapes for sections 2 and 3 through ShapeSheet formulas tied to the parent.
Option Strict On

Imports Visio = Microsoft.Office.Interop.Visio
Imports Aldenor.Office
Imports Aldenor.Types

''' <summary>
''' Keeps no link to a shape between calls: every drawing input is a public field read when
''' DrawShape runs, so the fields must be filled before each call.
''' </summary>
Public Class SensorTransmitterV4
#Region " Public Enumerations "
  ''' <summary>
  ''' DrawMountingSymbol uses this value only when neither ShowOnlyTerminals nor
  ''' ShowDifferentialTerminals is set.
  ''' </summary>
  Public Enum MountingLocations
    None = 0
    WallMounted = 1
    DuctMounted = 2
    DuctAveraging = 3
    PipeImmersion = 4
    OutsideAirMounted = 5
    StrapOn = 6
    GlassMounted = 7
    PipeMounted = 8
  End Enum
#End Region

#Region " Private Variables "
  ''' <summary>
  ''' Backing store for CText; slot 0 exists but CText never reads or writes it, so labels live in
  ''' slots 1 to 13.
  ''' </summary>
  Dim mvarCText(13) As String
#End Region

  ''' <summary>
  ''' Label number of the leftmost post; DrawSectionZero counts down from it, one number per post.
  ''' </summary>
  Public NumberOfTerminals As Integer
  ''' <summary>
  ''' Sets the section count, and so the shape width, and decides which linked I/O point shapes
  ''' DrawIoPoints keeps; only 1, 2 and 3 have cases there.
  ''' </summary>
  Public NumberOfIoPoints As Integer
  ''' <summary>
  ''' Wiring variant 1 to 7. It selects post counts in SectionTerminalCount, the lead layouts in
  ''' DrawSectionOne and DrawSectionTwo, and whether relay indices apply.
  ''' </summary>
  Public Configuration As Integer
  Public MountingLocation As MountingLocations
  ''' <summary>
  ''' Indexed by section number 1 to 3. "DI" marks a section that can be a relay; the value is
  ''' copied to the linked I/O point, and "AI" there selects the secondary point type list.
  ''' </summary>
  Public IoType(3) As String
  ''' <summary>
  ''' Per-section contact count; for sections 2 and 3 a value of 2 or 3 becomes the post count, any
  ''' other value falls back to the configuration default.
  ''' </summary>
  Public IoContacts(3) As Integer
  ''' <summary>
  ''' Copied into Prop.PointTypeShowOnly of linked I/O points whose type is "AI".
  ''' </summary>
  Public SecondaryPointTypeList As String
  ''' <summary>
  ''' Adds one section at the far left that gets a terminal block but no leads, and shifts the
  ''' linked I/O points by 0.3.
  ''' </summary>
  Public ShowCommunicationTerminals As Boolean
  ''' <summary>
  ''' When set, differential contacts are drawn at both ends and the mounting symbol is left out.
  ''' </summary>
  Public ShowDifferentialTerminals As Boolean
  ''' <summary>
  ''' Entry 1 labels the left contact, entry 2 the right one.
  ''' </summary>
  Public DifferentialTerminalText(2) As String
  ''' <summary>
  ''' Indexed by section; a non-empty entry draws a resistor between that section's two I/O
  ''' connections, labelled with the text.
  ''' </summary>
  Public IoResistorText(3) As String
  ''' <summary>
  ''' Entries 1 and 2 switch the upper (PinY 0.2) and lower (PinY -0.1) power symbols.
  ''' </summary>
  Public ShowPower(2) As Boolean
  ''' <summary>
  ''' In configurations 2, 3 and 4 this leaves out the lead from the remaining post to I/O
  ''' connection two.
  ''' </summary>
  Public IsLoopPowered As Boolean
  ''' <summary>
  ''' Shrinks the shape to 0.2 high, draws only the terminal strip and deletes the linked I/O point
  ''' shapes.
  ''' </summary>
  Public ShowOnlyTerminals As Boolean
  ''' <summary>
  ''' Indexed by SectionRelayIndex (1 or 2); a value of 1 puts the first lead on post one, any other
  ''' value on post two.
  ''' </summary>
  Public RelayConfiguration(2) As Integer

  ''' <summary>
  ''' Default property, so an instance can be indexed directly, as obj(3). Indices outside 1 to 13
  ''' read as an empty string and writes to them are dropped, so DrawSectionZero can ask for
  ''' terminal numbers below 1 without failing.
  ''' </summary>
  Default Public Property CText(ByVal intTerm As Integer) As String
    Get
      If intTerm >= 1 AndAlso Not intTerm > mvarCText.GetUpperBound(0) Then
        Return mvarCText(intTerm)
      Else
        Return String.Empty
      End If
    End Get
    Set(ByVal Value As String)
      If intTerm >= 1 AndAlso Not mvarCText.GetUpperBound(0) < intTerm Then
        mvarCText(intTerm) = Value
      End If
    End Set
  End Property

#Region " Private Constants "
  ''' <summary>
  ''' Layout is in drawing-group units: a section is the 0.5-wide I/O symbol plus a 0.05 margin on
  ''' each side, 0.6 in all, and the shape is 0.8 tall, or 0.2 when only terminals are shown.
  ''' </summary>
  Const DBL_IOWIDTH As Double = 0.5
  Const DBL_IOMARGIN_WIDTH As Double = 0.05
  Const DBL_SECTIONWIDTH As Double = DBL_IOWIDTH + (2 * DBL_IOMARGIN_WIDTH)
  Const DBL_SEGMENTHEIGHT As Double = 0.1
  Const DBL_IOHEIGHT As Double = 0.4
  Const DBL_TOTALHEIGHT As Double = 0.8
  Const DBL_TERMINALONLY_HEIGHT As Double = (2 * DBL_SEGMENTHEIGHT)
  Const DBL_POWERINDENTWIDTH As Double = 0.1
  Const DBL_POWERINDENTHEIGHT_1 As Double = 0.2
  Const DBL_POWERINDENTHEIGHT_2 As Double = -0.1
  Const DBL_POWERWIDTH As Double = 0.45
  Const DBL_POWERHEIGHT As Double = 0.2
  Const DBL_RESISTORINDENT As Double = 0.02
  Const DBL_RESISTORAMPLITUDE As Double = 0.025
  Const DBL_DIFFERENTIALTERMINAL_EXTENT As Double = 0.1
  Const DBL_DIFFERENTIALTERMINAL_HEIGHT As Double = 0.2
  Const INT_FONTSIZE As Integer = 6
  Const INT_FONTSIZE_SMALLER As Integer = 4
  ''' <summary>
  ''' Terminal blocks span y 0.1 to 0.2 on top of the 0.1-high base strip, so leads start at 0.2 on
  ''' the block tops and end at 0.4 on the I/O symbol.
  ''' </summary>
  Const YPOS_TERMINALSTRIP As Double = 0.2
  Const YPOS_IOPOINT_BOTTOM As Double = 0.4
  Const YPOS_GUTTER_MIDDLE As Double = YPOS_TERMINALSTRIP + DBL_SEGMENTHEIGHT
  Const YPOS_POWER_BOTTOM As Double = 0.25
  ''' <summary>
  ''' Works out to 0.3 + 0.05 = 0.35, since YPOS_POWER_MIDDLE is 0.3.
  ''' </summary>
  Const YPOS_POWER_TOP As Double = YPOS_POWER_MIDDLE + (DBL_SEGMENTHEIGHT / 2)
  Const YPOS_POWER_MIDDLE As Double = YPOS_TERMINALSTRIP + DBL_SEGMENTHEIGHT
  ''' <summary>
  ''' The lead rows 0.25 and 0.35 sit 0.05 and 0.15 above the first power symbol's PinY of 0.2.
  ''' These two rows (-0.05, 0.05) keep the same offsets from the second symbol's PinY of -0.1.
  ''' </summary>
  Const YPOS_POWER_BOTTOM_2 As Double = -0.05
  Const YPOS_POWER_TOP_2 As Double = 0.05
#End Region

#Region " Private Functions "
  ''' <summary>
  ''' Equals the width DrawShape gives the shape. Leads that go to the power symbols end at
  ''' TotalWidth + 0.1, the PinX given to both power symbols.
  ''' </summary>
  Private Function TotalWidth() As Double
    Return (DBL_SECTIONWIDTH * NumberOfSections)
  End Function

  ''' <summary>
  ''' Centre of post n when the section is split into equal posts. For three posts, post 1 is at
  ''' dblLeft + 0.6 × 0.5 / 3 = dblLeft + 0.1 and post 3 at dblLeft + 0.5.
  ''' </summary>
  Private Function XPosTerminalPost(ByVal dblLeft As Double, ByVal intTerminalPosition As Integer, ByVal intNumberOfTerminals As Integer) As Double
    Return (dblLeft + (DBL_SECTIONWIDTH * (intTerminalPosition - 0.5) / intNumberOfTerminals))
  End Function

  ''' <summary>
  ''' Connection points of the I/O symbol at one and two thirds of the section: position 1 is
  ''' dblLeft + 0.2, position 2 is dblLeft + 0.4. VB's / operator yields a Double, so 1/3 is not
  ''' truncated to zero.
  ''' </summary>
  Private Function XPosIoPoint(ByVal dblLeft As Double, ByVal intTerminalPosition As Integer) As Double
    Return (dblLeft + (DBL_SECTIONWIDTH * (intTerminalPosition / 3)))
  End Function
#End Region

#Region " Shape Drawing Subroutines "
  ''' <summary>
  ''' The steps run in a fixed order. The old group must be gone before a new one named DrawingGroup
  ''' is created, and the shape is sized before the group is built with the same width and height.
  ''' I/O point shapes are handled last, after the geometry. The error text returned by DrawIoPoints
  ''' is not used here.
  ''' </summary>
  Public Sub DrawShape(ByVal shpParent As Visio.Shape)
    Dim shpDrawingGroup As DsComplexShape
    Dim dblGroupPinX As Double
    Dim dblLeft As Double
    Dim dblWidth As Double
    Dim dblHeight As Double
    Dim drawingGroupParams As Aldenor.Office.SwVisioDrawingGroupShape.CreateParameters
    Dim drawingGroupShape As Aldenor.Office.SwVisioDrawingGroupShape
    Dim shpDrawingGroupExisting As Visio.Shape
    Dim excpt As Exception
    Dim intRowCount As Integer
    Dim intSection As Integer
    Dim intNumberOfSections As Integer

    shpDrawingGroup = New DsComplexShape(shpParent)
    Try
      'The reason this line is in here is because if it were not then the drawing was being distorted with each run
      'This code deletes the drawing group
      shpDrawingGroupExisting = shpParent.Shapes.Item("DrawingGroup")
      ' When no DrawingGroup sub-shape exists, Shapes.Item throws and the empty catch lets a first
      ' draw go on.
      shpDrawingGroupExisting.Delete()
    Catch excpt
    End Try

    ' Remove rows beyond the fifth
    intRowCount = shpParent.RowCount(9)
    ' Deleting row 5 again and again keeps rows 0 to 4: with eight rows the loop runs three times
    ' and stops at five.
    While intRowCount >= 6
      shpParent.DeleteRow(9, 5)
      intRowCount -= 1
    End While

    ' Make sure any custom shape views are removed before drawing
    shpDrawingGroup.ClearCustomComponents()
    ' Save PinX for later restore
    dblGroupPinX = shpDrawingGroup.GetCellDoubleValue("PinX")

    ' Draw DrawingGroup for shape, based on size of registered shape
    dblWidth = DBL_SECTIONWIDTH * NumberOfSections()
    ' The terminal-only height of 0.2 covers just the base strip and the terminal blocks.
    dblHeight = SwDouble.IIf(Me.ShowOnlyTerminals, DBL_TERMINALONLY_HEIGHT, DBL_TOTALHEIGHT)
    shpDrawingGroup.SetSize(dblWidth, dblHeight)

    ' Create drawing group object for shape, with name "DrawingGroup", location 0/0 (will be centered in DbMasterShape.Create),
    '   size based on registered shape, and name of "DrawingGroup", and line color set to shape line color
    drawingGroupParams = New Aldenor.Office.SwVisioDrawingGroupShape.CreateParameters(dblWidth, dblHeight, 0, 0, "DrawingGroup")
    ' Line colour is a formula on the parent's User.U63 cell, so the drawing follows later changes
    ' to that cell.
    drawingGroupParams.LineColorFormula = shpParent.NameID & "!User.U63"
    drawingGroupShape = Aldenor.Office.SwVisioDrawingGroupShape.CreateDrawingGroupShape(shpParent, drawingGroupParams)

    'Draw individual sections
    'Each section includes terminal and I/O point
    intNumberOfSections = NumberOfSections()
    ' Runs from 0 to NumberOfSections inclusive, one pass more than the count: pass 0 draws the
    ' shared strip, passes 1 to N the sections. Left edges count from the right. With N = 3,
    ' section 1 starts at 1.2, section 2 at 0.6 and section 3 at 0, matching the right-to-left
    ' order of the blocks in DrawSectionZero.
    For intSection = 0 To intNumberOfSections
      dblLeft = (NumberOfSections() - intSection) * DBL_SECTIONWIDTH
      Call DrawSection(shpParent, drawingGroupShape, intSection, dblLeft)
    Next

    ' If not only terminals
    If Not ShowOnlyTerminals Then
      ' If not showing differential terminals, draw mounting symbol
      If Not ShowDifferentialTerminals Then
        Call DrawMountingSymbol(shpParent, drawingGroupShape, dblWidth)
      End If
    End If

    ' If showing differential terminals, draw differential terminals
    If ShowDifferentialTerminals Then
      Call DrawDifferentialTerminals(shpParent, drawingGroupShape, dblWidth)
    End If

    ' The linked points' PinX/PinY formulas reference the parent's pin, so restoring PinX below
    ' still carries them along.
    DrawIoPoints(shpParent)

    ' Restore PinX
    shpDrawingGroup.SetCellDoubleValue("PinX", dblGroupPinX)
  End Sub

  ''' <summary>
  ''' One section per I/O point, plus one for communication terminals. For example, 2 points with
  ''' communication terminals give 3 sections, 1.8 wide.
  ''' </summary>
  Private Function NumberOfSections() As Integer
    Return (NumberOfIoPoints + SwInteger.IIf(Me.ShowCommunicationTerminals, 1, 0))
  End Function

  ''' <summary>
  ''' Skips the communication section (the last one, when shown), so that section only gets its
  ''' terminal block from DrawSectionZero. Section 0 draws the full-width strip. Sections 1 to 3
  ''' draw leads, and a resistor when IoResistorText has an entry for the section, only when more
  ''' than terminals is wanted. Higher section numbers have no lead routine.
  ''' </summary>
  Private Sub DrawSection(ByVal shpParent As Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal intSection As Integer, ByVal dblLeft As Double)
    ' If not the last section or not showing communication terminal
    If intSection <> NumberOfSections() OrElse Not ShowCommunicationTerminals Then
      Select Case intSection
        Case 0
          DrawSectionZero(shpParent, shpDrawingGroup)
        Case 1
          ' If not only terminals
          If Not ShowOnlyTerminals Then
            DrawSectionOne(shpParent, shpDrawingGroup, dblLeft)
          End If
        Case 2
          ' If not only terminals
          If Not ShowOnlyTerminals Then
            DrawSectionTwo(shpParent, shpDrawingGroup, dblLeft)
          End If
        Case 3
          ' If not only terminals
          If Not ShowOnlyTerminals Then
            DrawSectionThree(shpParent, shpDrawingGroup, dblLeft)
          End If
      End Select

      ' If not only terminals
      If Not ShowOnlyTerminals Then
        ' If this section has resistors
        If IoResistorText(intSection) <> String.Empty Then
          ' Draw resistor
          DrawIoResistor(shpParent, shpDrawingGroup, dblLeft, intSection)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Instance form that feeds this object's Configuration, IoContacts and IoType to the shared
  ''' overload.
  ''' </summary>
  Private Function SectionTerminalCount(ByVal intSection As Integer, Optional ByRef boolIsDiRelay As Boolean = False) As Integer
    Return SectionTerminalCount(intSection, Configuration, IoContacts, IoType, boolIsDiRelay)
  End Function

  ''' <summary>
  ''' Section 1 has 2 posts in configuration 3, 4 in configurations 5 to 7, and 3 otherwise.
  ''' Sections 2 and 3 take IoContacts when it is 2 or 3, else 2 posts for configurations 1 to 3 and
  ''' 3 for 4 to 7. Section 4 has 3. Any other section number, or a configuration outside 1 to 7 for
  ''' sections 2 and 3, reaches End Function and yields Integer's default, 0.
  ''' </summary>
  Shared Function SectionTerminalCount(ByVal intSection As Integer, ByVal intConfiguration As Integer, ByVal intIoContacts() As Integer, ByVal strIoType() As String, Optional ByRef boolIsDiRelay As Boolean = False) As Integer
    Select Case intSection
      Case 1
        Select Case intConfiguration
          Case 1, 2, 4
            Return (3)
          Case 3
            Return (2)
          Case 5, 6, 7
            Return (4)
          Case Else
            Return (3)
        End Select
      Case 2, 3
        Select Case intConfiguration
          Case 1, 2, 3
            Select Case intIoContacts(intSection)
              Case 2, 3
                ' boolIsDiRelay is only ever set to True here and never cleared, so it keeps the
                ' caller's value unless a DI section with 2 or 3 contacts is found.
                If strIoType(intSection) = "DI" Then
                  boolIsDiRelay = True
                End If
                Return (intIoContacts(intSection))
              Case Else
                Return 2
            End Select
          Case 4, 5, 6, 7
            Select Case intIoContacts(intSection)
              Case 2, 3
                If strIoType(intSection) = "DI" Then
                  boolIsDiRelay = True
                End If
                Return (intIoContacts(intSection))
              Case Else
                Return 3
            End Select
        End Select
      Case 4
        Return 3
    End Select
  End Function

  ''' <summary>
  ''' Picks which RelayConfiguration entry applies to a section by counting DI sections with three
  ''' contacts. Section 2 gets 1 if it is one. Section 3 gets 2 when both sections are, and 1 when
  ''' only section 3 is. Everything else gets 0, meaning no relay entry: section 1, other cases and
  ''' configurations 1 and 2. Example: section 2 DI with 2 contacts and section 3 DI with 3 contacts
  ''' gives section 3 index 1.
  ''' </summary>
  Private Function SectionRelayIndex(ByVal intSection As Integer) As Integer
    Select Case Me.Configuration
      Case 3, 4, 5, 6, 7
        Select Case intSection
          Case 1
            Return (0)
          Case 2
            If Me.IoType(2) = "DI" AndAlso Me.IoContacts(2) = 3 Then
              Return (1)
            Else
              Return (0)
            End If
          Case 3
            If Me.IoType(3) = "DI" AndAlso Me.IoContacts(3) = 3 Then
              If Me.IoType(2) = "DI" AndAlso Me.IoContacts(2) = 3 Then
                Return (2)
              Else
                Return (1)
              End If
            Else
              Return (0)
            End If
          Case Else
            Return (0)
        End Select
      Case Else
        Return (0)
    End Select
  End Function

  ' Draw section zero
  Private Sub DrawSectionZero(ByVal shpParent As Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape)
    ' Label buffer used from index 1; entries 3 and 4 are written only when a block has that many
    ' posts.
    Dim strTermText(4) As String
    Dim intCurrentTerminal As Integer
    Dim intCurrentSection As Integer
    Dim dblLeft As Double
    Dim intFontSize As Integer
    Dim drawPowerParams1 As SwVisioDrawingGroupShape.DrawPowerConnectionsSymbolParameters
    Dim drawPowerParams2 As SwVisioDrawingGroupShape.DrawPowerConnectionsSymbolParameters

    ' Base strip across the full width, y 0 to 0.1; the terminal blocks sit on top of it.
    shpDrawingGroup.DrawRectangle(0, 0, TotalWidth(), DBL_SEGMENTHEIGHT)

    dblLeft = 0
    'Start at number of terminals, and starts at top row of terminals
    intCurrentTerminal = NumberOfTerminals
    ' Blocks are laid left to right from the highest section down, with labels counting down from
    ' NumberOfTerminals. Example: five terminals and two sections of 2 and 3 posts. Section 2 at x
    ' 0 gets 5 and 4; section 1 at x 0.6 gets 3, 2 and 1.
    intCurrentSection = NumberOfSections()
    While intCurrentSection >= 1
      'This code should pick up the terminal pattern expected
      intFontSize = INT_FONTSIZE
      strTermText(1) = Me.CText(intCurrentTerminal)
      strTermText(2) = Me.CText(intCurrentTerminal - 1)
      If Me.SectionTerminalCount(intCurrentSection) >= 3 Then
        strTermText(3) = Me.CText(intCurrentTerminal - 2)
        If Me.SectionTerminalCount(intCurrentSection) >= 4 Then
          strTermText(4) = Me.CText(intCurrentTerminal - 3)
          ' With four posts each one is only 0.15 wide, so its labels use the smaller font.
          intFontSize = INT_FONTSIZE_SMALLER
        End If
      End If
      Me.DrawTerminalBlock(shpDrawingGroup, dblLeft, DBL_SEGMENTHEIGHT, DBL_SECTIONWIDTH, DBL_SEGMENTHEIGHT, Me.SectionTerminalCount(intCurrentSection), strTermText, intFontSize)
      dblLeft += DBL_SECTIONWIDTH
      ' SectionTerminalCount reads only fields, so repeated calls within one pass agree and the
      ' countdown stays in step with the block just drawn.
      intCurrentTerminal -= Me.SectionTerminalCount(intCurrentSection)
      intCurrentSection -= 1
    End While

    ' If showing power one, and not show only terminals
    If Me.ShowPower(1) AndAlso Not Me.ShowOnlyTerminals Then
      drawPowerParams1 = New SwVisioDrawingGroupShape.DrawPowerConnectionsSymbolParameters
      ' Both power symbols stand 0.1 past the right edge, where the section-one leads end.
      drawPowerParams1.PinX = DBL_SECTIONWIDTH * NumberOfSections() + DBL_POWERINDENTWIDTH
      drawPowerParams1.PinY = DBL_TERMINALONLY_HEIGHT
      drawPowerParams1.Width = DBL_POWERWIDTH
      drawPowerParams1.Height = DBL_POWERHEIGHT
      drawPowerParams1.FontSize = 6

      ' Labels are formulas on the parent's power cells, so they update when those cells change
      ' without a redraw.
      drawPowerParams1.TextFormulas(1, 1) = shpParent.NameID & "!" & DsCellNames.PowerConnections.PowerUpperLeft(1)
      drawPowerParams1.TextFormulas(1, 2) = shpParent.NameID & "!" & DsCellNames.PowerConnections.PowerUpperRight(1)
      drawPowerParams1.TextFormulas(2, 1) = shpParent.NameID & "!" & DsCellNames.PowerConnections.PowerLowerLeft(1)
      drawPowerParams1.TextFormulas(2, 2) = shpParent.NameID & "!" & DsCellNames.PowerConnections.PowerLowerRight(1)

      Call shpDrawingGroup.DrawPowerConnectionsSymbol(drawPowerParams1)
    End If

    ' If showing power two, and not show only terminals
    If Me.ShowPower(2) AndAlso Not Me.ShowOnlyTerminals Then
      drawPowerParams2 = New SwVisioDrawingGroupShape.DrawPowerConnectionsSymbolParameters
      drawPowerParams2.PinX = DBL_SECTIONWIDTH * NumberOfSections() + DBL_POWERINDENTWIDTH
      drawPowerParams2.PinY = DBL_POWERINDENTHEIGHT_2
      drawPowerParams2.Width = DBL_POWERWIDTH
      drawPowerParams2.Height = DBL_POWERHEIGHT
      drawPowerParams2.FontSize = 6

      ' Set default power values for terminal two, if never set
      If Not Aldenor.Office.SwVisioShape.CellExists(shpParent, "User.Power2_11", False) Then
        ' Runs only when User.Power2_11 is absent, so values already set on the shape survive
        ' later redraws.
        Aldenor.Office.SwVisioShape.SetCellStringValue(shpParent, DsCellNames.PowerConnections.PowerUpperLeft(2), "4")
        Aldenor.Office.SwVisioShape.SetCellStringValue(shpParent, DsCellNames.PowerConnections.PowerUpperRight(2), "TCP1")
        Aldenor.Office.SwVisioShape.SetCellStringValue(shpParent, DsCellNames.PowerConnections.PowerLowerLeft(2), "3")
        Aldenor.Office.SwVisioShape.SetCellStringValue(shpParent, DsCellNames.PowerConnections.PowerLowerRight(2), "1")
      End If

      drawPowerParams2.TextFormulas(1, 1) = shpParent.NameID & "!" & DsCellNames.PowerConnections.PowerUpperLeft(2)
      drawPowerParams2.TextFormulas(1, 2) = shpParent.NameID & "!" & DsCellNames.PowerConnections.PowerUpperRight(2)
      drawPowerParams2.TextFormulas(2, 1) = shpParent.NameID & "!" & DsCellNames.PowerConnections.PowerLowerLeft(2)
      drawPowerParams2.TextFormulas(2, 2) = shpParent.NameID & "!" & DsCellNames.PowerConnections.PowerLowerRight(2)

      Call shpDrawingGroup.DrawPowerConnectionsSymbol(drawPowerParams2)
    End If
  End Sub

  Private Sub DrawTerminalBlock(
    ByVal shpDrawingGroup As SwVisioDrawingGroupShape,
    ByVal dblLeft As Double,
    ByVal dblBottom As Double,
    ByVal dblWidth As Double,
    ByVal dblHeight As Double,
    ByVal intNumberOfTerminals As Integer,
    ByVal strTerminalText() As String,
    ByVal intFontSize As Integer
  )

    ' A post count other than 2, 3 or 4 draws nothing, so a 0 from SectionTerminalCount leaves a
    ' gap in the strip.
    Select Case intNumberOfTerminals
      ' The labels here use YPOS_POWER_BOTTOM (0.25) as the quarter point: with width 0.6 the two
      ' labels centre at 0.15 and 0.45 from the block's left edge.
      Case 2
        'Two terms, collapsing them to one full terminal block
        ' Draw left and right terminal rectangles
        shpDrawingGroup.DrawRectangle(dblLeft, dblBottom, dblLeft + (dblWidth / 2), dblBottom + dblHeight)
        shpDrawingGroup.DrawRectangle(dblLeft + (dblWidth / 2), dblBottom, dblLeft + dblWidth, dblBottom + dblHeight)

        ' Draw text
        shpDrawingGroup.DrawText(strTerminalText(1), dblLeft + (dblWidth * YPOS_POWER_BOTTOM), dblBottom + (dblHeight / 2), SwVisioDrawingGroupShape.HorizontalAlignment.Center, SwVisioDrawingGroupShape.VerticalAlignment.Middle, intFontSize, 2)
        shpDrawingGroup.DrawText(strTerminalText(2), dblLeft + (dblWidth * 0.75), dblBottom + (dblHeight / 2), SwVisioDrawingGroupShape.HorizontalAlignment.Center, SwVisioDrawingGroupShape.VerticalAlignment.Middle, intFontSize, 2)

      ' Thirds are approximated as 0.333 and 0.666, and labels centre at 1/6, 1/2 and 5/6 of the
      ' width.
      Case 3
        ' Draw left, right, and middle terminal rectangles
        shpDrawingGroup.DrawRectangle(dblLeft, dblBottom, dblLeft + (dblWidth * 0.333), dblBottom + dblHeight)
        shpDrawingGroup.DrawRectangle(dblLeft + (dblWidth * 0.333), dblBottom, dblLeft + (dblWidth * 0.666), dblBottom + dblHeight)
        shpDrawingGroup.DrawRectangle(dblLeft + (dblWidth * 0.666), dblBottom, dblLeft + dblWidth, dblBottom + dblHeight)

        ' Draw text
        shpDrawingGroup.DrawText(strTerminalText(1), dblLeft + (dblWidth * 0.1666), dblBottom + (dblHeight / 2), SwVisioDrawingGroupShape.HorizontalAlignment.Center, SwVisioDrawingGroupShape.VerticalAlignment.Middle, intFontSize, 2)
        shpDrawingGroup.DrawText(strTerminalText(2), dblLeft + (dblWidth * 0.5), dblBottom + (dblHeight / 2), SwVisioDrawingGroupShape.HorizontalAlignment.Center, SwVisioDrawingGroupShape.VerticalAlignment.Middle, intFontSize, 2)
        shpDrawingGroup.DrawText(strTerminalText(3), dblLeft + (dblWidth * 0.8333), dblBottom + (dblHeight / 2), SwVisioDrawingGroupShape.HorizontalAlignment.Center, SwVisioDrawingGroupShape.VerticalAlignment.Middle, intFontSize, 2)

      ' YPOS_POWER_BOTTOM again acts as the fraction 0.25, giving quarter-width posts with labels
      ' at the odd eighths.
      Case 4
        ' Draw left, right, and two inner terminal rectangles
        shpDrawingGroup.DrawRectangle(dblLeft, dblBottom, dblLeft + (dblWidth * YPOS_POWER_BOTTOM), dblBottom + dblHeight)
        shpDrawingGroup.DrawRectangle(dblLeft + (dblWidth * YPOS_POWER_BOTTOM), dblBottom, dblLeft + (dblWidth / 2), dblBottom + dblHeight)
        shpDrawingGroup.DrawRectangle(dblLeft + (dblWidth / 2), dblBottom, dblLeft + ((3 * dblWidth) / 4), dblBottom + dblHeight)
        shpDrawingGroup.DrawRectangle(dblLeft + ((3 * dblWidth) / 4), dblBottom, dblLeft + dblWidth, dblBottom + dblHeight)

        ' Draw text
        shpDrawingGroup.DrawText(strTerminalText(1), dblLeft + ((1 * dblWidth) / 8), dblBottom + (dblHeight / 2), SwVisioDrawingGroupShape.HorizontalAlignment.Center, SwVisioDrawingGroupShape.VerticalAlignment.Middle, intFontSize, 2)
        shpDrawingGroup.DrawText(strTerminalText(2), dblLeft + ((3 * dblWidth) / 8), dblBottom + (dblHeight / 2), SwVisioDrawingGroupShape.HorizontalAlignment.Center, SwVisioDrawingGroupShape.VerticalAlignment.Middle, intFontSize, 2)
        shpDrawingGroup.DrawText(strTerminalText(3), dblLeft + ((5 * dblWidth) / 8), dblBottom + (dblHeight / 2), SwVisioDrawingGroupShape.HorizontalAlignment.Center, SwVisioDrawingGroupShape.VerticalAlignment.Middle, intFontSize, 2)
        shpDrawingGroup.DrawText(strTerminalText(4), dblLeft + ((7 * dblWidth) / 8), dblBottom + (dblHeight / 2), SwVisioDrawingGroupShape.HorizontalAlignment.Center, SwVisioDrawingGroupShape.VerticalAlignment.Middle, intFontSize, 2)
    End Select
  End Sub

  ''' <summary>
  ''' Places the resistor between the two I/O connections. Short 0.02 leads run inward from left +
  ''' 0.2 and left + 0.4 at y 0.4, with a zigzag 0.16 long starting at left + 0.22. The label is
  ''' centred at left + 0.3 just above, at y 0.425.
  ''' </summary>
  Private Sub DrawIoResistor(ByVal shpParent As Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal dblLeft As Double, ByVal intIoNumber As Integer)
    ' Draw left resistor lead
    shpDrawingGroup.DrawLine(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM, XPosIoPoint(dblLeft, 1) + DBL_RESISTORINDENT, YPOS_IOPOINT_BOTTOM)

    ' Draw right resistor lead
    shpDrawingGroup.DrawLine(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM, XPosIoPoint(dblLeft, 2) - DBL_RESISTORINDENT, YPOS_IOPOINT_BOTTOM)

    Call shpDrawingGroup.DrawResistorHorizontalSymbol(dblLeft + DBL_SECTIONWIDTH / 3 + DBL_RESISTORINDENT, DBL_IOHEIGHT, (DBL_SECTIONWIDTH / 3) - (2 * DBL_RESISTORINDENT), DBL_RESISTORAMPLITUDE, 3)

    ' Draw resistor ID above resistor
    Call shpDrawingGroup.DrawText(Me.IoResistorText(intIoNumber), dblLeft + DBL_SECTIONWIDTH / 2, DBL_IOHEIGHT + DBL_SEGMENTHEIGHT / 4, SwVisioDrawingGroupShape.HorizontalAlignment.Center, SwVisioDrawingGroupShape.VerticalAlignment.Bottom, INT_FONTSIZE_SMALLER, 0)
  End Sub

  ' Draw section one
  Private Sub DrawSectionOne(ByVal shpParent As Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal dblLeft As Double)
    Dim drawIoPointParams As SwVisioDrawingGroupShape.DrawIoPointSymbolParameters
    Dim dblFarLeft As Double
    Dim dblFarRight As Double

    ' Set io point draw parameters
    drawIoPointParams = New SwVisioDrawingGroupShape.DrawIoPointSymbolParameters
    ' The I/O symbol starts one margin (0.05) inside the section and spans the 0.5 I/O width.
    drawIoPointParams.PinX = dblLeft + DBL_IOMARGIN_WIDTH
    drawIoPointParams.PinY = DBL_IOHEIGHT
    drawIoPointParams.Width = DBL_IOWIDTH
    drawIoPointParams.Height = DBL_IOHEIGHT

    ' Set text formulas
    drawIoPointParams.SoftwareTagTextFormula = shpParent.NameID & "!Prop.P16"
    ' Device, tag and point texts are formulas on the parent's Prop cells, so property edits show
    ' without a redraw.
    drawIoPointParams.DeviceTextFormula = shpParent.NameID & "!Prop.P15"
    drawIoPointParams.PointP1TextFormula = shpParent.NameID & "!Prop.P17"
    drawIoPointParams.PointP2TextFormula = shpParent.NameID & "!Prop.P18"

    shpDrawingGroup.DrawIoPointSymbol(drawIoPointParams)

    ' Configuration 1 wires only posts 1 and 3, each to one symbol connection. The other cases
    ' also run leads past the right edge to x TotalWidth + 0.1, at y 0.25 and 0.35 for the first
    ' power symbol and -0.05 and 0.05 for the second. Values outside 1 to 7 draw only the symbol.
    Select Case Configuration
      Case 1
        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 1, 3), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 1, 3), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 3, 3), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 3, 3), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)

      ' Post one feeds connection one. Post three goes to the power symbol's lower row (0.25), and
      ' connection two goes to its upper row (0.35).
      Case 2, 4
        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 1, 3), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 1, 3), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 3, 3), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 3, 3), YPOS_POWER_BOTTOM)
        shpDrawingGroup.DrawLineTo(TotalWidth + DBL_POWERINDENTWIDTH, YPOS_POWER_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_TOP)
        shpDrawingGroup.DrawLineTo(TotalWidth() + DBL_POWERINDENTWIDTH, YPOS_POWER_TOP)

        ' If not loop powered to terminal two
        If Not IsLoopPowered Then
          ' When loop powered, post two stays unconnected and connection two joins only the power
          ' row.
          shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 2, 3), YPOS_TERMINALSTRIP)
          shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 3), YPOS_POWER_TOP)
          shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_TOP)
        End If

      Case 3
        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 2, 2), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 2), YPOS_POWER_BOTTOM)
        shpDrawingGroup.DrawLineTo(TotalWidth() + DBL_POWERINDENTWIDTH, YPOS_POWER_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_TOP)
        shpDrawingGroup.DrawLineTo(TotalWidth() + DBL_POWERINDENTWIDTH, YPOS_POWER_TOP)

        ' No need to draw lead if loop powered from terminal two
        If Not IsLoopPowered Then
          shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 1, 2), YPOS_TERMINALSTRIP)
          shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 1, 2), YPOS_POWER_TOP)
          shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_TOP)
        End If

      Case 5
        ' Set X and Y factors
        dblFarLeft = (YPOS_GUTTER_MIDDLE - YPOS_TERMINALSTRIP) / 3
        dblFarRight = DBL_RESISTORAMPLITUDE

        ' Post four feeds the second power symbol's lower row (-0.05), and post three below feeds
        ' its upper row (0.05).
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 4, 4), 0.2)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 4, 4), 0.2 + dblFarLeft)
        shpDrawingGroup.DrawLineTo(TotalWidth() + dblFarRight, 0.2 + dblFarLeft)
        shpDrawingGroup.DrawLineTo(TotalWidth() + dblFarRight, YPOS_POWER_BOTTOM_2)
        shpDrawingGroup.DrawLineTo(TotalWidth() + 0.1, YPOS_POWER_BOTTOM_2)

        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 3, 4), 0.2)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 3, 4), 0.2 + dblFarLeft * 2)
        shpDrawingGroup.DrawLineTo(TotalWidth() + dblFarRight * 2, 0.2 + dblFarLeft * 2)
        shpDrawingGroup.DrawLineTo(TotalWidth() + dblFarRight * 2, 0.05)
        shpDrawingGroup.DrawLineTo(TotalWidth() + 0.1, 0.05)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_POWER_MIDDLE + DBL_RESISTORAMPLITUDE)
        ' The arc from 0.325 down to 0.275 is centred on y 0.3, where the post-one lead drawn
        ' below crosses this vertical, so the lead hops over it instead of meeting it.
        shpDrawingGroup.DrawArcTo(XPosIoPoint(dblLeft, 1), YPOS_POWER_MIDDLE - DBL_RESISTORAMPLITUDE, DBL_RESISTORAMPLITUDE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), 0.2 + dblFarLeft * 1.5)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 4), 0.2 + dblFarLeft * 1.5)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 4), 0.2)

        ' Post one feeds the first power symbol's lower row, and connection two feeds its upper
        ' row.
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 1, 4), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 1, 4), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(TotalWidth() + dblFarRight * 3, YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(TotalWidth() + dblFarRight * 3, YPOS_POWER_BOTTOM)
        shpDrawingGroup.DrawLineTo(TotalWidth() + 0.1, YPOS_POWER_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_TOP)
        shpDrawingGroup.DrawLineTo(TotalWidth() + 0.1, YPOS_POWER_TOP)

      Case 6
        ' Posts one and four both end on the 0.25 row that runs to the first power symbol. Posts
        ' two and three each hop over that row with an arc and rise to 0.35 to reach the two
        ' symbol connections.
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 1, 4), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 1, 4), YPOS_POWER_BOTTOM)
        shpDrawingGroup.DrawLineTo(TotalWidth() + DBL_POWERINDENTWIDTH, YPOS_POWER_BOTTOM)

        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 4, 4), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 4, 4), YPOS_POWER_BOTTOM)

        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 2, 4), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 4), YPOS_TERMINALSTRIP + DBL_RESISTORAMPLITUDE)
        shpDrawingGroup.DrawArcTo(XPosTerminalPost(dblLeft, 2, 4), YPOS_POWER_BOTTOM + DBL_RESISTORAMPLITUDE, DBL_RESISTORAMPLITUDE)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 4), YPOS_POWER_TOP)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_POWER_TOP)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM)

        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 3, 4), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 3, 4), YPOS_TERMINALSTRIP + DBL_RESISTORAMPLITUDE)
        shpDrawingGroup.DrawArcTo(XPosTerminalPost(dblLeft, 3, 4), YPOS_POWER_BOTTOM + DBL_RESISTORAMPLITUDE, DBL_RESISTORAMPLITUDE)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 3, 4), YPOS_POWER_TOP)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_TOP)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)

        ' Connection two is also carried along the 0.35 row to the power symbol's upper row.
        shpDrawingGroup.DrawMoveTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_TOP)
        shpDrawingGroup.DrawLineTo(TotalWidth() + DBL_POWERINDENTWIDTH, YPOS_POWER_TOP)

      Case 7
        ' Set lead height
        dblFarLeft = YPOS_IOPOINT_BOTTOM - DBL_RESISTORAMPLITUDE

        ' The post-one run at 0.375 sits just under the symbol's bottom (0.4), above the 0.3 and
        ' 0.35 runs used by the other leads.
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 1, 4), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 1, 4), dblFarLeft)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), dblFarLeft)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM)

        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 2, 4), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 4), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)

        shpDrawingGroup.DrawMoveTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_TOP)
        shpDrawingGroup.DrawLineTo(TotalWidth() + DBL_POWERINDENTWIDTH, YPOS_POWER_TOP)

        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 3, 4), YPOS_TERMINALSTRIP)
        ' Post three (at left + 0.375) stops at 0.3 on the post-two run, which spans left + 0.225
        ' to left + 0.4, so it joins that lead.
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 3, 4), YPOS_POWER_MIDDLE)

        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 4, 4), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 4, 4), YPOS_POWER_BOTTOM)
        shpDrawingGroup.DrawLineTo(TotalWidth() + DBL_POWERINDENTWIDTH, YPOS_POWER_BOTTOM)
    End Select
  End Sub

  ' Draw section two
  Private Sub DrawSectionTwo(ByVal shpParent As Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal dblLeft As Double)
    Dim intCurrentRelayStrip As Integer
    Dim intSectionTerminal As Integer

    ' Post positions assume two posts for configurations 1 to 3 and three for 4 to 7, matching
    ' SectionTerminalCount's fallbacks when IoContacts is not 2 or 3.
    Select Case Configuration
      Case 1, 2
        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 1, 2), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 1, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 2, 2), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)

      Case 3
        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 1, 2), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 1, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 2, 2), YPOS_TERMINALSTRIP)
        ' Post two climbs 0.1 to the right of itself and hops over the 0.35 row with an arc. It
        ' then ends on connection one of section one's I/O symbol, one section width to the right.
        ' Connection two is likewise tied across to section one's connection two.
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 2), YPOS_POWER_BOTTOM)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 2) + DBL_POWERINDENTWIDTH, YPOS_POWER_BOTTOM)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 2) + DBL_POWERINDENTWIDTH, YPOS_POWER_TOP - DBL_RESISTORAMPLITUDE)
        shpDrawingGroup.DrawArcTo(XPosTerminalPost(dblLeft, 2, 2) + DBL_POWERINDENTWIDTH, YPOS_POWER_TOP + DBL_RESISTORAMPLITUDE, DBL_RESISTORAMPLITUDE)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 2) + DBL_POWERINDENTWIDTH, YPOS_IOPOINT_BOTTOM)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft + DBL_SECTIONWIDTH, 1), YPOS_IOPOINT_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_TOP)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft + DBL_SECTIONWIDTH, 2), YPOS_POWER_TOP)

      Case 4, 5, 6, 7
        ' An index of 0 or a RelayConfiguration of 1 puts the first lead on post one, anything
        ' else on post two; post three always serves connection two.
        intCurrentRelayStrip = SectionRelayIndex(2)
        If intCurrentRelayStrip = 0 OrElse RelayConfiguration(intCurrentRelayStrip) = 1 Then
          ' Connect to relay terminal one
          intSectionTerminal = 1
        Else
          ' Connect to relay terminal two
          intSectionTerminal = 2
        End If

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, intSectionTerminal, 3), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, intSectionTerminal, 3), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 3, 3), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 3, 3), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)
    End Select
  End Sub

  ' Draw section three
  Private Sub DrawSectionThree(ByVal shpParent As Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal dblLeft As Double)
    Dim intCurrentRelayStrip As Integer
    Dim intSectionTerminal As Integer

    ' Here the layout follows the computed post count, so IoContacts of 2 gives the two-post
    ' layout even in configurations 4 to 7; a count of 0 draws nothing.
    Select Case SectionTerminalCount(3)
      Case 2
        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 1, 2), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 1, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 2, 2), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 2, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)

      Case 3
        ' Is this term showing relays
        intCurrentRelayStrip = SectionRelayIndex(3)
        If intCurrentRelayStrip = 0 OrElse Me.RelayConfiguration(intCurrentRelayStrip) = 1 Then
          ' Connect to relay terminal one
          intSectionTerminal = 1
        Else
          ' Connect to relay terminal two
          intSectionTerminal = 2
        End If

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, intSectionTerminal, 3), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, intSectionTerminal, 3), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 1), YPOS_IOPOINT_BOTTOM)

        ' Draw lead
        shpDrawingGroup.DrawMoveTo(XPosTerminalPost(dblLeft, 3, 3), YPOS_TERMINALSTRIP)
        shpDrawingGroup.DrawLineTo(XPosTerminalPost(dblLeft, 3, 3), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_POWER_MIDDLE)
        shpDrawingGroup.DrawLineTo(XPosIoPoint(dblLeft, 2), YPOS_IOPOINT_BOTTOM)
    End Select
  End Sub

  ''' <summary>
  ''' Symbols are placed at half the total width with 0 as the second argument; the outside-air
  ''' symbol uses the fixed values 0.05 and 0.2 instead. None, WallMounted and GlassMounted have no
  ''' case and draw nothing.
  ''' </summary>
  Private Sub DrawMountingSymbol(ByVal shpParent As Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal dblTotalWidth As Double)
    Dim dblMID As Double
    Dim dblLeft As Double

    dblMID = (dblTotalWidth / 2)
    dblLeft = 0

    Select Case Me.MountingLocation
      Case MountingLocations.DuctMounted
        Call shpDrawingGroup.DrawDuctMountedSymbol(
          dblMID,
          dblLeft,
          1
          )

      Case MountingLocations.DuctAveraging
        Call shpDrawingGroup.DrawDuctAveragingSymbol(
          dblMID,
          dblLeft,
          1
          )

      Case MountingLocations.PipeImmersion
        Call shpDrawingGroup.DrawPipeImmersionSymbol(
          dblMID,
          dblLeft,
          1
          )

      Case MountingLocations.PipeMounted
        Call shpDrawingGroup.DrawPipeMountedSymbol(
          dblMID,
          dblLeft,
          1
          )

      Case MountingLocations.StrapOn
        Call shpDrawingGroup.DrawStrapOnSymbol(
          dblMID,
          dblLeft,
          1
          )

      Case MountingLocations.OutsideAirMounted
        dblMID = (0.05)
        dblLeft = (0.2)
        Call shpDrawingGroup.DrawOutsideAirSymbol(
          dblMID,
          dblLeft,
          1
          )
    End Select
  End Sub

  ''' <summary>
  ''' Draws mirrored contacts at y 0.05: a 0.1 stub outward from each side, then a 0.2 vertical line
  ''' with a control handle down to -0.15. DBL_POWERINDENTHEIGHT_2 (-0.1) serves as the left stub's
  ''' end x. Text 1 is right-aligned at x 0, and text 2 is left-aligned at the total width.
  ''' </summary>
  Private Sub DrawDifferentialTerminals(ByVal shpParent As Visio.Shape, ByVal shpDrawingGroup As SwVisioDrawingGroupShape, ByVal dblTotalWidth As Double)
    Dim dblTop As Double

    dblTop = 0.05

    'Draw left differential contact
    shpDrawingGroup.DrawLine(0, dblTop, DBL_POWERINDENTHEIGHT_2, dblTop)
    shpDrawingGroup.DrawLineWithControlHandleVertical(DBL_POWERINDENTHEIGHT_2, dblTop, DBL_POWERINDENTHEIGHT_2, dblTop - DBL_DIFFERENTIALTERMINAL_HEIGHT, shpParent)
    shpDrawingGroup.DrawText(Me.DifferentialTerminalText(1),
                            0,
                            dblTop,
                            SwVisioDrawingGroupShape.HorizontalAlignment.Right,
                            SwVisioDrawingGroupShape.VerticalAlignment.Bottom,
                            INT_FONTSIZE,
                            2
                            )

    'Draw right differential contact
    shpDrawingGroup.DrawLine(dblTotalWidth, dblTop, dblTotalWidth + DBL_POWERINDENTWIDTH, dblTop)
    shpDrawingGroup.DrawLineWithControlHandleVertical(dblTotalWidth + DBL_POWERINDENTWIDTH, dblTop, dblTotalWidth + DBL_POWERINDENTWIDTH, dblTop - DBL_DIFFERENTIALTERMINAL_HEIGHT, shpParent)
    shpDrawingGroup.DrawText(Me.DifferentialTerminalText(2),
                            dblTotalWidth,
                            dblTop,
                            SwVisioDrawingGroupShape.HorizontalAlignment.Left,
                            SwVisioDrawingGroupShape.VerticalAlignment.Bottom,
                            INT_FONTSIZE,
                            2
                            )
  End Sub

  ''' <summary>
  ''' Section one's I/O symbol is drawn inside the group, while sections 2 and 3 get separate page
  ''' shapes. Showing only terminals, or one point, deletes both. Two points keep or drop point 2
  ''' and delete point 3; three keep or drop both. Other counts leave shapes as found. Returns the
  ''' last drop error, or an empty string.
  ''' </summary>
  Private Function DrawIoPoints(ByVal shpParent As Visio.Shape) As String
    Dim shpIoPoint2 As Visio.Shape
    Dim shpIoPoint3 As Visio.Shape
    Dim strError As String

    strError = String.Empty

    ' Find linked I/O Point shapes
    FindLinkedIoPoints(shpParent, shpIoPoint2, shpIoPoint3)

    If Me.ShowOnlyTerminals Then
      If Not shpIoPoint2 Is Nothing Then
        shpIoPoint2.Delete()
      End If

      If Not shpIoPoint3 Is Nothing Then
        shpIoPoint3.Delete()
      End If
    Else
      Select Case NumberOfIoPoints
        Case 1
          If Not shpIoPoint2 Is Nothing Then
            shpIoPoint2.Delete()
          End If

          If Not shpIoPoint3 Is Nothing Then
            shpIoPoint3.Delete()
          End If

        Case 2
          If shpIoPoint2 Is Nothing Then
            ' Drop I/O point for second section
            shpIoPoint2 = DropLinkedIoPoint(shpParent, 2, strError)
            ' A failed drop ends the Select at once: the point is not updated and, with three
            ' points, point 3 is not handled either.
            If shpIoPoint2 Is Nothing Then Exit Select
          End If

          UpdateLinkedIoPoint(shpParent, shpIoPoint2, 2)

          If Not shpIoPoint3 Is Nothing Then
            shpIoPoint3.Delete()
          End If

        Case 3
          If shpIoPoint2 Is Nothing Then
            ' Drop I/O point for second section
            shpIoPoint2 = DropLinkedIoPoint(shpParent, 2, strError)
            If shpIoPoint2 Is Nothing Then Exit Select
          End If

          UpdateLinkedIoPoint(shpParent, shpIoPoint2, 2)

          If shpIoPoint3 Is Nothing Then
            ' Drop I/O point for third section
            shpIoPoint3 = DropLinkedIoPoint(shpParent, 3, strError)
            If shpIoPoint3 Is Nothing Then Exit Select
          End If

          UpdateLinkedIoPoint(shpParent, shpIoPoint3, 3)
      End Select
    End If

    Return strError
  End Function

  ''' <summary>
  ''' A page shape counts as linked when its Angle formula contains the parent's NameID followed by
  ''' "!". UpdateLinkedIoPoint ensures this by setting Angle to GUARD(parent!Angle). The "!" keeps a
  ''' parent named Sheet.1 from matching Sheet.12. User.SensorIoPointNumber then tells point 2 from
  ''' point 3; if several shapes match, the last one scanned wins.
  ''' </summary>
  Private Sub FindLinkedIoPoints(ByVal shpParent As Visio.Shape, ByRef shpIoPoint2 As Visio.Shape, ByRef shpIoPoint3 As Visio.Shape)
    Dim shpFoundShape As Visio.Shape
    Dim strAngleFormula As String
    Dim strIoPointParent As String
    Dim intIoPointNumber As Integer

    ' Cleared first so that a point not found comes back as Nothing.
    shpIoPoint2 = Nothing
    shpIoPoint3 = Nothing

    strIoPointParent = shpParent.NameID & "!"
    For Each shpFoundShape In shpParent.ContainingPage.Shapes
      strAngleFormula = shpFoundShape.Cells("Angle").Formula
      If InStr(strAngleFormula, strIoPointParent) > 0 Then
        intIoPointNumber = SwVisioShape.GetCellIntegerValue(shpFoundShape, "User.SensorIoPointNumber")
        If intIoPointNumber = 2 Then
          shpIoPoint2 = shpFoundShape
        ElseIf intIoPointNumber = 3 Then
          shpIoPoint3 = shpFoundShape
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Returns Nothing with strError set on failure. The stencil is opened by file name, and its
  ''' error text is left as OpenStencil wrote it.
  ''' </summary>
  Private Function DropLinkedIoPoint(ByVal shpParent As Visio.Shape, ByVal intIoNumber As Integer, ByRef strError As String) As Visio.Shape
    Dim dsStencil As Visio.Document
    Dim vsoMaster As Visio.Master
    Dim shpIoPoint As Visio.Shape

    shpIoPoint = Nothing
    strError = String.Empty

    ' Open stencil
    dsStencil = Aldenor.Office.SwVisioApplication.OpenStencil(shpParent.Application, "Sensors_Transmitters.vss", strError)
    If dsStencil Is Nothing Then
      ' Presume stencil opening error message is populated in OpenStencil function
    Else
      ' Get a reference to the master I/O Point
      vsoMaster = Nothing

      Try
        ' Masters.Item throws for an unknown name; the catch leaves vsoMaster as Nothing, which is
        ' reported below.
        vsoMaster = dsStencil.Masters.Item("I/O Point")
      Catch
      End Try

      ' The point is dropped at 0,0 on the parent's containing page, and the PinX/PinY formulas
      ' set later position it. FindLinkedIoPoints searches that same page, so the point is found
      ' again on later redraws.
      If vsoMaster Is Nothing Then
        strError = "Unable to find I/O Point shape in stencil"
      Else
        ' Drop the I/O Point
        shpIoPoint = shpParent.ContainingPage.Drop(vsoMaster, 0, 0)
      End If
    End If

    Return shpIoPoint
  End Function

  ''' <summary>
  ''' Ties an I/O point to the parent with guarded ShapeSheet formulas. GUARD keeps user actions on
  ''' the point from replacing them, so flips, angle, the locked flag and position follow the
  ''' parent. The point number written here is what FindLinkedIoPoints reads back. Safe to repeat on
  ''' each redraw: cells are simply set again, and scratch rows are added only once.
  ''' </summary>
  Private Sub UpdateLinkedIoPoint(ByVal shpParent As Visio.Shape, ByVal shpIoPoint As Visio.Shape, ByVal intIoNumber As Integer)
    Dim strParentShapeId As String
    Dim dblIoToTerminalDistance As Double
    Dim dblCenterToIoDistance As Double
    Dim intSectionIndex As Short

    strParentShapeId = shpParent.NameID

    Aldenor.Office.SwVisioShape.SetCellFormula(shpIoPoint, "FlipX", "=GUARD(" & strParentShapeId & "!FlipX)")
    Aldenor.Office.SwVisioShape.SetCellFormula(shpIoPoint, "FlipY", "=GUARD(" & strParentShapeId & "!FlipY)")
    Aldenor.Office.SwVisioShape.SetCellFormula(shpIoPoint, "Angle", "=GUARD(" & strParentShapeId & "!Angle)")

    ' Set I/O Point number
    Aldenor.Office.SwVisioShape.SetCellIntegerValue(shpIoPoint, "User.SensorIoPointNumber", intIoNumber)

    ' Set locked flag
    Aldenor.Office.SwVisioShape.SetCellFormula(shpIoPoint, "Prop.P11", "=GUARD(" & strParentShapeId & "!Prop.P11)")

    ' If I/O point type is known
    If Me.IoType(intIoNumber) <> String.Empty Then
      ' Set type
      Aldenor.Office.SwVisioShape.SetCellStringValue(shpIoPoint, "Prop.P19", Me.IoType(intIoNumber))
      Aldenor.Office.SwVisioShape.SetCellIntegerValue(shpIoPoint, "Prop.P19Freeze", 1)

      ' If analog input (AI), use the secondary point type list
      If Me.IoType(intIoNumber) = "AI" Then
        Aldenor.Office.SwVisioShape.SetCellStringValue(shpIoPoint, "Prop.PointTypeShowOnly", Me.SecondaryPointTypeList)
      Else
        Aldenor.Office.SwVisioShape.SetCellStringValue(shpIoPoint, "Prop.PointTypeShowOnly", "13")
      End If
    End If

    ' SectionExists returns 0 when the point has no Scratch section. Six rows are then added: four
    ' candidate positions, the quadrant and the chosen position.
    If shpIoPoint.SectionExists(Visio.VisSectionIndices.visSectionScratch, 0) = 0 Then
      intSectionIndex = shpIoPoint.AddSection(Visio.VisSectionIndices.visSectionScratch)
      shpIoPoint.AddRows(intSectionIndex, 0, Visio.VisRowTags.visTagDefault, 6)
    End If

    ' Set I/O point to terminal distance (X component of terminal rectangle read done as constant below)
    dblIoToTerminalDistance = 0.3
    ' d = dblIoToTerminalDistance (0.3), c = dblCenterToIoDistance (0.2). With three points, point
    ' 2 moves to d = 0.6 and point 3 to d = 0.
    dblCenterToIoDistance = 0.2
    If Me.NumberOfIoPoints = 3 Then
      ' If second I/O point, it gets moved toward middle
      If intIoNumber = 2 Then
        dblIoToTerminalDistance += 0.3
        ' Else it moves outward
      Else
        dblIoToTerminalDistance -= 0.3
      End If
    End If

    ' If a section with communication terminals is shown, move everything to the right
    If Me.ShowCommunicationTerminals Then
      ' Communication terminals subtract another 0.3, so three points with them give d = 0.3 for
      ' point 2 and -0.3 for point 3.
      dblIoToTerminalDistance -= 0.3
    End If

    ' Set coordinates of the four rotation positions and the io point default position
    shpIoPoint.Cells("Scratch.X1").Formula = "=" & strParentShapeId & "!PinX - " & dblIoToTerminalDistance & " * IF(FlipX,-1,1)"
    ' The four candidates are the offset (-d, +c) turned by 0, 90, 180 and 270 degrees: (-d, +c),
    ' (-c, -d), (+d, -c), (+c, +d). Each is mirrored by FlipX and FlipY and measured from the
    ' parent's pin.
    shpIoPoint.Cells("Scratch.Y1").Formula = "=" & strParentShapeId & "!PinY + " & dblCenterToIoDistance & " * IF(FlipY,-1,1)"
    shpIoPoint.Cells("Scratch.X2").Formula = "=" & strParentShapeId & "!PinX - " & dblCenterToIoDistance & " * IF(FlipX,-1,1)"
    shpIoPoint.Cells("Scratch.Y2").Formula = "=" & strParentShapeId & "!PinY - " & dblIoToTerminalDistance & " * IF(FlipY,-1,1)"
    shpIoPoint.Cells("Scratch.X3").Formula = "=" & strParentShapeId & "!PinX + " & dblIoToTerminalDistance & " * IF(FlipX,-1,1)"
    shpIoPoint.Cells("Scratch.Y3").Formula = "=" & strParentShapeId & "!PinY - " & dblCenterToIoDistance & " * IF(FlipY,-1,1)"
    shpIoPoint.Cells("Scratch.X4").Formula = "=" & strParentShapeId & "!PinX + " & dblCenterToIoDistance & " * IF(FlipX,-1,1)"
    shpIoPoint.Cells("Scratch.Y4").Formula = "=" & strParentShapeId & "!PinY + " & dblIoToTerminalDistance & " * IF(FlipY,-1,1)"
    ' Quadrant of the point's Angle, which follows the parent. Radians become whole degrees, 360
    ' is added so negative angles wrap, then modulo 360, divide by 90 and truncate. π/2 gives 90,
    ' 450 mod 360 = 90, so 1; -90° gives 270, so 3.
    shpIoPoint.Cells("Scratch.X5").Formula = "=INT(_MOD(ROUND(Angle * (180 / 3.1416), 0) + 360, 360) / 90)"
    ' X6/Y6 pick the candidate for that quadrant, with quadrant 3 as the final fallback.
    shpIoPoint.Cells("Scratch.X6").Formula = "=IF(Scratch.X5=0,Scratch.X1,IF(Scratch.X5=1,Scratch.X2,IF(Scratch.X5=2,Scratch.X3,Scratch.X4)))"
    shpIoPoint.Cells("Scratch.Y6").Formula = "=IF(Scratch.X5=0,Scratch.Y1,IF(Scratch.X5=1,Scratch.Y2,IF(Scratch.X5=2,Scratch.Y3,Scratch.Y4)))"
    ' Guarded pin formulas keep the point on the chosen spot whenever the parent moves, flips or
    ' rotates.
    Aldenor.Office.SwVisioShape.SetCellFormula(shpIoPoint, "PinX", "=GUARD(Scratch.X6)")
    Aldenor.Office.SwVisioShape.SetCellFormula(shpIoPoint, "PinY", "=GUARD(Scratch.Y6)")
  End Sub
#End Region

End Class
