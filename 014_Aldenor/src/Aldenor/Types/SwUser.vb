' Holds one employee's identifiers, name parts and termination flag, and renders the name in
' several layouts. ToString passes the instance's NameFormat to FormatName, so changing that
' property changes what ToString returns.
Namespace Aldenor.Types

    ''' <summary>
    ''' An employee. The casual first name is the nickname when there is one, else the first name.
    ''' </summary>
    Public Class SwUser

        Public Enum NameFormatTypes
            DefaultFormat
            FullNameCasual
            FullNameFormal
            LastCommaFirstCasual
            LastCommaFirstFormal
        End Enum

        Public Property EmployeeID As Integer
        Public Property UserID As String = String.Empty
        Public Property FirstName As String = String.Empty
        Public Property NickName As String = String.Empty
        Public Property LastName As String = String.Empty
        Public Property IsTerminated As Boolean
        Public Property NameFormat As NameFormatTypes = NameFormatTypes.DefaultFormat

        Public ReadOnly Property CasualFirstName As String
            Get
                ' VB compares Nothing as equal to an empty string, so a Nothing nickname also
                ' falls back to FirstName.
                If NickName <> String.Empty Then Return NickName
                Return FirstName
            End Get
        End Property

        Public Function FormatName(ByVal format As NameFormatTypes) As String
            Select Case format
                Case NameFormatTypes.FullNameFormal
                    Return (FirstName & " " & LastName).Trim
                ' Comma layouts are not trimmed, so an empty LastName gives ", Ana".
                Case NameFormatTypes.LastCommaFirstCasual
                    Return LastName & ", " & CasualFirstName
                Case NameFormatTypes.LastCommaFirstFormal
                    Return LastName & ", " & FirstName
                ' DefaultFormat and FullNameCasual both land here. Trim drops the stray space when
                ' a part is empty; for example, first name "Ana" with no last name gives "Ana".
                Case Else
                    Return (CasualFirstName & " " & LastName).Trim
            End Select
        End Function

        Public Overrides Function ToString() As String
            Return FormatName(NameFormat)
        End Function

    End Class

End Namespace
