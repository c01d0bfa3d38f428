''' <summary>
''' Check if a class (or list of classes) should be stored in a database table.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class SwInDatabaseAttribute
    Inherits Attribute

    ''' <summary>
    ''' The initializer value never survives, because the only constructor assigns the argument.
    ''' </summary>
    Private _InDatabase As Boolean = True

    Public Shared ReadOnly Yes As New SwInDatabaseAttribute(True)
    Public Shared ReadOnly No As New SwInDatabaseAttribute(False)
    ''' <summary>
    ''' Default is No, so IsDefaultAttribute is True only for an instance built with False, such as
    ''' No itself.
    ''' </summary>
    Public Shared ReadOnly [Default] As SwInDatabaseAttribute = No

    Public Sub New(ByVal boolInDatabase As Boolean)
        _InDatabase = boolInDatabase
    End Sub

    Public ReadOnly Property InDatabase() As Boolean
        Get
            Return _InDatabase
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Me Then Return True
        Dim other As SwInDatabaseAttribute = TryCast(obj, SwInDatabaseAttribute)
        ' Compares flags, not references: New SwInDatabaseAttribute(True) equals Yes.
        Return other IsNot Nothing AndAlso
               other.InDatabase = InDatabase
    End Function

    Public Overrides Function IsDefaultAttribute() As Boolean
        Return Equals([Default])
    End Function

End Class
