' Shows and edits one customer account. Initialize restores the saved form size, sets the title
' and, for a nonzero account number, calls LoadRecord. LoadRecord gets the account node from a new
' VeltaLiaClientSwt, then has the node configure and fill the form's controls. SaveRecord goes the
' other way: the node reads the controls back and the client sends it to the server. Closing
' prompts to save when IsDirty is set, then writes the form size back; other buttons open child
' dialogs keyed by CustomerAccountNumber.
Imports Aldenor
Imports Aldenor.Types
Imports Aldenor.Windows

Imports Aldenor.Qt.Node.CustomerAccounts
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.SwtServer

Namespace UI.Clapton
Public Class VeltaLiaFormCustomerAccount
    ''' <summary>
    ''' Set only after a successful Initialize, so a repeat call returns early while a failed load
    ''' can be retried.
    ''' </summary>
    Private mboolIsInitialized As Boolean
    ''' <summary>
    ''' Drives the save prompts in Closing and PromptToSaveIfDirty; Initialize and LoadRecord reset
    ''' it to False.
    ''' </summary>
    Private mvarIsDirty As Boolean
    ''' <summary>
    ''' Zero means a new account, for which nothing is loaded; a negative number is shown as "(TBD)"
    ''' in the title.
    ''' </summary>
    Private mvarCustomerAccountNumber As Int32
    Private mvarCustomerAccount As VeltaLiaCustomerAccountNode
#Region "Property ..."
    Public Property CustomerAccount As VeltaLiaCustomerAccountNode
        Get
            Return mvarCustomerAccount
        End Get
        Set(value As VeltaLiaCustomerAccountNode)
            mvarCustomerAccount = value
        End Set
    End Property

    Public Property IsDirty As Boolean
        Get
            Return mvarIsDirty
        End Get
        Set(value As Boolean)
            mvarIsDirty = value
        End Set
    End Property

    Public Property CustomerAccountNumber As Integer
        Get
            Return mvarCustomerAccountNumber
        End Get
        Set(value As Integer)
            mvarCustomerAccountNumber = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns an empty string on success, otherwise the message from LoadRecord. The icon is
    ''' copied before the initialized check, so it is refreshed even on a repeat call.
    ''' </summary>
    Public Function Initialize(ByVal intCustomerAccountNumber As Int32, strCompanyName As String, boolAllowDeletes As Boolean) As String
        Dim strMsg As String = String.Empty
        Dim boolCanceled As Boolean

        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then
            Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        End If
        If mboolIsInitialized Then
            Return String.Empty
        End If

        'ENT-110
        Aldenor.Windows.Forms.SwForm.LoadFormSizeFromIniFile(Me, VeltaLiaGlobals.Current.IniFile)

        mvarCustomerAccountNumber = intCustomerAccountNumber

        If CustomerAccountNumber <> 0 Then
            ' For example, 42 with company "Blue Co" gives "Customer Account # 42 [Blue Co]", and
            ' -5 with an empty name gives "Customer Account # (TBD)".
            Me.Text = "Customer Account # " & SwString.IIf(intCustomerAccountNumber > 0, intCustomerAccountNumber.ToString, "(TBD)") & SwString.IIf(strCompanyName <> "", " [" & strCompanyName & "]", "")
        Else
            Me.Text = "Create New Customer Account"
        End If

        If CustomerAccountNumber <> 0 Then
            strMsg = LoadRecord(CustomerAccountNumber, boolCanceled)
            ' Returning before the flag is set leaves the form uninitialized, so Initialize can
            ' load again later.
            If boolCanceled Then Return strMsg
        End If

        mboolIsInitialized = True
        mvarIsDirty = False
        Return strMsg

    End Function

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Yes saves, No skips saving and Cancel keeps the form open. A nonempty save message skips
    ''' storing the size and is shown, but the close still goes ahead because e.Cancel stays False.
    ''' </summary>
    Private Sub frmCustomerAccount_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim boolSaveChanges As Boolean
        Dim strMsg As String = String.Empty

        If Me.IsDirty Then
            Select Case MessageBox.Show("Do you want to save your changes?", VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    boolSaveChanges = True
                Case DialogResult.No
                    boolSaveChanges = False
                Case DialogResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If

        If boolSaveChanges Then
            strMsg = SaveRecord()
            If strMsg <> "" Then GoTo Exit_Function
        End If
        'ENT-110
        'Save size/position to .ini file
        Aldenor.Windows.Forms.SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile)

