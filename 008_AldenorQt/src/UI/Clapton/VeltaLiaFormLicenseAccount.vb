' Edits one license account in a dialog. Initialize copies the account's fields into the controls
' and fills the registered-user list from a server call. The Update button writes the controls
' back into that same account object, and Cancel leaves it untouched. Both buttons only set
' DialogResult and hide the form, so the caller reads the result and the edited object afterward.
' Initialize must run before Update is clicked, because the Update handler writes into the
' ClaptonAccount it sets. CanAddAccounts decides whether the administrative controls are shown,
' editable and given room on the form.
#Region "Imports"

Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

#End Region
#Region "Aldenor.Qt.UI.Clapton namespace"

Namespace UI.Clapton
    Public Class VeltaLiaFormLicenseAccount

#Region "Members"

        ''' <summary>
        ''' Account being edited. btnUpdate_Click writes into this same instance, so an account
        ''' passed to Initialize is changed in place. When Initialize gets Nothing, a new instance
        ''' is stored here instead.
        ''' </summary>
        Private mvarClaptonAccount As VeltaLiaClaptonAccount

        ''' <summary>
        ''' Backing field for CanAddAccounts, set by Initialize before any control visibility is
        ''' decided.
        ''' </summary>
        Private mvarCanAddAccounts As Boolean

#End Region
#Region "Properties"

        Public Property CanAddAccounts() As Boolean
            Get
                Return mvarCanAddAccounts
            End Get
            Set(ByVal value As Boolean)
                mvarCanAddAccounts = value
            End Set
        End Property

        Public Property ClaptonAccount() As VeltaLiaClaptonAccount
            Get
                Return mvarClaptonAccount
            End Get
            Set(ByVal value As VeltaLiaClaptonAccount)
                mvarClaptonAccount = value
            End Set
        End Property

#End Region
#Region "Methods"

        ''' <summary>
        ''' ca may be Nothing, which switches the form to create mode. Visibility and sizing are
        ''' applied first, then the data is loaded, in both create and edit mode.
        ''' </summary>
        Public Sub Initialize(ByVal ca As VeltaLiaClaptonAccount, _
                              ByVal boolCanAddAccounts As Boolean)

            Dim ze As VeltaLiaClientSwt
            Dim zusers As VeltaLiaUserList
            Dim zerrorText As String
            Dim zlbiSelected As SwListBoxItem = Nothing

            Me.ClaptonAccount = ca
            Me.CanAddAccounts = boolCanAddAccounts

            ' Set appropriate visibility:
            '   a. If someone cannot add accounts, then they should 
            '      be able to read in the data without others...
            Me.grpAccountSettings.Visible = Me.CanAddAccounts
            Me.grpModules.Visible = Me.CanAddAccounts
            Me.dtpNextExpirationDate.Enabled = Me.CanAddAccounts
            Me.lblSynchGuid.Visible = Me.CanAddAccounts
            Me.txtSynchGuid.Visible = Me.CanAddAccounts
            Me.lblAldenorComments.Visible = Me.CanAddAccounts
            Me.txtSwComments.Visible = Me.CanAddAccounts
            Me.txtMachineCode.ReadOnly = Not Me.CanAddAccounts
            Me.dtpLastUpdated.Enabled = Me.CanAddAccounts
            Me.txtRegisteredUserNumber.ReadOnly = Not Me.CanAddAccounts
            Me.btnNewPasscode.Visible = Me.CanAddAccounts

            ' Without add rights the hidden groups leave empty space, so the form is shrunk. The
            ' current-registration group and the user comment controls move to the left margin at
            ' x = 12 and keep their vertical positions. The comment box is widened to match the
            ' group.
            If Not Me.CanAddAccounts Then

                ' Make it nice and small...
                Me.Width -= 257
                Me.Height -= 95
                Me.grpCurrentRegistration.Location = _
                    New Global.System.Drawing.Point(12, 19)
                Me.lblUserComment.Location = _
                    New Global.System.Drawing.Point(12, Me.lblUserComment.Location.Y)
                Me.txtUserComments.Location = _
                    New Global.System.Drawing.Point(12, Me.txtUserComments.Location.Y)
                Me.txtUserComments.Width = Me.grpCurrentRegistration.Width

            End If

            ' Do we want an icon?
            If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then
                Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
            End If

            ' Load it up...
            If ca Is Nothing Then
                ' Create mode: the fresh account becomes the object that btnUpdate_Click fills.
                ' The Create button stays hidden for users who cannot add accounts.
                Me.ClaptonAccount = New VeltaLiaClaptonAccount

                ' This is a new account...
                '   setup form to accommodate:
                Me.Text = "New License Account"
                Me.btnUpdate.Text = "Create"
                Me.btnUpdate.Visible = Me.CanAddAccounts

                ' Set up default values:
                Me.txtPasscode.Text = VeltaLiaClaptonAccount.GetRandomPasscode
                ' New accounts default to a hard expiration of 31 December 2030 and a random
                ' passcode.
                Me.dtpHardExpirationDate.Value = New Date(2030, 12, 31)

            Else

                Me.Text = "License Account #" & _
                    ca.LicenseAccountNumber.ToString
                Me.chkLicenseIsActive.Checked = ca.LicenseIsActive
                Me.txtPasscode.Text = ca.Passcode
                Me.dtpHardExpirationDate.Value = ca.HardExpirationDate
                Me.nudPeriodDays.Value = ca.PeriodDays
                Me.dtpCreatedDate.Value = ca.CreatedDate
                Me.txtMachineCode.Text = ca.MachineCode
                Me.txtMachineName.Text = ca.MachineName
                ' Empty dates are skipped, so the picker keeps its own default. btnUpdate_Click
                ' still writes the picker value back unconditionally.
                If SwDate.IsNotEmptyDate(ca.LastUpdated) Then
                    Me.dtpLastUpdated.Value = ca.LastUpdated
                End If
                If SwDate.IsNotEmptyDate(ca.NextExpirationDate) Then
                    Me.dtpNextExpirationDate.Value = ca.NextExpirationDate
                End If
                Me.txtRegisteredUserNumber.Text = _
                    ca.RegisteredUserNumber.ToString
                ' GetUsers reports failure through the ByRef error text. The user list is only
                ' filled when that text stays empty. Otherwise the combo stays empty and no user
                ' is selected.
                ze = New VeltaLiaClientSwt
                zerrorText = String.Empty
                zusers = ze.GetUsers(ca.CustomerAccountNumber, zerrorText)
                If zerrorText = String.Empty Then
                    zlbiSelected = Nothing
                    ' Blank entry first, so the user can choose no registered user.
                    ' btnNewPasscode_Click selects index 0 to return to it.
                    Me.cbxRegisteredUser.Items.Add(New SwListBoxItem("", ""))
                    For Each zuser As VeltaLiaUserNode In zusers
                        Me.cbxRegisteredUser.Items.Add(New SwListBoxItem(zuser.GetDisplayName, zuser.CustomerUserNumber.ToString))
                        ' Remembers the item just added whose user number matches the account. If
                        ' no user matches, zlbiSelected stays Nothing and nothing is selected.
                        If zuser.CustomerUserNumber.Value = ca.RegisteredUserNumber Then
                            zlbiSelected = _
                                DirectCast(Me.cbxRegisteredUser.Items(Me.cbxRegisteredUser.Items.Count - 1), SwListBoxItem)
                        End If
                    Next
                    ' Sorting happens after all items are added, which reorders them. Selecting by
                    ' item reference rather than by index keeps the match correct after the sort.
                    Me.cbxRegisteredUser.Sorted = True
                    Me.cbxRegisteredUser.SelectedItem = zlbiSelected
                End If

                Me.txtSynchGuid.Text = ca.SynchGuid.ToString
                Me.txtSwComments.Text = ca.SwComments
                Me.txtUserComments.Text = ca.UserComments
                Me.chkModuleCore1.Checked = ca.HasModuleSsCore1
                Me.chkModuleCore2.Checked = ca.HasModuleSsCore2
                Me.chkModuleCore3.Checked = ca.HasModuleSsCore3
                Me.chkModuleNw8k.Checked = ca.HasModuleSsNw8kConversion
                Me.chkModuleNiagaraTools.Checked = ca.HasModuleSsNiagaraTools
                Me.chkModulePrometheus.Checked = ca.HasModuleSsPrometheus
                Me.chkModuleEstimator.Checked = ca.HasModuleSsEstimator
                Me.chkModuleDeveloperMode.Checked = ca.HasFeatureDeveloperMode

            End If

        End Sub

#End Region
#Region "Event Handlers"

        ''' <summary>
        ''' Hides rather than disposes, so the caller can still inspect the form after ShowDialog
        ''' returns Cancel.
        ''' </summary>
        Private Sub btnCancel_Click( _
            ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Hide()

        End Sub

        ''' <summary>
        ''' Copies every control into the account, then returns OK. Only the passcode is trimmed;
        ''' other text is stored as typed.
        ''' </summary>
        Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

            Dim zca As VeltaLiaClaptonAccount
            Dim zlbi As SwListBoxItem

            zca = Me.ClaptonAccount
            zca.LicenseIsActive = Me.chkLicenseIsActive.Checked
            zca.Passcode = Me.txtPasscode.Text.Trim
            zca.HardExpirationDate = Me.dtpHardExpirationDate.Value
            zca.PeriodDays = Me.nudPeriodDays.Value
            zca.CreatedDate = Me.dtpCreatedDate.Value
            zca.MachineCode = Me.txtMachineCode.Text
            zca.MachineName = Me.txtMachineName.Text
            zca.LastUpdated = Me.dtpLastUpdated.Value
            zca.NextExpirationDate = Me.dtpNextExpirationDate.Value
            ' txtRegisteredUserNumber is never read back. The number comes only from the combo
            ' selection. With no selection, for example after a failed user lookup,
            ' RegisteredUserNumber keeps its previous value.
            zlbi = DirectCast(Me.cbxRegisteredUser.SelectedItem, SwListBoxItem)
            If zlbi IsNot Nothing Then
                zca.RegisteredUserNumber = SwInteger.Parse(zlbi.ValueText, 0, "")
            End If
            ' The sync GUID is parsed from whatever text the box holds, including the empty text
            ' left by btnNewPasscode_Click.
            zca.SynchGuid = SwGuid.Parse(Me.txtSynchGuid.Text)
            zca.SwComments = Me.txtSwComments.Text
            zca.UserComments = Me.txtUserComments.Text
            zca.HasModuleSsCore1 = Me.chkModuleCore1.Checked
            zca.HasModuleSsCore2 = Me.chkModuleCore2.Checked
            zca.HasModuleSsCore3 = Me.chkModuleCore3.Checked
            zca.HasModuleSsNw8kConversion = Me.chkModuleNw8k.Checked
            zca.HasModuleSsPrometheus = Me.chkModulePrometheus.Checked
            zca.HasModuleSsEstimator = Me.chkModuleEstimator.Checked
            zca.HasModuleSsNiagaraTools = Me.chkModuleNiagaraTools.Checked
            zca.HasFeatureDeveloperMode = Me.chkModuleDeveloperMode.Checked

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Hide()

        End Sub

        ''' <summary>
        ''' Unbinds the license from its machine. It gives a new random passcode, clears the machine
        ''' code, user number and sync GUID, sets the next expiration to now, and selects the
        ''' combo's first entry. None of this reaches the account until Update is clicked.
        ''' </summary>
        Private Sub btnNewPasscode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewPasscode.Click

            Me.txtPasscode.Text = VeltaLiaClaptonAccount.GetRandomPasscode
            Me.txtMachineCode.Text = String.Empty
            Me.dtpNextExpirationDate.Value = Microsoft.VisualBasic.Now
            Me.txtRegisteredUserNumber.Text = String.Empty
            Me.txtSynchGuid.Text = String.Empty
            ' The combo is empty when the user lookup failed or returned nothing, so the index is
            ' only set when an item exists.
            If Me.cbxRegisteredUser.Items.Count > 0 Then
                Me.cbxRegisteredUser.SelectedIndex = 0
            End If
        End Sub

#End Region

    End Class
End Namespace

#End Region
