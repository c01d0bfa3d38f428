Public Class SwFlowLayoutPanel
    Inherits FlowLayoutPanel

    ''' <summary>
    ''' Control.Visible reads False while this panel or any parent is hidden, so a hidden panel
    ''' reports no visible children. An empty panel returns False.
    ''' </summary>
    Function HasVisibleControls() As Boolean
        For Each ctrl As Control In Me.Controls
            If ctrl.Visible Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
Public Class SwMenuItem
    'Pass in a contextMenu Parent and a boolean representing either hide or show
    'if 'True' Make all separators (-) in menu visible; else, 'false' - make all separators invisible
    Public Shared Sub ShowAllSeparators(ByVal mnuParent As MenuItem, ByVal boolShow As Boolean)
        ' Separators are recognised only by Text exactly "-", and only direct children are
        ' checked, not submenus.
        For indexMenuEntries As Integer = 0 To mnuParent.MenuItems.Count - 1 'Check each MenuItem
            If mnuParent.MenuItems(indexMenuEntries).Text = "-" Then                            'if entry is a separator
                mnuParent.MenuItems(indexMenuEntries).Visible = boolShow
            End If
        Next
    End Sub

    'Calls Methods To Remove The Top Separator, Bottom Separator, and Consecutive Separators
    Public Shared Sub UpdateSeparatorVisibility(ByVal mnuParent As MenuItem)
        If mnuParent Is Nothing Then Exit Sub

        ' These steps only ever set Visible to False, so separators hidden by an earlier call stay
        ' hidden until ShowAllSeparators(mnu, True).
        HideTopSeparator(mnuParent)
        ' Must run before HideBottomSeparator. For [A, -, -] this hides the middle separator and
        ' the bottom step hides the last; in the other order the middle one stays visible.
        HideConsecutiveSeparators(mnuParent)
        HideBottomSeparator(mnuParent)
    End Sub

    'Removes the first separator in a Menu Level
    Public Shared Sub HideTopSeparator(ByVal mnuParent As MenuItem)
        Dim blnIsFirstVisiSeparator As Boolean = False
        For index As Integer = 0 To mnuParent.MenuItems.Count - 1
            If mnuParent.MenuItems(index).Text = "-" Then
                ' Only the first separator is hidden, and only if no visible item precedes it.
                ' Hidden items, as in [hidden B, -, A], do not count.
                If Not blnIsFirstVisiSeparator Then
                    mnuParent.MenuItems(index).Visible = False
                    Exit For
                End If
            Else
                If Not blnIsFirstVisiSeparator Then
                    blnIsFirstVisiSeparator = mnuParent.MenuItems(index).Visible
                End If
            End If
        Next
    End Sub

    'Removes the last separator
    Public Shared Sub HideBottomSeparator(ByVal mnuParent As MenuItem)
        For index As Integer = mnuParent.MenuItems.Count - 1 To 0 Step -1
            If mnuParent.MenuItems(index).Text = "-" Then
                mnuParent.MenuItems(index).Visible = False
                Exit For
            Else
                ' A visible item ends the search, so a separator followed by one stays shown.
                If mnuParent.MenuItems(index).Visible Then
                    Exit For
                End If
            End If
        Next
    End Sub

    'Removes Consecutive, Visible Separators In A Menu Level
    Public Shared Sub HideConsecutiveSeparators(ByVal mnuParent As MenuItem)
        Dim blnFirstVisibleSeparator As Boolean = False
        Dim intFirstSeparatorIndex As Integer = 0

        For index As Integer = 0 To mnuParent.MenuItems.Count - 1
            If mnuParent.MenuItems(index).Text = "-" AndAlso blnFirstVisibleSeparator Then
                If mnuParent.MenuItems(index).Visible Then
                    ' Hides the earlier of the pair and clears the flag, so the current separator
                    ' does not start a new pair.
                    mnuParent.MenuItems(intFirstSeparatorIndex).Visible = False
                    blnFirstVisibleSeparator = False
                End If
            ElseIf mnuParent.MenuItems(index).Text = "-" Then
                If mnuParent.MenuItems(index).Visible Then
                    blnFirstVisibleSeparator = True
                    intFirstSeparatorIndex = index
                End If
            Else
                ' Hidden items between two separators keep them counted as adjacent; a visible
                ' item breaks the pair.
                blnFirstVisibleSeparator = blnFirstVisibleSeparator AndAlso Not mnuParent.MenuItems(index).Visible
            End If
        Next
    End Sub
End Class
