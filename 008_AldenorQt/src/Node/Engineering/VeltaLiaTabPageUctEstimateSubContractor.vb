' Placeholder estimate page that exposes its node as a VeltaLiaEstimateNode. It loads, saves and
' validates nothing, and it always reports itself clean and valid.
Option Explicit On
Option Strict On

Namespace Node.Engineering
Partial Public Class VeltaLiaTabPageUctEstimateSubContractor
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    Public ReadOnly Property EstimateNode() As VeltaLiaEstimateNode
        Get
            ' DirectCast throws if the attached node is not a VeltaLiaEstimateNode.
            Return DirectCast(QtNode, VeltaLiaEstimateNode)
        End Get
    End Property

    Public Overrides Function IsPageDirty() As Boolean
        Return False
    End Function

    Public Overrides Function LoadPageFromNode() As String
        Return String.Empty
    End Function

    Public Overrides Function SavePageToNode() As String
        Return String.Empty
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function

End Class
End Namespace
