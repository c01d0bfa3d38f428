Option Strict On
Option Explicit On
Option Infer Off

''' <summary>
''' Sets sort by their Common terminal's Ordinal through CompareTo, so Common must be assigned
''' before a list of sets is sorted.
''' </summary>
Public Class DsUcTerminalSet : Implements IComparable(Of DsUcTerminalSet)

#Region "Private Members"

  Private mvarActiveTerminalCount As Integer  '^ Number of active terminals in the set
  Private mvarClosestTerminalID As String = String.Empty     '^ The terminal ID (based on it's Top or Left value) of the terminal that 
  '^ is closest to the common terminal
  Private mvarCommonPosition As DsUcCommonPosition = DsUcCommonPosition.Middle    '^ Position of common terminal in respect to the other terminals
  Private mvarReverseClosestSide As Boolean = False   '^ If True the GetClosestTerminalID method identifies the highest
  '^ Left or top terminal, otherwise the lowest

  Private mvarTerminalList As New System.Collections.Generic.List(Of DsUcTerminal)   '^ List of terminals in the set
  Private mvarTerminal As DsUcTerminal    '^ Currently indexed terminal from the terminal list
  Private mvarTerminalListIndex As Integer = 0 '^ Index number of the current terminal
#End Region

#Region "Properties"
  ''' <summary>
  ''' Returns the number of active terminals in the set
  ''' </summary>
  Public ReadOnly Property ActiveTerminalCount() As Integer
    Get
      Return mvarActiveTerminalCount
    End Get
  End Property

  ''' <summary>
  ''' Returns the terminal ID of the terminal in the set that is closest to the common terminal
  ''' </summary>
  Public ReadOnly Property ClosestTerminalID() As String
    Get
      Return mvarClosestTerminalID
    End Get
  End Property

  ''' <summary>
  ''' Returns/Sets the common terminal associated with the set
  ''' </summary>
  Public Property Common() As DsUcCommon

  ''' <summary>
  ''' Returns a DsUcCommonPosition enumeration value that represents the position of the common terminal
  ''' in respect to the other terminals in the set
  ''' </summary>
  Public ReadOnly Property CommonPosition() As DsUcCommonPosition
    Get
      Return mvarCommonPosition
    End Get
  End Property

  Public Property DrawPointLabelCount() As Integer

  Public Property TotalResistors() As Integer

  Public Property ResistorsDrawnCount() As Integer


  Public Property TotalShields() As Integer


  Public Property DrawWireCount() As Integer

  ''' <summary>
  ''' Returns the terminal with the highest terminal left (for left/right layouts) or top (for up/down layouts)
  ''' value
  ''' </summary>
  Public ReadOnly Property HighTerminal() As DsUcTerminalBase
    Get
      Return mvarHighTerminal
    End Get
  End Property
  ''' <summary>
  ''' Typed as DsUcTerminalBase because GetCommonPosition may store the Common terminal here
  ''' instead of a list terminal. It is Nothing until Initialize runs with at least one active
  ''' terminal.
  ''' </summary>
  Private mvarHighTerminal As DsUcTerminalBase        '^ Terminal with the highest top value in the set


  Public Property LastTerminalInSet() As Boolean

  ''' <summary>
  ''' Returns the terminal with the lowest terminal left (for left/right layouts) or top (for up/down layouts)
  ''' value
  ''' </summary>
  Public ReadOnly Property LowTerminal() As DsUcTerminalBase
    Get
      Return mvarLowTerminal
    End Get
  End Property
  ''' <summary>
  ''' Follows the same rules as mvarHighTerminal, and holds the same terminal as it when the
  ''' common is not in use.
  ''' </summary>
  Private mvarLowTerminal As DsUcTerminalBase         '^ Terminal with the lowest top value in the set

  ''' <summary>
  ''' Returns/Sets the point associated with the set of terminals
  ''' </summary>
  Public Property Point() As DsUcPoint

  ''' <summary>
  ''' Returns/Sets whether or not to reverse the identification of the GetClosestTerminalID method
  ''' </summary>
  Public Property ReverseClosestSide() As Boolean
    Get
      Return mvarReverseClosestSide
    End Get
    Set(ByVal value As Boolean)
      mvarReverseClosestSide = value
    End Set
  End Property

  ''' <summary>
  ''' Returns True if all terminals in the set are connected to a single point, otherwise False
  ''' </summary>
  Public Property SinglePoint() As Boolean

  ''' <summary>
  ''' Returns/Sets the list of terminals in the set
  ''' </summary>
  Public Property TerminalList() As System.Collections.Generic.List(Of DsUcTerminal)
    Get
      Return mvarTerminalList
    End Get
    Set(ByVal value As System.Collections.Generic.List(Of DsUcTerminal))
      ' Appends to the existing list instead of replacing it, so assigning twice keeps both
      ' groups of terminals and later changes to the passed list are not seen. Assigning Nothing
      ' throws.
      For Each terminal As DsUcTerminal In value
        mvarTerminalList.Add(terminal)
      Next
    End Set
  End Property

  Public ReadOnly Property TMNL() As DsUcTerminal
    Get
      ' Throws ArgumentOutOfRangeException when TerminalListIndex is outside 0 to Count - 1.
      Return mvarTerminalList(mvarTerminalListIndex)
    End Get
  End Property

  ''' <summary>
  ''' Returns/Sets the index of the currently selected terminal from the terminal list
  ''' </summary>
  Public Property TerminalListIndex() As Integer
    Get
      Return mvarTerminalListIndex
    End Get
    Set(ByVal value As Integer)
      ' No range check here; a bad index only fails when TMNL is read.
      mvarTerminalListIndex = value
    End Set
  End Property
#End Region

#Region "Public Methods"
  ''' <summary>
  ''' Initializes properties and establishes values for the instance
  ''' </summary>
  Public Sub Initialize()
    '^ Determine number of active terminals
    mvarActiveTerminalCount = GetActiveCount()
    ' With no active terminals the other values keep what they had (Middle, empty and False on a
    ' new instance). The later steps read Common and look at every terminal in the list,
    ' inactive ones included.
    If mvarActiveTerminalCount <= 0 Then Exit Sub
    '^ Establish the common position
    mvarCommonPosition = GetCommonPosition()
    '^ Set the closest terminal id
    SetClosestTerminalID()
    '^ Determine whether or not the set is a single point
    Me.SinglePoint = IsCommonSinglePoint()
  End Sub

