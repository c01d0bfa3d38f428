''' <summary>
''' Validate Schema: checks that each table of the parts database schema (Pz_Schema_Tables on
''' VeltaLiaPzMgr.PzConnection) answers on the connection the tool is given, with its primary key column.
''' </summary>
Public Class VeltaLiaFormPzMgrValveParts
    Inherits VeltaLiaFormPzMgrTool

    Private WithEvents dgvResults As New DataGridView
    Private WithEvents btnValidate As New Button

    Public Sub New()
        Me.Text = "Validate Schema"
        dgvResults.SetBounds(12, 12, 600, 385)
        dgvResults.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgvResults.ReadOnly = True
        dgvResults.AllowUserToAddRows = False
        btnValidate.Text = "Validate"
        btnValidate.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnValidate.SetBounds(12, 410, 75, 23)
        Me.Controls.AddRange(New Control() {dgvResults, btnValidate})
    End Sub

    Public ReadOnly Property Results As DataTable
        Get
            Return TryCast(dgvResults.DataSource, DataTable)
        End Get
    End Property

    ''' <summary>One row per schema table: its name, primary key and what is wrong (empty when valid).</summary>
    Public Function Validate() As String
        Dim strError As String = String.Empty
        Dim connPz As Aldenor.Data.SwDbConnection = VeltaLiaPzMgr.PzConnection()
        ' The table names and keys come from the parts database, while each table is checked on
        ' Connection, the connection this tool was given.
        Dim dtTables As DataTable = connPz.ExecuteDataTable("SELECT TableName, PrimaryKey FROM Pz_Schema_Tables ORDER BY DisplayOrder", "Pz_Schema_Tables", strError)
        If dtTables Is Nothing Then Return strError
        ' Problem is added to the in-memory result only; nothing is written back.
        dtTables.Columns.Add("Problem", GetType(String))
        For Each dr As DataRow In dtTables.Rows
            Dim strTableError As String = String.Empty
            ' WHERE 1 = 0 returns no rows but still returns the columns, which is enough to check
            ' the key; each table's error is kept apart from strError, so one missing table does
            ' not end the run.
            Dim dt As DataTable = Connection.ExecuteDataTable("SELECT * FROM [" & dr("TableName").ToString & "] WHERE 1 = 0", dr("TableName").ToString, strTableError)
            If dt Is Nothing Then
                dr("Problem") = "Table not found: " & strTableError
            ElseIf Not dt.Columns.Contains(dr("PrimaryKey").ToString) Then
                dr("Problem") = "Primary key column " & dr("PrimaryKey").ToString & " not found"
            Else
                ' Empty means valid, which the title count below relies on.
                dr("Problem") = String.Empty
            End If
        Next
        dgvResults.DataSource = dtTables
        ' For example, 2 failing tables out of 14 listed give "Validate Schema - 2 of 14 tables
        ' with problems".
        Me.Text = "Validate Schema - " & dtTables.Select("Problem <> ''").Length.ToString & " of " & dtTables.Rows.Count.ToString & " tables with problems"
        ' Only an error reading Pz_Schema_Tables is returned; problems with single tables are
        ' shown in the grid.
        Return strError
    End Function

    Private Sub btnValidate_Click(sender As Object, e As EventArgs) Handles btnValidate.Click
        Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(Validate())
    End Sub

    ''' <summary>
    ''' Validation runs as soon as the window is shown, and again on each Validate click.
    ''' </summary>
    Private Sub Me_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(Validate())
    End Sub
End Class
