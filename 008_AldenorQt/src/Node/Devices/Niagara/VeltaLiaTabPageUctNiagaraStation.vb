' Property page for a Niagara device node that holds no data of its own, so its load, save,
' validate and dirty checks are fixed results, and its button opens one station form per device,
' cached on the node and reused on later clicks.
Namespace Node.Devices.Niagara
Public Class VeltaLiaTabPageUctNiagaraStation
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    Public Shadows Property QtNode() As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode
        Get
            Return MyBase.QtNode
        End Get
        Set(ByVal value As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode)
            MyBase.QtNode = value

        End Set
    End Property
    Public Overloads Overrides Function IsPageDirty() As Boolean

        Return False ' not a command page

    End Function


    Public Overloads Overrides Function LoadPageFromNode() As String

        Return String.Empty

    End Function


    Public Overloads Overrides Function SavePageToNode() As String

        Return String.Empty

    End Function
    Public Overloads Overrides Function ValidatePage() As Boolean
        Return True

    End Function

    Private Sub btnOpenNiagaraWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenNiagaraWizard.Click
        ' CType throws if the page is bound to a node that is not a VeltaLiaNiagaraDeviceNode.
        Dim dev As VeltaLiaNiagaraDeviceNode = CType(Me.QtNode, VeltaLiaNiagaraDeviceNode)
        Dim frm As VeltaLiaFormNiagaraStation = dev.FormNiagaraStation
        If frm Is Nothing Then
            frm = New VeltaLiaFormNiagaraStation
            frm.Initialize(Me.QtNode)
            dev.FormNiagaraStation = frm

        End If

        frm.Show()
        ' Restores the window if it was minimized, so the reused form becomes visible.
        frm.WindowState = FormWindowState.Normal
        frm.BringToFront()
    End Sub
End Class
End Namespace
