''' <summary>
''' Holds one Boolean set at construction, with shared Yes, No and Default instances; Equals
''' compares only the flag, and since Default is Yes, IsDefaultAttribute is True for any instance
''' holding True.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class SwInXmlAttribute
    Inherits Attribute

    Private _InXml As Boolean = True

    Public Shared ReadOnly Yes As New SwInXmlAttribute(True)
    Public Shared ReadOnly No As New SwInXmlAttribute(False)
    Public Shared ReadOnly [Default] As SwInXmlAttribute = Yes

    Public Sub New(ByVal boolInXml As Boolean)
        _InXml = boolInXml
    End Sub

    Public ReadOnly Property InXml() As Boolean
        Get
            Return _InXml
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Me Then Return True
        Dim other As SwInXmlAttribute = TryCast(obj, SwInXmlAttribute)
        Return other IsNot Nothing AndAlso
               other.InXml = InXml
    End Function

    Public Overrides Function IsDefaultAttribute() As Boolean
        ' New SwInXmlAttribute(False) returns False here.
        Return Equals([Default])
    End Function

End Class
