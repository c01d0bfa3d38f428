''' <summary>
''' Holds a comma-separated string of names, exposed as a trimmed list; equality compares the raw
''' string, and the empty-string Default makes an attribute without names count as default.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class SwPreviousNamesAttribute
    Inherits Attribute

    Private mvarListOfPreviousPropertyNames As String = String.Empty
    Public Shared ReadOnly [Default] As SwPreviousNamesAttribute = New SwPreviousNamesAttribute(String.Empty)

    Public Sub New(ByVal strListOfPreviousPropertyNames As String)
        mvarListOfPreviousPropertyNames = strListOfPreviousPropertyNames
    End Sub

    Public ReadOnly Property PreviousPropertyNames As List(Of String)
        Get
            Try
                ' Empties are dropped before trimming, so "Old, Older ," gives ["Old", "Older"]
                ' but "a, ,b" gives ["a", "", "b"]; a Nothing string throws and yields an empty
                ' list.
                Return mvarListOfPreviousPropertyNames.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(str) str.Trim).ToList
            Catch ex As Exception
                Return New List(Of String)
            End Try
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Me Then Return True
        Dim oPN As SwPreviousNamesAttribute = TryCast(obj, SwPreviousNamesAttribute)
        ' Raw strings are compared, so "a,b" and "a, b" differ; VB string equality treats Nothing
        ' as String.Empty, so New(Nothing) counts as default.
        Return oPN IsNot Nothing AndAlso oPN.mvarListOfPreviousPropertyNames = mvarListOfPreviousPropertyNames
    End Function

    Public Overrides Function IsDefaultAttribute() As Boolean
        Return Me.Equals([Default])
    End Function

End Class
