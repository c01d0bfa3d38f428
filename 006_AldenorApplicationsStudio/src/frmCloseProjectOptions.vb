''' <summary>
''' A dialog that asks whether to upload changes and whether to check in when a project is closed.
''' Initialize takes the project and shows the check-in options only when it is checked out to the
''' current user. Each of the four radio buttons, on change, calls EnableDisableControls. That
''' method grays the label of any unchecked option and enables Upload Details only while uploading
''' is chosen. OK and Cancel set the dialog result and close the form.
''' </summary>
Public Class frmCloseProjectOptions

    Public Sub Initialize(ByVal qtProject As Qt.Node.Projects.VeltaLiaProject)

        Call Qt.VeltaLiaGlobals.InitializeQtForm(Me)

        ' Hide the check in section if the project is already checked in.

        If qtProject.CheckoutStatus <> Qt.Node.Projects.VeltaLiaProjectCheckoutStatus.CheckedOutToMe Then
            ' The form shrinks by the group's height before the group is hidden, so no blank gap
            ' is left where the check-in options were.
            Me.Height -= grpCheckIn.Height
            grpCheckIn.Visible = False
        End If

        ' Set the focus to the OK button.

        btnOK.Select()

    End Sub

    Public Sub EnableDisableControls()

        ' *********************************************************************
        ' ** Gray out inactive radio button text.
        ' *********************************************************************

        lblUploadYes.ForeColor = SwColor.IIf(optUploadYes.Checked, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(192, 192, 192))
        ' Each label takes its color from its own radio button: black when that button is checked,
        ' light gray otherwise.
        lblUploadNo.ForeColor = SwColor.IIf(optUploadNo.Checked, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(192, 192, 192))
        lblCheckInYes.ForeColor = SwColor.IIf(optCheckInYes.Checked, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(192, 192, 192))
        lblCheckInNo.ForeColor = SwColor.IIf(optCheckInNo.Checked, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(192, 192, 192))

        ' *********************************************************************
        ' ** Disable Upload Details if not Uploading changes.
        ' *********************************************************************

        btnUploadDetails.Enabled = optUploadYes.Checked

    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' The result is set before Close so that the code showing the dialog receives OK.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()

    End Sub

    Private Sub optUploadYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUploadYes.CheckedChanged

        ' The handlers share one method, so all labels and the button are recomputed from the
        ' current states of all four radio buttons.
        Call EnableDisableControls()

    End Sub

    Private Sub optUploadNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUploadNo.CheckedChanged

        Call EnableDisableControls()

    End Sub

    Private Sub optCheckInYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCheckInYes.CheckedChanged

        Call EnableDisableControls()

    End Sub

    Private Sub optCheckInNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCheckInNo.CheckedChanged

        Call EnableDisableControls()

    End Sub


End Class
