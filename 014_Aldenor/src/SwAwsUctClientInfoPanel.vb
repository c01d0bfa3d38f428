' A user control that shows one AWS instance's details and the connection settings of its matching
' host, either read-only or as an editable form. Initialize must be called first: it stores the
' client and instance, fills the fields through UpdateInfoPanel, switches controls between label
' and editor form, and in edit mode forwards each field change to the caller's callback. Host
' settings are always looked up again through AwsClient.FindHostByInstance, not cached. In view
' mode, a click on the hostname opens a Remote Desktop session, and the edit menu or picture box
' runs the caller's edit-form action.
Imports Aldenor.Types

''' <summary>
''' Aws を操作する
''' </summary>
Public Partial Class SwAwsUctClientInfoPanel
    Inherits UserControl

    ''' <summary>
    ''' Tells the TextChanged callback which field produced the new string value.
    ''' </summary>
    Public Enum AWSDataChangeType
        Hostname
        Password
        IsOnDomain
        AllowStop
        OverrideDomainCredentials
        Username
        InstanceID
    End Enum

    ''' <summary>
    ''' Resolves the host record for Instance every time one is needed; Initialize must set it
    ''' before any handler or refresh runs.
    ''' </summary>
    Private AwsClient As SwAwsClient = Nothing
    Private Instance As SwAwsInstanceInfo = Nothing
    Private EditMode As Boolean = False
    ''' <summary>
    ''' Set only when the control is not in edit mode, so the edit triggers do nothing while
    ''' editing.
    ''' </summary>
    Private ShowEditForm As Action = Nothing

    Public Event OnRightClick(obj As Object, sender As EventArgs)


    Public Sub Initialize(client As SwAwsClient, instance As SwAwsInstanceInfo, Optional boolIsEditMode As Boolean = False, Optional TextChangedAction As Action(Of AWSDataChangeType, String) = Nothing, Optional ShowEditFormAction As Action = Nothing)
        AwsClient = client
        Me.Instance = instance
        Me.EditMode = boolIsEditMode


        UpdateInfoPanel(Me.Instance)
        If boolIsEditMode Then
            SetControlsForEdit(True)
            EnableDisableControls()
            If TextChangedAction IsNot Nothing Then
                ' Each handler sends the field's current text with its change type; the checkboxes
                ' send CheckState.ToString ("Checked"/"Unchecked"/"Indeterminate") for IsOnDomain
                ' and OverrideDomainCredentials but Checked.ToString ("True"/"False") for
                ' AllowStop.
                AddHandler txtInstanceID.TextChanged, Sub() TextChangedAction.Invoke(AWSDataChangeType.InstanceID, txtInstanceID.Text)
                AddHandler txtPassword.TextChanged, Sub() TextChangedAction.Invoke(AWSDataChangeType.Password, txtPassword.Text)
                AddHandler txtUsername.TextChanged, Sub() TextChangedAction.Invoke(AWSDataChangeType.Username, txtUsername.Text)
                AddHandler txtHostname.TextChanged, Sub() TextChangedAction.Invoke(AWSDataChangeType.Hostname, txtHostname.Text)
                AddHandler chkIsOnDomain.CheckedChanged, Sub()
                                                             TextChangedAction.Invoke(AWSDataChangeType.IsOnDomain, chkIsOnDomain.CheckState.ToString)
                                                             ' EnableDisableControls reads the host object, not
                                                             ' the checkbox, so the credential fields change
                                                             ' state only if the callback has already written the
                                                             ' new value to that host.
                                                             EnableDisableControls()
                                                         End Sub
                AddHandler chkAllowStop.CheckedChanged, Sub() TextChangedAction.Invoke(AWSDataChangeType.AllowStop, chkAllowStop.Checked.ToString)
                AddHandler chkOverrideDomainCredentials.CheckedChanged, Sub()
                                                                            TextChangedAction.Invoke(AWSDataChangeType.OverrideDomainCredentials, chkOverrideDomainCredentials.CheckState.ToString)
                                                                            EnableDisableControls()
                                                                        End Sub
            End If
            PictureBox1.Visible = False
        Else
            SetControlsForEdit(False)
            EnableDisableControls()
            ' In view mode the picture box, which opens the edit form when clicked, is shown only
            ' for group accounts.
            If AwsClient.IsGroupAccount Then
                PictureBox1.Visible = True
            End If
        End If
        If ShowEditFormAction IsNot Nothing AndAlso EditMode = False Then
            Me.ShowEditForm = ShowEditFormAction
        End If
    End Sub

    Private Sub SetTextboxForEdit(txt As TextBox, boolEdit As Boolean)
        If boolEdit Then
            txt.ReadOnly = False
            txt.BackColor = SystemColors.Window
            txt.BorderStyle = BorderStyle.Fixed3D
        Else
            txt.ReadOnly = True
            txt.BackColor = SystemColors.Control
            txt.BorderStyle = BorderStyle.None
        End If
    End Sub

    ''' <summary>
    ''' Edit mode shows editors (text boxes, checkboxes, password button) and hides the matching
    ''' read-only labels; view mode does the reverse.
    ''' </summary>
    Private Sub SetControlsForEdit(boolEdit As Boolean)
        SetTextboxForEdit(txtInstanceID, boolEdit)
        SetTextboxForEdit(txtUsername, boolEdit)
        SetTextboxForEdit(txtPassword, boolEdit)

        btnPasswords.Visible = boolEdit

        lblPassword.Visible = Not boolEdit
        lblInstanceHostname.Visible = Not boolEdit

        txtHostname.Visible = boolEdit

        lblIsOnDomain.Visible = Not boolEdit
        chkIsOnDomain.Visible = boolEdit

        lblInstanceState.Visible = Not boolEdit
        lblAllowStop.Visible = boolEdit
        chkAllowStop.Visible = boolEdit

        lblOverrideDomainCredentials.Visible = boolEdit
        chkOverrideDomainCredentials.Visible = boolEdit
    End Sub

    ''' <summary>
    ''' Has an effect only in edit mode with a known host: username and password are editable unless
    ''' the host is on a domain without a credential override, e.g. IsOnDomain=True and
    ''' Override=False disables both.
    ''' </summary>
    Private Sub EnableDisableControls()
        If EditMode Then
            Dim host = AwsClient.FindHostByInstance(Instance)
            If host IsNot Nothing Then
                txtUsername.Enabled = Not host.IsOnDomain OrElse (host.IsOnDomain AndAlso host.OverrideDomainCredentials)
                txtPassword.Enabled = Not host.IsOnDomain OrElse (host.IsOnDomain AndAlso host.OverrideDomainCredentials)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only runs for a known host with a non-empty hostname label; one Process object is reused for
    ''' up to three commands by changing StartInfo between starts.
    ''' </summary>
    Private Sub lblInstanceHostname_Click(sender As Object, e As EventArgs) Handles lblInstanceHostname.Click
        Dim host As SwAwsClientHost = AwsClient.FindHostByInstance(Instance)
        If host IsNot Nothing AndAlso lblInstanceHostname.Text <> String.Empty Then
            Dim p As New Process
            If host.IsOnDomain AndAlso Not host.OverrideDomainCredentials Then
                'Running on a domain instance and no override set
            Else
                ' Stores the host's username and password as a generic TERMSRV credential for the
                ' target so mstsc can use them; domain hosts without an override skip this and use
                ' the user's own logon.
                p.StartInfo.FileName = System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\cmdkey.exe")
                p.StartInfo.Arguments = $"/generic:TERMSRV/{lblInstanceHostname.Text} /user:""{host.Username}"" /pass:""{host.Password}"""
                p.Start()
            End If

            p.StartInfo.FileName = Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\mstsc.exe")
            p.StartInfo.Arguments = $"/v {lblInstanceHostname.Text}"
            p.Start()

            ' Waits before the credential is removed so the Remote Desktop client has time to read
            ' it.
            Threading.Thread.Sleep(2500)


            ' Repeats the same condition so the stored credential is deleted only when this method
            ' created it.
            If host.IsOnDomain AndAlso Not host.OverrideDomainCredentials Then
                'Running on a domain instance and no override set
            Else
                p.StartInfo.FileName = System.Environment.ExpandEnvironmentVariables("%SystemRoot%\system32\cmdkey.exe")
                p.StartInfo.Arguments = $"/delete:TERMSRV/{lblInstanceHostname.Text}"
                p.Start()
            End If
            p.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Three cases: no instance clears the fields; an instance with a host shows its settings; an
    ''' instance with no host clears the credentials and disables AllowStop.
    ''' </summary>
    Private Sub UpdateInfoPanel(instance As SwAwsInstanceInfo)
        Me.Instance = instance
        If Me.Instance IsNot Nothing Then
            txtInstanceID.Text = Me.Instance?.Instance?.InstanceId
            lblInstanceState.Text = Me.Instance?.Instance?.State?.Name
            lblSecurityGroups.Text = Me.Instance.GetSecurityGroupsDisplay()
            lblInstanceStorageSize.Text = Me.Instance.Storage.GetStorageDisplay()
            lblInstancePublicIP.Text = Me.Instance?.Instance?.PublicIpAddress
            lblInstancePrivateIP.Text = Me.Instance?.Instance?.PrivateIpAddress
            lblInstanceType.Text = Me.Instance.GetInstanceTypeDisplay()

            Dim host As SwAwsClientHost = AwsClient.FindHostByInstance(Me.Instance)
            If host IsNot Nothing Then
                chkAllowStop.Enabled = True
                chkAllowStop.Checked = host.AllowStop
                chkIsOnDomain.Checked = host.IsOnDomain
                lblIsOnDomain.Text = SwString.IIf(host.IsOnDomain, "Yes", "No")
                chkOverrideDomainCredentials.Checked = host.OverrideDomainCredentials

                lblInstanceHostname.Text = host.Hostname

                txtHostname.Text = host.Hostname

                ' Same rule as EnableDisableControls: real credentials appear only when the host
                ' is not on a domain or overrides domain credentials; otherwise both fields hold a
                ' placeholder message.
                If (Not host.IsOnDomain) OrElse (host.IsOnDomain AndAlso host.OverrideDomainCredentials = True) Then
                    txtPassword.Text = host.Passwords?.CurrentPassword?.Password
                    txtUsername.Text = host.Username
                Else
                    txtUsername.Text = "<Use your MIVONEX Credentials>"
                    txtPassword.Text = "<Use your MIVONEX Credentials>"
                End If

                ' An empty host name falls back to the instance's public DNS name, which then
                ' becomes the target of the Remote Desktop click.
                If host.Hostname <> String.Empty Then
                    lblInstanceHostname.Text = host.Hostname
                Else
                    lblInstanceHostname.Text = Me.Instance.Instance.PublicDnsName
                End If
            Else
                ' Without a matching host, AllowStop cannot be toggled and the hostname label
                ' shows the public DNS name.
                chkAllowStop.Checked = False
                chkAllowStop.Enabled = False
                txtUsername.Text = String.Empty
                txtPassword.Text = String.Empty
                chkIsOnDomain.Checked = False
                lblIsOnDomain.Text = "No"
                lblInstanceHostname.Text = Me.Instance?.Instance?.PublicDnsName
            End If

        Else
            txtInstanceID.Text = String.Empty
            lblInstanceState.Text = String.Empty
            lblSecurityGroups.Text = String.Empty
            lblInstanceStorageSize.Text = String.Empty
            lblInstanceHostname.Text = String.Empty
            lblInstancePublicIP.Text = String.Empty
            lblInstancePrivateIP.Text = String.Empty
            lblInstanceType.Text = String.Empty
            txtPassword.Text = String.Empty
            chkIsOnDomain.Checked = False
            lblIsOnDomain.Text = String.Empty
            txtUsername.Text = String.Empty
        End If
    End Sub

    Private Sub EditInfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditInfoToolStripMenuItem.Click
        ' Even when EditMode is False, nothing happens if Initialize received no edit-form action.
        If EditMode = False Then
            ShowEditForm?.Invoke()
        End If
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        If ShowEditForm IsNot Nothing AndAlso EditMode = False Then
            ShowEditForm.Invoke()
        End If
    End Sub

    ''' <summary>
    ''' Opens the password dialog modally for the current host; the Using block disposes it once it
    ''' closes.
    ''' </summary>
    Private Sub btnPasswords_Click(sender As Object, e As EventArgs) Handles btnPasswords.Click
        Dim host = AwsClient.FindHostByInstance(Instance)
        If host IsNot Nothing Then
            Using f As New AWSViewPasswords
                f.Initialize(host)
                f.ShowDialog()
            End Using
        End If
    End Sub
End Class
