' A page holding a single button that opens the estimate form non-modally. It shares the form
' instance stored on the node with the summary page. A form first created here skips Initialize,
' unlike one created by the summary page.
Option Explicit On
Option Strict On

Namespace Node.Engineering
Partial Public Class VeltaLiaTabPageUctEstimateWizard
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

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

    Private Sub btnOpenEstimateWizard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpenEstimateWizard.Click

        Dim nodeEstimate As VeltaLiaEstimateNode = DirectCast(QtNode, VeltaLiaEstimateNode)
        Dim formEstimate As VeltaLiaFormEstimate = nodeEstimate.FormEstimate
        ' Reusing the node's form keeps one estimate window per node.
        If formEstimate Is Nothing Then
            formEstimate = New VeltaLiaFormEstimate
            nodeEstimate.FormEstimate = formEstimate
        End If
        formEstimate.Show()
        ' Restoring a normal window state and bringing the form to the front makes an already
        ' open, minimized or hidden-behind form visible again.
        formEstimate.WindowState = System.Windows.Forms.FormWindowState.Normal
        formEstimate.BringToFront()

    End Sub

End Class
End Namespace
