''' <summary>
''' Holds one Boolean set at construction, with shared Yes, No and Default instances; equality
''' compares only the flag, and because Default is Yes, IsDefaultAttribute returns True for every
''' instance holding True.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class SwGetAllPropertiesEvenIfNotInPropGridAttribute
    Inherits Attribute

    ''' <summary>
    ''' Only the constructor writes this, since GetAllProperties has no setter.
    ''' </summary>
    Private _GetAllProperties As Boolean = True

    Public Shared ReadOnly Yes As New SwGetAllPropertiesEvenIfNotInPropGridAttribute(True)
    Public Shared ReadOnly No As New SwGetAllPropertiesEvenIfNotInPropGridAttribute(False)
    Public Shared ReadOnly [Default] As SwGetAllPropertiesEvenIfNotInPropGridAttribute = Yes

    Public Sub New(ByVal boolGetAllProperties As Boolean)
        _GetAllProperties = boolGetAllProperties
    End Sub

    Public ReadOnly Property GetAllProperties() As Boolean
        Get
            Return _GetAllProperties
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Me Then Return True
        Dim other As SwGetAllPropertiesEvenIfNotInPropGridAttribute = TryCast(obj, SwGetAllPropertiesEvenIfNotInPropGridAttribute)
        ' TryCast returns Nothing for other types, so comparing with an unrelated attribute or
        ' with Nothing yields False.
        Return other IsNot Nothing AndAlso other.GetAllProperties = GetAllProperties
    End Function

    Public Overrides Function IsDefaultAttribute() As Boolean
        Return Equals([Default])
    End Function

End Class
