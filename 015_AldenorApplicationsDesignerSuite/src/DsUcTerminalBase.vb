''' <summary>
''' Holds one terminal's layout, read from an XML element and placed along a side of a control, in a
''' frame where Y grows upward. Top is the upper edge and the bottom is Top minus the height.
''' LoadFromXml is called once per terminal in sequence. Its ByRef side, top and left arguments act
''' as a cursor the caller shares, so each call can inherit the previous side and move on from the
''' previous position. GetTerminalCoordinate then derives edge, midpoint and outward-gap values from
''' the stored rectangle. CompareTo orders terminals along their side.
''' </summary>
Public MustInherit Class DsUcTerminalBase
    Implements IComparable(Of DsUcTerminalBase)
    Public Property TerminalID As String = String.Empty
    Public Property TerminalText As String = String.Empty
    Public Property TerminalFont As Double
    Public Property ShowTerminalMarking As Boolean
    Private mvarTerminalNumber As Integer
    ''' <summary>
    ''' With no number stored (0), a TerminalID beginning with "T" supplies one: Mid drops the first
    ''' character, so "T12" parses "12". Any other ID gives 0.
    ''' </summary>
    Public Property TerminalNumber As Integer
        Get
            If mvarTerminalNumber = 0 Then
                If TerminalID.StartsWith("T") Then
                    Return Aldenor.Types.SwInteger.Parse(Mid(TerminalID, 2), 0, "")
                End If
            End If
            Return mvarTerminalNumber
        End Get
        Set(ByVal value As Integer)
            mvarTerminalNumber = value
        End Set
    End Property
    Private mvarTerminalMarking As String = String.Empty
    Public Property TerminalMarking As String
        Get
            ' Never returns empty: an empty marking falls back to the number's text, so "T7" with
            ' no marking shows "7". Assigning an empty string brings the fallback back.
            If mvarTerminalMarking = String.Empty Then Return TerminalNumber.ToString() Else Return mvarTerminalMarking
        End Get
        Set(ByVal value As String)
            mvarTerminalMarking = value
        End Set
    End Property
    Public Property TerminalType As DsUcTerminalType
    Public Property IsTerminalStandard As Boolean
    Public Property IsTerminalCommon As Boolean
    Public Property TerminalSide As DsUcTerminalSide
    Public Property TerminalWidth As Double
    Public Property TerminalHeight As Double
    Public Property TerminalLeft As Double
    Public Property TerminalTop As Double
    Public Property ControlHeight As Double
    Public Property ControlWidth As Double
    Public Property ShowFormula As String
    Public Property Rotate90 As Boolean
    Public Property XmlTerminal As System.Xml.XmlElement
    Public Property Ordinal As Integer
    Public ReadOnly Property TerminalCenterX As Double
        Get
            ' For example, Left 10 and width 4 give a centre of 12.
            Return TerminalLeft + (TerminalWidth / 2)
        End Get
    End Property
    Public ReadOnly Property TerminalCenterY As Double
        Get
            ' Subtracts because height extends downward from Top; Top 20 with height 6 gives 17.
            Return TerminalTop - (TerminalHeight / 2)
        End Get
    End Property
    ' Marked as friend...should only be called by the Terminals Class
    Friend Sub LoadFromXml(ByRef intSide As DsUcTerminalSide, _
                           ByRef dblTop As Double, _
                           ByRef dblLeft As Double, _
                           ByVal dblTerminalHeight As Double, _
                           ByVal dblTerminalWidth As Double, _
                           ByVal dblControlHeight As Double, _
                           ByVal dblControlWidth As Double, _
                           ByVal boolShowTerminalMarkings As Boolean)
        ' The control size is kept for GetTerminalCoordinate's OutsideDifferential case.
        ControlHeight = dblControlHeight
        ControlWidth = dblControlWidth
        TerminalText = Aldenor.Xml.SwXml.GetAttributeString(XmlTerminal, "Text", "")
        TerminalFont = Aldenor.Xml.SwXml.GetAttributeDouble(XmlTerminal, "Font", 5)
        ' A missing attribute stores 0, so the TerminalNumber getter falls back to parsing the ID.
        TerminalNumber = Aldenor.Xml.SwXml.GetAttributeInteger(XmlTerminal, "TerminalNumber", 0)
        ShowTerminalMarking = Aldenor.Xml.SwXml.GetAttributeBoolean(XmlTerminal, "ShowTerminalMarking", boolShowTerminalMarkings)
        ' The empty default keeps the TerminalMarking fallback to the number.
        TerminalMarking = Aldenor.Xml.SwXml.GetAttributeString(XmlTerminal, "TerminalMarking", "")
        Dim Side As DsUcTerminalSide = Aldenor.Xml.SwXml.GetAttributeEnum(XmlTerminal, "Side", DsUcTerminalSide.Unknown)
        ' A Top or Left of 0 means no explicit position, and the terminal is placed from the
        ' cursor instead.
        Dim Top As Double = Aldenor.Xml.SwXml.GetAttributeDouble(XmlTerminal, "Top", 0)
        Dim Left As Double = Aldenor.Xml.SwXml.GetAttributeDouble(XmlTerminal, "Left", 0)
        ShowFormula = Aldenor.Xml.SwXml.GetAttributeString(XmlTerminal, "ShowFormula", "")
   Rotate90 = Aldenor.Xml.SwXml.GetAttributeBoolean(XmlTerminal, "Rotate90", False)
        ' An Unknown or missing Side leaves intSide unchanged, so the terminal inherits the side
        ' of the previous terminal loaded with the same cursor.
        If Side <> DsUcTerminalSide.Unknown Then intSide = Side
        TerminalHeight = dblTerminalHeight
        TerminalWidth = dblTerminalWidth
        ' And binds tighter than Or in Visual Basic, so each line is one side/rotation pair. The
        ' swap applies to unrotated top and bottom terminals and to rotated left and right ones.
        If intSide = DsUcTerminalSide.Top And Rotate90 = False Or _
           intSide = DsUcTerminalSide.Bottom And Rotate90 = False Or _
           intSide = DsUcTerminalSide.Left And Rotate90 = True Or _
           intSide = DsUcTerminalSide.Right And Rotate90 = True Then
            ' All terminals have a default height of TerminalHeight when drawn.
            ' When the terminal is rotated 90 degrees the terminal width becomes
            ' the terminal height.
            ' Note:  This is NOT reflected in the XML...It is accounted
            ' for in the routine below...
            TerminalHeight = dblTerminalWidth
            TerminalWidth = dblTerminalHeight
        End If
        ' Left and right terminals step down by their height when no Top is given: a cursor top of
        ' 100 with height 10 becomes 90. Top and bottom terminals step right by their width. The
        ' cursor moves before the terminal takes it, so the first automatic terminal sits one step
        ' from the start. An explicit value replaces the cursor, so later automatic terminals
        ' continue from it. Left on vertical sides and Top on horizontal sides are only taken when
        ' greater than 0. An Unknown side leaves the cursor as passed.
        Select Case intSide
            Case DsUcTerminalSide.Left, DsUcTerminalSide.Right
                If Top = 0 Then
                    dblTop = dblTop - TerminalHeight
                Else
                    dblTop = Top
                End If
                If Left > 0 Then dblLeft = Left
            Case DsUcTerminalSide.Top, DsUcTerminalSide.Bottom
                If Top > 0 Then dblTop = Top
                If Left = 0 Then
                    dblLeft = dblLeft + TerminalWidth
                Else
                    dblLeft = Left
                End If
        End Select
        ' Stored after the cursor update, so the terminal records the moved position that the next
        ' call continues from.
        TerminalSide = intSide
        TerminalTop = dblTop
        TerminalLeft = dblLeft
    End Sub

    Public Function GetTerminalCoordinate(ByVal intTerminalSection As DsUcTerminalSection) As Double
        ' Any section not handled below returns TerminalLeft.
        Dim dblItem As Double = TerminalLeft
        Dim dblWidth As Double = TerminalWidth
        Dim dblHeight As Double = TerminalHeight
        Select Case intTerminalSection
            ' All comes from the top left point...top or left...whatever...
            Case DsUcTerminalSection.Bottom : dblItem = TerminalTop - dblHeight
            Case DsUcTerminalSection.MidY : dblItem = TerminalTop - (dblHeight * 0.5)
            Case DsUcTerminalSection.Top : dblItem = TerminalTop
            Case DsUcTerminalSection.Left : dblItem = TerminalLeft
            Case DsUcTerminalSection.MidX : dblItem = TerminalLeft + (dblWidth * 0.5)
            Case DsUcTerminalSection.Right : dblItem = TerminalLeft + dblWidth
            ' For any side other than Right, including Top and Bottom, the outside X is the left
            ' edge.
            Case DsUcTerminalSection.OutsideX : If TerminalSide = DsUcTerminalSide.Right Then dblItem = TerminalLeft + TerminalWidth Else dblItem = TerminalLeft
            Case DsUcTerminalSection.OutsideY : If TerminalSide = DsUcTerminalSide.Bottom Then dblItem = TerminalTop - dblHeight Else dblItem = TerminalTop
            ' Only left-side terminals have their inside edge at the right.
            Case DsUcTerminalSection.InsideX : If TerminalSide = DsUcTerminalSide.Left Then dblItem = TerminalLeft + TerminalWidth Else dblItem = TerminalLeft
            Case DsUcTerminalSection.InsideY : If TerminalSide = DsUcTerminalSide.Top Then dblItem = TerminalTop - dblHeight Else dblItem = TerminalTop
            ' Gives the gap between the terminal's outer edge and the control border on its side.
            ' For example, a right-side terminal at Left 45, width 5, in a control 50 wide gives
            ' 0. A bottom terminal uses its bottom edge, since the border is at 0. An Unknown side
            ' keeps TerminalLeft.
            Case DsUcTerminalSection.OutsideDifferential
                Select Case TerminalSide
                    Case DsUcTerminalSide.Left : dblItem = GetTerminalCoordinate(DsUcTerminalSection.OutsideX)
                    Case DsUcTerminalSide.Right : dblItem = ControlWidth - GetTerminalCoordinate(DsUcTerminalSection.OutsideX)
                    Case DsUcTerminalSide.Top : dblItem = ControlHeight - GetTerminalCoordinate(DsUcTerminalSection.OutsideY)
                    Case DsUcTerminalSide.Bottom : dblItem = GetTerminalCoordinate(DsUcTerminalSection.OutsideY)
                End Select
        End Select
        ' Rounds to three decimals, with halves away from zero, so 2.0005 becomes 2.001.
        Return Math.Round(dblItem, 3, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Gives the sign of the outward direction along the side's axis, with Y growing upward. An
    ''' Unknown side falls through and returns the Integer default 0.
    ''' </summary>
    Public Function GetSideMultiplier() As Integer
        Select Case TerminalSide
            Case DsUcTerminalSide.Left, DsUcTerminalSide.Bottom : Return -1
            Case DsUcTerminalSide.Right, DsUcTerminalSide.Top : Return 1
        End Select
    End Function

    ''' <summary>
    ''' Only this terminal's side picks the axis. Left and right terminals sort by descending Top,
    ''' so upper terminals come first. Top and bottom terminals sort by ascending Left. An Unknown
    ''' side returns 0, so the terminals count as equal.
    ''' </summary>
    Public Function CompareTo(ByVal other As DsUcTerminalBase) As Integer Implements IComparable(Of DsUcTerminalBase).CompareTo
        Select Case TerminalSide
            Case DsUcTerminalSide.Left, DsUcTerminalSide.Right
                If TerminalTop > other.TerminalTop Then
                    Return -1
                ElseIf TerminalTop < other.TerminalTop Then
                    Return 1
                Else
                    Return 0
                End If
            Case DsUcTerminalSide.Top, DsUcTerminalSide.Bottom
                If TerminalLeft < other.TerminalLeft Then
                    Return -1
                ElseIf TerminalLeft > other.TerminalLeft Then
                    Return 1
                Else
                    Return 0
                End If
        End Select
    End Function
End Class
