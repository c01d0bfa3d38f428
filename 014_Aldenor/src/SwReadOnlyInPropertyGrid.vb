''' <summary>
''' Holds one Boolean set at construction, with shared Yes and No instances and Default set to No;
''' Equals and IsDefaultAttribute are not overridden, so Attribute's base implementations apply.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class SwReadOnlyInPropertyGrid
    Inherits Attribute

    Private _IsReadOnly As Boolean = True

    Public Shared ReadOnly Yes As New SwReadOnlyInPropertyGrid(True)
    Public Shared ReadOnly No As New SwReadOnlyInPropertyGrid(False)
    Public Shared ReadOnly [Default] As SwReadOnlyInPropertyGrid = No

    Public Sub New(ByVal boolIsReadOnly As Boolean)
        _IsReadOnly = boolIsReadOnly
    End Sub

    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            Return _IsReadOnly
        End Get
    End Property

End Class
