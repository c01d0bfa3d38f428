''' <summary>
''' A form that shows one station node's local log table: LoadLocalData fills the header boxes,
''' reads every row newest first and binds the result to the grid, returning an empty string on
''' success or the error message.
''' </summary>
Public Class frmLogView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Function LoadLocalData(ByVal snode As StationNode, ByVal conn As Data.SwDbConnection) As String
        ' These early returns leave every control unchanged.
        If snode Is Nothing Then Return "Station node is not specified"
        If conn Is Nothing Then Return "Database connection is not specified"
        Dim sqlcmd As Data.SwDbCommand
        Dim dt As DataTable
        Dim tableName As String

        Dim msg As String
        txtSwid.Text = snode.FullPathSwid("")
        txtLocalTable.Text = snode.TableNameLocal
        Me.Text = "Log Data for " & snode.NodeName
        ' Open reports failure through msg; a non-empty msg skips the query and leaves the grid as
        ' it was.
        sqlcmd = conn.Open(msg)
        If Not msg = "" Then
        Else
            ' The chosen name only labels the returned DataTable; the rows come from
            ' TableNameLocal.
            Dim nodeLogType As LogType = snode.LogType
            If nodeLogType = LogType.Integer OrElse nodeLogType = LogType.Multistate OrElse nodeLogType = LogType.Analog OrElse nodeLogType = LogType.String OrElse nodeLogType = LogType.Boolean Then
                tableName = "ValueLogData"
            ElseIf nodeLogType = LogType.Audit Then
                tableName = "AuditLogData"
            ElseIf nodeLogType = LogType.Error Then
                tableName = "ErrorLogData"
            ElseIf nodeLogType = LogType.Event Then
                tableName = "EventTableData"
            ElseIf nodeLogType = LogType.Alert Then
                tableName = "AlertTableData"
            ElseIf nodeLogType = LogType.App Then
                tableName = "AppTableData"
            End If
            Dim sql As String
            ' Doubling "]" keeps the name inside the brackets, so "a]b" becomes "[a]]b]".
            sql = "SELECT * FROM [" & Replace(snode.TableNameLocal, "]", "]]") & "] ORDER BY TStamp DESC"
            dt = sqlcmd.ExecuteDataTable(sql, tableName, msg)
            If Not msg = "" Then
            Else
                txtRecordCount.Text = dt.Rows.Count
                dgLog.DataSource = dt
            End If
        End If
        ' Close runs whether or not Open or the query failed.
        conn.Close()
        Return msg
    End Function

End Class
