''' <summary>
''' Cache To Pz Database: copies the parts database's schema tables and the tables Pz_Schema_Tables
''' lists (on VeltaLiaPzMgr.PzConnection) into the database file the tool is given, each table dropped,
''' made again from the source's columns and filled with its rows.
''' </summary>
Public Class VeltaLiaFormPzMgrCacheToPzMdb
    Inherits VeltaLiaFormPzMgrTool

    Private Shared ReadOnly SCHEMA_TABLES() As String = {"Pz_Schema_Tables", "Pz_Schema_ClassIndex", "Pz_Schema_PropertyIndex", "Pz_Schema_PropertyValues", "Pz_Schema_ImportSources"}
    Private WithEvents txtOutput As New TextBox
    Private WithEvents btnCache As New Button

    Public Sub New()
        Me.Text = "Cache To Pz Database"
        txtOutput.Multiline = True
        txtOutput.ReadOnly = True
        txtOutput.ScrollBars = ScrollBars.Vertical
        txtOutput.SetBounds(12, 12, 600, 385)
        txtOutput.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        btnCache.Text = "Cache"
        btnCache.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnCache.SetBounds(12, 410, 75, 23)
        Me.Controls.AddRange(New Control() {txtOutput, btnCache})
    End Sub

    Public ReadOnly Property Output As String
        Get
            Return txtOutput.Text
        End Get
    End Property

    Private Shared Function SqlType(dc As DataColumn) As String
        Select Case Type.GetTypeCode(dc.DataType)
            Case TypeCode.Boolean : Return "BIT"
            Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.UInt16, TypeCode.UInt32 : Return "INTEGER"
            Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal : Return "DOUBLE"
            Case TypeCode.DateTime : Return "DATETIME"
            Case Else : Return "VARCHAR(255)"
        End Select
    End Function

    ''' <summary>Copies the tables in turn and stops at the first error, which it returns.</summary>
    Public Function CacheTables() As String
        Dim strError As String = String.Empty
        Dim connPz As Aldenor.Data.SwDbConnection = VeltaLiaPzMgr.PzConnection()
        txtOutput.Clear()
        Dim listTables As New List(Of String)(SCHEMA_TABLES)
        Dim dtTables As DataTable = connPz.ExecuteDataTable("SELECT TableName FROM Pz_Schema_Tables ORDER BY DisplayOrder", "Pz_Schema_Tables", strError)
        If dtTables Is Nothing Then Return strError
        For Each dr As DataRow In dtTables.Rows
            If Not listTables.Contains(dr("TableName").ToString) Then listTables.Add(dr("TableName").ToString)
        Next
        For Each strTable As String In listTables
            Dim dt As DataTable = connPz.ExecuteDataTable("SELECT * FROM [" & strTable & "]", strTable, strError)
            If dt Is Nothing Then Exit For
            ' A table not yet in the destination cannot be dropped; that error is not one.
            Dim strDropError As String = String.Empty
            Connection.ExecuteNonQuery("DROP TABLE [" & strTable & "]", strDropError)
            Connection.ExecuteNonQuery("CREATE TABLE [" & strTable & "] (" & String.Join(", ", dt.Columns.Cast(Of DataColumn).Select(Function(dc) "[" & dc.ColumnName & "] " & SqlType(dc))) & ")", strError)
            If strError <> String.Empty Then Exit For
            strError = Aldenor.Data.SwSqlBulkCopy.PerformBulkCopy(dt, Connection, strTable)
            If strError <> String.Empty Then Exit For
            txtOutput.AppendText(strTable & ": " & dt.Rows.Count.ToString & " rows" & vbCrLf)
        Next
        txtOutput.AppendText(If(strError = String.Empty, "Done", "ERROR: " & strError) & vbCrLf)
        Return strError
    End Function

    Private Sub btnCache_Click(sender As Object, e As EventArgs) Handles btnCache.Click
        Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(CacheTables())
    End Sub
End Class
