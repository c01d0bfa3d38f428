' Lets the studio user pick another customer account of their own account family and work as that
' account. Initialize2 fills the list from the account server and shows the current remote state.
' Choosing a row enables Log In. Log In and Return to Own Account change the shared remote-login
' fields on VeltaLiaGlobals.Current and close the window with OK. Neither button calls the server;
' only that global state changes.
Imports Aldenor.Data
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Qt.UI.Application

''' <summary>
''' Remote login into another customer account of the same account family (from the account
''' server's customer accounts): the studio then works as that account (IsRemotelyLogin,
''' RemoteCustomerAccountNumber, RemoteCustomerName), or back in its own account.
''' </summary>
Public Class VeltaLiaFormRemoteLogIn
    Inherits VeltaLiaFormStudioTool

    Private WithEvents lvAccounts As New ListView
    Private WithEvents btnLogIn As New Button
    Private WithEvents btnLogOut As New Button
    Private WithEvents lblStatus As New Label

    Public Sub New()
        Me.Text = "Remote Login"
        lvAccounts.View = View.Details
        lvAccounts.FullRowSelect = True
        lvAccounts.MultiSelect = False
        lvAccounts.HideSelection = False
        lvAccounts.Columns.Add("Account #", 90)
        lvAccounts.Columns.Add("Company", 400)
        lvAccounts.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lvAccounts.SetBounds(12, 12, 600, 360)
        lblStatus.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblStatus.SetBounds(12, 380, 600, 24)
        btnLogIn.Text = "Log In"
        btnLogIn.SetBounds(12, 410, 75, 23)
        btnLogOut.Text = "Return to Own Account"
        btnLogOut.SetBounds(93, 410, 150, 23)
        btnLogIn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnLogOut.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.Controls.AddRange(New Control() {lvAccounts, lblStatus, btnLogIn, btnLogOut})
    End Sub

    ''' <summary>Lists the other accounts of the current account's family; an error is shown in the window.</summary>
    Public Sub Initialize2()
        Dim strError As String = String.Empty
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        ' Return to Own Account is offered only while a remote login is active.
        btnLogOut.Enabled = VeltaLiaGlobals.Current.IsRemotelyLogin
        lblStatus.Text = If(VeltaLiaGlobals.Current.IsRemotelyLogin, "Logged in remotely to " & VeltaLiaGlobals.Current.RemoteCustomerName & " (" & VeltaLiaGlobals.Current.RemoteCustomerAccountNumber.ToString & ").", "")
        lvAccounts.Items.Clear()
        ' Log In stays disabled until a row is chosen, and the list is cleared so a second call
        ' does not duplicate rows.
        btnLogIn.Enabled = False

        ' On failure dt is Nothing; the error goes to the status label instead of a message box,
        ' and the list stays empty.
        Dim dt As DataTable = New VeltaLiaClientSwt().GetPmCustomerAccounts(strError)
        If dt Is Nothing Then
            lblStatus.Text = "Unable to get the accounts of the account family: " & strError
            Exit Sub
        End If
        ' With no current user, the user's own account is taken as 0.
        Dim intOwnAccount As Integer = If(VeltaLiaGlobals.Current.CurrentUser Is Nothing, 0, VeltaLiaGlobals.Current.CurrentUser.CustomerAccountNumber.Value)
        For Each dr As DataRow In dt.Rows
            Dim intAccount As Integer = SwDataRow.GetIntegerValue(dr, "CustomerAccountNumber", 0, 0)
            ' Keeps only rows whose family number equals the current AccountFamilyNumber, and
            ' drops the user's own account.
            If SwDataRow.GetIntegerValue(dr, "AccountFamilyNumber", 0, 0) <> VeltaLiaGlobals.Current.AccountFamilyNumber OrElse intAccount = intOwnAccount Then Continue For
            Dim lvi As New ListViewItem(intAccount.ToString)
            lvi.SubItems.Add(SwDataRow.GetStringValue(dr, "CompanyName", "", ""))
            ' The account number is kept in Tag, so Log In does not have to parse the item text.
            lvi.Tag = intAccount
            lvAccounts.Items.Add(lvi)
        Next
    End Sub

    ''' <summary>Works as the given account of the family from now on.</summary>
    Public Sub LogIn(intCustomerAccountNumber As Integer, strCustomerName As String)
        ' Sets only the three shared fields; the list and the window are left as they are.
        VeltaLiaGlobals.Current.IsRemotelyLogin = True
        VeltaLiaGlobals.Current.RemoteCustomerAccountNumber = intCustomerAccountNumber
        VeltaLiaGlobals.Current.RemoteCustomerName = strCustomerName
    End Sub

    Private Sub lvAccounts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvAccounts.SelectedIndexChanged
        btnLogIn.Enabled = lvAccounts.SelectedItems.Count > 0
    End Sub

    Private Sub btnLogIn_Click(sender As Object, e As EventArgs) Handles btnLogIn.Click
        If lvAccounts.SelectedItems.Count = 0 Then Exit Sub
        Dim lvi As ListViewItem = lvAccounts.SelectedItems(0)
        ' The company name is the second column, the first sub-item after the account number.
        LogIn(CInt(lvi.Tag), lvi.SubItems(1).Text)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnLogOut_Click(sender As Object, e As EventArgs) Handles btnLogOut.Click
        ' Resets all three fields to their not-logged-in values: False, 0 and empty.
        VeltaLiaGlobals.Current.IsRemotelyLogin = False
        VeltaLiaGlobals.Current.RemoteCustomerAccountNumber = 0
        VeltaLiaGlobals.Current.RemoteCustomerName = String.Empty
        ' Both buttons close with OK, so the result alone does not tell a caller whether this was
        ' a login or a return.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
