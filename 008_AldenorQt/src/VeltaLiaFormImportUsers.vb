' Reads user rows from the "Users" sheet of a chosen spreadsheet file, shows them in a read-only
' grid with bad cells highlighted, and sends each row to the server as a new user of one customer
' account. Initialize stores the account number and fetches the office list, which both validation
' and import consult. Picking a file runs LoadUsers, which binds the grid and sets UserDataTable
' only when every required column is present. Binding triggers row validation, which enables the
' import button only if no row fails. ImportUsers then adds each row in turn and lets the user
' stop after any failed add.
Imports Aldenor.Qt.SwtServer
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Qt.UI.Application

Public Class VeltaLiaFormImportUsers

    Private mvarUserDataTable As DataTable
    Private mvarCustomerAccountNumber As Integer
    ''' <summary>
    ''' When this is Nothing or empty, the office check in validation and the office id lookup in
    ''' import are both skipped.
    ''' </summary>
    Private mvarOffices As VeltaLiaOfficeList

    Public Property Offices() As VeltaLiaOfficeList
        Get
            Return mvarOffices
        End Get
        Set(ByVal value As VeltaLiaOfficeList)
            mvarOffices = value
        End Set
    End Property

    Public Property CustomerAccountNumber() As Integer
        Get
            CustomerAccountNumber = mvarCustomerAccountNumber
        End Get
        Set(ByVal Value As Integer)
            mvarCustomerAccountNumber = Value
        End Set
    End Property

    Public Property UserDataTable() As DataTable
        Get
            UserDataTable = mvarUserDataTable
        End Get
        Set(ByVal Value As DataTable)
            mvarUserDataTable = Value
        End Set
    End Property

    Public Sub Initialize(ByVal intCustomerAccountNumber As Integer)

        'Customer account number of the desired customer
        CustomerAccountNumber = intCustomerAccountNumber

        'Format the grid for read only viewing
        SwDataGridView.FormatForReadOnlyTable(dgvUsers, True, True)

        'Show the row headers so errors can be displayed
        dgvUsers.RowHeadersVisible = True

        'Set the icon
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then
            Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        End If

        'Load the offices
        Dim client As New VeltaLiaClientSwt
        Dim strError As String = String.Empty

        ' A failure comes back through strError, and the file picker is then disabled so no file
        ' can be loaded.
        Me.Offices = client.GetOffices(intCustomerAccountNumber, strError)

        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to retrieve offices:" & strError)
            fnbImportFile.Enabled = False
        End If

    End Sub

    Private Sub fnbImportFile_FileNameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fnbImportFile.FileNameChanged

        LoadUsers()

    End Sub

    Private Sub LoadUsers()

        ' Clearing both first means a missing file, failed query or missing column leaves no stale
        ' rows, and ImportUsers then exits on its Nothing check.
        dgvUsers.DataSource = Nothing
        UserDataTable = Nothing

        'Check that the file exists
        If SwFile.FileExists(fnbImportFile.FileName) = False Then
            Exit Sub
        End If

        'Get the data
        Dim strSql As String

        ' The bracketed name with a trailing $ selects the worksheet named Users.
        strSql = "SELECT * FROM [Users$]"

        Dim db As New SwDbConnection(fnbImportFile.FileName)
        Dim strError As String = String.Empty
        Dim dt As DataTable = db.ExecuteDataTable(strSql, "Users", strError)

        If dt Is Nothing Then
            VeltaLiaMessageBox.ShowError("Unable to retrieve users:" & strError)
            Exit Sub
        End If

        'Get the columns
        Dim strColumns() As String = {"FirstName", "LastName", "EmailAddress", "Password"}

        For Each strColumn As String In strColumns
            If dt.Columns.Contains(strColumn) = False Then
                VeltaLiaMessageBox.ShowError("The required column '" & strColumn & "' is missing.")
                Exit Sub
            End If
        Next

        ' Binding raises DataBindingComplete, which validates the rows. UserDataTable is set only
        ' after every column check has passed.
        dgvUsers.DataSource = dt

        UserDataTable = dt

    End Sub

    Private Sub dgvUsers_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgvUsers.DataBindingComplete

        Dim blnError As Boolean = False

        For Each row As DataGridViewRow In dgvUsers.Rows

            Dim drv As DataRowView = DirectCast(row.DataBoundItem, DataRowView)

            ' Rows with no bound data row are skipped.
            If drv Is Nothing Then
                Continue For
            End If

            Dim dr As DataRow = drv.Row

            Dim strFirstName As String = SwDataRow.GetStringValue(dr, "FirstName", String.Empty, String.Empty)
            Dim strLastName As String = SwDataRow.GetStringValue(dr, "LastName", String.Empty, String.Empty)
            Dim strEmail As String = SwDataRow.GetStringValue(dr, "EmailAddress", String.Empty, String.Empty)
            Dim strPassword As String = SwDataRow.GetStringValue(dr, "Password", String.Empty, String.Empty)
            Dim strOffice As String = SwDataRow.GetStringValue(dr, "OfficeName", String.Empty, String.Empty)

            Dim blnInvalid As Boolean = False

            'Validate
            If strFirstName = String.Empty Then
                blnInvalid = True
                SetRowError("FirstName", row)
            End If

            If strLastName = String.Empty Then
                blnInvalid = True
                SetRowError("LastName", row)
            End If

            If SwString.ValidateEmail(strEmail) = False Then
                blnInvalid = True
                SetRowError("EmailAddress", row)
            End If

            If VeltaLiaUserNode.ValidPassword(strPassword) = False Then
                blnInvalid = True
                SetRowError("Password", row)
            End If

            'Only verify the office exists if there are records
            If Me.Offices IsNot Nothing AndAlso Me.Offices.Count > 0 Then
                ' For example, with offices loaded, a blank or unlisted office name marks the
                ' OfficeName cell.
                If Me.Offices.HasOffice(strOffice) = False Then
                    blnInvalid = True
                    SetRowError("OfficeName", row)
                End If
            End If

            If blnInvalid = True Then
                blnError = True

                ' The red header marks the row as a whole, while SetRowError colours the
                ' individual failing cells.
                row.HeaderCell.Style.ForeColor = Color.Tomato
                row.HeaderCell.Value = "***"

            End If

        Next

        ' The button is enabled only when no row failed. An empty grid, such as after the rebind
        ' to Nothing at the start of LoadUsers, also enables it, but ImportUsers then exits
        ' because UserDataTable is Nothing.
        btnImportUsers.Enabled = If(blnError = True, False, True)

    End Sub

    Private Sub SetRowError(ByVal strColumnName As String, ByVal row As DataGridViewRow)
        ' The guard is needed because OfficeName may be absent from the file, and looking up a
        ' cell by a missing column name would throw.
        If dgvUsers.Columns.Contains(strColumnName) Then
            row.Cells(strColumnName).Style.BackColor = Color.Tomato
        End If
    End Sub

    Private Sub btnImportUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportUsers.Click
        ImportUsers()
    End Sub

    Private Sub ImportUsers()

        ' Rows are taken from UserDataTable rather than the grid, and they are not validated again
        ' here.
        If Me.UserDataTable Is Nothing Then Exit Sub

        Dim client As New VeltaLiaClientSwt

        For Each userrow As DataRow In Me.UserDataTable.Rows

            Dim res As New VeltaLiaUserNode

            ' The extension and password are set explicitly from their named columns after the
            ' general load.
            res.LoadFromDataRow(userrow)

            res.Extension.Value = SwDataRow.GetStringValue(userrow, "PhoneExtension", String.Empty, String.Empty)
            res.Password.Value = SwDataRow.GetStringValue(userrow, "Password", String.Empty, String.Empty)
            If Offices IsNot Nothing AndAlso Offices.Count > 0 Then
                ' The office id is looked up by name only when offices exist. Otherwise
                ' CustomerOfficeId keeps whatever LoadFromDataRow left.
                res.CustomerOfficeId.Value = Offices.FindOfficeIdByName(SwDataRow.GetStringValue(userrow, "OfficeName", String.Empty, String.Empty))
            End If

            Dim strError As String = String.Empty


            ' A failure shows up only as a non-empty strError, which is declared inside the loop
            ' and so starts empty for each row.
            client.AddUser(CustomerAccountNumber, res, res.Password.Value, strError)

            If strError <> String.Empty Then

                ' Answering No ends the import without the completion message. Yes moves on to the
                ' next row.
                If VeltaLiaMessageBox.ShowConfirmMessage("Unable to add user '" & res.FirstName.Value & "' :" & strError & vbCrLf & vbCrLf & "Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return
                End If

            End If

        Next

        ' This message also appears after the loop when some adds failed but the user chose to
        ' continue.
        SwMessageBox.ShowMessage("Import Completed Successfully")

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
