' Holds terminal sets and flags the common terminals in the second half of each run of consecutive
' top or bottom sets that share a side. SetHalfwayIndex walks the list and closes a run when the
' side changes or the last top or bottom set is reached. It then sets IsHalfWay on the sets from
' the run's midpoint to its end. A private search value and its matching predicate compare each
' set's common terminal ID.
Imports Microsoft.Office.Interop

Public Class DsUcTerminalSetList
    Inherits Generic.List(Of DsUcTerminalSet)
    Private mvarFindCommon As String = String.Empty
    Private mvarParentShape As Visio.Shape
    Private mvarCTLR As DsUcController
    Public Sub SetHalfwayIndex()
        Dim intHalfwayStart As Integer = 1
        Dim Side As DsUcTerminalSide = DsUcTerminalSide.Unknown
        Dim intLastIndex As Integer = 0
        For Each [set] As DsUcTerminalSet In Me
            Dim Common As DsUcCommon = [set].Common
            ' Left and right sets are skipped, but indices still count every set. A flagged range
            ' can therefore include left or right sets lying between its ends.
            If Common.TerminalSide = DsUcTerminalSide.Left Or Common.TerminalSide = DsUcTerminalSide.Right Then Continue For
            Dim NewSide As DsUcTerminalSide = Common.TerminalSide
            If Side = DsUcTerminalSide.Unknown Then Side = NewSide
            ' IndexOf returns the first occurrence, so a set listed twice is treated at its first
            ' position.
            Dim intIndexTerminalSet As Integer = IndexOf([set])
            Dim intLastIndexTerminalSet As Integer = FindLastIndex(Function(s As DsUcTerminalSet) s.Common.TerminalSide <> DsUcTerminalSide.Left AndAlso s.Common.TerminalSide <> DsUcTerminalSide.Right)
            ' Closes the run on a side change, or at the last top or bottom set so the final run
            ' is flagged too.
            If Side <> NewSide Or intIndexTerminalSet = intLastIndexTerminalSet Then
                ' Ranges are only marked when more than one set has been counted since the last
                ' reset.
                If intHalfwayStart > 1 Then
                    ' Marks from the midpoint of the run through the run's last index, inclusive. For
                    ' example, last index 0 and current index 5 give round(2.5) = 3, so indices 3
                    ' to 5 are flagged (3 to 4 when index 5 begins a new side).
                    Dim intStartHalfwayIndex As Integer = CInt(Math.Round((intIndexTerminalSet - intLastIndex) / 2, MidpointRounding.AwayFromZero) + intLastIndex)
                    Dim intEndHalfwayIndex As Integer = If(Side <> NewSide, intIndexTerminalSet - 1, intIndexTerminalSet)
                    For intCurrentHalfwayIndex As Integer = intStartHalfwayIndex To intEndHalfwayIndex
                        Me(intCurrentHalfwayIndex).Common.IsHalfWay = True
                    Next
                End If
                ' The current set starts the next run, with its index as the base for the next
                ' midpoint.
                Side = NewSide
                intHalfwayStart = 1
                intLastIndex = intIndexTerminalSet
            ElseIf Side = NewSide Then
                intHalfwayStart = intHalfwayStart + 1
            End If
        Next
    End Sub

    Private Function FindCommonByTerminalID(ByVal TerminalSet As DsUcTerminalSet) As Boolean
        ' The caller must set mvarFindCommon first, since this compares each set against it.
        If TerminalSet.Common.TerminalID = mvarFindCommon Then Return True Else Return False
    End Function

End Class
