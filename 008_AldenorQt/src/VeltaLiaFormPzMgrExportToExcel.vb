' Lets the user pick several tables or a single view, lists the columns their PartUID join
' returns, and exports the checked columns to Excel through a temporary CSV file. Initialize fills
' the table and view lists. Option, check and reverse-order changes rebuild the column list
' through LoadExportColumnList, which runs a zero-row query from GetExportQuery. The export button
' runs the same query builder with the checked columns and the extra WHERE text, then opens the
' result as a workbook. Because ItemCheck fires before an item's state changes, the event args are
' passed down to the checked-item helpers.
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.IO
Imports System.Text
Imports Aldenor.Office
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Pz
Imports Aldenor.Windows.Forms

Public Class VeltaLiaFormPzMgrExportToExcel
    ''' <summary>
    ''' Returns the error text, which is empty on success; any failure jumps to done so the
    ''' connection is still closed.
    ''' </summary>
    Public Function Initialize() As String
        VeltaLiaPzDataTable.PzInitializeAllDataTableClasses()
        VeltaLiaPzDataTables.Initialize(VeltaLiaPzMgr.PzConnection, VeltaLiaPzDataTables.InitializeFlags.Schema, False)
        Dim strError As String = String.Empty
        Dim strSQL As String
        Dim myConn As SwDbConnection = VeltaLiaPzMgr.PzConnection
        Dim oCommand As SwDbCommand = myConn.Open(strError)
        ' Opening failed; strError already holds the message and both lists stay empty.
        If oCommand Is Nothing Then GoTo done

        strSQL = SwDataSql.SystemQueries.SqlQuery_GetTableList()
        Dim dtTables As DataTable = oCommand.ExecuteDataTable(strSQL, "Tables", strError)
        If dtTables Is Nothing Then GoTo done
        For Each oRow As DataRow In dtTables.Rows
            Me.lbxExportTables.Items.Add(SwDataRow.GetStringValue(oRow, "TableName", "", ""))
        Next

        ' Tables are loaded before views, so a failed view query still leaves the table list
        ' filled.
        strSQL = SwDataSql.SystemQueries.SqlQuery_GetViewList()
        Dim dtViews As DataTable = oCommand.ExecuteDataTable(strSQL, "Views", strError)
        If dtViews Is Nothing Then GoTo done
        For Each oRow As DataRow In dtViews.Rows
            Me.lbxExportViews.Items.Add(SwDataRow.GetStringValue(oRow, "ViewName", "", ""))
        Next
