''' <summary>
''' The tables of the parts database (those Pz_Schema_Tables lists, on VeltaLiaPzMgr.PzConnection) shown
''' one at a time; in admin mode their rows can be added, changed and deleted, and saved by the table's
''' primary key.
''' </summary>
Public Class VeltaLiaFormPzMgrMain
    Inherits VeltaLiaFormStudioTool

    ''' <summary>
    ''' Set by Initialize; when False the grid is read-only, rows cannot be added or deleted, and
    ''' Save is hidden.
    ''' </summary>
    Private mvarAdminMode As Boolean
    ''' <summary>
    ''' The parts database connection from VeltaLiaPzMgr.PzConnection, set in Initialize; every
    ''' query here uses it, so Initialize must run before SelectTable or SaveChanges.
    ''' </summary>
    Private mvarConnection As Aldenor.Data.SwDbConnection
    ''' <summary>
    ''' Name of the table shown; SaveChanges writes to it and reloads it, and the combo handler
    ''' compares against it to skip reloading the same table.
    ''' </summary>
    Private mvarTableName As String = String.Empty
    Private WithEvents lblTable As New Label
    Private WithEvents cbxTables As New ComboBox
    Private WithEvents lblStatus As New Label
    Private WithEvents dgvRows As New DataGridView
    Private WithEvents btnSave As New Button

    Public Sub New()
        Me.Text = "Parts Database"
        lblTable.Text = "Table:"
        lblTable.SetBounds(12, 15, 40, 16)
        cbxTables.DropDownStyle = ComboBoxStyle.DropDownList
        cbxTables.SetBounds(56, 12, 220, 21)
        lblStatus.SetBounds(290, 15, 320, 16)
        dgvRows.SetBounds(12, 40, 600, 360)
        dgvRows.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        btnSave.Text = "Save"
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSave.SetBounds(459, 410, 75, 23)
        Me.Controls.AddRange(New Control() {lblTable, cbxTables, lblStatus, dgvRows, btnSave})
    End Sub

    Public ReadOnly Property Rows As DataTable
        Get
            ' Nothing when the grid is unbound or the last load failed, since SelectTable then
            ' binds Nothing.
            Return TryCast(dgvRows.DataSource, DataTable)
        End Get
    End Property

    ''' <summary>
    ''' Fills the table list from Pz_Schema_Tables in DisplayOrder and shows the first table;
    ''' returns the first error met, including an error loading that first table.
    ''' </summary>
    Public Overloads Function Initialize(boolAdminMode As Boolean) As String
        mvarAdminMode = boolAdminMode
        mvarConnection = VeltaLiaPzMgr.PzConnection()
        Me.Text = If(boolAdminMode, "Parts Database (Admin) - ", "Parts Database - ") & mvarConnection.Database
        dgvRows.ReadOnly = Not boolAdminMode
        dgvRows.AllowUserToAddRows = boolAdminMode
        dgvRows.AllowUserToDeleteRows = boolAdminMode
        btnSave.Visible = boolAdminMode

        ' Runs before the list query, which reads Pz_Schema_Tables; SaveChanges later asks
        ' Pz_Schema_Tables for primary keys as well.
        Dim strError As String = Pz.VeltaLiaPzDataTables.Initialize(mvarConnection, Pz.VeltaLiaPzDataTables.InitializeFlags.Schema, True)
        If strError <> String.Empty Then Return strError
        Dim dtTables As DataTable = mvarConnection.ExecuteDataTable("SELECT TableName FROM Pz_Schema_Tables ORDER BY DisplayOrder", "Pz_Schema_Tables", strError)
        If dtTables Is Nothing Then Return strError
        For Each dr As DataRow In dtTables.Rows
            cbxTables.Items.Add(dr("TableName").ToString)
        Next
        ' An empty Pz_Schema_Tables leaves the grid unbound and returns no error.
        If cbxTables.Items.Count > 0 Then strError = SelectTable(cbxTables.Items(0).ToString)
        Return strError
    End Function

    Public Sub OnFormShown()
    End Sub

    Private Sub cbxTables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTables.SelectedIndexChanged
        ' SelectTable sets the combo text itself; this comparison stops that change from loading
        ' the same table a second time.
        If cbxTables.Text <> mvarTableName Then SelectTable(cbxTables.Text)
    End Sub

    ''' <summary>Shows the rows of the table; returns the error text.</summary>
    Public Function SelectTable(strTableName As String) As String
        Dim strError As String = String.Empty
        ' Stored before the combo text is set, so the SelectedIndexChanged this causes sees the
        ' same name and returns without reloading.
        mvarTableName = strTableName
        If cbxTables.Text <> strTableName Then cbxTables.Text = strTableName
        Dim dt As DataTable = mvarConnection.ExecuteDataTable("SELECT * FROM [" & strTableName & "]", strTableName, strError)
        ' On a failed query dt is Nothing, so the grid is cleared and the status label shows the
        ' error instead of a row count.
        dgvRows.DataSource = dt
        lblStatus.Text = If(dt Is Nothing, strError, dt.Rows.Count.ToString & " rows")
        Return strError
    End Function

    ''' <summary>Writes the added, changed and deleted rows of the table shown; returns the error text.</summary>
    Public Function SaveChanges() As String
        Dim dt As DataTable = Rows
        ' With no table shown there is nothing to save, which is not an error.
        If dt Is Nothing Then Return String.Empty
        ' Commits the cell being edited so that its row's RowState is counted below.
        dgvRows.EndEdit()
        ' Rows are matched in the database by this single key column; Modified and Deleted rows
        ' use its original value, so a row whose key was changed still finds its stored row.
        Dim strKey As String = Pz.VeltaLiaPzDataTables.Pz_Schema_Tables.GetPrimaryKey(mvarTableName)
        Dim strError As String = String.Empty
        For Each dr As DataRow In dt.Rows
            Dim listColumns As New List(Of String)
            Dim listValues As New List(Of Object)
            Select Case dr.RowState
                Case DataRowState.Added
                    For Each dc As DataColumn In dt.Columns
                        ' Null columns are left out of the INSERT, so the database treats them as
                        ' it would any omitted column.
                        If dr.IsNull(dc) Then Continue For
                        listColumns.Add("[" & dc.ColumnName & "]")
                        listValues.Add(dr(dc))
                    Next
                    ' One ? per listed column, filled by position from listValues; for example,
                    ' non-null columns A and C give INSERT INTO [T] ([A], [C]) VALUES (?, ?).
                    strError = VeltaLiaStudioSql.ExecuteNonQuery(mvarConnection, "INSERT INTO [" & mvarTableName & "] (" & String.Join(", ", listColumns) & ") VALUES (" & String.Join(", ", listColumns.Select(Function(s) "?")) & ")", listValues.ToArray)
                Case DataRowState.Modified
                    ' Every column is written, the key and null values included.
                    For Each dc As DataColumn In dt.Columns
                        listColumns.Add("[" & dc.ColumnName & "] = ?")
                        listValues.Add(dr(dc))
                    Next
                    ' The WHERE value comes last, after the SET values: columns A and B with key A
                    ' give SET [A] = ?, [B] = ? WHERE [A] = ? with (new A, new B, original A).
                    listValues.Add(dr(strKey, DataRowVersion.Original))
                    strError = VeltaLiaStudioSql.ExecuteNonQuery(mvarConnection, "UPDATE [" & mvarTableName & "] SET " & String.Join(", ", listColumns) & " WHERE [" & strKey & "] = ?", listValues.ToArray)
                Case DataRowState.Deleted
                    strError = VeltaLiaStudioSql.ExecuteNonQuery(mvarConnection, "DELETE FROM [" & mvarTableName & "] WHERE [" & strKey & "] = ?", dr(strKey, DataRowVersion.Original))
            End Select
            ' Stops at the first failing row; rows written before it stay written, and the grid
            ' keeps its pending changes.
            If strError <> String.Empty Then Return strError
        Next
        ' Reloading replaces the table, so every row state starts again as unchanged.
        Return SelectTable(mvarTableName)
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(SaveChanges())
    End Sub
End Class
