' Holds the fields of one allocation rule: controller number, point type, point number, rule type
' and priority. Each field is an overridable property with no checks, so valid ranges are set only
' by how ConfigurationAllocation reads them.
Namespace Prometheus

Public Class ConfigurationPointAllocationRuleGeneratedBase

    Private mvarControllerNumber As Integer
    Private mvarPointType As String
    Private mvarPointNumber As Integer
    Private mvarRuleType As ConfigurationPointAllocationRuleType
    Private mvarPriority As Integer

    ''' <summary>
    ''' GetPhysicalPoint rejects 0 and below. Preferred rules need a number above 0 to be followed
    ''' before the Any pass.
    ''' </summary>
    Public Overridable Property ControllerNumber() As Integer
        Get
            Return mvarControllerNumber
        End Get
        Set(ByVal value As Integer)
            mvarControllerNumber = value
        End Set
    End Property
    Public Overridable Property PointType() As String
        Get
            Return mvarPointType
        End Get
        Set(ByVal value As String)
            mvarPointType = value
        End Set
    End Property
    Public Overridable Property PointNumber() As Integer
        Get
            Return mvarPointNumber
        End Get
        Set(ByVal value As Integer)
            mvarPointNumber = value
        End Set
    End Property
    Public Overridable Property RuleType() As ConfigurationPointAllocationRuleType
        Get
            Return mvarRuleType
        End Get
        Set(ByVal value As ConfigurationPointAllocationRuleType)
            mvarRuleType = value
        End Set
    End Property

    ''' <summary>
    ''' Priority 0 makes a free Preferred target get assigned at once, without checking competing
    ''' rules.
    ''' </summary>
    Public Overridable Property Priority() As Integer
        Get
            Return mvarPriority
        End Get
        Set(ByVal value As Integer)
            mvarPriority = value
        End Set
    End Property

End Class


End Namespace