done:
        myConn.Close()
        Return strError
    End Function
    ''' <summary>
    ''' The argument e is Nothing for every caller except the two ItemCheck handlers; ordering only
    ''' matters when more than one table is joined.
    ''' </summary>
    Private Sub EnableDisableControls(Optional ByVal e As ItemCheckEventArgs = Nothing)
        Me.grpTables.Enabled = Me.optTables.Checked
        Me.grpViews.Enabled = Me.optViews.Checked

        Me.chkExportReverseTableOrder.Enabled = SwCheckedListBox.GetCheckedItemCount(Me.lbxExportTables, e) > 1
    End Sub
    Private Sub optTables_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTables.CheckedChanged
        Me.EnableDisableControls()
        Me.LoadExportColumnList(True, Nothing)
    End Sub

    Private Sub optViews_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optViews.CheckedChanged
        Me.EnableDisableControls()
        Me.LoadExportColumnList(True, Nothing)
    End Sub

    Private Sub lbxExportTables_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lbxExportTables.ItemCheck
        Me.EnableDisableControls(e)
        Me.LoadExportColumnList(True, e)
    End Sub

    Private Sub lbxExportViews_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lbxExportViews.ItemCheck
        Me.EnableDisableControls(e)
        Me.LoadExportColumnList(True, e)
    End Sub

    Private Sub chkExportReverseTableOrder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportReverseTableOrder.CheckedChanged
        Me.LoadExportColumnList(True, Nothing)
    End Sub

    Private Sub btnExportColumnsSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportColumnsSelectAll.Click
        SwCheckedListBox.SetAllCheckState(Me.lbxExportColumns, CheckState.Checked)
    End Sub

    Private Sub btnExportColumnsUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportColumnsUnselectAll.Click
        SwCheckedListBox.SetAllCheckState(Me.lbxExportColumns, CheckState.Unchecked)
    End Sub

    ''' <summary>
    ''' When listTables comes in as Nothing it is filled from the checked tables or view and handed
    ''' back, so the caller knows which table comes first.
    ''' </summary>
    Private Function GetExportQuery(ByVal boolUseColumnList As Boolean, ByVal e As ItemCheckEventArgs, ByVal boolStructureOnly As Boolean, ByVal strAdditionalWhereClause As String, ByRef listTables As List(Of String), ByRef strError As String) As String
        Dim sb As New System.Text.StringBuilder
        If listTables Is Nothing Then
            listTables = New List(Of String)
            If Me.optTables.Checked Then
                listTables.AddRange(SwCheckedListBox.GetCheckedItemsAsStringList(Me.lbxExportTables, e))
                If Me.chkExportReverseTableOrder.Checked Then listTables.Reverse()
            Else
                '-- can only export one View's data
                If SwCheckedListBox.GetCheckedItemCount(Me.lbxExportViews, e) > 1 Then
                    strError = "Only one View can be selected"
                    Return String.Empty
                End If
                listTables.AddRange(SwCheckedListBox.GetCheckedItemsAsStringList(Me.lbxExportViews, e))
            End If
        End If
        ' Nothing is selected, so this returns empty without setting strError; callers must test
        ' both values.
        If listTables.Count = 0 Then Return String.Empty
        sb.Append("SELECT ")
        ' TOP(0) returns the result's columns with no rows, which is all the column list needs.
        If boolStructureOnly Then sb.Append("TOP(0) ")
        If boolUseColumnList Then
            Dim listColumns As List(Of String) = SwCheckedListBox.GetCheckedItemsAsStringList(Me.lbxExportColumns, Nothing)
            If listColumns.Count = 0 Then
                strError = "There are no columns selected."
                Return String.Empty
            End If
            sb.Append(SwList.Join(listColumns, ", "))
        Else
            ' Selects every column, as used for the column list; the export itself always passes
            ' the checked column names.
            sb.Append("* ")
        End If
        sb.Append(" FROM ")
        ' Every table is LEFT joined on PartUID, so the first table supplies the rows; for tables
        ' A, B and C the key array is PartUID three times.
        Dim strJoins As String = SwDataSql.CreateJoinClause(listTables.ToArray, SwList.Repeat("PartUID", listTables.Count).ToArray, "LEFT")
        If strJoins = String.Empty Then
            strError = "Unable to create JOIN clause"
            Return String.Empty
        End If
        sb.Append(strJoins)
        If strAdditionalWhereClause <> String.Empty Then
            ' The user's text is appended as it stands after the JOIN clause.
            sb.AppendLine(" WHERE " & strAdditionalWhereClause)
        End If
        Return sb.ToString
    End Function
    ''' <summary>
    ''' The export button is turned off and the list cleared first, so after any failure export
    ''' stays unavailable until a column list loads.
    ''' </summary>
    Private Function LoadExportColumnList(ByVal boolDisplayError As Boolean, ByVal e As ItemCheckEventArgs) As String
        Dim strError As String = String.Empty
        Me.btnExportToExcel.Enabled = False
        Me.lbxExportColumns.Items.Clear()
        Dim listTables As List(Of String) = Nothing
        ' This asks for structure only with all columns and no WHERE text, so only the column
        ' names come back.
        Dim strSQL As String = Me.GetExportQuery(False, e, True, String.Empty, listTables, strError)
        If strError <> String.Empty Then GoTo done
        If strSQL = String.Empty Then GoTo done

        Dim myConn As SwDbConnection = VeltaLiaPzMgr.PzConnection
        Dim dt As DataTable = myConn.ExecuteDataTable(strSQL, strError)
        If dt Is Nothing Then GoTo done

        For Each col As DataColumn In dt.Columns
            ' Each joined table carries PartUID, so it is qualified with the first table, for
            ' example Parts.PartUID when Parts is listed first.
            If col.ColumnName = "PartUID" Then
                Me.lbxExportColumns.Items.Add(listTables(0) & ".PartUID")
            Else
                Me.lbxExportColumns.Items.Add(col.ColumnName)
            End If
        Next
        Me.btnExportToExcel.Enabled = True
done:
        If boolDisplayError Then VeltaLiaMessageBox.ShowError(strError)
        Return strError
    End Function
    Private Function GetExportDataTable(ByRef strError As String) As DataTable
        Dim listTables As List(Of String) = Nothing
        ' There is no pending check here, so e is Nothing, and the WHERE text is trimmed so blank
        ' input adds no clause.
        Dim strSQL As String = Me.GetExportQuery(True, Nothing, False, Me.txtAdditionalWhereConditions.Text.Trim, listTables, strError)
        If strError <> String.Empty Then Return Nothing

        Dim myConn As SwDbConnection = VeltaLiaPzMgr.PzConnection
        Dim dt As DataTable = myConn.ExecuteDataTable(strSQL, strError)
        If dt Is Nothing Then Return Nothing

        ' The result of the enum replacement overwrites strError, and dt is still returned, so the
        ' caller shows that message after the data is built.
        strError = VeltaLiaPzMgr.ReplaceEnumValueColumns(dt, Nothing, Nothing)
        If strError <> String.Empty Then
        End If

        Return dt
    End Function

    Private Sub btnExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportToExcel.Click
        Dim strError As String = String.Empty

        ' The schema is initialized again before each export, and a failure here stops the export.
        strError = VeltaLiaPzDataTables.Initialize(VeltaLiaPzMgr.PzConnection, VeltaLiaPzDataTables.InitializeFlags.Schema, False)
        If strError <> String.Empty Then GoTo done

        Dim dt As DataTable = Me.GetExportDataTable(strError)
        If dt Is Nothing Then GoTo done

        ' The file takes a generated temporary name in the application's Temp folder with a
        ' PzExport prefix, plus a .csv extension.
        Dim strTempExportFile As String = SwFile.TempFileGetName(SwFile.ApplicationPathWithTrailingSlash & "Temp", "PzExport") & ".csv"

        Dim oWorkBook As Microsoft.Office.Interop.Excel.Workbook = SwExcel.Application.OpenWorkbookFromDataTable(dt, strTempExportFile, String.Empty, True, strError)
        If oWorkBook Is Nothing Then GoTo done
done:
        ' This is reached on every path, including success, where strError is empty.
        VeltaLiaMessageBox.ShowError(strError)
    End Sub
End Class
