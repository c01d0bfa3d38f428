Imports Microsoft.Office.Interop
Imports Aldenor.Office
Imports Aldenor.Data

Public Class DsUcDrawTerminals
    Implements IDsUcObserver_DrawingGroupShape

#Region " Constants "
    ''' <summary>
    ''' Subtracted from cable wire X and from doubled corner values, so changing it shifts every
    ''' bent wire and cable.
    ''' </summary>
    Private Const BENT_WIRE_OFFSET_FROM_EDGE As Double = 0.2
    ''' <summary>
    ''' Outward leader length for power, pressure-high and cable wires.
    ''' </summary>
    Private Const StdWireLength As Double = 0.45
    Private Const ShieldOverhang As Double = 0.03
#End Region

#Region " Module declarations "
    ''' <summary>
    ''' Represents the GroupShape that represents the UC. Windows, UC Shape, Textboxes, Icons, etc. are shapes in the GroupShape.
    ''' </summary>
    ''' <remarks>This variable has to exist outside the shape drawing code because different code needs to reference shapes within this GroupShape.</remarks>
    Private mvarParentShape As Visio.Shape
    ''' <summary>
    ''' The sideways half-way drawing option
    ''' </summary>
    Private mvarHalfway As Boolean = False
    ''' <summary>
    ''' The Y-coordinate of the last drawn vertical line of terminal wires.  Additional wires are drawn and offset from this y-distance.  The variable is 
    ''' updated in the GetY2Corner method. 
    ''' </summary>
    ''' <remarks>This variable is initialized to 0.3 and changed by 0.1 in GetY2Corner.</remarks>
    Private mvarPrevY2 As Double = 0.3
    Private mvarShowShieldWires As Boolean = True
    Private mvarShieldExtend As Boolean = True
#End Region

#Region " Properties "
    Public Property Controller As DsUcController
#End Region

#Region " NOOP Implement Abstract specs "
    Private objDrawingGroupShape As IDsUcSubject_DrawingGroupShape

    ''' <summary>
    ''' This registers for group-shape notifications and takes the parent shape. It leaves
    ''' Controller and Stencil unset.
    ''' </summary>
    Sub New(ByVal DrawingGroupShapeObject As DsUcDrawingGroupShape)
        objDrawingGroupShape = DrawingGroupShapeObject
        objDrawingGroupShape.registerObserver(Me)
        mvarParentShape = DrawingGroupShapeObject.GetParentShape
    End Sub
    ''' <summary>
    ''' Only this constructor sets Controller and Stencil, and every drawing method uses both.
    ''' The stencil document must already be open in the same Visio application.
    ''' </summary>
    Sub New(ByVal ParentShape As Visio.Shape, ByVal controller As DsUcController)
        mvarParentShape = ParentShape
        Me.Controller = controller
        Stencil = CType(mvarParentShape.ContainingPage.Application.Documents, Visio.Documents).Item("UCStencil.vss")
    End Sub

    ''' <summary>
    ''' Notifications are accepted and ignored.
    ''' </summary>
    Public Sub update(ByVal DrawingGroupShape As Aldenor.Office.SwVisioDrawingGroupShape) Implements IDsUcObserver_DrawingGroupShape.update
    End Sub
#End Region

