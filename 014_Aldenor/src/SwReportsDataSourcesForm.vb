' A form that lists report data sources in a checked list box and, on request, builds one tab per
' checked source. Each tab holds a grid, a description label and an export button. Initialize must
' run first: it fills the DataSources and TempFolder fields, which the load, export and expression
' handlers all read. Loading pulls each source's table on demand, can turn a one-row table into
' name/value rows, binds the grid and styles its columns from column extended properties. Export
' writes the bound data to a temporary .xls file named after the source.
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Public Class SwReportsDataSourcesForm
    ''' <summary>
    ''' Stays Nothing until Initialize succeeds, so the button handlers depend on Initialize having
    ''' been called with a non-Nothing list.
    ''' </summary>
    Private DataSources As SwReportDataSourceList = Nothing
    Private TempFolder As String = String.Empty

    ''' <summary>
    ''' On a Nothing list it sets strError and returns before the icon or any field is set; on
    ''' success strError is left as passed in.
    ''' </summary>
    Public Sub Initialize(ByVal listDataSources As SwReportDataSourceList, ByVal ico As Icon, ByVal strTempFolder As String, ByRef strError As String)
        If listDataSources Is Nothing Then
            strError = "List of Data Sources cannot be nothing."
            Exit Sub
        End If

        MyBase.Icon = ico
        TempFolder = strTempFolder
        DataSources = listDataSources
        Call Me.LoadDataSourceList()
    End Sub

    Private Sub LoadDataSourceList()
        For Each ds In DataSources
            ' The flags are compared for equality, so a source is hidden only when Flags is
            ' exactly DontShowInViewer. Each item shows the display name and carries
            ' DataSourceName, which the load handler matches against.
            If ds.Flags <> SwReportDataSourceFlags.DontShowInViewer Then
                lbxDataSources.Items.Add(New SwListBoxItem(ds.DataSourceDisplayName(), ds.DataSourceName))
            End If
        Next
    End Sub

    Private Sub btnLoadDataSources_Click(sender As Object, e As EventArgs) Handles btnLoadDataSources.Click
        Dim strError As String = String.Empty
        SwForm.HourglassOn()

        Dim sel As List(Of String) = New List(Of String)
        For Each item As SwListBoxItem In lbxDataSources.CheckedItems
            sel.Add(item.ValueText)
        Next

        Dim tpSelected As TabPage = Nothing

        ' Walks DataSources rather than the checked items, so new tabs follow the list's order,
        ' not the order of checking.
        For Each ds In DataSources
            If Not sel.Contains(ds.DataSourceName) Then Continue For

            Dim strTabName As String = "tp" + ds.DataSourceName
            Dim tpFound As TabPage = SwTabControl.FindTabPageByName(Me.tcDataSources, strTabName)
            ' An existing tab is left as it is and not reloaded, so pressing the button again adds
            ' tabs only for newly checked sources.
            If tpFound IsNot Nothing Then Continue For

            Dim tp As TabPage = New TabPage(ds.DataSourceDisplayName())
            tp.Name = "tp" + ds.DataSourceName
            Me.tcDataSources.TabPages.Add(tp)
            ' The last tab created in this pass is the one selected at the end.
            tpSelected = tp

            Dim dgv As DataGridView = New DataGridView()
            dgv.Name = "dgv" + ds.DataSourceName
            dgv.Location = New System.Drawing.Point(5, 35)
            ' Leaves 35 pixels at the top for the label and room at the bottom for the export
            ' button; the anchors keep this layout when the tab resizes.
            dgv.Width = tp.Width - 10
            dgv.Height = tp.Height - 68
            dgv.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
            AddHandler dgv.DataError, AddressOf dgv_DataError
            tp.Controls.Add(dgv)

            Dim btn As Button = New Button
            btn.Text = "Export to Excel..."
            btn.Location = New System.Drawing.Point(5, tp.Height - 5 - btn.Height)
            btn.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
            btn.Width = 108
            tp.Controls.Add(btn)
            AddHandler btn.Click, AddressOf btnExportToExcel
            ' The shared export handler reads the data source back from Tag to know what to
            ' export.
            btn.Tag = ds


            ' A load error is shown but does not stop the loop; the remaining sources are still
            ' processed.
            strError = ds.LoadDataTableOnDemandIfNeeeded
            If strError <> String.Empty Then
                SwMessageBox.ShowError(strError)
                strError = String.Empty
            End If

            Dim rowCount As Integer = 0
            Select Case ds.DataSourceType
                Case SwReportDataSourceType.DataTable
                    ' Skipping here leaves the tab with an empty grid and no label or column
                    ' formatting.
                    If ds.DataTable Is Nothing Then Continue For
                    If ds.Flags = SwReportDataSourceFlags.TransposeSingleton Then
                        ' TempDataTable is what the grid shows and what export reads, so both see
                        ' the transposed form.
                        ds.TempDataTable = TransposeSingleton(ds.DataTable)
                    Else
                        ds.TempDataTable = ds.DataTable
                    End If
                    dgv.DataSource = ds.TempDataTable
                    ' This is a cell count, not a row count: 500 rows by 25 columns gives 12,500,
                    ' so the flag passed on the next formatting call becomes False.
                    rowCount = ds.TempDataTable.Rows.Count * ds.TempDataTable.Columns.Count

                Case SwReportDataSourceType.DataView
                    dgv.DataSource = ds.DataView
                    ' DataView.Count is the number of rows visible through the view's filter.
                    rowCount = ds.DataView.Count * ds.DataView.Table.Columns.Count
            End Select

            Dim lbl As New Label()
            lbl.Name = "lbl" + ds.DataSourceName
            lbl.Location = New System.Drawing.Point(5, 9)
            lbl.AutoSize = True
            lbl.Text = DescriptionText(ds)
            tp.Controls.Add(lbl)

            Call FormatDataGridViewColumns(dgv)
            Call SwDataGridView.FormatForReadOnlyTable(dgv, rowCount < 10000, True, False)
        Next


        If tpSelected IsNot Nothing Then
            Me.tcDataSources.SelectTab(tpSelected)
        End If

        SwForm.HourglassOff()
    End Sub

    ''' <summary>
    ''' Builds the label text. For example, 3 rows, IndexField "Id", first row Id "A7" and second
    ''' column "Name" on source "Src" give "Row Count: 3", padding, then "Index by Id (e.g.,
    ''' Src[A7].Name)".
    ''' </summary>
    Public Function DescriptionText(ds As SwReportDataSource) As String
        Dim t As String = String.Empty
        If ds.DataTable IsNot Nothing Then
            ' The count comes from DataTable, not from a DataView, so it is the underlying table's
            ' total.
            t += "Row Count: " + CStr(ds.DataTable.Rows.Count) + "              "
        End If
        If ds.IndexField <> String.Empty Then
            t += "Index by " + ds.IndexField
            If ds.IndexField2 <> String.Empty Then
                t += " or " + ds.IndexField2
            End If
            ' The example needs at least two rows. It always uses column index 1 as the member
            ' name, whatever the index field is.
            If (ds.DataTable IsNot Nothing) AndAlso (ds.DataTable.Rows.Count > 1) Then
                Dim s As String = SwDataRow.GetStringValue(ds.DataTable.Rows(0), ds.IndexField, "", "")
                If s = String.Empty Then
                    ' Falls back to the second row when the first row's index value is empty.
                    s = SwDataRow.GetStringValue(ds.DataTable.Rows(1), ds.IndexField, "", "")
                End If
                If (s <> String.Empty) Then
                    t += " (e.g., " + ds.DataSourceName + "[" + s + "]." + ds.DataTable.Columns(1).ColumnName + ")"
                End If
            End If
        End If
        Return t
    End Function

    Private Sub dgv_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)
        ' Disconnect default datagridview error handler
        e.ThrowException = False
    End Sub

    Private Sub btnExportToExcel(sender As Object, e As EventArgs)
        Dim strError As String = String.Empty
        Dim btn As Button = CType(sender, Button)
        Dim ds As SwReportDataSource = CType(btn.Tag, SwReportDataSource)
        Dim dt As DataTable = Nothing

        Select Case ds.DataSourceType
            Case SwReportDataSourceType.DataTable
                ' TempDataTable is set only by the load handler, so export shows the same table
                ' the grid shows.
                dt = ds.TempDataTable

            Case SwReportDataSourceType.DataView
                ' ToTable copies just the rows and order the view currently exposes.
                dt = ds.DataView.ToTable
        End Select
        Dim strFileName As String = Aldenor.IO.SwFile.TempFileGetName(TempFolder, ds.DataSourceName, ".xls")
        Aldenor.Office.SwExcel.Application.OpenWorkbookFromDataTable(dt, strFileName, ds.DataSourceName, True, strError, False)
        If strError <> String.Empty Then
        End If

        If strError <> String.Empty Then
            MessageBox.Show(strError, "Unable to Export DataSource to Excel")
        End If
    End Sub

    Private Sub FormatDataGridViewColumns(ByVal dgv As DataGridView)
        Dim dt As DataTable = TryCast(dgv.DataSource, DataTable)
        If dt Is Nothing Then
            Dim dv As DataView = TryCast(dgv.DataSource, DataView)
            If dv IsNot Nothing Then
                ' The view is copied to a table only to read its column definitions and their
                ' extended properties.
                dt = dv.ToTable()
            End If
        End If

        If dt Is Nothing Then Exit Sub

        ' By settings AutoGenerateColumns to off and manually adding columns, 
        'the width of dollar and percentage columns will be improved because 
        'the format is copied to the column and used to help determine the width of the column.
        dgv.AutoGenerateColumns = False
        dgv.Columns.Clear()
        Dim initializer As New SwDataGridView.SwDataGridViewColumnInitializer(dgv)

        Dim hasAddedColumn As Boolean = False

        For Each col As DataColumn In dt.Columns
            ' Set before the hide check, so it is True whenever the table has at least one column.
            ' Only a table with no columns turns auto-generation back on.
            hasAddedColumn = True

            ' ExtendedProperties returns Nothing for a missing key, and CBool(Nothing) is False,
            ' so unmarked columns are shown.
            If CBool(col.ExtendedProperties("HideFromViewer")) Then Continue For

            Dim fmt As String = SwString.SafeCast(col.ExtendedProperties("FormatString"), "")
            Dim align As String = SwString.SafeCast(col.ExtendedProperties("Alignment"), "")
            ' Codes other than L, C or R fall back to right alignment.
            Dim colAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleRight

            Select Case align.ToUpper
                Case "L"
                    colAlignment = DataGridViewContentAlignment.MiddleLeft
                Case "C"
                    colAlignment = DataGridViewContentAlignment.MiddleCenter
                Case "R"
                    colAlignment = DataGridViewContentAlignment.MiddleRight
                Case Else
                    colAlignment = DataGridViewContentAlignment.MiddleRight
            End Select

            ' Columns are matched by full type name. Any type not listed, such as Int64, becomes a
            ' string column.
            Select Case col.DataType.ToString()
                Case "System.String"
                    ' String columns are left-aligned unless an Alignment property is given.
                    If align = String.Empty Then
                        colAlignment = DataGridViewContentAlignment.MiddleLeft
                    End If
                    initializer.AddColumnString(col.ColumnName, col.ColumnName, colAlignment, -1)
                Case "System.Double", "System.Decimal", "System.Single"
                    Dim memberCol As DataGridViewColumn = initializer.AddColumnDouble(col.ColumnName, col.ColumnName, -1, "")
                    memberCol.DefaultCellStyle.Format = fmt
                    memberCol.DefaultCellStyle.Alignment = colAlignment
                Case "System.Integer", "System.Int32", "System.Int16"
                    initializer.AddColumnInteger(col.ColumnName, col.ColumnName, fmt, colAlignment, -1)
                Case "System.Date", "System.DateTime"
                    initializer.AddColumnDate(col.ColumnName, col.ColumnName, fmt, -1).DefaultCellStyle.Alignment = colAlignment
                Case "System.Boolean"
                    initializer.AddColumnBoolean(col.ColumnName, col.ColumnName, -1)
                Case Else
                    initializer.AddColumnString(col.ColumnName, col.ColumnName, colAlignment, -1)
            End Select
        Next

        If Not hasAddedColumn Then dgv.AutoGenerateColumns = True
    End Sub

    ''' <summary>
    ''' Turns the first row into one row per original column, holding the column name and its
    ''' formatted value, and sorts the result by name. For example, column "Total" with FormatString
    ''' "N2" and value 1234.5 becomes ("Total", "1,234.50") under a US culture.
    ''' </summary>
    Private Function TransposeSingleton(ByVal dtOriginal As DataTable) As DataTable
        Dim dtResult As New DataTable

        SwDataTable.AddDataColumns(dtResult, New String() {"ColumnName:String", "Value:String"}, ":")

        For Each col As DataColumn In dtOriginal.Columns
            Dim newRow As DataRow = dtResult.NewRow
            newRow("ColumnName") = col.ColumnName
            Dim fmt As String = SwString.SafeCast(col.ExtendedProperties("FormatString"), "")
            Try
                ' A bad format string, or a table with no rows, throws here. The catch then stores
                ' the plain CStr value if a row exists, or otherwise leaves Value empty.
                newRow("Value") = String.Format("{0:" + fmt + "}", dtOriginal.Rows(0)(col))
            Catch ex As Exception
                If dtOriginal.Rows.Count > 0 Then newRow("Value") = CStr(dtOriginal.Rows(0)(col))
            End Try
            dtResult.Rows.Add(newRow)
        Next

        ' Sort by column name
        dtResult = SwDataTable.SortIntoNewTable(dtResult, "ColumnName")

        Return dtResult
    End Function

    Private Sub btnEvaluateExpression_Click(sender As Object, e As EventArgs) Handles btnEvaluateExpression.Click
        Dim strError As String = String.Empty
        ' Evaluates the typed field code against the whole data source list and shows both the
        ' error text and the result's string form.
        Dim varResult As SwVariant = Me.DataSources.NR_EvaluateComplexFieldCode(txtTestFieldCode.Text, False, Nothing, strError, Nothing)
        SwMessageBox.ShowError(strError)
        txtTestResult.Text = varResult.ToString()
    End Sub
End Class

Public Class SwReport_DELETETHIS
End Class
