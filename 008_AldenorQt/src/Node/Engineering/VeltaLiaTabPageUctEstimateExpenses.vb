Imports Aldenor.Enumeration
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Xml.SwXml

Namespace Node.Engineering
Public Class VeltaLiaTabPageUctEstimateExpenses

    Inherits VeltaLiaPropertyPageUserControl

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Returns the estimate node
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EstimateNode() As VeltaLiaEstimateNode
        Get
            ' QtNode is converted to VeltaLiaEstimateNode, which throws InvalidCastException if the
            ' page holds another node type.
            Return MyBase.QtNode
        End Get
    End Property

    ''' <summary>
    ''' Always True; no change tracking is done here.
    ''' </summary>
    Public Overrides Function IsPageDirty() As Boolean
        '
        ' Assume dirty
        '
        Return True       
    End Function

    Public Overrides Function LoadPageFromNode() As String
        ' Only the travel control is loaded from the estimate node.
        uctTravelExpenses.Initialize(EstimateNode)

        Return String.Empty
    End Function

    Public Overrides Function SavePageToNode() As String
        uctTravelExpenses.Save()
        Return String.Empty
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function
End Class
End Namespace