Exit_Function:
        If strMsg <> "" Then MessageBox.Show(strMsg, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' The number is stored before the fetch, so it changes even if the fetch fails. Controls are
    ''' configured before they are populated so values land in prepared controls, and CreatedOn is
    ''' read through Value, so the node must carry a created date.
    ''' </summary>
    Public Function LoadRecord(ByVal intCustomerAccountNumber As Int32, ByRef boolCanceled As Boolean) As String
        Dim strMsg As String = String.Empty
        CustomerAccountNumber = intCustomerAccountNumber
        Dim server = New VeltaLiaClientSwt
        Dim customerAccountNode As VeltaLiaCustomerAccountNode = server.GetPmCustomerAccount(intCustomerAccountNumber, strMsg)
        If customerAccountNode IsNot Nothing Then
            CustomerAccount = customerAccountNode
            customerAccountNode.WinDataFormConfigureFormControls(Me)
            customerAccountNode.WinDataFormPopulateFormControls(Me, False)

            txtCreatedDate.Text = SwDate.Format(customerAccountNode.CreatedOn.Value, "mm/dd/yyyy")
            IsDirty = False
        End If

        ' This only ever sets the flag to True, so callers should pass in False.
        If strMsg <> "" Then boolCanceled = True
        Return strMsg
    End Function

    ''' <summary>
    ''' Copies control values into CustomerAccount before sending it, so CustomerAccount must
    ''' already hold a node from LoadRecord or the property setter. strMsg is not reassigned, so the
    ''' result is always empty.
    ''' </summary>
    Public Function SaveRecord() As String
        Dim strMsg As String = String.Empty
        Dim strSiUpdateMsg As String = String.Empty
        Dim server As VeltaLiaClientSwt
        CustomerAccount.WinDataFormSaveFormControls(Me)
        server = New VeltaLiaClientSwt
        server.SavePmCustomerAccount(CustomerAccount)
        Return strMsg
    End Function

    ''' <summary>
    ''' On success the form closes after the confirmation; Closing then prompts again only if
    ''' IsDirty is still True.
    ''' </summary>
    Private Sub btnUpdateBasicInfo_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdateBasicInfo.Click
        Dim strMsg As String
        strMsg = SaveRecord()

        If strMsg <> "" Then
            MessageBox.Show(strMsg, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            MessageBox.Show("Account Information Updated", VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Returns True when nothing is dirty or the save returns no message. It returns False when the
    ''' user cancels or a message comes back, so the caller can block the move.
    ''' </summary>
    Private Function PromptToSaveIfDirty() As Boolean
        Dim strMsg As String
        If mvarIsDirty Then
            If MessageBox.Show("Update Account Information?", VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then Return False
            strMsg = SaveRecord()
            If strMsg <> "" Then
                MessageBox.Show(strMsg, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub tbpBasicInfo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs)
        If Not PromptToSaveIfDirty() Then
            ' Cancelling the validation keeps focus on the tab page until the save goes through or
            ' the prompt is accepted.
            e.Cancel = True
        End If
    End Sub

    Private Sub btnApprove_Click(sender As System.Object, e As System.EventArgs)
        Dim strSmioSiteId As String = String.Empty
        MessageBox.Show("Not Yet Ported from Project Mercury")

    End Sub

    Private Sub btnRejectAsDuplicate_Click(sender As System.Object, e As System.EventArgs)
        Dim strSmioSiteId As String
        Dim strSiActionMsg As String = String.Empty

        strSmioSiteId = String.Empty
        MessageBox.Show("Not Yet Ported from Project Mercury")
    End Sub

    Private Sub btnLicenseAccounts_Click(sender As System.Object, e As System.EventArgs) Handles btnLicenseAccounts.Click
        Dim frmLicenses As VeltaLiaFormLicenseAccounts = New VeltaLiaFormLicenseAccounts
        Dim strMsg As String

        ' The hourglass spans only the child's Initialize call, not the dialog it shows.
        Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
        strMsg = frmLicenses.Initialize(CustomerAccountNumber, True)
        Aldenor.Windows.Forms.SwForm.HourglassOff(Me)
        ' A nonempty message skips the dialog and goes straight to the error display.
        If strMsg <> String.Empty Then GoTo Exit_Sub
        frmLicenses.ShowDialog()

Exit_Sub:
        'Show error message, if any
        If strMsg <> String.Empty Then
            Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(strMsg)
        End If
    End Sub

    Private Sub btnUserAccounts_Click(sender As System.Object, e As System.EventArgs) Handles btnUserAccounts.Click
        Dim frmUserAccounts As VeltaLiaFormUserManagement

        frmUserAccounts = New VeltaLiaFormUserManagement
        Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
        ' Any return value of Initialize is ignored here, so the dialog opens whatever the load
        ' did.
        frmUserAccounts.Initialize(CustomerAccountNumber, False)
        Aldenor.Windows.Forms.SwForm.HourglassOff(Me)
        frmUserAccounts.ShowDialog()
    End Sub

    Private Sub btnImportUsers_Click(sender As System.Object, e As System.EventArgs) Handles btnImportUsers.Click
        Dim frmImportUsers As New VeltaLiaFormImportUsers
        ' Reads the field directly, which holds the same value as CustomerAccountNumber.
        frmImportUsers.Initialize(mvarCustomerAccountNumber)
        frmImportUsers.ShowDialog()

    End Sub


    Private Sub btnSendEmails_Click(sender As System.Object, e As System.EventArgs) Handles btnSendEmails.Click
        'ENT-3040
        Dim frmUserEmails As New VeltaLiaFormUserEmails
        frmUserEmails.Initialize(CustomerAccountNumber)
        frmUserEmails.ShowDialog()

    End Sub
    Private Sub chkSmioCompany_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSmioActive.CheckedChanged
        ' The group box's enabled state follows the checkbox whenever it is toggled.
        grpSmio.Enabled = chkSmioActive.Checked
    End Sub

End Class
End Namespace
