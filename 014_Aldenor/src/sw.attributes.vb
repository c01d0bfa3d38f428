''' <summary>
''' A property-only attribute holding one Boolean flag; Equals compares just that flag, so any
''' instance built with True counts as the default.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class SwGetAllPropertiesAttribute
    Inherits Attribute
    ' See the attribute guidelines at 
    '  http://go.microsoft.com/fwlink/?LinkId=85236
    Private _GetAllProperties As Boolean = True

    Public Shared ReadOnly Yes As New SwGetAllPropertiesAttribute(True)
    Public Shared ReadOnly No As New SwGetAllPropertiesAttribute(False)
    ''' <summary>
    ''' Default is the same object as Yes, so the default flag value is True.
    ''' </summary>
    Public Shared ReadOnly [Default] As SwGetAllPropertiesAttribute = Yes

    Public Sub New(ByVal boolGetAllProperties As Boolean)
        _GetAllProperties = boolGetAllProperties
    End Sub

    Public ReadOnly Property GetAllProperties() As Boolean
        Get
            Return _GetAllProperties
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Me Then
            Return True
        End If

        Dim other As SwGetAllPropertiesAttribute = TryCast(obj, SwGetAllPropertiesAttribute)
        ' TryCast turns Nothing or another type into Nothing, which gives False instead of
        ' throwing.
        Return other IsNot Nothing AndAlso (other.GetAllProperties = GetAllProperties)
    End Function

    Public Overrides Function IsDefaultAttribute() As Boolean
        Return Equals([Default])
    End Function

End Class
