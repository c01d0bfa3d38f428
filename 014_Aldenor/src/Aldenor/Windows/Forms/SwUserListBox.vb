' Fills a choose-only combo box with user objects from a user table and lets callers read or set
' the selection by employee ID. Populate adds users in the order given by SortOrder, leaving out
' terminated users unless told otherwise, and the EmployeeID setter fetches a user missing from
' the list from the table and adds it.
Namespace Aldenor.Windows.Forms
    Public Class SwUserListBox
        Inherits ComboBox

        Private mutUserTable As Aldenor.Types.SwUserTable
        Private mvarNameFormat As Aldenor.Types.SwUser.NameFormatTypes
        Private mvarSortOrder As Aldenor.Types.SwUserTable.SwUserTableSortOrder = Types.SwUserTable.SwUserTableSortOrder.LastNameFirstNameCasual
        Private mvarShowOnlyNonTerminated As Boolean = True
        Private mintEmployeeID() As Integer

        Sub New()
            ' DropDownList style restricts the box to choosing among the added users; no free text
            ' can be typed.
            DropDownStyle = ComboBoxStyle.DropDownList
        End Sub

        ReadOnly Property NameFormat() As Aldenor.Types.SwUser.NameFormatTypes
            Get
                ' The name format follows the sort order, e.g. LastNameFirstNameCasual gives
                ' LastCommaFirstCasual; the stored field is returned only for other sort orders.
                Select Case SortOrder
                    Case Types.SwUserTable.SwUserTableSortOrder.EmployeeID
                        Return Types.SwUser.NameFormatTypes.DefaultFormat
                    Case Types.SwUserTable.SwUserTableSortOrder.FirstNameCasualLastName
                        Return Types.SwUser.NameFormatTypes.FullNameCasual
                    Case Types.SwUserTable.SwUserTableSortOrder.FirstNameFormalLastName
                        Return Types.SwUser.NameFormatTypes.FullNameFormal
                    Case Types.SwUserTable.SwUserTableSortOrder.LastNameFirstNameCasual
                        Return Types.SwUser.NameFormatTypes.LastCommaFirstCasual
                    Case Types.SwUserTable.SwUserTableSortOrder.LastNameFirstNameFormal
                        Return Types.SwUser.NameFormatTypes.LastCommaFirstFormal
                    Case Else
                        Return mvarNameFormat
                End Select
            End Get
        End Property

        Property SortOrder() As Types.SwUserTable.SwUserTableSortOrder
            Get
                Return mvarSortOrder
            End Get
            Set(value As Types.SwUserTable.SwUserTableSortOrder)
                mvarSortOrder = value
            End Set
        End Property

        Property ShowOnlyNonTerminated() As Boolean
            Get
                Return mvarShowOnlyNonTerminated
            End Get
            Set(value As Boolean)
                mvarShowOnlyNonTerminated = value
            End Set
        End Property

        Public Property UserTable() As Aldenor.Types.SwUserTable
            Get
                Return mutUserTable
            End Get
            Set(value As Aldenor.Types.SwUserTable)
                mutUserTable = value
            End Set
        End Property

        ''' <summary>
        '''   The user table contains all users that we want to display.  (Some
        '''   applications have lots of users that are not employees and do not
        '''   need to be displayed here.)
        ''' </summary>
        ''' <param name="utUserTable"> 
        '''   If left blank, use the value that has already been set by Property
        '''   "UserTable" by the calling program.  If an instance of SwUserTable
        '''   is passed to this function, it supercedes whatever value was set by
        '''   Property "UserTable".
        ''' </param>
        Public Sub Populate(Optional ByVal utUserTable As Aldenor.Types.SwUserTable = Nothing, Optional ByVal intCurrentEmployeeID As Integer = 0)
            ' A passed table replaces the stored one for later calls too, including the EmployeeID
            ' setter's lookup.
            If utUserTable IsNot Nothing Then mutUserTable = utUserTable
            If mutUserTable Is Nothing Then Return

            ' BeginUpdate and EndUpdate keep the box from redrawing after every Add.
            BeginUpdate()
            For Each user As Types.SwUser In mutUserTable.Users(SortOrder)
                ' A user is added when filtering is off, when not terminated, or when it is the
                ' current employee, so a terminated user who is already assigned still appears; an
                ' intCurrentEmployeeID of 0 or less matches nobody.
                If ShowOnlyNonTerminated = False OrElse
                   user.IsTerminated = False OrElse
                   (intCurrentEmployeeID > 0 AndAlso user.EmployeeID = intCurrentEmployeeID) Then
                    Items.Add(user)
                End If
            Next
            EndUpdate()
        End Sub
        '
        ' Use EmployeeID to set and get the selected user.
        '
        Public Property EmployeeID() As Integer
            Get
                ' Returns 0 when nothing is selected, so 0 doubles as no user.
                If SelectedItem Is Nothing Then
                    Return 0
                Else
                    Return DirectCast(SelectedItem, Types.SwUser).EmployeeID
                End If
            End Get
            Set(ByVal value As Integer)
                ' Looks for the ID among the listed users first.
                For i As Integer = 0 To Items.Count - 1
                    If DirectCast(Items(i), Types.SwUser).EmployeeID = value Then
                        SelectedIndex = i
                        Exit Property
                    End If
                Next i
                ' A user missing from the list, such as one filtered out as terminated, is fetched
                ' from the table, appended and selected; if the table has no such user the
                ' selection is left unchanged.
                If mutUserTable IsNot Nothing Then
                    Dim user As Types.SwUser = mutUserTable.Item(value)
                    If user IsNot Nothing Then
                        Items.Add(user)
                        SelectedIndex = Items.Count - 1
                    End If
                End If
            End Set
        End Property

    End Class

End Namespace
