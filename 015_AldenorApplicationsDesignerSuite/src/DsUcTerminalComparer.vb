''' <summary>
''' Sorts standard terminals either by their Ordinal or by position along their side, as chosen by a
''' public mode field. The coordinate mode matches DsUcTerminalBase.CompareTo.
''' </summary>
Public Class DsUcTerminalComparer
    Implements IComparer(Of DsUcTerminal)
    Public Enum TerminalSortCriteria
        ByOrdinal
        ByCoordinate
    End Enum
    ''' <summary>
    ''' Set before sorting; left unset, ordering is by Ordinal.
    ''' </summary>
    Public TerminalSortBy As TerminalSortCriteria = TerminalSortCriteria.ByOrdinal
    Public Function Compare(ByVal x As DsUcTerminal, ByVal y As DsUcTerminal) As Integer Implements System.Collections.Generic.IComparer(Of DsUcTerminal).Compare
        Select Case TerminalSortBy
            Case TerminalSortCriteria.ByOrdinal
                If x.Ordinal > y.Ordinal Then
                    Return 1
                ElseIf x.Ordinal < y.Ordinal Then
                    Return -1
                Else
                    Return 0
                End If
            ' Only x's side picks the axis: descending Top for left and right, ascending Left for
            ' top and bottom. An Unknown side returns the Integer default 0.
            Case TerminalSortCriteria.ByCoordinate
                Select Case x.TerminalSide
                    Case DsUcTerminalSide.Left, DsUcTerminalSide.Right
                        If x.TerminalTop > y.TerminalTop Then
                            Return -1
                        ElseIf x.TerminalTop < y.TerminalTop Then
                            Return 1
                        Else
                            Return 0
                        End If
                    Case DsUcTerminalSide.Top, DsUcTerminalSide.Bottom
                        If x.TerminalLeft < y.TerminalLeft Then
                            Return -1
                        ElseIf x.TerminalLeft > y.TerminalLeft Then
                            Return 1
                        Else
                            Return 0
                        End If
                End Select
        End Select
    End Function
End Class
