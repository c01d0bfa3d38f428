''' <summary>
''' Asks whether a folder (node) that already exists is to be merged with the one copied in.
''' Result holds the answer; closing the window counts as Abort.
''' </summary>
Public Class VeltaLiaFormConfirmFolderOverwrite
    Inherits Form

    ''' <summary>
    ''' CancelCopy, SkipFolder, Overwrite and OverwriteAll are other names for the four answers.
    ''' </summary>
    Public Enum OverwriteResult
        ''' <summary>
        ''' CancelCopy, SkipFolder, Overwrite and OverwriteAll share the values 0 to 3. A test such
        ''' as Result = CancelCopy is therefore the same test as Result = Abort.
        ''' </summary>
        Abort = 0
        No = 1
        Yes = 2
        YesToAll = 3
        CancelCopy = Abort
        SkipFolder = No
        Overwrite = Yes
        OverwriteAll = YesToAll
    End Enum

    Friend WithEvents lblMessage As Label
    Friend WithEvents btnYes As Button
    Friend WithEvents btnYesToAll As Button
    Friend WithEvents btnNo As Button
    Friend WithEvents btnCancel As Button

    ''' <summary>
    ''' Stays Abort unless one of the Yes, Yes to All or No buttons is clicked.
    ''' </summary>
    Public Property Result As OverwriteResult = OverwriteResult.Abort

    Public Sub New()
        Me.lblMessage = New Label With {.Location = New Point(12, 12), .Size = New Size(456, 80)}
        Me.btnYes = New Button With {.Text = "&Yes", .Location = New Point(68, 104), .Size = New Size(90, 26)}
        Me.btnYesToAll = New Button With {.Text = "Yes to &All", .Location = New Point(168, 104), .Size = New Size(90, 26)}
        Me.btnNo = New Button With {.Text = "&No", .Location = New Point(268, 104), .Size = New Size(90, 26)}
        ' Like the file dialog, Cancel both carries DialogResult.Cancel and sets Abort in its
        ' click handler. Pressing Escape runs the same handler through CancelButton.
        Me.btnCancel = New Button With {.Text = "Cancel", .Location = New Point(368, 104), .Size = New Size(90, 26), .DialogResult = DialogResult.Cancel}
        Me.Controls.AddRange(New Control() {Me.lblMessage, Me.btnYes, Me.btnYesToAll, Me.btnNo, Me.btnCancel})
        Me.Text = "Confirm Folder Replace"
        Me.ClientSize = New Size(480, 142)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        ' Pressing Enter answers Yes, which merges the folders.
        Me.AcceptButton = Me.btnYes
        Me.CancelButton = Me.btnCancel
        VeltaLiaGlobals.SetFormIconToStudioIcon(Me)
    End Sub

    ''' <summary>
    ''' Initialize only sets the message. Unlike the file dialog, Yes to All is never hidden here,
    ''' so it is offered even when a single folder is copied.
    ''' </summary>
    Public Sub Initialize(ByVal strFolderName As String)
        Me.lblMessage.Text = "This folder already contains a folder named '" & strFolderName & "'." & vbCrLf & vbCrLf &
            "If the files in the existing folder have the same name as files in the folder you are copying, you will be asked whether to replace them." & vbCrLf &
            "Do you still want to copy the folder?"
    End Sub

    Private Sub btnYes_Click(sender As Object, e As EventArgs) Handles btnYes.Click
        Me.Result = OverwriteResult.Yes
        Me.Close()
    End Sub

    ''' <summary>
    ''' Yes to All is only recorded in Result. Applying it to later folders is left to the caller
    ''' that reads Result.
    ''' </summary>
    Private Sub btnYesToAll_Click(sender As Object, e As EventArgs) Handles btnYesToAll.Click
        Me.Result = OverwriteResult.YesToAll
        Me.Close()
    End Sub

    Private Sub btnNo_Click(sender As Object, e As EventArgs) Handles btnNo.Click
        Me.Result = OverwriteResult.No
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Result = OverwriteResult.Abort
        Me.Close()
    End Sub

End Class
