' Keeps users in a dictionary keyed by employee ID and looks them up by ID or by login name,
' returning Nothing on a miss. Users builds a fresh list on each call, so callers can reorder or
' change it without touching the table. Name orders map to a SwUser name format and compare the
' formatted text.
Namespace Aldenor.Types

    ''' <summary>
    ''' Users by employee ID. Users(order) lists them sorted; names compare without regard to case.
    ''' </summary>
    Public Class SwUserTable

        Public Enum SwUserTableSortOrder
            EmployeeID
            FirstNameCasualLastName
            FirstNameFormalLastName
            LastNameFirstNameCasual
            LastNameFirstNameFormal
        End Enum

        Private ReadOnly mdictUsers As New Dictionary(Of Integer, SwUser)

        Public Sub Add(ByVal user As SwUser)
            ' Assigning through the indexer replaces an existing user with the same ID, where
            ' Dictionary.Add would throw.
            mdictUsers(user.EmployeeID) = user
        End Sub

        ''' <summary>
        ''' Nothing when the employee ID is unknown.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal intEmployeeID As Integer) As SwUser
            Get
                Dim user As SwUser = Nothing
                mdictUsers.TryGetValue(intEmployeeID, user)
                Return user
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mdictUsers.Count
            End Get
        End Property

        ''' <summary>
        ''' Nothing when no user has that login name (compared without regard to case).
        ''' </summary>
        Public Function GetByUserID(ByVal strUserID As String) As SwUser
            ' Scans every user. If two logins differ only by case, the one returned depends on
            ' dictionary enumeration order.
            Return mdictUsers.Values.FirstOrDefault(Function(u) String.Compare(u.UserID, strUserID, True) = 0)
        End Function

        Public Function Users(ByVal sortOrder As SwUserTableSortOrder) As List(Of SwUser)
            Dim list As New List(Of SwUser)(mdictUsers.Values)
            Select Case sortOrder
                Case SwUserTableSortOrder.EmployeeID
                    list.Sort(Function(a, b) a.EmployeeID.CompareTo(b.EmployeeID))
                Case Else
                    ' FirstNameCasualLastName keeps this default. For example,
                    ' LastNameFirstNameCasual sorts Robert "Bob" Smith under "Smith, Bob".
                    Dim format As SwUser.NameFormatTypes = SwUser.NameFormatTypes.FullNameCasual
                    If sortOrder = SwUserTableSortOrder.FirstNameFormalLastName Then format = SwUser.NameFormatTypes.FullNameFormal
                    If sortOrder = SwUserTableSortOrder.LastNameFirstNameCasual Then format = SwUser.NameFormatTypes.LastCommaFirstCasual
                    If sortOrder = SwUserTableSortOrder.LastNameFirstNameFormal Then format = SwUser.NameFormatTypes.LastCommaFirstFormal
                    ' List.Sort is unstable, so users with equal formatted names may come out in
                    ' any order.
                    list.Sort(Function(a, b) String.Compare(a.FormatName(format), b.FormatName(format), True))
            End Select
            Return list
        End Function

    End Class

End Namespace
