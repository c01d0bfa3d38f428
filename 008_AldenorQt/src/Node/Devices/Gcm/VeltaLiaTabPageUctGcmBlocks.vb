Namespace Node.Devices.Gcm
Public Class VeltaLiaTabPageUctGcmBlocks
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    ''' <summary>
    ''' Nothing on this page is edited in place, so it never reports changes to save.
    ''' </summary>
    Public Overrides Function IsPageDirty() As Boolean
        Return False
    End Function
    Public Overrides Function LoadPageFromNode() As String
        Dim qtnGcm As VeltaLiaGcmDeviceNode

        qtnGcm = DirectCast(QtNode, VeltaLiaGcmDeviceNode)
        ' The built-in text says "GCM"; each load replaces every "GCM" with the node's device type
        ' so the label names the actual controller.
        lblDescription.Text = Replace( _
                       "You can upload, review and manipulate a database of the GCM's programming blocks for advanced features.", _
                       "GCM", qtnGcm.GcmDeviceType.ToString)
        btnOpenBlockDatabaseWizard.Text = _
                        Replace("Open GCM Block Database Wizard", "GCM", qtnGcm.GcmDeviceType.ToString)

        Return String.Empty
    End Function
    Public Overrides Function SavePageToNode() As String
        ' Returns empty string if no problem.
        Return String.Empty
    End Function
    Public Overrides Function ValidatePage() As Boolean
        ' Returns true if the page values are acceptable.
        Return True
    End Function
    Private Sub btnOpenBlockEditor_Click(sender As Object, e As System.EventArgs) Handles btnOpenBlockDatabaseWizard.Click
        Dim qtnGcm As VeltaLiaGcmDeviceNode
        Dim objGcmForm As VeltaLiaFormGcmWizard

        ' Get the editor object from the node so it doesn't get created twice for a node...
        qtnGcm = DirectCast(QtNode, VeltaLiaGcmDeviceNode)
        ' The wizard is cached on the node, so each node gets one form however often the button is
        ' pressed.
        objGcmForm = qtnGcm.FormGcmWizard

        ' Create the wizard form...
        If objGcmForm Is Nothing Then
            objGcmForm = New VeltaLiaFormGcmWizard
            objGcmForm.Initialize(QtNode)

            ' Save it in the node...
            qtnGcm.FormGcmWizard = objGcmForm
        End If

        ' Show to open to edit the block file...
        objGcmForm.Show()
        ' Show alone leaves a minimized wizard minimized; restoring the state and bringing it to
        ' front makes an already open wizard visible.
        objGcmForm.WindowState = FormWindowState.Normal
        objGcmForm.BringToFront()
    End Sub

End Class
End Namespace
