' A property tab page with no editable data of its own; its button opens the signal node's
' database form. The load, save, dirty and validation overrides return fixed values, so this tab
' never blocks or changes the node.
Imports Aldenor.Qt.Node.Graph

Namespace Node.Devices.Signal
Public Class VeltaLiaTabPageUctSignalDatabase
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    ''' <summary>
    ''' Passes straight through to the base QtNode.
    ''' </summary>
    Public Overloads Property QtNode() As VeltaLiaGraphNode
        Get
            Return MyBase.QtNode
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            MyBase.QtNode = value
        End Set
    End Property

    ''' <summary>
    ''' Never dirty and always valid; load and save return an empty string and change nothing.
    ''' </summary>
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


    ''' <summary>
    ''' The page is only added by VeltaLiaSignalSystemNode, so the cast holds; any other node type
    ''' throws InvalidCastException.
    ''' </summary>
    Private Sub btnOpenBlockEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenSignalWizard.Click
        Dim node As VeltaLiaSignalSystemNode = CType(Me.QtNode, VeltaLiaSignalSystemNode)
        Dim form As VeltaLiaFormSignalDatabase = Nothing

        ' The form is stored on the node, so repeated clicks reuse one window; it is created and
        ' initialized only the first time.
        form = node.FormSignalDatabase
        If form Is Nothing Then
            form = New VeltaLiaFormSignalDatabase
            form.Initialize(Me.QtNode)
            node.FormSignalDatabase = form
        End If

        form.Show()
        ' Restores a minimized form before bringing it to the front.
        form.WindowState = FormWindowState.Normal
        form.BringToFront()
    End Sub

End Class
End Namespace
