' Shows customer accounts in a grid filled from a VeltaLiaClientSwt query, with Initialize
' expected to run before the form is shown so the window size, columns and data are ready. Opening
' a row shows a modal VeltaLiaFormCustomerAccount, then reloads the grid and reselects that
' account by number. Button availability follows the grid selection, and the window size is
' restored from and saved to the shared ini file.
Imports System.ComponentModel
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Qt.UI.Application

Namespace UI.Clapton
Public Class VeltaLiaFormCustomerAccounts

    ''' <summary>
    ''' Holds the last non-null table fetched; the grid's DataSource is set to this same table.
    ''' </summary>
    Private mvarDataTable As DataTable
    ''' <summary>
    ''' Set to True only when Initialize loads data with an empty result string.
    ''' </summary>
    Private mvarIsInitialized As Boolean

    Public Property DataTable() As DataTable
        Get
            Return mvarDataTable
        End Get
        Set(ByVal value As DataTable)
            mvarDataTable = value
        End Set
    End Property

    Public Property IsInitialized() As Boolean
        Get
            Return mvarIsInitialized
        End Get
        Set(ByVal value As Boolean)
            mvarIsInitialized = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the error text from PopulateDataGridView, where an empty string means success; only
    ''' then is the icon copied from the studio form, if one exists.
    ''' </summary>
    Public Function Initialize() As String
        SwForm.LoadFormSizeFromIniFile(Me, VeltaLiaGlobals.Current.IniFile)
        ' Must come before binding, or the DataTable's columns would be added to the grid
        ' alongside the designer columns.
        dgvCustomerAccounts.AutoGenerateColumns = False
        Dim result As String
        result = PopulateDataGridView()
        If result <> "" Then

        Else
            Me.IsInitialized = True
            If VeltaLiaGlobals.Current.StudioForm Is Nothing = False Then
                Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Pairs with the size load in Initialize so the next opening restores this size.
    ''' </summary>
    Private Sub frmCustomerAccounts_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile)
    End Sub

    ''' <summary>
    ''' The result string is handed to GetPmCustomerAccounts and returned; a Nothing table leaves
    ''' the previous binding and DataTable untouched.
    ''' </summary>
    Public Function PopulateDataGridView() As String

        Dim result As String = String.Empty

        Dim cSwtClient As New Aldenor.Qt.SwtServer.VeltaLiaClientSwt
        Dim dt As DataTable
        dt = cSwtClient.GetPmCustomerAccounts(result)

        If dt Is Nothing Then

        Else
            Me.DataTable = dt
            Me.dgvCustomerAccounts.DataSource = dt
        End If
        Return result
    End Function

    ''' <summary>
    ''' An account number of 0 skips reselection, so callers pass 0 when no row should be selected
    ''' after reloading.
    ''' </summary>
    Private Function UpdateDataGridView(ByVal intCustomerAccountNumber As Integer) As String
        Dim result As String = PopulateDataGridView()
        If intCustomerAccountNumber <> 0 Then
            SwDataGridView.SelectRow(dgvCustomerAccounts, "CustomerAccountNumber", intCustomerAccountNumber)
        End If
        Return result
    End Function

    Private Sub dgvCustomerAccounts_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvCustomerAccounts.SelectionChanged
        EnableDisableActionButtons()
    End Sub

    ''' <summary>
    ''' Reuses the open handler only while the button is enabled, which EnableDisableActionButtons
    ''' ties to a selected row.
    ''' </summary>
    Private Sub dgvCustomerAccounts_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvCustomerAccounts.DoubleClick
        If btnOpenAccount.Enabled = True Then
            btnOpenAccount_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Open and Delete are enabled together exactly when the grid yields a selected DataRow.
    ''' </summary>
    Private Sub EnableDisableActionButtons()
        Dim drCustomer As DataRow = SwDataGridView.SelectedDataRow(Me.dgvCustomerAccounts)
        If drCustomer Is Nothing = True Then
            Me.btnOpenAccount.Enabled = False
            Me.btnDeleteAccount.Enabled = False
        Else
            Me.btnOpenAccount.Enabled = True
            Me.btnDeleteAccount.Enabled = True
        End If
    End Sub

    Private Sub btnNewAccount_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNewAccount.Click

        System.Windows.Forms.MessageBox.Show("Not Yet Ported from Project Mercury")

    End Sub

    Private Sub btnOpenAccount_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpenAccount.Click

        Dim result As String = String.Empty
        Dim drCustomer As DataRow = SwDataGridView.SelectedDataRow(Me.dgvCustomerAccounts)
        ' The selection can be gone when reached through Enter or a direct call, so the buttons
        ' are resynced instead.
        If drCustomer Is Nothing = True Then
            Me.EnableDisableActionButtons()
        Else
            ' A missing number reads as 0, and UpdateDataGridView then skips reselection.
            Dim intNumber As Integer = SwDataRow.GetIntegerValue(drCustomer, "CustomerAccountNumber", 0, 0)
            Dim strCompanyName As String = SwDataRow.GetStringValue(drCustomer, "CompanyName", "", "")
            Me.Cursor = Cursors.WaitCursor

            Dim frmCustomerAccount As New VeltaLiaFormCustomerAccount()

            ' The Allow Deletes menu state is passed to the detail form. If Initialize fails, that
            ' form is disposed without being shown.
            result = frmCustomerAccount.Initialize(intNumber, strCompanyName, mnuToolsAllowDeletes.Checked)
            If result <> String.Empty Then
                frmCustomerAccount.Dispose()
                Me.Cursor = Cursors.Default

            Else
                Me.Cursor = Cursors.Default
                frmCustomerAccount.ShowDialog()
                frmCustomerAccount.Dispose()
                ' Reloading after the modal closes picks up edits made in the detail form.
                result = Me.UpdateDataGridView(intNumber)
            End If
            ' Called on both paths, including with an empty result after a successful reload.
            VeltaLiaMessageBox.ShowError(result)
        End If

    End Sub

    Private Sub dgvCustomerAccounts_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvCustomerAccounts.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Marking the key handled keeps the grid from moving to the next row before the
            ' account opens.
            e.Handled = True
            Me.btnOpenAccount_Click(Me, Nothing)
        End If
    End Sub

    Private Sub btnDeleteAccount_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteAccount.Click

        System.Windows.Forms.MessageBox.Show("Not Yet Ported from Project Mercury")

    End Sub

    Private Sub mnuToolsFindUser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsFindUser.Click

        System.Windows.Forms.MessageBox.Show("Not Yet Ported from Project Mercury")

    End Sub

    Private Sub mnuToolsAllowDeletes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsAllowDeletes.Click
        ' Reads Checked after the click, so the Delete button's visibility follows the menu's
        ' current state.
        If mnuToolsAllowDeletes.Checked = True Then
            btnDeleteAccount.Visible = True
        Else
            btnDeleteAccount.Visible = False
        End If
    End Sub

    Private Sub btnSendEmails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSendEmails.Click

    End Sub
End Class
End Namespace
