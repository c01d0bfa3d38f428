' Lists a customer's license accounts fetched through the SwtClient and lets the user edit one or
' create several at once. Initialize must be called first: it stores the customer number and the
' add permission, shows or hides the new-accounts group, and fills the list through
' PopulateListView. Each list row carries its account object in Tag, which SelectedAccount reads
' back for the double-click editor. After a successful update or creation the list is refilled
' from the server. Errors travel as strings, and an empty string is treated as success.
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Types

Public Class VeltaLiaFormLicenseAccounts

    Private mvarCustomerAccountNumber As Integer
    ''' <summary>
    ''' Created with the form; the SwtClient property can swap it before Initialize runs.
    ''' </summary>
    Private mvarSwtClient As New SwtServer.VeltaLiaClientSwt

    ''' <summary>
    ''' Decides both whether the create group is visible and whether the Sw or User comments column
    ''' is shown and edited.
    ''' </summary>
    Private mvarCanAddAccounts As Boolean

#Region " Properties "

    Public Property CanAddAccounts() As Boolean
        Get
            Return mvarCanAddAccounts
        End Get
        Set(ByVal value As Boolean)
            mvarCanAddAccounts = value
        End Set
    End Property

    Public Property CustomerAccountNumber() As Integer
        Get
            Return mvarCustomerAccountNumber
        End Get
        Set(ByVal value As Integer)
            mvarCustomerAccountNumber = value
        End Set
    End Property

    Public Property SwtClient() As SwtServer.VeltaLiaClientSwt
        Get
            Return mvarSwtClient
        End Get
        Set(ByVal value As SwtServer.VeltaLiaClientSwt)
            mvarSwtClient = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Returns the error text from PopulateListView, so an empty result means the list loaded.
    ''' </summary>
    Public Function Initialize(ByVal intCustomerAccountNumber As Integer, ByVal boolCanAddAccounts As Boolean) As String
        Dim strError As String = String.Empty

        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then
            Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        End If

        grpNewAccounts.Visible = boolCanAddAccounts

        ' Must be set before PopulateListView, because the comments column header depends on it.
        CanAddAccounts = boolCanAddAccounts
        CustomerAccountNumber = intCustomerAccountNumber


        strError = PopulateListView()

        Return strError
    End Function

    Public Function PopulateListView() As String
        Dim clients As UI.Clapton.VeltaLiaClaptonAccountList
        Dim users As VeltaLiaUserList
        Dim strError As String = String.Empty
        Dim imgList As System.Windows.Forms.ImageList

        ' Columns and the image list are built only on the first fill, so the comments header
        ' chosen then stays even if CanAddAccounts later changes.
        If lvLicenseAccounts.Columns.Count = 0 Then
            lvLicenseAccounts.Columns.Add("License Acct #", 100, HorizontalAlignment.Center)
            lvLicenseAccounts.Columns.Add("Active", 100, HorizontalAlignment.Center)
            lvLicenseAccounts.Columns.Add("User Name", 100, HorizontalAlignment.Center)
            lvLicenseAccounts.Columns.Add("Machine Name", 100, HorizontalAlignment.Center)
            lvLicenseAccounts.Columns.Add("Machine Code", 100, HorizontalAlignment.Center)
            lvLicenseAccounts.Columns.Add("Passcode", 100, HorizontalAlignment.Center)
            lvLicenseAccounts.Columns.Add("Next Expires", 100, HorizontalAlignment.Center)
            If CanAddAccounts Then
                lvLicenseAccounts.Columns.Add("Sw Comments", 100, HorizontalAlignment.Left)
            Else
                lvLicenseAccounts.Columns.Add("User Comments", 100, HorizontalAlignment.Left)
            End If

            imgList = New ImageList
            lvLicenseAccounts.SmallImageList = imgList

            imgList.Images.Add("0", My.Resources.Icons.TaskOpen)
        End If


        ' A Nothing result stops the fill and returns strError, leaving the previous rows
        ' untouched because Items.Clear comes later.
        clients = SwtClient.GetPmLicenseAccounts(CustomerAccountNumber, strError)
        If clients Is Nothing Then
            Return strError
        End If


        users = SwtClient.GetUsers(CustomerAccountNumber, strError)
        If users Is Nothing Then
            Return strError
        End If


        Dim client As UI.Clapton.VeltaLiaClaptonAccount
        Dim row As ListViewItem
        Dim user As VeltaLiaUserNode

        lvLicenseAccounts.Items.Clear()
        For Each client In clients
            row = New ListViewItem
            ' An account whose registered user is not in the user list gets a blank User Name
            ' cell.
            user = users.FindByCustomerUserNumber(client.RegisteredUserNumber)

            row.Text = client.LicenseAccountNumber.ToString
            row.SubItems.Add(SwString.IIf(client.LicenseIsActive, "X", ""))
            If user IsNot Nothing Then
                row.SubItems.Add(user.GetDisplayName)
            Else
                row.SubItems.Add("")
            End If
            row.SubItems.Add(client.MachineName)
            row.SubItems.Add(client.MachineCode)
            row.SubItems.Add(client.Passcode)
            ' The date shows only for active accounts with no passcode; an active account with any
            ' passcode, or an inactive one, gets a blank cell.
            If client.LicenseIsActive AndAlso client.Passcode = String.Empty Then
                row.SubItems.Add(client.NextExpirationDate.ToString("MM/dd/yyyy"))
            Else
                row.SubItems.Add(String.Empty)
            End If
            If CanAddAccounts Then
                ' The comment is cut at the first vbCrLf by StrLeftBeforeString, with the full
                ' comment passed as its third argument.
                row.SubItems.Add(SwString.StrLeftBeforeString(client.SwComments, vbCrLf, client.SwComments))
            Else
                row.SubItems.Add(SwString.StrLeftBeforeString(client.UserComments, vbCrLf, client.UserComments))
            End If

            ' SelectedAccount casts this Tag back to the account.
            row.Tag = client
            row.ImageKey = "0"
            lvLicenseAccounts.Items.Add(row)
        Next

        If lvLicenseAccounts.Items.Count > 0 Then
            lvLicenseAccounts.Items(0).Selected = True
        End If

        lvLicenseAccounts.AutoResizeColumns(CType(3, ColumnHeaderAutoResizeStyle))

        Return strError
    End Function

    ''' <summary>
    ''' Returns Nothing when no row is selected; otherwise the account stored in the first selected
    ''' row's Tag.
    ''' </summary>
    Private Function SelectedAccount() As UI.Clapton.VeltaLiaClaptonAccount

        If lvLicenseAccounts.SelectedItems.Count = 0 Then Return Nothing

        Dim row As ListViewItem = lvLicenseAccounts.SelectedItems(0)
        Return CType(row.Tag, UI.Clapton.VeltaLiaClaptonAccount)

    End Function

    Private Sub lvLicenseAccounts_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvLicenseAccounts.DoubleClick
        Dim strError As String = String.Empty

        Dim frm As New UI.Clapton.VeltaLiaFormLicenseAccount
        Dim client As UI.Clapton.VeltaLiaClaptonAccount

        client = SelectedAccount()

        frm.Initialize(client, CanAddAccounts)
        ' Cancel returns before anything is sent to the server.
        If frm.ShowDialog = Global.System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        strError = SwtClient.UpdatePmLicenseAccount(client)
        If strError = String.Empty Then
            PopulateListView()
            VeltaLiaMessageBox.ShowMessage("License Account Updated")
        End If


        VeltaLiaMessageBox.ShowError(strError)
    End Sub

    Private Sub btnCreateNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateNew.Click

        Dim strError As String = String.Empty
        Dim intAccountsCreated As Integer = 0

        Dim frm As New UI.Clapton.VeltaLiaFormLicenseAccount
        Dim client As UI.Clapton.VeltaLiaClaptonAccount

        frm.Initialize(Nothing, CanAddAccounts)
        If frm.ShowDialog = Global.System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' The count comes from the numeric up-down and is converted to Int32.
        intAccountsCreated = Convert.ToInt32(nudCreateNAccounts.Value)
        client = frm.ClaptonAccount

        client.CustomerAccountNumber = CustomerAccountNumber

        ' The same account object is sent on every pass, given a fresh random passcode each time.
        ' The loop stops at the first error, so accounts already created stay on the server. For
        ' example, if 3 are requested and the second call fails, one account exists, the list is
        ' not refreshed, and the error is shown.
        For i As Integer = 1 To intAccountsCreated
            client.Passcode = UI.Clapton.VeltaLiaClaptonAccount.GetRandomPasscode

            strError = SwtClient.CreatePmLicenseAccount(client)
            If strError <> String.Empty Then
                Exit For
            End If
        Next

        If strError = String.Empty Then
            PopulateListView()
            ' intAccountsCreated holds the requested count, which matches what was created only
            ' because this runs when no call failed.
            VeltaLiaMessageBox.ShowMessage(SwString.StrPlural("License Account", intAccountsCreated, "s") & " Created.")
        End If


        VeltaLiaMessageBox.ShowError(strError)
    End Sub
End Class
