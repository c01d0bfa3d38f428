' Holds a count for each of the seven point kinds (UI, AI, DI, UO, AO, DO and SLink) and does
' arithmetic on them without changing the operands. Add and Subtract each start from Clone and
' return the new object, so a running total must be reassigned from the result. AllNonNegative
' checks a result. ToString lays the values out under the headings from ToStringCaption.
Namespace Prometheus
  Public Class PointCountsGeneratedBase
    Private mvarUI As Integer 'local copy
    Private mvarAI As Integer 'local copy
    Private mvarDI As Integer 'local copy
    Private mvarUO As Integer 'local copy
    Private mvarAO As Integer 'local copy
    Private mvarDO As Integer 'local copy
    Private mvarSLink As Integer 'local copy

    Public Overridable Property UI() As Integer
      Get
        Return mvarUI
      End Get
      Set(ByVal Value As Integer)
        mvarUI = Value
      End Set
    End Property

    Public Overridable Property AI() As Integer
      Get
        Return mvarAI
      End Get
      Set(ByVal Value As Integer)
        mvarAI = Value
      End Set
    End Property

    Public Overridable Property DI() As Integer
      Get
        Return mvarDI
      End Get
      Set(ByVal Value As Integer)
        mvarDI = Value
      End Set
    End Property

    Public Overridable Property UO() As Integer
      Get
        Return mvarUO
      End Get
      Set(ByVal Value As Integer)
        mvarUO = Value
      End Set
    End Property

    Public Overridable Property AO() As Integer
      Get
        Return mvarAO
      End Get
      Set(ByVal Value As Integer)
        mvarAO = Value
      End Set
    End Property

    Public Overridable Property [DO]() As Integer
      Get
        Return mvarDO
      End Get
      Set(ByVal Value As Integer)
        mvarDO = Value
      End Set
    End Property

    Public Overridable Property SLink() As Integer
      Get
        Return mvarSLink
      End Get
      Set(ByVal Value As Integer)
        mvarSLink = Value
      End Set
    End Property

  End Class
  ''' <summary>
  ''' Holds the number of each type of Aldenor POINT in an input 
  ''' dealbase file
  ''' </summary>
  Public Class PointCounts
    Inherits PointCountsGeneratedBase

    ''' <summary>
    ''' Adds the other object's counters one by one into a copy; neither this object nor pointsToAdd
    ''' is changed.
    ''' </summary>
    Public Function Add(ByVal pointsToAdd As PointCounts) As PointCounts
      Dim pointNewCounts As PointCounts = Clone()
      With pointNewCounts
        .UI += pointsToAdd.UI
        .AI += pointsToAdd.AI
        .DI += pointsToAdd.DI
        .UO += pointsToAdd.UO
        .AO += pointsToAdd.AO
        .DO += pointsToAdd.DO
        .SLink += pointsToAdd.SLink
      End With
      Return pointNewCounts
    End Function
    ''' <summary>
    ''' Adds to one counter of a copy, matched against the uppercase names "UI" through "SLINK"; a
    ''' type matching none returns an unchanged copy, and a Nothing type throws on ToString.
    ''' </summary>
    Public Function Add(ByVal strPointType As String, ByVal intAmountToAdd As Integer) As PointCounts
      Dim pointNewCounts As PointCounts = Clone()
      Select Case strPointType.ToString
        Case "UI"
          pointNewCounts.UI += intAmountToAdd
        Case "AI"
          pointNewCounts.AI += intAmountToAdd
        Case "DI"
          pointNewCounts.DI += intAmountToAdd
        Case "UO"
          pointNewCounts.UO += intAmountToAdd
        Case "AO"
          pointNewCounts.AO += intAmountToAdd
        Case "DO"
          pointNewCounts.DO += intAmountToAdd
        Case "SLINK"
          pointNewCounts.SLink += intAmountToAdd
      End Select
      Return pointNewCounts
    End Function

    ''' <summary>
    ''' Subtracts one by one into a copy; results may go below zero, which AllNonNegative detects.
    ''' </summary>
    Public Function Subtract(ByVal pointsToSubtract As PointCounts) As PointCounts
      Dim pointNewCounts As PointCounts = Clone()
      With pointNewCounts
        .UI -= pointsToSubtract.UI
        .AI -= pointsToSubtract.AI
        .DI -= pointsToSubtract.DI
        .UO -= pointsToSubtract.UO
        .AO -= pointsToSubtract.AO
        .DO -= pointsToSubtract.DO
        .SLink -= pointsToSubtract.SLink
      End With
      Return pointNewCounts
    End Function

    ''' <summary>
    ''' Copies all seven integer counters into a new instance, so later changes to either object
    ''' leave the other as it was.
    ''' </summary>
    Public Function Clone() As PointCounts
      Dim pcNew As New PointCounts
      With pcNew
        .UI = UI
        .AI = AI
        .DI = DI
        .UO = UO
        .AO = AO
        .DO = [DO]
        .SLink = SLink
      End With
      Return pcNew
    End Function

    ''' <summary>
    ''' Heading widths are 3 for the first column and 4 for each of the other six, 27 characters in
    ''' all, matching the pad widths in ToString.
    ''' </summary>
    Public Shared Function ToStringCaption() As String
      Return " UI  AI  DI  UO  AO  DO  SL"
    End Function

    ''' <summary>
    ''' Declared Overloads, not Overrides, so this layout is used only through a PointCounts
    ''' reference; through an Object reference the default Object.ToString runs.
    ''' </summary>
    Public Overloads Function ToString() As String
      Return Aldenor.Types.SwString.StrPadRight(UI.ToString, 3, " ") _
        & Aldenor.Types.SwString.StrPadRight(AI.ToString, 4, " ") _
        & Aldenor.Types.SwString.StrPadRight(DI.ToString, 4, " ") _
        & Aldenor.Types.SwString.StrPadRight(UO.ToString, 4, " ") _
        & Aldenor.Types.SwString.StrPadRight(AO.ToString, 4, " ") _
        & Aldenor.Types.SwString.StrPadRight([DO].ToString, 4, " ") _
        & Aldenor.Types.SwString.StrPadRight(SLink.ToString, 4, " ")
    End Function

    ''' <summary>
    ''' True only when every counter is zero or more, so an all-zero object passes.
    ''' </summary>
    Public Function AllNonNegative() As Boolean
      If UI < 0 _
      OrElse AI < 0 _
      OrElse DI < 0 _
      OrElse UO < 0 _
      OrElse AO < 0 _
      OrElse [DO] < 0 _
      OrElse SLink < 0 Then
        Return False
      End If
      Return True
    End Function
  End Class
End Namespace