#Region " Drawing and Decorating Terminals "
    ''' <summary>
    ''' 'Add Terminals 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DrawTerminals()

        Dim TMNLShape As Visio.Shape
        Dim TMNLMaster As Visio.Master
        For Each TMNL As DsUcTerminalBase In Controller.Terminals

            ' Every type except Network falls through to drop a terminal shape after its extra
            ' drawing. Network terminals get no terminal shape here.
            Select Case TMNL.TerminalType
                Case DsUcTerminalType.Network
                    Continue For
                Case DsUcTerminalType.Ground
                    DrawGroundSymbol(TMNL)
                Case DsUcTerminalType.Power, DsUcTerminalType.Common5V
                    ' Power and 5 V common terminals get a plain 0.45 leader outward from the
                    ' outside edge. GetSideMultiplier sets the direction.
                    mvarParentShape.DrawLine(TMNL.GetTerminalCoordinate(DsUcTerminalSection.OutsideX), TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY), TMNL.GetTerminalCoordinate(DsUcTerminalSection.OutsideX) + StdWireLength * TMNL.GetSideMultiplier(), TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY))
                Case DsUcTerminalType.PressureHigh
                    DrawPressureTubes(TMNL)
                Case DsUcTerminalType.PressureLow
                    DrawPressureTubes(TMNL)
            End Select

            ' Reset the master that represents a terminal object
            TMNLMaster = Stencil.Masters.Item("Terminal")

            ' Create an instance of the terminal object/master
            TMNLShape = mvarParentShape.Drop(TMNLMaster, TMNL.TerminalLeft, TMNL.TerminalTop)

            ' Set the shape name 
            TMNLShape.Name = String.Format("Stc_Terminal_{0}", TMNL.TerminalID)

            ' Set the text
            TMNLShape.Text = TMNL.TerminalText

            ' Set the text size
            SwVisioShape.SetCellStringValue(TMNLShape, "Char.Size", TMNL.TerminalFont & "pt")
            SwVisioShape.SetCellFormula(TMNLShape, "User.Height", Controller.TerminalHeight.ToString())
            SwVisioShape.SetCellFormula(TMNLShape, "User.Width", Controller.TerminalWidth.ToString())

            ' Rotate or don't rotate, having so many combinations of True/False values got confusing, so there is a condition statement for
            ' each terminal type being drawn.
            If (TMNL.TerminalSide = DsUcTerminalSide.Top And Not TMNL.Rotate90) Or (TMNL.TerminalSide = DsUcTerminalSide.Bottom And Not TMNL.Rotate90) Or (TMNL.TerminalSide = DsUcTerminalSide.Left And TMNL.Rotate90) _
                Or (TMNL.TerminalSide = DsUcTerminalSide.Right And TMNL.Rotate90) Then
                ' Rotation applies to top and bottom terminals unless Rotate90 is set, and to
                ' left and right terminals only when it is set.
                TMNLShape.Rotate90()
                ' After rotating, the pin is placed at the terminal top minus the controller's
                ' terminal width.
                SwVisioShape.SetCellFormula(TMNLShape, "PinY", String.Format("{0} in", TMNL.TerminalTop - Controller.TerminalWidth))
            End If

            If TMNL.ShowTerminalMarking Then
                DrawTerminalMarking(TMNL)
            End If

            SwVisioShape.SetCellBooleanValue(TMNLShape, "User.Show", True)
            ' User.Show drives only the outline geometry, so hiding it leaves the terminal
            ' text visible.
            SwVisioShape.SetCellFormula(TMNLShape, "Geometry1.NoShow", "NOT(User.Show)")
        Next
    End Sub

    Private Sub DrawTerminalMarking(ByVal term As DsUcTerminalBase)
        ' Calculate X and Y of the terminal marking shape.
        Dim X As Double
        Dim Height As Double
        Dim Width As Double
        Dim Y As Double

        ' TerminalLocation is of type Integer and is derived from TMNL.Coordinate.  The correlation is as follows:
        ' TMNL.Coordinate integer parts 1-10 = Outside Terminal (Top, Right, Bottom, Left respectively from 1 to 4)
        ' TMNL.Coordinate integer parts 11-20 = Inside Terminal (Top, Right, Bottom, Left respectively from 1 to 4)
        ' Aldenor.Common.Coordinate is of type Double and represents the coordinate of the center of a sub-terminal
        Select Case term.TerminalSide
            ' Each marking fills the gap between the terminal and the controller edge on its
            ' side. Example: controller height 5.0 and terminal top 4.8 give a 0.2-high box
            ' centred at y 4.9.
            Case DsUcTerminalSide.Top ' Outside Top
                X = term.TerminalLeft
                Width = term.TerminalWidth
                Y = Controller.Height
                Height = Controller.Height - term.TerminalTop
            Case DsUcTerminalSide.Bottom ' Outside Bottom
                X = term.TerminalLeft
                Width = term.TerminalWidth
                ' For bottom terminals, the box runs from y = 0 up to the terminal's lower
                ' edge.
                Y = term.TerminalTop - term.TerminalHeight
                Height = Y
            Case DsUcTerminalSide.Left ' Outside Left 
                X = 0
                Width = term.TerminalLeft
                Y = term.TerminalTop
                Height = term.TerminalHeight
            Case DsUcTerminalSide.Right ' Outside Right 
                ' For right terminals, the box runs from the terminal's right edge to the
                ' controller width.
                X = term.TerminalLeft + term.TerminalWidth
                Width = Controller.Width - X
                Y = term.TerminalTop
                Height = term.TerminalHeight
            ' Terminals on any other side get no marking.
            Case Else
                Exit Sub
        End Select

        Dim TerminalMarking As Visio.Shape
        Dim TerminalMarkingMaster As Visio.Master

        ' Reset the master that represents a terminal object
        TerminalMarkingMaster = Stencil.Masters.Item("Text4pt")

        ' Create an instance of the terminal object/master
        TerminalMarking = mvarParentShape.Drop(TerminalMarkingMaster, X + Width / 2, Y - Height / 2)
        ' The drop point is the box centre, since X is a left edge and Y a top edge.
        Dim tmv As New SwVisioShape(TerminalMarking)
        tmv.Width = Width
        tmv.Height = Height

        ' Set the shape name 
        TerminalMarking.Name = String.Format("Stc_TermMark_{0}", term.TerminalID)

        ' Set the text
        TerminalMarking.Text = term.TerminalMarking
    End Sub

    Public Sub DrawPointTerminalWires()
        ' Top level collection of rows in a spreadsheet
        For Each pg As DsUcTabPage In Controller.TabPages
            ' Wires for IO Points by row
            For Each pt As DsUcPoint In pg.IoPointTable.TabPageRowPoints
                ' Each point draws its own lines. Row points, section row points and the
                ' page's paired points are all drawn, in that order.
                pt.DrawLines(mvarParentShape, Stencil)
            Next

            ' 1/7/10 Added the drawing of wires on the additional sections of a tab page.
            For Each pgss As DsUcTabPageSection In pg.TabPageSections
                ' Wires for IO Points by row
                For Each pts As DsUcPoint In pgss.IoPointTable.TabPageRowPoints
                    pts.DrawLines(mvarParentShape, Stencil)
                Next
            Next

            ' Only the points used to draw lines on spreadsheets are points stored in these points
            ' as opposed to the point table points which are points that map to controller table points.
            ' Basically, the latter represent single points and the former represent paired points or lead-lag, etc. 
            For Each pt2 As DsUcPoint In pg.TabPagePoints
                pt2.DrawLines(mvarParentShape, Stencil)
            Next
        Next
    End Sub

    Public Function GetLeftmostTerminal(ByVal termA As DsUcTerminalBase, ByVal termB As DsUcTerminalBase) As DsUcTerminalBase
        ' On equal positions the Leftmost and Rightmost helpers both return termB.
        If termA.TerminalLeft < termB.TerminalLeft Then Return termA
        Return termB
    End Function

    Public Function GetRightmostTerminal(ByVal termA As DsUcTerminalBase, ByVal termB As DsUcTerminalBase) As DsUcTerminalBase
        If termA.TerminalLeft > termB.TerminalLeft Then Return termA
        Return termB
    End Function

    Private Sub AddTextFormulaToShape(ByVal shpSubShape As Visio.Shape, ByVal pt As DsUcPoint)
        Dim Formula As String = Nothing

        ' The text formula references only parent cells that exist. The ":" separator is added
        ' only when both exist, for example Sheet.5!User.TagID_3 & ":" &
        ' Sheet.5!User.SoftwareTag_3.
        If SwVisioShape.CellExists(mvarParentShape, String.Format("User.TagID_{0}", pt.PointID), False) Then
            Formula = String.Format("{0}!User.TagID_{1}", mvarParentShape.NameID, pt.PointID)
        End If

        If SwVisioShape.CellExists(mvarParentShape, String.Format("User.SoftwareTag_{0}", pt.PointID), False) Then
            If Not String.IsNullOrEmpty(Formula) Then
                Formula += " & "":"" & "
            End If
            Formula += String.Format("{0}!User.SoftwareTag_{1}", mvarParentShape.NameID, pt.PointID)
        End If

        SwVisioShape.SetCellFormula(shpSubShape, "User.Text", Formula)
    End Sub

    Public Sub DecorateTerminal()
        ' mvarPrevY2 and mvarShieldExtend are never reset here, so a second call on the same
        ' instance continues from the offsets left by the first.
        If Controller Is Nothing Then Throw New NullReferenceException("Controller object is not declared.")
        Dim wireOffsetCheck As Integer

        ' Network terminals were skipped in DrawTerminals, so their wire is drawn only here.
        DrawNetworkTerminalWires()
        Dim tsList As New DsUcTerminalSetList
        ' Connect the Shields from the wires to ground
        DrawConnectShieldToGround()

        ' 9/10/08 Changed algorithm for drawing offset wire so that top and bottom are aligned with terminal above and below
        ' If comon is in the middle then let's check for mvarHealfway = True
        ' First set a local variable to the first sub-terminal 
        wireOffsetCheck = 0
        ' Indicate that the first wire is offset
        tsList.SetHalfwayIndex()
        For Each ts As DsUcTerminalSet In tsList
            ts.Initialize()

            ' Let's process only active terminalsets
            If ts.ActiveTerminalCount > 0 Then
                ' First start by setting the Common that is attached to the TerminalSet object
                Dim sharedRow As DsUcCommon = ts.Common

                ' Set the Halfway flag 
                mvarHalfway = sharedRow.IsHalfWay

                ' Move the prior wire up imaginarily 0.1" to prevent alignment with a terminal wire that ends at the same y-coordinate
                If sharedRow.IsHalfWay Then
                    ' Increment the adjustment factor
                    If wireOffsetCheck = 0 Then
                        ' This runs only on the first halfway set after a non-halfway one.
                        ' GetY2Corner then subtracts 0.1 for halfway sets, so that first
                        ' halfway wire gets back the same offset as the last non-halfway wire.
                        ' Example: after a return of 0.6, the value becomes 0.7 here and 0.6
                        ' inside GetY2Corner.
                        mvarPrevY2 += 0.1
                        ' Determine the index of the terminal set 
                        wireOffsetCheck = tsList.IndexOf(ts)
                    End If
                Else
                    ' Any non-halfway set clears the flag, so the next run of halfway sets
                    ' gets the one-time 0.1 lift again.
                    wireOffsetCheck = 0
                End If

                ts.DrawPointLabelCount = 1
                ts.DrawWireCount = 1
                ' DrawResistor uses this counter to pair the two resistors of a set. It must
                ' start at 0 for every set, or the second set's first resistor is drawn as a
                ' pair end.
                ts.ResistorsDrawnCount = 0
                ts.LastTerminalInSet = False

                '2/2/11 Sort compares every terminal to every other terminal so for a function to be added to determine which terminal is the 
                '       clostest to the common.
                ' 10/16/09 Moved input terminal sort and moved resistor drawing here.
                ' First sort the input terminal wire list 
                Dim comparer As New DsUcTerminalComparer
                comparer.TerminalSortBy = DsUcTerminalComparer.TerminalSortCriteria.ByCoordinate
                ' The sort must come before the loop. IndexOf positions, the last-terminal
                ' test and the offset-wire index in DrawLeftRightWires all assume coordinate
                ' order.
                ts.TerminalList.Sort(comparer)

                ' 7/19/10 Changed from parsing all terminals to first terminal only
                For Each term As DsUcTerminal In ts.TerminalList
                    ' Don't work with inactive or invisible terminals
                    If Not term.TerminalActive Then
                        Continue For
                    End If

                    ' Determine if the last terminal had been processed
                    If ts.TerminalList.Item(ts.TerminalList.Count - 1).TerminalID = term.TerminalID Then
                        ts.LastTerminalInSet = True
                    End If

                    ' Adjustments to the endpoint of the wires needs to be added so that alternating holes and arcs win out
                    If mvarShieldExtend Then
                        ' This toggles once per active terminal, across sets as well as within
                        ' them, so shield positions alternate between 0.25 and 0.35 on
                        ' consecutive terminals. The field starts True, so the first active
                        ' terminal gets False and 0.25.
                        mvarShieldExtend = False
                    Else
                        mvarShieldExtend = True
                    End If

                    ' Now call the wire drawing method for the current terminal
                    ts.TerminalListIndex = ts.TerminalList.IndexOf(term)
                    DrawWires(ts)
                    ' 10/16/09 Draw the resistor as either one in the MID or in sequence from the outside of the MIN or MAX terminal to the MID terminal
                    If term.HasResistor Then
                        DrawResistor(ts)
                    End If

                    ' Pulses and relays need only 1 wire and there are no points or paired resistors to accommodate
                    If ts.Point.PointWireType = DsUcPointWireType.Analog Or ts.Point.PointWireType = DsUcPointWireType.Multiple Then
                        ' Analog and multiple wire shapes carry all of a set's wires in one
                        ' shape, so only the first active terminal of such a set draws
                        ' anything.
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub
#End Region

