Namespace Node.Devices.Gcm
Public Class VeltaLiaTabPageUctGcmBus
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    ''' <summary>
    ''' Loading always checks both boxes, so clearing either one counts as a change.
    ''' </summary>
    Public Overrides Function IsPageDirty() As Boolean
        ' If both boxes are checked (a valid state), then we are not dirty...
        Return Not (chkShowAsdBus.Checked AndAlso chkShowLcmBus.Checked)
    End Function
    ''' <summary>
    ''' Nothing is read from the node; every load resets both buses to shown.
    ''' </summary>
    Public Overrides Function LoadPageFromNode() As String
        chkShowLcmBus.Checked = True
        chkShowAsdBus.Checked = True

        Return String.Empty
    End Function
    Public Overrides Function SavePageToNode() As String
        Return String.Empty
    End Function
    Public Overrides Function ValidatePage() As Boolean
        ' We want at least one bus...
        If chkShowAsdBus.Checked = False AndAlso chkShowLcmBus.Checked = False Then
            ' Only the case with neither bus shown is rejected.
            MessageBox.Show("At least one bus must be shown")
            Return False
        End If

        ' We have a good value set, we're done...
        Return True
    End Function
End Class
End Namespace