#End Region

#Region "Private Methods"
  ''' <summary>
  ''' Returns the number of active terminals in the instance
  ''' </summary>
  Private Function GetActiveCount() As Integer
    Dim activeCount As Integer = 0
    For Each terminal As DsUcTerminal In mvarTerminalList
      If terminal.TerminalActive Then activeCount += 1
    Next
    Return activeCount
  End Function

  ''' <summary>
  ''' Establishes the high and low terminal in the set and returns a DsUcCommonPosition enumeration value that identifies
  ''' the position of the common terminal in relation to the other terminals
  ''' </summary>
  Private Function GetCommonPosition() As DsUcCommonPosition
    ' An empty list leaves HighTerminal and LowTerminal unchanged.
    If mvarTerminalList.Count <= 0 Then Return DsUcCommonPosition.Top

    '^ Get the coordinate for each terminal in the set and determine the lowest coordinate
    Dim coordinateSection As DsUcTerminalSection = DsUcTerminalSection.MidY
    ' Top or bottom sides compare the horizontal centre (MidX); left, right and Unknown compare
    ' the vertical centre (MidY).
    If (Me.Common.TerminalSide = DsUcTerminalSide.Top Or Me.Common.TerminalSide = DsUcTerminalSide.Bottom) Then
      coordinateSection = DsUcTerminalSection.MidX
    End If
    Dim terminalCoordinate1 As Double = Me.mvarTerminalList(0).GetTerminalCoordinate(coordinateSection)
    Dim lowCoordinate As Double = 0
    Dim highTerminal As DsUcTerminal = Me.mvarTerminalList(0), lowTerminal As DsUcTerminal = Nothing
    ' With no common in use there is nothing to place, so the first terminal serves as both high
    ' and low and the position is Middle.
    If Me.Common.InUse = False Then
      Me.mvarHighTerminal = highTerminal
      Me.mvarLowTerminal = highTerminal
      Return DsUcCommonPosition.Middle
    End If
    '^ Get the coordinate for each terminal from the associated direction
    For terminalListIdx As Integer = 1 To mvarTerminalList.Count - 1
      Dim terminalCoordinate As Double = mvarTerminalList(terminalListIdx).GetTerminalCoordinate(coordinateSection)
      If terminalCoordinate > terminalCoordinate1 Then
        If lowTerminal Is Nothing Then
          lowCoordinate = terminalCoordinate1
          lowTerminal = highTerminal
        End If
        terminalCoordinate1 = terminalCoordinate
        highTerminal = mvarTerminalList(terminalListIdx)
      ElseIf terminalCoordinate < terminalCoordinate1 AndAlso (lowTerminal Is Nothing OrElse terminalCoordinate < lowCoordinate) Then
        lowCoordinate = terminalCoordinate
        lowTerminal = mvarTerminalList(terminalListIdx)
      End If
    Next terminalListIdx

    '^ Get the top/left value of the common terminal
    Dim commonTerminalCoordinate As Double = Me.Common.GetTerminalCoordinate(coordinateSection)

    ' The test is strict, so a common level with the highest terminal does not take this branch.
    If commonTerminalCoordinate > terminalCoordinate1 Then
      '^ Assign the common terminal as the highest terminal
      Me.mvarHighTerminal = Me.Common
      Me.mvarLowTerminal = lowTerminal
      ' No lower terminal was found, so the highest terminal also serves as the low one.
      If lowCoordinate = 0 Then
        Me.mvarLowTerminal = highTerminal
      End If
      '^   If on the left or right side then the common terminal position is a T connected above/below the other terminals
      If Me.Common.TerminalSide = DsUcTerminalSide.Left Or Me.Common.TerminalSide = DsUcTerminalSide.Right Then
        Return DsUcCommonPosition.Top
      End If
      Return DsUcCommonPosition.Right   '^ On top or bottom with some terminal above although it may be on either left or right
    ElseIf commonTerminalCoordinate < lowCoordinate Or lowCoordinate = 0 Then
      '^ Make the common terminal the low terminal
      Me.mvarHighTerminal = highTerminal
      ' Also reached when no lower terminal was found, so with one terminal, or all on one
      ' coordinate, a common not above them becomes the low terminal.
      Me.mvarLowTerminal = Me.Common
      If Me.Common.TerminalSide = DsUcTerminalSide.Left Or Me.Common.TerminalSide = DsUcTerminalSide.Right Then
        Return DsUcCommonPosition.Bottom
      End If
      Return DsUcCommonPosition.Left      '^ On top or bottom with some terminal below
    End If
    '^ The common terminal is between the high and low terminals
    Me.mvarHighTerminal = highTerminal
    ' Reached when the common coordinate lies from lowCoordinate up to the highest coordinate,
    ' both ends included.
    Me.mvarLowTerminal = lowTerminal
    Return DsUcCommonPosition.Middle
  End Function

  ''' <summary>
  ''' Establishes the terminal ID of the terminal in the set that is closest to the common terminal
  ''' </summary>
  Private Sub SetClosestTerminalID()
    If Me.TerminalList Is Nothing Or Me.TerminalList.Count <= 0 Then Exit Sub
    Me.mvarClosestTerminalID = Me.TerminalList(0).TerminalID
    '^ Get the top/left difference between the common terminal and the first terminal in the list
    Dim smallestDifference As Double = 0
    ' Compares TerminalTop or TerminalLeft directly, not the MidX/MidY sections used by
    ' GetCommonPosition. For an Unknown side no case matches and every difference stays 0, so
    ' the first terminal is kept.
    Select Case Me.Common.TerminalSide
      Case DsUcTerminalSide.Left, DsUcTerminalSide.Right
        smallestDifference = Math.Abs(Me.Common.TerminalTop - Me.mvarTerminalList(0).TerminalTop)
      Case DsUcTerminalSide.Top, DsUcTerminalSide.Bottom
        smallestDifference = Math.Abs(Me.Common.TerminalLeft - Me.mvarTerminalList(0).TerminalLeft)
    End Select
    For terminalIdx As Integer = 1 To Me.TerminalList.Count - 1
      '^ Get the top/left difference between the common terminal and the selected terminal
      Dim currentDifference As Double = 0
      Select Case Me.Common.TerminalSide
        Case DsUcTerminalSide.Left, DsUcTerminalSide.Right
          currentDifference = Math.Abs(Me.Common.TerminalTop - Me.mvarTerminalList(terminalIdx).TerminalTop)
        Case DsUcTerminalSide.Top, DsUcTerminalSide.Bottom
          currentDifference = Math.Abs(Me.Common.TerminalLeft - Me.mvarTerminalList(terminalIdx).TerminalLeft)
      End Select
      '^ If the current difference is smaller than the smallest difference then record the new smallest
      '^ difference and the terminal id
      If (currentDifference < smallestDifference And Me.mvarReverseClosestSide = False) Or _
          (currentDifference > smallestDifference And Me.mvarReverseClosestSide = True) Then
        ' Ties keep the earlier terminal because both tests are strict. Example: common top 10
        ' and terminal tops 4, 12, 8 give differences 6, 2, 2, so the second terminal is chosen,
        ' or the first when ReverseClosestSide picks the largest difference.
        Me.mvarClosestTerminalID = Me.mvarTerminalList(terminalIdx).TerminalID
        smallestDifference = currentDifference
      End If
    Next
  End Sub
  ''' <summary>
  ''' Determines whether or not all terminals in the set are connected to a single point
  ''' </summary>
  Private Function IsCommonSinglePoint() As Boolean
    '^ If there is less than 2 terminals in the set then exit
    If Me.TerminalList.Count <= 1 Then Return False

    '^ Get the first point id value
    Dim pointID As String = TerminalList(0).TerminalPointID
    ' String.Equals is a case-sensitive ordinal comparison. A Nothing ID on the first terminal
    ' throws, while a Nothing ID on a later one returns False. Inactive terminals are compared
    ' too.
    For terminalIdx As Integer = 1 To Me.mvarTerminalList.Count - 1
      Dim includedTerminalPointID As String = TerminalList(terminalIdx).TerminalPointID
      If pointID.Equals(includedTerminalPointID) = False Then Return False
    Next
    Return True
  End Function
#End Region

#Region "Implements"

  Public Function CompareTo(ByVal other As DsUcTerminalSet) As Integer Implements System.IComparable(Of DsUcTerminalSet).CompareTo
    ' Throws if other or either Common is Nothing. Equal ordinals return 0, and List.Sort does
    ' not keep the order of equal items.
    If Me.Common.Ordinal > other.Common.Ordinal Then
      Return 1
    ElseIf Me.Common.Ordinal < other.Common.Ordinal Then
      Return -1
    End If
    Return 0
  End Function
#End Region

End Class