#Region " Draw terminals by type"
    ''' <summary>
    ''' Draws the terminal leader wire and corresponding ground symbol.
    ''' </summary>
    ''' <param name="TMNL">The terminal object</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub DrawGroundSymbol(ByVal TMNL As DsUcTerminalBase)
        Dim GroundSymbolShape As Visio.Shape
        Dim GroundSymbolMaster As Visio.Master
        GroundSymbolMaster = Stencil.Masters.Item("Ground")
        GroundSymbolShape = mvarParentShape.Drop(GroundSymbolMaster, TMNL.GetTerminalCoordinate(DsUcTerminalSection.OutsideX), TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY))
        GroundSymbolShape.Name = "GroundSymbol"
        Select Case TMNL.TerminalSide
            ' Right-side ground symbols are mirrored to face outward.
            Case DsUcTerminalSide.Right
                GroundSymbolShape.FlipHorizontal()
        End Select
    End Sub

    ''' <summary>
    ''' Draws the terminal leader wire for the ADAM.LP40 or T410 for high and low pressure enclosures.
    ''' </summary>
    ''' <param name="TMNL">The terminal object</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub DrawPressureTubes(ByVal TMNL As DsUcTerminalBase)
        ' Draw the X and Ys of the rectangle
        Dim X1 As Double
        Dim X2 As Double
        Dim Y1 As Double
        Dim Y2 As Double
        Dim W1X1 As Double
        Dim W1X2 As Double
        Dim W1Y1 As Double
        Dim W1Y2 As Double
        Select Case TMNL.TerminalSide
            Case DsUcTerminalSide.Left, DsUcTerminalSide.Right
                X1 = TMNL.GetTerminalCoordinate(DsUcTerminalSection.OutsideX)
                X2 = X1 + TMNL.TerminalWidth / 2 * TMNL.GetSideMultiplier
                Y1 = TMNL.GetTerminalCoordinate(DsUcTerminalSection.Bottom) + 0.025
                Y2 = Y1 + 0.05
                W1X1 = X2 - 0.025 * TMNL.GetSideMultiplier
                W1X2 = W1X1
                W1Y1 = Y1
                W1Y2 = W1Y1 + 0.05
            Case DsUcTerminalSide.Top, DsUcTerminalSide.Bottom
                X1 = TMNL.GetTerminalCoordinate(DsUcTerminalSection.Left) + 0.025
                X2 = X1 + 0.05
                Y1 = TMNL.GetTerminalCoordinate(DsUcTerminalSection.OutsideY)
                Y2 = Y1 + TMNL.TerminalHeight / 2 * TMNL.GetSideMultiplier
                W1X1 = X1
                W1Y1 = Y2 - 0.025 * TMNL.GetSideMultiplier
                W1X2 = X2
                W1Y2 = W1Y1
        End Select
        mvarParentShape.DrawRectangle(X1, Y1, X2, Y2)
        mvarParentShape.DrawLine(W1X1, W1Y1, W1X2, W1Y2)
    End Sub
#End Region

