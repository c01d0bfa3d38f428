' Shows the estimate's summary control, which is initialized from the node's part manager and the
' estimate model's labor codes, with child parts included. The button opens the estimate form
' modally, reusing the form stored on the node or creating and initializing one. It then refreshes
' the summary so that edits made in the form show up.
Option Explicit On
Option Strict On

Namespace Node.Engineering
Partial Public Class VeltaLiaTabPageUctEstimateSummary
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    Public ReadOnly Property EstimateNode() As VeltaLiaEstimateNode
        Get
            Return DirectCast(QtNode, VeltaLiaEstimateNode)
        End Get
    End Property

    Public Overrides Function IsPageDirty() As Boolean
        Return False
    End Function

    Public Overrides Function LoadPageFromNode() As String

        ' Initialize must run before RefreshSummary, because the control needs its part manager
        ' and labor codes first.
        uctSummary.Initialize _
            (EstimateNode.PartManager, EstimateNode.EstimateModel.LaborCodes)

        uctSummary.IncludeChildParts = True

        RefreshSummary()

        ' Without the estimator module the summary still shows, but the model cannot be opened.
        If VeltaLiaGlobals.Current.HasModuleSsEstimator = False Then
            btnViewEstimateModel.Enabled = False
        End If


        Return String.Empty

    End Function

    Public Sub RefreshSummary()

        ' Called both on load and after the estimate form closes.
        uctSummary.RefreshSummary()

    End Sub

    Public Overrides Function SavePageToNode() As String
        Return String.Empty
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function

    Private Sub btnViewEstimateModel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnViewEstimateModel.Click

        Dim nodeEstimate As VeltaLiaEstimateNode = DirectCast(QtNode, VeltaLiaEstimateNode)
        Dim formEstimate As VeltaLiaFormEstimate = nodeEstimate.FormEstimate
        ' The form is cached on the node, so Initialize runs only when the form is first created
        ' here.
        If formEstimate Is Nothing Then
            formEstimate = New VeltaLiaFormEstimate
            formEstimate.Initialize(nodeEstimate, VeltaLiaLaborCodeFields.TravelFields)
            nodeEstimate.FormEstimate = formEstimate
        End If
        ' ShowDialog blocks, so the refresh below runs only after the user closes the form.
        formEstimate.ShowDialog()

        RefreshSummary()

    End Sub

End Class
End Namespace
