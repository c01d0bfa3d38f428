' Shows the users of one customer account in a list view and lets the operator add or edit them
' through VeltaLiaFormUserEdit. Initialize has to run first: it stores the account number and sync
' flag, creates the SWT client, builds the columns (which differ when IsUserManagementApp is set),
' then loads offices and users. The user list is fetched once and cached in PmUserList, so
' toggling the hide-inactive box only redraws from the cache. A confirmed add or edit clears the
' cache, refetches, and runs a silent sync of the user lists. Column widths are read from the ini
' file in Initialize and written back in FormClosing.
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Data
Imports Aldenor.DsClasses
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Types
Imports Aldenor.Windows
Imports Aldenor.Windows.Forms

Public Class VeltaLiaFormUserManagement

#Region " Variables "

    ''' <summary>
    ''' Created in Initialize; until then LoadUsersListView returns at once, so an early
    ''' CheckedChanged event does nothing.
    ''' </summary>
    Private mvarSwtClient As VeltaLiaClientSwt
    ''' <summary>
    ''' Cached server list; Nothing means the next LoadUsersListView fetches it again.
    ''' </summary>
    Private mvarPmUserList As VeltaLiaUserList
    Private mvarCustomerAccountNumber As Integer
    ''' <summary>
    ''' Gates both the sync button and SynchLists itself, including the silent sync after an edit.
    ''' </summary>
    Private mvarEnableSyncLists As Boolean
    Private mvarOffices As VeltaLiaOfficeList

#End Region