#Region " Draw Terminals after they are active "
    ''' <summary>
    ''' Draws the terminal leader wire for input terminals with cabling and/or shielding.
    ''' </summary>
    ''' <param name="TerminalSet">The terminal set object houses all the info about input terminals</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub DrawCable(ByVal TerminalSet As DsUcTerminalSet)
        Dim TerminalSetMaster As Visio.Master 'Represents the controller derived master object
        Dim CaShape As Visio.Shape 'Represents the cable shape within the controller
        Dim OldPinX As Double
        Dim TMNL As DsUcTerminal = TerminalSet.TMNL
        ' There are 5 types of terminals - Input/Output/Power/Pressure High/Pressure Low
        TerminalSetMaster = Stencil.Masters.Item("Cable")
        CaShape = Nothing
        Select Case TMNL.TerminalSide
            Case DsUcTerminalSide.Left 'Top, Left, Bottom and Right
                CaShape = mvarParentShape.Drop(TerminalSetMaster, TMNL.TerminalLeft, TMNL.TerminalTop)
                ' The wire X is the standard length plus the terminal's outside differential,
                ' minus the 0.2 edge offset. Left, right and bottom cables set it; top cables
                ' keep the master's value.
                SwVisioShape.SetCellDoubleValue(CaShape, "User.WireX", StdWireLength + TMNL.GetTerminalCoordinate(DsUcTerminalSection.OutsideDifferential) - BENT_WIRE_OFFSET_FROM_EDGE)
            Case DsUcTerminalSide.Right
                CaShape = mvarParentShape.Drop(TerminalSetMaster, TMNL.TerminalLeft, TMNL.TerminalTop)
                SwVisioShape.SetCellDoubleValue(CaShape, "User.WireX", StdWireLength + TMNL.GetTerminalCoordinate(DsUcTerminalSection.OutsideDifferential) - BENT_WIRE_OFFSET_FROM_EDGE)
                CaShape.FlipHorizontal()
            Case DsUcTerminalSide.Top
                CaShape = mvarParentShape.Drop(TerminalSetMaster, TMNL.TerminalLeft, TMNL.TerminalTop)
                CaShape.Rotate90()
            Case DsUcTerminalSide.Bottom
                CaShape = mvarParentShape.Drop(TerminalSetMaster, TMNL.TerminalLeft, TMNL.TerminalTop)
                CaShape.Rotate90()
                SwVisioShape.SetCellDoubleValue(CaShape, "User.WireX", StdWireLength + TMNL.GetTerminalCoordinate(DsUcTerminalSection.OutsideDifferential) - BENT_WIRE_OFFSET_FROM_EDGE)
                ' Only bottom cables consume a corner offset, which advances the shared
                ' mvarPrevY2.
                SwVisioShape.SetCellDoubleValue(CaShape, "User.WireY", GetY2Corner())
                If mvarHalfway Then
                    CaShape.FlipHorizontal()
                    OldPinX = SwVisioShape.GetCellDoubleValue(CaShape, "PinX")
                    ' Halfway bottom cables are mirrored and then moved 0.25 to the right of
                    ' their drop point.
                    SwVisioShape.SetCellDoubleValue(CaShape, "PinX", OldPinX + 0.25)
                End If
        End Select
        CaShape.Name = String.Format("Dyn_Cable_{0}", TerminalSet.TMNL.TerminalPointID)
        SwVisioShape.SetCellStringValue(CaShape, "User.TerminalText", TerminalSet.TMNL.TerminalText)
        ' Unlike AddTextFormulaToShape, this always references both the TagID and SoftwareTag
        ' cells without checking that they exist.
        SwVisioShape.SetCellFormula(CaShape, "User.PointText", String.Format("{0}!User.TagID_{1}&"":""&{0}!User.SoftwareTag_{1}", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID))
        ' Cable visibility follows the parent's Active cell for the point, the same as the
        ' other wires.
        SwVisioShape.SetCellFormula(CaShape, "User.ShowWire", String.Format("{0}!User.Active_{1}", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID))
    End Sub

    Private Sub DrawNetworkTerminalWires()
        ' 4/6/10 Move the networking wire
        Dim terms As DsUcTerminalList = Controller.Terminals.FindTerminalsByType(DsUcTerminalType.Network)
        ' With no network terminals, no network wire is drawn.
        If terms.Count <= 0 Then
            Exit Sub
        End If

        Dim networkTerm As DsUcTerminalBase
        ' Only one network wire is drawn per controller, whatever the number of network
        ' terminals.
        networkTerm = terms.Item(0)

        Dim commWireMaster As Visio.Master
        commWireMaster = Stencil.Masters.Item("NetworkWire")
        Dim shp As Visio.Shape = mvarParentShape.Drop(commWireMaster, networkTerm.GetTerminalCoordinate(DsUcTerminalSection.OutsideX), networkTerm.GetTerminalCoordinate(DsUcTerminalSection.MidY))
        Select Case networkTerm.TerminalSide
            Case DsUcTerminalSide.Left
            Case DsUcTerminalSide.Right
                shp.FlipHorizontal()
        End Select

        shp.Name = "Dyn_NetworkWire"
        ' The FROM and TO labels and their visibility follow the parent's device cells, so
        ' they update without redrawing.
        SwVisioShape.SetCellFormula(shp, "User.ShowFrom", String.Format("{0}!User.FromDeviceHide_Comm", mvarParentShape.NameID))
        SwVisioShape.SetCellFormula(shp, "User.ShowTo", String.Format("{0}!User.ToDeviceHide_Comm", mvarParentShape.NameID))
        SwVisioShape.SetCellFormula(shp, "User.MyTextFrom", String.Format("""FROM: "" & {0}!User.FromDevice", mvarParentShape.NameID))
        SwVisioShape.SetCellFormula(shp, "User.MyTextTo", String.Format("""TO: "" & {0}!User.ToDevice", mvarParentShape.NameID))
    End Sub

    Private Sub DrawConnectShieldToGround()
        ' Connect the Shields from the wires to ground
        If Controller.ShowShieldWires Then
            ' The ground message is dropped only when shield wires are hidden.
            Exit Sub
        End If

        Dim ConnectGroundMasterMaster As Visio.Master
        Dim ConnectGroundMasterShape As Visio.Shape
        ConnectGroundMasterMaster = Stencil.Masters.Item("ConnectGroundMessage")
        ConnectGroundMasterShape = mvarParentShape.Drop(ConnectGroundMasterMaster, Controller.ShieldWireMessageX, Controller.ShieldWireMessageY)
        ConnectGroundMasterShape.Name = "ConnectGroundMessage"
    End Sub

    ''' <summary>
    ''' Draws the wires for once a point is defined for the terminal.  The built-in logic for the controller's points will automatically removed 
    ''' the inactive terminal wires.  This way, if the tab sheet is "switched" to a paired or lead/lag point, the controller by itself shows the 
    ''' active terminals.
    ''' </summary>
    ''' <param name="TerminalSet">A class that consists of a Common terminal and a Hot terminal</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub DrawWires(ByRef TerminalSet As DsUcTerminalSet)
        ' Draw wires for input terminals with cable and shield depend on which side of the UC
        With TerminalSet.TMNL
            Select Case .TerminalType
                Case DsUcTerminalType.Cable
                    DrawCable(TerminalSet)
                    Exit Sub
            End Select

            Select Case .TerminalSide
                Case DsUcTerminalSide.Left, DsUcTerminalSide.Right
                    DrawLeftRightWires(TerminalSet)
                Case DsUcTerminalSide.Bottom, DsUcTerminalSide.Top
                    DrawTopBottomWires(TerminalSet)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' This has the same logic as the other overload but writes User.MyText instead of
    ''' User.Text.
    ''' </summary>
    Private Sub AddTextFormulaToShape(ByVal TerminalSet As DsUcTerminalSet, ByVal shpSubShape As Visio.Shape)
        Dim Formula As String = Nothing

        If SwVisioShape.CellExists(mvarParentShape, String.Format("User.TagID_{0}", TerminalSet.TMNL.TerminalPointID), False) Then
            Formula = String.Format("{0}!User.TagID_{1}", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID)
        End If
        If SwVisioShape.CellExists(mvarParentShape, String.Format("User.SoftwareTag_{0}", TerminalSet.TMNL.TerminalPointID), False) Then
            If Not String.IsNullOrEmpty(Formula) Then
                Formula += " & "":"" & "
            End If
            Formula += String.Format("{0}!User.SoftwareTag_{1}", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID)
        End If

        SwVisioShape.SetCellFormula(shpSubShape, "User.MyText", Formula)
    End Sub

    ''' <summary>
    ''' Draws the wires for once a point is defined for the terminal.  The built-in logic for the controller's points will automatically removed 
    ''' the inactive terminal wires.  This way, if the tab sheet is "switched" to a paired or lead/lag point, the controller by itself shows the 
    ''' active terminals.
    ''' </summary>
    ''' <param name="TerminalSet">A class that consists of a Common terminal and a Hot terminal</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub DrawLeftRightWires(ByVal TerminalSet As DsUcTerminalSet)
        Dim TerminalPositionInList As Integer = TerminalSet.TerminalList.IndexOf(TerminalSet.TMNL)
        Dim WireMaster As Visio.Master
        Dim WireShape As Visio.Shape
        Dim FirstFormula As String
        Dim A1 As Double
        Dim A2 As Double
        Dim TextValueA As String
        Dim ShowAFormula As String
        Dim DistanceFromHot As Double
        Dim arrTerminaleState() As String
        Dim OrFormula As String
        Dim WireLetter As String
        Dim ShowLetterFormula As String
        Dim TerminalPattern() As String
        Dim p As Integer
        Dim ListTerminals As List(Of String)
        Dim TerminalValue As String
        Dim OffsetHorDist As Double
        Dim HotShield As Double
        Dim AddWireLength As Double

        '2/18/08 =================================================================================================================================
        ' Get the wiring method for the terminal
        ' In order for the wires to work regardless of the number of terminals relative to the number of sub-points, only one shape is designed
        ' However, the shape has extra wires that can be used/enabled per point (which requires outputs)
        ' If there is only 1-4 terminals (depending on the point), the only the 1st terminal's wire will show (static formula)'
        ' If there is more than 4 terminals, there is a nested IF statement to turn on
        Dim WireMethod As WireType

        ' Impulse sets default to a straight wire. Offset wires apply only when the common is
        ' at an end and more than one terminal is active.
        Select Case TerminalSet.Point.PointWireType
            Case DsUcPointWireType.Impulse ' Pulse
                WireMethod = WireType.StraightWire2
                If TerminalSet.CommonPosition <> DsUcCommonPosition.Middle And TerminalSet.ActiveTerminalCount > 1 Then
                    ' The terminal next to the common keeps the straight wire. That is index 0
                    ' when the common is on top, and the last index in coordinate order
                    ' otherwise.
                    If (TerminalSet.CommonPosition = DsUcCommonPosition.Top And TerminalPositionInList > 0) Or (TerminalSet.CommonPosition <> DsUcCommonPosition.Top And TerminalPositionInList < TerminalSet.TerminalList.Count - 1) Then
                        WireMethod = WireType.OffsetWire2
                    End If
                End If
            Case DsUcPointWireType.Analog
                WireMethod = WireType.AnalogWire
            Case DsUcPointWireType.Multiple
                WireMethod = WireType.MultipleWire
        End Select
        ' Once the common is unused, a single wire replaces whatever was chosen above for
        ' every wire type.
        If Not TerminalSet.Common.InUse Then ' Made change on Wiring for pulse output and might have effected analog wiring
            WireMethod = WireType.SingleWire
        End If

        '2/18/08 =================================================================================================================================
        ' Set the wire X,Y
        Dim WireX As Double = TerminalSet.TMNL.GetTerminalCoordinate(DsUcTerminalSection.OutsideX)
        Dim WireY As Double = 0
        ' Monitors should align at the terminal
        Select Case TerminalSet.CommonPosition
            ' The wire is dropped at the higher end of the hot/common pair: the common when it
            ' is on top, the hot terminal when the common is below. With a middle common, the
            ' higher of the two is used.
            Case DsUcCommonPosition.Top
                WireY = TerminalSet.Common.GetTerminalCoordinate(DsUcTerminalSection.MidY)
            Case DsUcCommonPosition.Middle
                If Not TerminalSet.Common.InUse Then
                    WireY = TerminalSet.TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY)
                Else
                    If TerminalSet.Common.GetTerminalCoordinate(DsUcTerminalSection.MidY) > TerminalSet.TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY) Then
                        WireY = TerminalSet.Common.GetTerminalCoordinate(DsUcTerminalSection.MidY)
                    Else
                        WireY = TerminalSet.TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY)
                    End If
                End If
            Case DsUcCommonPosition.Bottom
                WireY = TerminalSet.TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY)
        End Select
        WireMaster = Stencil.Masters.Item(WireMethod.ToString())
        WireShape = mvarParentShape.Drop(WireMaster, WireX, WireY)
        WireShape.Name = String.Format("Dyn_{0}_{1}", WireMethod.ToString(), TerminalSet.TMNL.TerminalPointID)

        ' Show the wire or not
        FirstFormula = String.Format("{0}!User.Active_{1}", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID)
        ' Wire visibility is a live reference to the parent group's Active cell for this
        ' point, so switching a point on or off shows or hides the wire without redrawing. If
        ' the formula cannot be set, the whole decoration pass stops with this exception.
        If Not SwVisioShape.SetCellFormula(WireShape, "User.Show", FirstFormula) Then
            Throw New ArgumentException("Formula not set: " & FirstFormula)
        End If

        ' If there is a single point "Path" then label/dynamic text goes to the top terminal.
        If (TerminalSet.SinglePoint And TerminalSet.LastTerminalInSet) Or Not TerminalSet.SinglePoint Or TerminalSet.Point.PointWireType = DsUcPointWireType.Analog Then
            ' A single-point set gets its label only on the last terminal in coordinate order.
            ' Multi-point and analog sets get a label on every drawn wire.
            AddTextFormulaToShape(TerminalSet, WireShape)
        End If

        Select Case WireMethod
            Case WireType.AnalogWire
                SwVisioShape.SetCellFormula(WireShape, "PinY", TerminalSet.LowTerminal.GetTerminalCoordinate(DsUcTerminalSection.MidY).ToString())
                ' Only the text before the first ";" and then before the first ":" of the
                ' pattern is used. Example: "X:1;Y;Z" gives "X".
                TextValueA = TerminalSet.Point.PointAltermateTerminalPattern.Split(";"c)(0).Split(":"c)(0)
                SwVisioShape.SetCellStringValue(WireShape, "User.WireATextValue", TextValueA)
                ' WireAIsOff evaluates TRUE while the parent's alternate control cell differs
                ' from that value. The top/bottom code sets a Show cell with the opposite
                ' result.
                ShowAFormula = String.Format("IF(STRSAME({0}!User.{1}_{2},User.WireATextValue),FALSE,TRUE)", mvarParentShape.NameID, TerminalSet.Point.PointAlternateControlID, TerminalSet.TMNL.TerminalPointID)
                SwVisioShape.SetCellFormula(WireShape, "User.WireAIsOff", ShowAFormula)
                If TerminalSet.CommonPosition = DsUcCommonPosition.Top Then
                    SwVisioShape.SetCellBooleanValue(WireShape, "FlipY", True)
                End If
            Case WireType.StraightWire2
                DistanceFromHot = Math.Abs(TerminalSet.TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY) - TerminalSet.Common.GetTerminalCoordinate(DsUcTerminalSection.MidY))
                SwVisioShape.SetCellDoubleValue(WireShape, "User.TerminalDistance", DistanceFromHot)
                ' The shield height is the full hot-to-common distance only when the common
                ' lies above the hot terminal, and 0 otherwise. Example: common 2.8 and hot
                ' 2.5 give 0.3.
                If TerminalSet.Common.GetTerminalCoordinate(DsUcTerminalSection.MidY) > TerminalSet.TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY) Then
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldWireHeight", DistanceFromHot)
                Else
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldWireHeight", 0)
                End If
            Case WireType.SingleWire
                ' 11/21/08 Work around for terminalTP4 to fix the double conversion error
                AddWireLength = 0
                If TerminalSet.TMNL.TerminalType = DsUcTerminalType.PressureHigh Then
                    ' Adjust the wire start down by half the width of the terminal for pressure high
                    WireX += (Controller.TerminalWidth / 2) * TerminalSet.TMNL.GetSideMultiplier()
                    ' The start moves outward by half a terminal width, and the length shrinks
                    ' by the same amount, so the wire still ends 0.45 plus the differential
                    ' from the terminal edge. Example: width 0.2 and differential 0 give a
                    ' shift of 0.1 and a length of 0.35.
                    AddWireLength = StdWireLength - Controller.TerminalWidth / 2 + TerminalSet.TMNL.GetTerminalCoordinate(DsUcTerminalSection.OutsideDifferential)
                    SwVisioShape.SetCellFormula(WireShape, "User.WireLength", AddWireLength.ToString)
                    SwVisioShape.SetCellFormula(WireShape, "PinX", WireX.ToString)
                    ' This comes after the label formula set above and replaces it with the
                    ' software tag alone for high-pressure terminals.
                    SwVisioShape.SetCellFormula(WireShape, "User.MyText", String.Format("{0}!User.SoftwareTag_{1}", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID))
                End If
            Case WireType.OffsetWire2
                SwVisioShape.SetCellDoubleValue(WireShape, "User.TerminalDistance", Controller.TerminalHeight)
                If TerminalSet.CommonPosition <> DsUcCommonPosition.Top Then
                    ' The index counts from the common's end of the list. Example: with 4
                    ' terminals, position 1 and a bottom common, the index becomes 4 - 1 - 1 =
                    ' 2.
                    TerminalPositionInList = TerminalSet.TerminalList.Count - 1 - TerminalPositionInList
                End If
                SwVisioShape.SetCellFormula(WireShape, "User.MidYTerminal", TerminalSet.TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY).ToString())
                SwVisioShape.SetCellFormula(WireShape, "User.MidYCommon", TerminalSet.Common.GetTerminalCoordinate(DsUcTerminalSection.MidY).ToString())
                SwVisioShape.SetCellFormula(WireShape, "User.TerminalIndex", TerminalPositionInList.ToString())
            Case WireType.MultipleWire
                SwVisioShape.SetCellFormula(WireShape, "PinY", TerminalSet.LowTerminal.GetTerminalCoordinate(DsUcTerminalSection.MidY).ToString())
                ' The pattern must have at least five ";"-separated parts, one per wire A to
                ' E, or indexing part 4 throws.
                TerminalPattern = TerminalSet.Point.PointAltermateTerminalPattern.Split(";"c)
                For p = 0 To 4
                    WireLetter = Nothing
                    Select Case p
                        Case 0
                            WireLetter = "A"
                        Case 1
                            WireLetter = "B"
                        Case 2
                            WireLetter = "C"
                        Case 3
                            WireLetter = "D"
                        Case 4
                            WireLetter = "E"
                    End Select

                    ShowLetterFormula = String.Format("User.Show{0}Wire", WireLetter)

                    ' This checks if the formula is a static part Else it will build the If Or statement
                    If TerminalPattern(p).Contains("{") Then
                        ' A part wrapped in braces is written as a fixed formula with the
                        ' braces removed. Any other part is a comma list of values turned into
                        ' nested ORs.
                        SwVisioShape.SetCellFormula(WireShape, ShowLetterFormula, TerminalPattern(p).Replace("{", "").Replace("}", ""))
                    Else
                        arrTerminaleState = TerminalPattern(p).Split(","c)
                        ListTerminals = New List(Of String)
                        For Each TerminalValue In arrTerminaleState
                            ListTerminals.Add(String.Format("IF(STRSAME({0}!User.{1}_{2},""{3}""),FALSE,TRUE)", mvarParentShape.NameID, TerminalSet.Point.PointAlternateControlID, TerminalSet.Point.PointID, TerminalValue))
                        Next
                        OrFormula = Nothing
                        ' Up to six values are nested right to left. Example: a,b,c becomes
                        ' OR(f(a),OR(f(b),f(c))). More than six leaves OrFormula as Nothing.
                        Select Case ListTerminals.Count - 1
                            Case 0
                                OrFormula = ListTerminals(0)
                            Case 1
                                OrFormula = String.Format("OR({0},{1})", ListTerminals(0), ListTerminals(1))
                            Case 2
                                OrFormula = String.Format("OR({0},OR({1},{2}))", ListTerminals(0), ListTerminals(1), ListTerminals(2))
                            Case 3
                                OrFormula = String.Format("OR({0},OR({1},OR({2},{3})))", ListTerminals(0), ListTerminals(1), ListTerminals(2), ListTerminals(3))
                            Case 4
                                OrFormula = String.Format("OR({0},OR({1},OR({2},OR({3},{4}))))", ListTerminals(0), ListTerminals(1), ListTerminals(2), ListTerminals(3), ListTerminals(4))
                            Case 5
                                OrFormula = String.Format("OR({0},OR({1},OR({2},OR({3},OR({4},{5})))))", ListTerminals(0), ListTerminals(1), ListTerminals(2), ListTerminals(3), ListTerminals(4), ListTerminals(5))
                        End Select
                        SwVisioShape.SetCellFormula(WireShape, ShowLetterFormula, OrFormula)
                    End If
                Next
        End Select

        ' Set the shield height wire extension depending on which direction the sub-wire is heading.
        ' 2/18/08 =================================================================================================================================
        ' Shields are vertical in this case
        If TerminalSet.TMNL.HasShield Then
            HotShield = 0.25
            ' Alternating 0.25 and 0.35 positions stagger the shields of neighbouring
            ' terminals.
            If mvarShieldExtend Then
                HotShield = 0.35
            End If
            SwVisioShape.SetCellFormula(WireShape, "User.ShowShield", String.Format("{0}!User.ShowShield_{1}", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID))
            SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldXPosition", HotShield)
            ' When shield wires are hidden, DrawConnectShieldToGround drops a ground message
            ' on the diagram instead.
            If Not Controller.ShowShieldWires Then
                SwVisioShape.SetCellFormula(WireShape, "User.ShowShieldWires", "0")
            End If
        Else
            SwVisioShape.SetCellFormula(WireShape, "User.ShowShield", "0")
        End If

        ' 11/21/08 Lots of arbitrary adjustment are added to make this work
        If TerminalSet.TMNL.TerminalSide = DsUcTerminalSide.Right Then
            ' Right-side wires are mirrored so they run outward from the controller.
            SwVisioShape.SetCellBooleanValue(WireShape, "FlipX", True)
        End If

        'Adjust y-coordinate for the offset wire shape
        If TerminalSet.CommonPosition = DsUcCommonPosition.Bottom And WireMethod = WireType.OffsetWire2 Then
            WireShape.FlipVertical()
            OffsetHorDist = TerminalSet.TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY)
            A1 = TerminalSet.Common.GetTerminalCoordinate(DsUcTerminalSection.MidY)
            A2 = Math.Abs(OffsetHorDist - A1)
            ' The offset wire is flipped to run downward and moved down by the hot-to-common
            ' distance, so it ends on the common. Example: hot MidY 3.0 and common MidY 2.6
            ' move PinY from 3.0 to 2.6 in.
            SwVisioShape.SetCellFormula(WireShape, "PinY", String.Format("{0} in", WireY - A2))
        End If
    End Sub

    Private Sub DrawTopBottomWires(ByVal TerminalSet As DsUcTerminalSet)
        Dim HasCommWire As Boolean
        Dim HasTermWire As Boolean
        Dim ClosestTerm As DsUcTerminalBase
        Dim OppositeTerm As DsUcTerminalBase
        With TerminalSet
            ClosestTerm = .TMNL
            OppositeTerm = .Common

            ' With the common on the left, the common becomes the closest terminal and the hot
            ' terminal becomes the opposite one.
            If .CommonPosition = DsUcCommonPosition.Left Then
                ClosestTerm = TerminalSet.Common
                OppositeTerm = TerminalSet.TMNL
            End If

            ' If the terminal is alone because the other terminal doesn't belong to this wire then we don;t draw anything
            HasTermWire = True
            ' No separate terminal wire is drawn when the set has one active terminal, the
            ' common is in the middle, this terminal is the closest one, or the wire is analog
            ' or multiple.
            If TerminalSet.ActiveTerminalCount = 1 Or TerminalSet.CommonPosition = DsUcCommonPosition.Middle Or TerminalSet.ClosestTerminalID = TerminalSet.TMNL.TerminalID Or TerminalSet.Point.PointWireType = DsUcPointWireType.Analog _
                   Or TerminalSet.Point.PointWireType = DsUcPointWireType.Multiple Then
                HasTermWire = False
            End If

            ' If the Common point has no common then the wire will be single wire one (single initial vertical segment)
            HasCommWire = True
            If Not TerminalSet.Common.InUse Then
                HasCommWire = False
            End If

            ' OIx holds the opposite terminal's OutsideY and OIy its MidX, so the drops below
            ' pass (OIy, OIx) as x, y.
            Dim OIx As Double = OppositeTerm.GetTerminalCoordinate(DsUcTerminalSection.OutsideY)
            Dim CIy As Double = ClosestTerm.GetTerminalCoordinate(DsUcTerminalSection.OutsideY)
            Dim CIx As Double = ClosestTerm.GetTerminalCoordinate(DsUcTerminalSection.MidX)
            Dim OIy As Double = OppositeTerm.GetTerminalCoordinate(DsUcTerminalSection.MidX)
            ' This call advances mvarPrevY2 for this set. It must run once per drawn wire so
            ' that neighbouring sets get distinct corner heights.
            Dim Y2 As Double = GetY2Corner()
            Dim ToTop As Double = 0
            Dim ToBot As Double = 0
            ' Doubling the corner value and subtracting the 0.2 edge offset gives the vertical
            ' wire length. Example: a GetY2Corner result of 0.4 gives 0.4 * 2 - 0.2 = 0.6, and
            ' 0.5 gives 0.8, so each successive set's vertical run is 0.2 longer.
            Dim Y2Corner As Double = Y2 * 2 - BENT_WIRE_OFFSET_FROM_EDGE
            Dim WireMethod As WireType = WireType.BentWire
            Dim WireMaster As Visio.Master
            Dim WireShape As Visio.Shape = Nothing

            '2/18/08 =================================================================================================================================
            ' Get the wiring method for the terminal
            ' In order for the wires to work regardless of the number of terminals relative to the number of sub-points, only one shape is designed
            ' However, the shape has extra wires that can be used/enabled per point (which requires outputs)
            ' If there is only 1-4 terminals (depending on the point), the only the 1st terminal's wire will show (static formula)'
            ' If there is more than 4 terminals, there is a nested IF statement to turn on
            If .Point.PointWireType = DsUcPointWireType.Analog Then
                WireMethod = WireType.AnalogBentWire
            ElseIf TerminalSet.Point.PointWireType = DsUcPointWireType.Multiple Then
                WireMethod = WireType.MultipleBentWire
            End If
            WireMaster = Stencil.Masters.Item(WireMethod.ToString())
            ' When the common is in use with a terminal wire, but its position is neither Left
            ' nor Right, none of these branches assigns WireShape.
            If (HasTermWire And TerminalSet.CommonPosition = DsUcCommonPosition.Right) Or Not TerminalSet.Common.InUse Then ' Added .Common.InUse
                WireShape = mvarParentShape.Drop(WireMaster, CIx, CIy)
            ElseIf HasTermWire And TerminalSet.CommonPosition = DsUcCommonPosition.Left Then
                WireShape = mvarParentShape.Drop(WireMaster, OIy + Controller.TerminalHeight, OIx)
            ElseIf Not HasTermWire Then
                WireShape = mvarParentShape.Drop(WireMaster, OIy, OIx)
            End If
            WireShape.Name = String.Format("Dyn_{0}_{1}", WireMethod.ToString(), TerminalSet.TMNL.TerminalPointID)

            ' Add Shapesheets formulas once and for all depending on if there is only one line for the common or two
            ' Apply the Top corners and bottom corners properly for both the Center X and left X (X and OIx)
            AddTextFormulaToShape(TerminalSet, WireShape)

            Select Case TerminalSet.CommonPosition
                Case DsUcCommonPosition.Left
                    ' Example: CIx 1.0, OIy 1.6 and terminal height 0.15 give ToTop 0.6 and
                    ' ToBot 0.45, times the side multiplier. The Right case below swaps these
                    ' to 0.45 and 0.6 without the multiplier.
                    ToTop = Math.Abs(CIx - OIy) * TerminalSet.TMNL.GetSideMultiplier()
                    ToBot = (Math.Abs(CIx - OIy) - Controller.TerminalHeight) * TerminalSet.TMNL.GetSideMultiplier()
                    ' Special condition
                    If TerminalSet.Point.PointWireType = DsUcPointWireType.Multiple Then
                        SwVisioShape.SetCellFormula(WireShape, "User.OffsetVertTop", "0.15")
                        SwVisioShape.SetCellFormula(WireShape, "User.OffsetVertMid", "0.1")
                        SwVisioShape.SetCellFormula(WireShape, "User.OffsetVertBot", "0.05")
                    ElseIf HasTermWire Then
                        SwVisioShape.SetCellFormula(WireShape, "User.OffsetVertTop", "0.1")
                        SwVisioShape.SetCellFormula(WireShape, "User.OffsetVertBot", "0.05")
                    End If
                    ' In the middle of a multiple terminals with 1 point
                    If TerminalSet.SinglePoint And Not (TerminalSet.TerminalList.IndexOf(TerminalSet.TMNL) = 0) Then
                        ' In a single-point set only the first terminal in order keeps the
                        ' common wire, so the common is drawn once.
                        HasCommWire = False
                    End If
                    '2/18/08 =================================================================================================================================
                    ' Comention changes for adding points at the bottom
                Case DsUcCommonPosition.Right
                    If HasTermWire Then
                        ' Even though these are flipped like in comments left column vs. right column
                        ToTop = Math.Abs(CIx - OIy) - Controller.TerminalHeight
                        ToBot = Math.Abs(CIx - OIy)
                    End If
                    ' Bottom terminal
                    If TerminalSet.SinglePoint And Not TerminalSet.TerminalList.IndexOf(TerminalSet.TMNL) = TerminalSet.TerminalList.Count - 1 Then
                        ' For a right common, only the last terminal in order keeps the common
                        ' wire.
                        HasCommWire = False
                    End If
            End Select

            ' Show/Hide the corresponding terminal wire
            If Not SwVisioShape.SetCellFormula(WireShape, "User.Show", String.Format("{0}!User.Active_{1}", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID)) Then
                Throw New ArgumentException("Formula not set")
            End If

            ' Closing the shapesheet of one common wire
            If Not TerminalSet.Common.InUse Then
                SwVisioShape.SetCellFormula(WireShape, "User.IsSingleWire", "1")
            End If

            '2/18/08 =================================================================================================================================
            ' Shields are vertical in this case
            If TerminalSet.TMNL.HasShield Then
                Dim HotShield As Double = 0.25
                If mvarShieldExtend Then
                    HotShield = 0.35
                End If
                SwVisioShape.SetCellFormula(WireShape, "User.ShowShield", String.Format("{0}!User.ShowShield_{1}", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID))
                SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldYPosition", HotShield)
                If Controller.ShowShieldWires Then
                    SwVisioShape.SetCellFormula(WireShape, "User.ShieldWireXPosition", (ToTop * -1).ToString)
                Else
                    SwVisioShape.SetCellFormula(WireShape, "User.ShowShieldWire", "0")
                End If
            Else
                SwVisioShape.SetCellFormula(WireShape, "User.ShowShield", "0")
            End If

            ' This value is read back by the pressure-high and multiple-wire steps below, so
            ' those steps must stay after this line and after the halfway adjustment.
            SwVisioShape.SetCellDoubleValue(WireShape, "User.WireVertLength", Y2Corner)
            If mvarHalfway Then
                SwVisioShape.SetCellBooleanValue(WireShape, "FlipX", True)
                '2/18/08 =================================================================================================================================
                ' Fisrt Last Terminal turned flipped. Commented on changes for 2 points at first and last terminal. Play with rotation.
                If TerminalSet.Point.PointWireType = DsUcPointWireType.Analog Then
                    SwVisioShape.SetCellFormula(WireShape, "PinX", String.Format("{0} in", CIx))
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.WireVertLength", Y2Corner - (Controller.TerminalHeight * 2))
                    ' Halfway wires run to the controller's right edge plus 0.1. Example:
                    ' width 4.0 and CIx 3.5 give 0.6. Their text goes at width + 0.15.
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.WireHorzLength", Controller.Width - CIx + 0.1)
                ElseIf HasTermWire Then
                    SwVisioShape.SetCellFormula(WireShape, "PinX", String.Format("{0} in", (CIx - Controller.TerminalHeight).ToString))
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.WireHorzLength", Controller.Width - CIx + 0.1)
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.OffsetTopWire", ToBot * -1)
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.OffsetBotWire", ToTop * -1)
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldWireXPosition", ToBot + Controller.TerminalHeight)
                Else
                    SwVisioShape.SetCellFormula(WireShape, "PinX", String.Format("{0} in", (OIy - Controller.TerminalHeight).ToString))
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.WireHorzLength", Controller.Width - OIy + 0.1)
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldWireXPosition", Controller.TerminalHeight)
                End If
                SwVisioShape.SetCellDoubleValue(WireShape, "User.TextY", Y2Corner * -1)
                SwVisioShape.SetCellDoubleValue(WireShape, "User.TextX", Controller.Width + 0.15)
            Else
                If HasTermWire Then
                    ' Non-halfway wires run back to x = 0 plus a 0.1 overhang. Example: CIx
                    ' 1.2 gives 1.3.
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.WireHorzLength", CIx + 0.1)
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.OffsetTopWire", ToTop)
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.OffsetBotWire", ToBot)
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldWireXPosition", ToBot * -1)
                    If TerminalSet.CommonPosition = DsUcCommonPosition.Left Then
                        ' This replaces the horizontal length just set: left-common wires
                        ' measure from the opposite terminal plus two terminal heights.
                        SwVisioShape.SetCellDoubleValue(WireShape, "User.WireHorzLength", OIy + Controller.TerminalHeight * 2)
                    End If
                ElseIf Not TerminalSet.Common.InUse Then
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.WireHorzLength", CIx + 0.1)
                Else
                    SwVisioShape.SetCellDoubleValue(WireShape, "User.WireHorzLength", OIy + 0.1)
                End If
                SwVisioShape.SetCellDoubleValue(WireShape, "User.TextY", Y2Corner * -1)
                '2/18/08 =================================================================================================================================
                ' Move Textbox to the left of vertical wire for left column terminal
                SwVisioShape.SetCellDoubleValue(WireShape, "User.TextX", -0.15)
            End If

            'Flip shape for top terminals
            If TerminalSet.TMNL.TerminalSide = DsUcTerminalSide.Top Then
                ' The flip comes after all offsets are set, so they are written for the bottom
                ' orientation.
                WireShape.FlipVertical()
            End If

            If TerminalSet.TMNL.TerminalType = DsUcTerminalType.PressureHigh Then
                ' PinY moves half a terminal width past the closest terminal's outside edge,
                ' and the vertical length shrinks by the same half width to match.
                Dim PressureHighPinY As Double = CIy + (Controller.TerminalWidth / 2) * TerminalSet.TMNL.GetSideMultiplier()
                SwVisioShape.SetCellFormula(WireShape, "PinY", PressureHighPinY.ToString)
                Dim WireLen As Double = SwVisioShape.GetCellDoubleValue(WireShape, "User.WireVertLength")
                SwVisioShape.SetCellFormula(WireShape, "User.WireVertLength", (WireLen - Controller.TerminalWidth / 2).ToString)
            End If

            ' Insert the point label in between the top wire
            If TerminalSet.Point.PointWireType = DsUcPointWireType.Analog Then
                Dim TextValueA As String = TerminalSet.Point.PointAltermateTerminalPattern.Split(";"c)(0).Split(":"c)(0)
                SwVisioShape.SetCellStringValue(WireShape, "User.WireATextValue", TextValueA)
                ' This evaluates TRUE while the parent's control cell equals the pattern's
                ' first value, the reverse of the left/right WireAIsOff cell.
                Dim ShowAFormula As String = String.Format("IF(STRSAME({0}!User.{1}_{2},User.WireATextValue),TRUE,FALSE)", mvarParentShape.NameID, TerminalSet.Point.PointAlternateControlID, TerminalSet.TMNL.TerminalPointID)
                ' Added check if halfway is true or false
                If mvarHalfway Then
                    ' B is always the inverse of C, so exactly one side shows.
                    SwVisioShape.SetCellFormula(WireShape, "User.BSideShow", "IF(User.CSideShow=TRUE,FALSE,TRUE)")
                    SwVisioShape.SetCellFormula(WireShape, "User.CSideShow", ShowAFormula)
                    SwVisioShape.SetCellFormula(WireShape, "User.TxtPinY", "IF(User.CSideShow=TRUE,User.TerminalDistance,User.TerminalDistance*1.5)")
                    Select Case TerminalSet.CommonPosition
                        Case DsUcCommonPosition.Left
                            SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldWireXPosition", 0)
                        Case DsUcCommonPosition.Right
                            SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldWireXPosition", Controller.TerminalHeight * 2)
                    End Select
                Else
                    SwVisioShape.SetCellFormula(WireShape, "User.ASideShow", ShowAFormula)
                    Select Case TerminalSet.CommonPosition
                        Case DsUcCommonPosition.Left
                            SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldWireXPosition", Controller.TerminalHeight * 2)
                        Case DsUcCommonPosition.Right
                            SwVisioShape.SetCellDoubleValue(WireShape, "User.ShieldWireXPosition", 0)
                    End Select
                End If
                Dim Y2Offset As Double = GetY2Corner()
            End If

            '09012013 Added Additional changes to render multiple terminal wires for terminals with hardware only inputs according to resistor position
            If TerminalSet.Point.PointWireType = DsUcPointWireType.Multiple Then

                ' WireVertLength
                SwVisioShape.SetCellDoubleValue(WireShape, "User.WireVertLength", CDbl((SwVisioShape.GetCellDoubleValue(WireShape, "User.WireVertLength") + Controller.TerminalHeight).ToString()))

                ' Example: high MidX 2.0, low MidX 1.2 and terminal height 0.15 give 0.8 - 0.3
                ' = 0.5, written as a formula times the side multiplier.
                Dim x As Double = TerminalSet.HighTerminal.GetTerminalCoordinate(DsUcTerminalSection.MidX) - TerminalSet.LowTerminal.GetTerminalCoordinate(DsUcTerminalSection.MidX) - Controller.TerminalHeight * 2
                Dim y As String = x.ToString()
                SwVisioShape.SetCellFormula(WireShape, "User.OffsetTopWire", String.Format("{0}*{1}", y, TerminalSet.TMNL.GetSideMultiplier().ToString()))

                ' Show top wire B point
                Dim TextValueA As String() = TerminalSet.Point.PointAltermateTerminalPattern.Split(";"c)
                Dim i As Integer
                Dim PointRef As String
                ' Parts 0 to 2 of the pattern map to the top, middle and bottom wires, so the
                ' pattern needs at least three parts.
                For i = 0 To 2
                    PointRef = Nothing
                    Select Case i
                        Case 0
                            PointRef = "Top"
                        Case 1
                            PointRef = "Mid"
                        Case 2
                            PointRef = "Bot"
                    End Select

                    ' Set v16User.ShowBWire, User.ShowCWire
                    Dim ShowPointRef As String = String.Format("User.Show{0}Wire", PointRef)

                    ' This checks if the formula is a static part Else it will append on the If Or statement to the above DynamicText
                    If TextValueA(i).Contains("{") Then
                        SwVisioShape.SetCellFormula(WireShape, ShowPointRef, TextValueA(i).Replace("{", "").Replace("}", ""))
                    Else
                        ' Created temporary list to append to list
                        Dim PointTerminalPattern As String() = TextValueA(i).Split(","c)
                        Dim PointTerminalList As New List(Of String)
                        ' Show/Hide the corresponding terminal wire
                        For Each PointTerminals As String In PointTerminalPattern
                            ' Create formula for top B point
                            PointTerminalList.Add(String.Format("IF(STRSAME({0}!User.{1}_{2},""{3}""),FALSE,TRUE)", mvarParentShape.NameID, TerminalSet.Point.PointAlternateControlID, TerminalSet.Point.PointID, PointTerminals))
                        Next
                        Dim DynamicText As String = Nothing
                        ' Create formula and apply to shapesheet for B wire
                        ' Determine how many point terminals to bind together
                        Select Case PointTerminalList.Count - 1
                            ' This is the same nesting as the left/right multiple wire: up to
                            ' six values, with DynamicText left as Nothing beyond that.
                            Case 0
                                DynamicText = PointTerminalList(0)
                            Case 1
                                DynamicText = String.Format("OR({0},{1})", PointTerminalList(0), PointTerminalList(1))
                            Case 2
                                DynamicText = String.Format("OR({0},OR({1},{2}))", PointTerminalList(0), PointTerminalList(1), PointTerminalList(2))
                            Case 3
                                DynamicText = String.Format("OR({0},OR({1},OR({2},{3})))", PointTerminalList(0), PointTerminalList(1), PointTerminalList(2), PointTerminalList(3))
                            Case 4
                                DynamicText = String.Format("OR({0},OR({1},OR({2},OR({3},{4}))))", PointTerminalList(0), PointTerminalList(1), PointTerminalList(2), PointTerminalList(3), PointTerminalList(4))
                            Case 5
                                DynamicText = String.Format("OR({0},OR({1},OR({2},OR({3},OR({4},{5})))))", PointTerminalList(0), PointTerminalList(1), PointTerminalList(2), PointTerminalList(3), PointTerminalList(4), PointTerminalList(5))
                        End Select
                        SwVisioShape.SetCellFormula(WireShape, ShowPointRef, DynamicText)
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Every call moves mvarPrevY2 by 0.1: down for halfway sets, up for all others. It returns
    ''' the new value, so each call both reads and advances the shared offset. Any extra call
    ''' shifts every wire drawn after it. Example: from the initial 0.3, two non-halfway calls
    ''' return 0.4 and then 0.5.
    ''' </summary>
    Private Function GetY2Corner() As Double
        ' Something needs to be done for the halfway drawn from previous
        If mvarHalfway Then
            mvarPrevY2 -= 0.1
        Else
            mvarPrevY2 += 0.1
        End If
        Return mvarPrevY2
    End Function
    ''' <summary>
    ''' Draws the resistor ONLY if a terminal is active and there are two sub-terminals.
    ''' </summary>
    ''' <param name="TerminalSet">A class that consists of a Common terminal and a Hot terminal</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub DrawResistor(ByRef TerminalSet As DsUcTerminalSet)
        Dim ResMaster As Visio.Master
        ResMaster = Stencil.Masters.Item("Resistor")
        Dim RShape As Visio.Shape
        Dim TMNL As DsUcTerminalBase = TerminalSet.TMNL 'Returns either the top or left terminal (line-hot or generator)
        Dim CMNTMNL As DsUcTerminalBase = TerminalSet.Common 'Returns either the bottom or right terminal (the same)

        ' If the terminal is a top or bottom then the resistor will be draw from the top or bottom terminal (meet in the middle)
        ' If the terminal is a left or right then the resistor will be draw from the left or right terminal (meet in the middle)
        Select Case TerminalSet.TMNL.TerminalSide
            Case DsUcTerminalSide.Left, DsUcTerminalSide.Right
                ' For side terminals with the common on top, the roles swap so the resistor is
                ' always dropped at the lower terminal.
                If TerminalSet.CommonPosition = DsUcCommonPosition.Top Then
                    TMNL = TerminalSet.Common
                    CMNTMNL = TerminalSet.TMNL
                End If
            Case DsUcTerminalSide.Bottom
            Case DsUcTerminalSide.Top
        End Select

        RShape = mvarParentShape.Drop(ResMaster, CMNTMNL.GetTerminalCoordinate(DsUcTerminalSection.InsideX), CMNTMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY))
        ' This cell evaluates TRUE when the parent's Active cell for the point is not above 0,
        ' or its Resistor cell reads "None".
        If Not SwVisioShape.SetCellFormula(RShape, "User.Show", String.Format("OR(IF({0}!User.Active_{1}>0,FALSE,TRUE),STRSAME({0}!User.Resistor_{1},""None""))", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID)) Then
            Throw New ArgumentException("Formula not set")
        End If

        Select Case TerminalSet.TotalResistors
            Case 1 ' one terminal with 1 resistor
            Case 2 ' Two terminals, two resistors. 
                Select Case TerminalSet.ResistorsDrawnCount
                    Case 0 ' No resistors drawn yet for this set
                        ' With a middle common the count stays 0, so the set's next terminal
                        ' also takes this branch.
                        If TerminalSet.CommonPosition = DsUcCommonPosition.Middle Then
                            ' Do not show if resistors are to be drawn somewhere else
                        Else
                            TerminalSet.ResistorsDrawnCount += 1
                            SwVisioShape.SetCellDoubleValue(RShape, "User.ExtendText", 0.05)
                        End If
                    Case 1 ' Assures that two terminal sets draw resistors in unison
                        ' The second resistor of a pair spans between the two MidYs less 0.1.
                        ' Example: 3.0 and 2.6 give 0.3.
                        SwVisioShape.SetCellDoubleValue(RShape, "User.Height", TMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY) - CMNTMNL.GetTerminalCoordinate(DsUcTerminalSection.MidY) - 0.1)
                        SwVisioShape.SetCellDoubleValue(RShape, "User.Width", 0.1)
                End Select
        End Select

        RShape.Name = String.Format("Dyn_Resistor_{0}", TerminalSet.TMNL.TerminalPointID)
        SwVisioShape.SetCellStringValue(RShape, "User.MyText", String.Format("{0}!User.Resistor_{1}", mvarParentShape.NameID, TerminalSet.TMNL.TerminalPointID))
        RShape.Text = TerminalSet.TMNL.ResistorLabel
        ' Flip Right for right side resistors
        Select Case TerminalSet.TMNL.TerminalSide
            ' Right-side resistors are mirrored to face outward.
            Case DsUcTerminalSide.Right
                RShape.FlipHorizontal()
        End Select
    End Sub
#End Region

#Region " Wire Types "
    ''' <summary>
    ''' Member names must match master names in the stencil, because WireMethod.ToString()
    ''' selects the master and also builds the shape name. The zero member is what an unassigned
    ''' WireType variable holds.
    ''' </summary>
    Private Enum WireType As Integer
        AnalogBentWire = 0
        AnalogWire = 1
        BentWire = 2
        MultipleWire = 3
        MultipleBentWire = 4
        OffsetWire2 = 5
        SingleWire = 6
        StraightWire2 = 7
    End Enum
#End Region

    Private Stencil As Visio.Document

End Class
