''' <summary>
''' Holds one Boolean set at construction, exposed through IsDefaultElementList, with shared Yes and
''' No instances and Default set to No; without overrides of Equals or IsDefaultAttribute,
''' Attribute's base behaviour decides comparisons.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class SwXmlIsDefaultElementListAttribute
    Inherits Attribute

    Private _IsDefaultElementList As Boolean = True

    Public Shared ReadOnly Yes As New SwXmlIsDefaultElementListAttribute(True)
    Public Shared ReadOnly No As New SwXmlIsDefaultElementListAttribute(False)
    Public Shared ReadOnly [Default] As SwXmlIsDefaultElementListAttribute = No

    Public Sub New(ByVal boolIsDefaultElementList As Boolean)
        _IsDefaultElementList = boolIsDefaultElementList
    End Sub

    Public ReadOnly Property IsDefaultElementList() As Boolean
        Get
            Return _IsDefaultElementList
        End Get
    End Property

End Class
