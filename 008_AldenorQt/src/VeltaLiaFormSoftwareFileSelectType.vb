''' <summary>
''' A dialog that lists four fixed application types, preselects the first and hides on OK or
''' Cancel, so the selection stays readable afterwards.
''' </summary>
Public Class VeltaLiaFormSoftwareFileSelectType

    Private Sub frmSoftwareFileSelectType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lbxSoftwareFileType.Items.Add("WorkPlace Tech Application")
        Me.lbxSoftwareFileType.Items.Add("Microzone Application")
        Me.lbxSoftwareFileType.Items.Add("PEM Application")
        Me.lbxSoftwareFileType.Items.Add("Micronet Application")
        ' Index 0 makes the first entry selected by default, so SoftwareFileType returns it unless
        ' the user picks another.
        Me.lbxSoftwareFileType.SelectedIndex = 0
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Does the same as Cancel, so the caller cannot tell the buttons apart from this form.
        Me.Hide()
    End Sub

    Public Function SoftwareFileType() As String
        ' With nothing selected it returns an empty string rather than calling ToString on
        ' Nothing.
        If Me.lbxSoftwareFileType.SelectedItem Is Nothing Then
            Return String.Empty
        End If
        Return Me.lbxSoftwareFileType.SelectedItem.ToString
    End Function
End Class
