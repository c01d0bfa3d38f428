' Dialog for choosing where a Niagara station is saved: the device's local station folder, the
' device's file list under a chosen name, or both. Initialize must run before the form is shown,
' since it stores the device, disables the local-folder option when no folder path is set, and
' fills the name combo from the device's .xml files. Every checkbox and combo change reruns
' EnableDisableControls to keep Save valid. Save and Cancel set DialogResult and only hide the
' form, so the caller can still read its controls afterwards.
Imports Aldenor.Qt.Node.Files
Namespace Node.Devices.Niagara
Public Class VeltaLiaFormNiagaraStationSave

    Private mvarNiagaraDevice As VeltaLiaNiagaraDeviceNode
    Public Property NiagaraDevice() As VeltaLiaNiagaraDeviceNode
        Get
            Return mvarNiagaraDevice
        End Get
        Set(ByVal Value As VeltaLiaNiagaraDeviceNode)
            mvarNiagaraDevice = Value
        End Set
    End Property


    ''' <summary>
    ''' Form initialization
    ''' </summary>
    ''' <param name="devNiagara"></param>
    ''' <remarks></remarks>
    Public Sub Initialize(ByVal devNiagara As VeltaLiaNiagaraDeviceNode, ByVal strDefaultFileName As String)
        Me.NiagaraDevice = devNiagara
        ' With no local folder path there is nowhere to write locally, so the option is locked off
        ' and marked in red.
        If Me.NiagaraDevice.StationLocalFolderAbsolutePath.Value = String.Empty Then
            Me.chkSaveToLocalStationFolder.Enabled = False
            Me.chkSaveToLocalStationFolder.Text = Me.chkSaveToLocalStationFolder.Text & " (Not Specified)"
            Me.chkSaveToLocalStationFolder.ForeColor = Global.System.Drawing.Color.Red
        End If

        ' Existing .xml file names are offered so the user can overwrite one, but any typed name
        ' is accepted too.
        Dim lst As VeltaLiaFileList = Me.NiagaraDevice.GetFileList(True, "*.xml", "")
        For Each FileNode As VeltaLiaFileNode In lst
            Me.cbxSaveToDeviceAs.Items.Add(FileNode.Name.Value)
        Next
        Me.cbxSaveToDeviceAs.Text = strDefaultFileName
    End Sub

    Private Sub EnableDisableControls()
        Me.cbxSaveToDeviceAs.Enabled = Me.chkSaveToDevicesFileList.Checked
        ' Save needs a destination and a non-empty name, even when only the local folder is
        ' checked; for example, local checked with an empty name leaves Save disabled.
        Me.btnSave.Enabled = (Me.chkSaveToLocalStationFolder.Checked OrElse Me.chkSaveToDevicesFileList.Checked) And (Not (Me.cbxSaveToDeviceAs.Text = String.Empty))
    End Sub
    Private Sub chkSaveToLocalStationFolder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSaveToLocalStationFolder.CheckedChanged
        EnableDisableControls()
    End Sub
    Private Sub chkSaveToDevicesFileList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSaveToDevicesFileList.CheckedChanged
        EnableDisableControls()
    End Sub
    Private Sub cbxSaveToDeviceAs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSaveToDeviceAs.SelectedIndexChanged
        EnableDisableControls()
    End Sub
    Private Sub cbxSaveToDeviceAs_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSaveToDeviceAs.TextChanged
        EnableDisableControls()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Global.System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Me.DialogResult = Global.System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

End Class
End Namespace
