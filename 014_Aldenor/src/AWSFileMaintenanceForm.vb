' Edits the connection settings of the host entry that an AWS instance maps to inside an
' SwAwsClient, or builds a new host entry when the instance has none. Initialize must run before
' the form is used: it picks edit or add mode and wires the info panel, whose change callback
' writes each edited field onto the host and raises IsDirty. Save adds a new host to the client's
' Hosts once, applies any pending password, then runs the caller's save action. Closing by Cancel,
' the window or Save after a failed save asks before throwing away changes while IsDirty is set.
Imports System.Windows.Forms
Imports Aldenor.Types

Public Class AWSFileMaintenanceForm

    ''' <summary>
    ''' Set by the panel callback and cleared only after a successful save; it drives the discard
    ''' prompt on close.
    ''' </summary>
    Public IsDirty As Boolean = False

    Private awsClient As SwAwsClient = Nothing
    Private awsInstance As SwAwsInstanceInfo = Nothing

    ''' <summary>
    ''' Non-null only when Initialize found no host for the instance; edits go to this detached
    ''' object until Save adds it to the client.
    ''' </summary>
    Private newHost As SwAwsClientHost = Nothing
    ''' <summary>
    ''' Keeps a second Save, after the close was refused, from adding the same host twice.
    ''' </summary>
    Private newHostAdded As Boolean = False
    ''' <summary>
    ''' The password is held here, not on the host, until Save passes it to ChangeCurrentPassword.
    ''' </summary>
    Private PasswordChanged As Boolean = False
    Private NewPassword As String = String.Empty

    Private DoSaveAction As SwAwsUctClientInstance.AWSSaveAction = Nothing

    Private ReadOnly Property IsNew As Boolean
        Get
            Return newHost IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property GetHostInfo As SwAwsClientHost
        Get
            If IsNew Then
                Return newHost
            Else
                Return awsClient.FindHostByInstance(awsInstance)
            End If
        End Get
    End Property

    Public Sub Initialize(client As SwAwsClient,
                          instance As SwAwsInstanceInfo,
                          SaveAction As SwAwsUctClientInstance.AWSSaveAction)

        Me.awsClient = client
        Me.awsInstance = instance

        Me.DoSaveAction = SaveAction

        ' The condition is also false for a null instance, because VB compares Nothing as equal to
        ' an empty string.
        Me.Text = $"Edit {Aldenor.Types.SwString.IIf((awsInstance?.GetInstanceName() <> String.Empty), awsInstance?.GetInstanceName(), "AWS Instance")}"

        ' A missing host switches the form into add mode.
        Dim tempHost As SwAwsClientHost = awsClient.FindHostByInstance(Me.awsInstance)
        If tempHost Is Nothing Then
            'Setup New Instance Host
            Me.Text = "Add New AWS Instance"
            newHost = New SwAwsClientHost()
            ' Null when the instance or its Instance is null.
            newHost.HostID = awsInstance?.Instance?.InstanceId
            newHost.Passwords = New AWSHostPasswords
            newHostAdded = False
        Else
            newHost = Nothing
        End If

        swAwsClientInfoPanel1.Initialize(Me.awsClient,
                                         Me.awsInstance,
                                         True,
                                         Sub(t As SwAwsUctClientInfoPanel.AWSDataChangeType, o As String)
                                             ' Looked up on every change, so edits land on the
                                             ' host stored in the client; in add mode this falls
                                             ' back to newHost.
                                             Dim currHost As SwAwsClientHost = awsClient.FindHostByInstance(awsInstance)
                                             If currHost Is Nothing Then
                                                 currHost = newHost
                                             End If
                                             Try
                                                 If t = SwAwsUctClientInfoPanel.AWSDataChangeType.Hostname Then
                                                     currHost.Hostname = o
                                                     IsDirty = True
                                                 ElseIf t = SwAwsUctClientInfoPanel.AWSDataChangeType.InstanceID Then
                                                     currHost.HostID = o
                                                     IsDirty = True
                                                 ElseIf t = SwAwsUctClientInfoPanel.AWSDataChangeType.Username Then
                                                     currHost.Username = o
                                                     IsDirty = True
                                                 ElseIf t = SwAwsUctClientInfoPanel.AWSDataChangeType.Password Then
                                                     NewPassword = o
                                                     ' Only the first password change raises IsDirty;
                                                     ' later ones just replace NewPassword.
                                                     If (Not PasswordChanged) Then
                                                         PasswordChanged = True
                                                         IsDirty = True
                                                     End If
                                                 ElseIf t = SwAwsUctClientInfoPanel.AWSDataChangeType.IsOnDomain Then
                                                     ' Flags arrive as text: " true " becomes "TRUE" and
                                                     ' sets True, while any other text sets False.
                                                     currHost.IsOnDomain = o.ToUpper().Trim() = "TRUE"
                                                     IsDirty = True
                                                 ElseIf t = SwAwsUctClientInfoPanel.AWSDataChangeType.AllowStop Then
                                                     currHost.AllowStop = o.ToUpper().Trim() = "TRUE"
                                                     IsDirty = True
                                                 ElseIf t = SwAwsUctClientInfoPanel.AWSDataChangeType.OverrideDomainCredentials Then
                                                     currHost.OverrideDomainCredentials = o.ToUpper().Trim() = "TRUE"
                                                     IsDirty = True
                                                 End If
                                             Catch ex As Exception

                                             End Try
                                         End Sub,
                                         Nothing)
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' With nothing changed, Save only closes.
        If IsDirty Then
            Dim ErrorMsg As String = String.Empty
            Dim Host As SwAwsClientHost = Nothing
            If IsNew Then
                Host = newHost
                If Not newHostAdded Then
                    awsClient.Hosts.Add(newHost)
                    newHostAdded = True
                End If
            Else
                Host = awsClient.FindHostByInstance(Me.awsInstance)
            End If
            ' Reached in edit mode when the instance's host can no longer be found in the client.
            If Host Is Nothing Then
                Aldenor.Windows.Forms.SwMessageBox.ShowError($"Unable to save changes, an error occurred. {Environment.NewLine}{Environment.NewLine}Unable to find Host in file")
                Return
            End If
            ' Applied before the save action runs, so the saved data includes the new password.
            If PasswordChanged Then
                Host.Passwords.ChangeCurrentPassword(NewPassword)
            End If

            ' A missing save action gives Nothing, which the If treats as False, so the error path
            ' runs; ErrorMsg is shown in that message.
            If DoSaveAction?.Invoke(ErrorMsg) Then
                IsDirty = False
            Else
                Aldenor.Windows.Forms.SwMessageBox.ShowError($"Unable to save changes, an error occurred. {Environment.NewLine}{Environment.NewLine}{ErrorMsg}")
            End If
            ' The form is closed on success and on failure. After a failure IsDirty is still set,
            ' so FormClosing asks whether to discard the changes.
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when closing may proceed: either nothing is dirty or the user confirmed
    ''' discarding.
    ''' </summary>
    Private Function CancelOrFormCloseQuery() As Boolean
        If IsDirty Then
            Dim tmpResult = Aldenor.Windows.Forms.SwMessageBox.ShowConfirmMessage("Your changes have not been saved! Do you want to discard your changes and close anyways?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If tmpResult = DialogResult.No Then
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If CancelOrFormCloseQuery() Then
            Me.Close()
        End If
    End Sub

    Private Sub AWSFileMaintenanceForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only user-initiated closes, which include calls to Close, prompt. Other reasons, such as
        ' system shutdown, close without asking.
        If e.CloseReason = CloseReason.UserClosing Then
            If Not CancelOrFormCloseQuery() Then
                e.Cancel = True
                Return
            End If
        End If
    End Sub

    Private Sub rtbFileContents_TextChanged(sender As Object, e As EventArgs)
        IsDirty = True
    End Sub
End Class
