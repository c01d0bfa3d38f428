' Implements a dialog where the user picks a connection mode and the actions to perform when
' opening a project, and works out from the project's checkout status whether opening needs a
' checkout or a check-in. Initialize must be called first. It stores the project, fills the
' connection combo, may pre-tick the estimate action, and then runs EnableDisableControls. Changes
' to the folder, properties, network tree and estimate checkboxes, and to the connection combo,
' re-run that evaluation. The caller then reads DialogResult, ConnectionType, DoCheckout and
' DoCheckin.
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Public Class frmOpenProjectOptions
    '----------------------------------------------------------------------------------------------------------------
    Private mvarProject As VeltaLiaProject

    ''' <summary>
    ''' Setting this does not re-evaluate the controls; Initialize is the path that stores the
    ''' project and then evaluates the options.
    ''' </summary>
    Public Property Project As VeltaLiaProject
        Set(value As VeltaLiaProject)
            mvarProject = value
        End Set
        Get
            Project = mvarProject
        End Get
    End Property

    ''' <summary>
    ''' Only written when the checkout status is SPR_CS_ADMIN_CHECKIN; for any other status it keeps
    ''' whatever value it last had.
    ''' </summary>
    Private mvarDoCheckin As Boolean
    Public Property DoCheckin As Boolean
        Set(value As Boolean)
            mvarDoCheckin = value
        End Set
        Get
            DoCheckin = mvarDoCheckin
        End Get
    End Property

    ''' <summary>
    ''' Reset to False on every evaluation and set True only for a checked-in project with work
    ''' ticked, a non-Offline connection, and no missing estimator module.
    ''' </summary>
    Private mvarDoCheckout As Boolean
    Public Property DoCheckout As Boolean
        Set(value As Boolean)
            mvarDoCheckout = value
        End Set
        Get
            DoCheckout = mvarDoCheckout
        End Get
    End Property

    '----------------------------------------------------------------------------------------------------------------
    Public ReadOnly Property ConnectionType As String
        Get
            ' Yields the value part of the selected item, "Network" or "Offline", which are the
            ' strings EnableDisableControls compares against.
            ConnectionType = SwComboBox.GetSelectedSwListBoxItemValue(cbxConnection)
        End Get
    End Property

    '----------------------------------------------------------------------------------------------------------------
    Public Sub Initialize(ByVal qtProject As VeltaLiaProject)
        ' Stored before the combo is filled because setting SelectedIndex, and possibly the
        ' estimate checkbox, fires handlers that call EnableDisableControls, and that method
        ' returns early while the project is Nothing.
        mvarProject = qtProject
        VeltaLiaGlobals.SetFormIconToStudioIcon(Me)

        ' Populate the Connection Combo with options
        If VeltaLiaGlobals.Current.NetworkAvailable(False) Then cbxConnection.Items.Add(New SwListBoxItem("Local Network/VPN (Fastest)", "Network"))
        ' The Network entry is added only when the network is available, so a nonzero count here
        ' means Network is present and the Offline entry gets the caveat text. Index 0 then
        ' defaults to Network when available, otherwise to Offline.
        If cbxConnection.Items.Count > 0 Then
            cbxConnection.Items.Add(New SwListBoxItem("Disconnected (some files may not be available)", "Offline"))
        Else
            cbxConnection.Items.Add(New SwListBoxItem("Disconnected", "Offline"))
        End If
        cbxConnection.SelectedIndex = 0

        ' Check For Estimate checkbox (if ESTIMATE project)
        If qtProject.ProjectType = VeltaLiaProjectType.SPR_SS_ESTIMATE Then
            ' If currentUser Has Permission To Check Out And We Have the Estimate Module - auto Check Estimate - forcing CheckOut
            If VeltaLiaProjectPermissions.HasProjectPermission(VeltaLiaGlobals.Current.CurrentUser, qtProject, VeltaLiaProjectPermissionAction.SPR_PA_CHECK_OUT) Then
                ' Ticking this fires chkActionEstimate_CheckedChanged, so the work flag becomes
                ' true and a checked-in project will be marked for checkout.
                If VeltaLiaGlobals.Current.HasModuleSsEstimator Then chkActionEstimate.Checked = True
            End If
        End If

        ' Suggest Focus
        EnableDisableControls()
        ' Puts focus on the Open button so the defaults can be accepted directly.
        btnOpenProject.Select()
    End Sub

    Public Sub EnableDisableControls()
        ' Guards the calls fired by control events before Initialize has stored a project.
        If mvarProject Is Nothing Then Return

        ' Assume We can open the Project
        Dim bcanOpenProject = True

        ' Initialize Status Control
        lblActionStatus.Text = String.Empty
        ' Clears any message from a previous evaluation, since some cases below, such as a
        ' checked-in project with nothing ticked, set no text.
        lblActionStatus.BorderStyle = System.Windows.Forms.BorderStyle.None

        ' Determine if this Open Option will do anything
        Dim bDoWork = (chkActionsFolders.Checked = True OrElse
            chkActionsProjectProperties.Checked = True OrElse
            chkActionNetworkTree.Checked = True) OrElse
            chkActionEstimate.Checked = True

        ' Assume no Checkout
        DoCheckout = False

        ' Statuses not listed here leave the label empty, DoCheckin unchanged and the Open button
        ' enabled.
        Select Case mvarProject.CheckoutStatus

            ' Example: with all boxes unticked and Network selected, DoCheckin becomes True;
            ' ticking Folders, or choosing Offline, turns it back to False.
            Case VeltaLiaProjectCheckoutStatus.SPR_CS_ADMIN_CHECKIN

                ' A check-in is requested only when nothing will be edited and the connection is
                ' Network.
                If (Not bDoWork AndAlso ConnectionType = "Network") Then
                    DoCheckin = True
                Else
                    DoCheckin = False
                End If

            Case VeltaLiaProjectCheckoutStatus.SPR_CS_CHECKED_OUT

                ' Check If there is work To do
                If bDoWork Then
                    ' Any ticked action blocks the open here, whoever holds the checkout. With
                    ' nothing ticked, the project opens with no status text.
                    lblActionStatus.Text = "This action would require you to Check Out the Project, but it is already Checked Out to " & mvarProject.CheckoutUserName.ToUpper() & " on " & mvarProject.CheckoutComputerName & " (as of " & mvarProject.CheckoutDate.ToString(SwDate.DateTimeFormatLocalized(False)) & ").  You will need them to Check In the Project before you can open it to perform these actions."
                    lblActionStatus.ForeColor = Color.Red
                    lblActionStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    bcanOpenProject = False
                End If

            Case VeltaLiaProjectCheckoutStatus.SPR_CS_CHECKED_IN

                ' If nothing To do Then skip Evaluate
                If bDoWork Then

                    ' An Offline connection cannot check out, so work that needs a checkout
                    ' disables the Open button.
                    If ConnectionType = "Offline" Then
                        ' If An Offline connection Is specified - absolutely NOT Do we want To Do a Checkin/Checkout
                        DoCheckout = False
                        lblActionStatus.Text = "This action would require you to Check Out the Project, but the Project will be opened in DISCONNECTED mode which does not allow Check Out."
                        lblActionStatus.ForeColor = Color.Red
                        lblActionStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                        bcanOpenProject = False

                    Else

                        ' An Estimate project needs the estimator module for editing; without it
                        ' the open is blocked even when connected.
                        If mvarProject.ProjectType = VeltaLiaProjectType.SPR_SS_ESTIMATE AndAlso
                            VeltaLiaGlobals.Current.HasModuleSsEstimator = False Then
                            DoCheckout = False
                            lblActionStatus.Text = "Your workstation is not licensed for the Estimating Module.  You cannot check out or edit an Estimate project on this machine."
                            lblActionStatus.ForeColor = Color.Red
                            lblActionStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            bcanOpenProject = False

                        Else
                            ' If there IS work And we have a connection - we mark this project for a Checkout
                            DoCheckout = True
                            ' This is the only branch that sets DoCheckout to True and keeps the
                            ' Open button enabled with work ticked.
                            lblActionStatus.Text = "The Project will be Checked Out to you."
                            lblActionStatus.ForeColor = Color.DarkGreen
                            lblActionStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                        End If
                    End If
                End If

        End Select

        ' Can we open the project
        btnOpenProject.Enabled = bcanOpenProject

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' The caller uses DialogResult to tell a cancel from an accepted open before reading the
        ' chosen options.
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Sub btnOpenProject_Click(sender As Object, e As EventArgs) Handles btnOpenProject.Click
        ' Accepting leaves DoCheckout, DoCheckin and ConnectionType as last computed by
        ' EnableDisableControls, for the caller to read.
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Sub chkActionsFiles_CheckedChanged(sender As Object, e As EventArgs) Handles chkActionsFiles.CheckedChanged
        ' Keeps the files action permanently ticked. Re-setting Checked to True when it is already
        ' True raises no further event, so this cannot loop. This box is not part of the work
        ' check.
        chkActionsFiles.Checked = True
    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Sub chkActionsFolders_CheckedChanged(sender As Object, e As EventArgs) Handles chkActionsFolders.CheckedChanged
        ' Each of these handlers re-runs the full evaluation, so the status label, checkout flags
        ' and Open button always reflect the current ticks.
        EnableDisableControls()
    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Sub chkActionsProjectProperties_CheckedChanged(sender As Object, e As EventArgs) Handles chkActionsProjectProperties.CheckedChanged
        EnableDisableControls()
    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Sub chkActionNetworkTree_CheckedChanged(sender As Object, e As EventArgs) Handles chkActionNetworkTree.CheckedChanged
        EnableDisableControls()
    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Sub chkActionEstimate_CheckedChanged(sender As Object, e As EventArgs) Handles chkActionEstimate.CheckedChanged
        EnableDisableControls()
    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Sub cbxConnection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxConnection.SelectedIndexChanged
        ' Switching between Network and Offline can flip a checked-in project from checkout to
        ' blocked, or an admin check-in from requested to not.
        EnableDisableControls()
    End Sub


End Class