#Region " Properties "

    Public Property Offices As VeltaLiaOfficeList
        Get
            Return mvarOffices
        End Get
        Set(value As VeltaLiaOfficeList)
            mvarOffices = value
        End Set
    End Property

    Private Property SwtClient As VeltaLiaClientSwt
        Get
            Return mvarSwtClient
        End Get
        Set(ByVal value As VeltaLiaClientSwt)
            mvarSwtClient = value
        End Set
    End Property

    Private Property PmUserList As VeltaLiaUserList
        Get
            Return mvarPmUserList
        End Get
        Set(ByVal value As VeltaLiaUserList)
            mvarPmUserList = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the node back from the first selected item's Tag, or returns Nothing when no item is
    ''' selected, which keeps the edit button disabled.
    ''' </summary>
    Protected ReadOnly Property SelectedUser As VeltaLiaUserNode
        Get
            If lvUsers.SelectedItems.Count > 0 Then
                Dim lvi As ListViewItem = lvUsers.SelectedItems(0)
                Return CType(lvi.Tag, VeltaLiaUserNode)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Property CustomerAccountNumber As Integer
        Get
            Return mvarCustomerAccountNumber
        End Get
        Set(ByVal value As Integer)
            mvarCustomerAccountNumber = value
        End Set
    End Property

    Public Property EnableSyncLists As Boolean
        Get
            Return mvarEnableSyncLists
        End Get
        Set(ByVal value As Boolean)
            mvarEnableSyncLists = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Offices must be loaded before the users, because LoadUsersListView looks up office names for
    ''' the Office column.
    ''' </summary>
    Public Sub Initialize _
    ( _
        ByVal intCustomerAccountNumber As Integer, _
        ByVal boolEnableSyncLists As Boolean _
    )

        CustomerAccountNumber = intCustomerAccountNumber
        EnableSyncLists = boolEnableSyncLists

        'Set form icon
        If Not VeltaLiaGlobals.Current.StudioForm Is Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        'Create new SWT client object
        SwtClient = New VeltaLiaClientSwt

        'Show/hide buttons
        btnSynchLists.Enabled = VeltaLiaGlobals.Current.NetworkAvailable AndAlso Me.EnableSyncLists

        'If we are showing the user management app, hide some buttons
        If VeltaLiaGlobals.Current.IsUserManagementApp Then
            ' Only the buttons are hidden here; SynchLists still runs after each edit if
            ' EnableSyncLists is True.
            btnViewLicenses.Visible = False
            btnSynchLists.Visible = False
            Me.Text = "Sign Me In/Out User Management"
        End If

        'Setup image list for user list view
        Dim il As New ImageList
        il.Images.Add("User", My.Resources.Icons.User)
        il.Images.Add("UserInactive", My.Resources.Icons.UserInactive)
        lvUsers.SmallImageList = il

        'Setup columns in Users list view
        lvUsers.Columns.Add(New Windows.Forms.SwColumnHeader("Last Name", SwListViewItemComparer.ListViewItemDataTypes.SwListViewItemTypeString, HorizontalAlignment.Left))
        lvUsers.Columns.Add(New Windows.Forms.SwColumnHeader("First Name", SwListViewItemComparer.ListViewItemDataTypes.SwListViewItemTypeString, HorizontalAlignment.Left))
        lvUsers.Columns.Add(New Windows.Forms.SwColumnHeader("Email", SwListViewItemComparer.ListViewItemDataTypes.SwListViewItemTypeString, HorizontalAlignment.Left))
        ' Column order here must match the order of subitems added in LoadUsersListView, including
        ' this conditional Office column.
        If VeltaLiaGlobals.Current.IsUserManagementApp Then lvUsers.Columns.Add(New Windows.Forms.SwColumnHeader("Office", SwListViewItemComparer.ListViewItemDataTypes.SwListViewItemTypeString, HorizontalAlignment.Left))
        lvUsers.Columns.Add(New Windows.Forms.SwColumnHeader("Extension", SwListViewItemComparer.ListViewItemDataTypes.SwListViewItemTypeString, HorizontalAlignment.Center))
        lvUsers.Columns.Add(New Windows.Forms.SwColumnHeader("Active", SwListViewItemComparer.ListViewItemDataTypes.SwListViewItemTypeString, HorizontalAlignment.Center))
        lvUsers.Columns.Add(New Windows.Forms.SwColumnHeader("Account Manager", SwListViewItemComparer.ListViewItemDataTypes.SwListViewItemTypeString, HorizontalAlignment.Center))
        ' The two admin columns appear only outside the user management app, mirroring the two
        ' admin subitems added per row.
        If Not VeltaLiaGlobals.Current.IsUserManagementApp Then
            lvUsers.Columns.Add(New Windows.Forms.SwColumnHeader("IT Admin", SwListViewItemComparer.ListViewItemDataTypes.SwListViewItemTypeString, HorizontalAlignment.Center))
            lvUsers.Columns.Add(New Windows.Forms.SwColumnHeader("Permissions Admin", SwListViewItemComparer.ListViewItemDataTypes.SwListViewItemTypeString, HorizontalAlignment.Center))
        End If


        'Load column widths from settings file
        Windows.Forms.SwListView.LoadColumnWidthsFromIniFile(Me, lvUsers, VeltaLiaGlobals.Current.IniFile, 100)

        'Load Offices
        LoadOffices()

        'Load Users ListView
        LoadUsersListView()

        'Enable Buttons
        EnableButtons()

    End Sub

    Private Sub VeltaLiaFormUserManagement_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Save column widths to settings file
        Windows.Forms.SwListView.SaveColumnWidthsToIniFile(Me, lvUsers, VeltaLiaGlobals.Current.IniFile)
    End Sub

    ''' <summary>
    ''' Supplies the office list for the Office column and for the edit dialogs.
    ''' </summary>
    Private Sub LoadOffices()
        Me.Offices = SwtClient.GetOffices(CustomerAccountNumber, "")
    End Sub

    ''' <summary>
    ''' Clears and rebuilds every row; a server call happens only when PmUserList is Nothing.
    ''' </summary>
    Private Sub LoadUsersListView()

        If SwtClient Is Nothing Then Exit Sub

        'Clear listview
        lvUsers.Items.Clear()

        'Get user list
        Dim w As String = String.Empty
        ' w receives the error text; when the cache is already set, w stays empty. On an error the
        ' list view stays empty and the message is shown.
        If Me.PmUserList Is Nothing Then Me.PmUserList = SwtClient.GetUsers(CustomerAccountNumber, w)
        If w <> String.Empty Then
            VeltaLiaMessageBox.ShowError(w)
            Exit Sub
        End If

        'Add users to list view
        For Each u As VeltaLiaUserNode In Me.PmUserList
            ' With the box checked, an inactive user gets no row at all, so it cannot be selected
            ' or edited until the box is cleared.
            If chkHideInactiveUsers.Checked And Not u.IsActive.Value Then Continue For
            Dim lvi As New ListViewItem _
            ( _
                u.LastName.Value, _
                "User" _
            )
            ' Inactive users who are shown get the gray icon registered in Initialize.
            If Not u.IsActive.Value Then lvi.ImageKey = "UserInactive"
            lvi.SubItems.Add(u.FirstName.Value)
            lvi.SubItems.Add(u.EmailAddress.Value)
            If VeltaLiaGlobals.Current.IsUserManagementApp AndAlso Not Offices Is Nothing Then lvi.SubItems.Add(Offices.FindOfficeNameById(u.CustomerOfficeId.Value))
            lvi.SubItems.Add(u.Extension.Value)
            ' Flags show as "X" or an empty string, so these columns sort as strings and active
            ' users group together.
            lvi.SubItems.Add(SwString.IIf(u.IsActive.Value, "X", ""))
            lvi.SubItems.Add(SwString.IIf(u.IsAccountManager.Value, "X", ""))
            If Not VeltaLiaGlobals.Current.IsUserManagementApp Then
                lvi.SubItems.Add(SwString.IIf(u.IsITAdmin.Value, "X", ""))
                lvi.SubItems.Add(SwString.IIf(u.IsPermissionsAdmin.Value, "X", ""))
            End If
            ' SelectedUser reads the node back from Tag, so every item must carry its
            ' VeltaLiaUserNode.
            lvi.Tag = u
            lvUsers.Items.Add(lvi)
        Next

        'Sort List
        lvUsers.SortByColumn(0)

    End Sub

    ''' <summary>
    ''' Called after loading and on each selection change; Edit is enabled only while a row is
    ''' selected.
    ''' </summary>
    Private Sub EnableButtons()
        btnEditUser.Enabled = Not SelectedUser Is Nothing
    End Sub

    Private Sub dgvUsers_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        EnableButtons()
    End Sub

    Private Sub dgvUsers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        EditUser()
    End Sub

    Private Sub btnEditUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditUser.Click
        EditUser()
    End Sub

    Private Sub btnAddUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUser.Click
        AddUser()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Hide does not raise FormClosing, so column widths are saved only when the form is really
        ' closed.
        Me.Hide()
    End Sub

    Private Sub AddUser()

        Dim frmUserEdit As New VeltaLiaFormUserEdit
        frmUserEdit.Initialize(CustomerAccountNumber, SwtClient, Offices)
        ' Only an OK result reloads; cancelling leaves the cached list and view untouched.
        If frmUserEdit.ShowDialog = System.Windows.Forms.DialogResult.OK Then ReloadList()

    End Sub

    Private Sub EditUser()

        'Get selected row
        Dim u As VeltaLiaUserNode = SelectedUser
        If u Is Nothing Then Exit Sub

        'Show user edit form
        Dim frmUserEdit As New VeltaLiaFormUserEdit
        frmUserEdit.Initialize(CustomerAccountNumber, u, SwtClient, Offices)
        If frmUserEdit.ShowDialog = System.Windows.Forms.DialogResult.OK Then ReloadList()

    End Sub

    ''' <summary>
    ''' Clearing the cache forces LoadUsersListView to fetch fresh data, and SynchLists then uses
    ''' that fresh list without a success message.
    ''' </summary>
    Private Sub ReloadList()
        Me.PmUserList = Nothing
        LoadUsersListView()
        SynchLists(False)
    End Sub

    Private Sub lvUsers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvUsers.SelectedIndexChanged
        EnableButtons()
    End Sub

    Private Sub lvUsers_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvUsers.DoubleClick
        EditUser()
    End Sub

    Private Sub btnSynchLists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSynchLists.Click
        SynchLists(True)
    End Sub

    ''' <summary>
    ''' Each step runs only while strError is still empty, and the first error is shown with a
    ''' prefix. For example, if SynchUserLists returns an error, GetUserList and SaveList are never
    ''' called.
    ''' </summary>
    Private Sub SynchLists(ByVal boolShowSuccessMessage As Boolean)

        'Return if network not available, or sycnh lists disabled
        If Not VeltaLiaGlobals.Current.NetworkAvailable OrElse Not EnableSyncLists Then Exit Sub

        ' The wait cursor covers only the sync call, not the later fetch and save.
        SwForm.HourglassOn(Me)
        Dim strError As String = VeltaLiaUserManager.SynchUserLists(PmUserList)
        SwForm.HourglassOff(Me)
        If strError = String.Empty Then
            Dim qtDbUserList As VeltaLiaUserList = VeltaLiaUserManager.GetUserList(strError)
            If strError = String.Empty Then
                ' The global list is replaced before SaveList runs, so it changes even if the save
                ' then fails.
                VeltaLiaGlobals.Current.UserList = qtDbUserList
                strError = VeltaLiaGlobals.Current.UserList.SaveList()
            End If
        End If
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to perform User List synchronization: " & strError)
        ElseIf boolShowSuccessMessage Then
            VeltaLiaMessageBox.ShowMessage("Users Lists synchronized successfully.")
        End If


    End Sub

    Private Sub btnViewLicenses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLicenses.Click

        ' Modal license view for the same account; it has no effect on the user list here.
        Dim frm As New VeltaLiaFormLicenseAccounts
        frm.Initialize(CustomerAccountNumber, False)
        frm.ShowDialog()

    End Sub

#End Region

    ''' <summary>
    ''' Redraws from the cached list with the new filter and makes no server call unless the cache
    ''' is Nothing.
    ''' </summary>
    Private Sub chkHideInactiveUsers_CheckedChanged(sender As Object, e As EventArgs) Handles chkHideInactiveUsers.CheckedChanged
        LoadUsersListView()
    End Sub
End Class
