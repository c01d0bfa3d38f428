' A dialog for picking a programming code for a schedule row and, optionally, applying the same
' code to other schedule rows. Initialize or ProcessRows must run before the form is shown. It
' queries the codes, lists them with each item tagged by its DataRow, and preselects the current
' code. It then fills a grid with the schedule rows whose actuator is mapped to every listed code.
' After OK, callers read the selected code's values from the tagged DataRow and, when
' ConfigureMultiple is checked, the rows ticked in the grid.
Imports Aldenor.Windows.Forms
Imports Aldenor.Data

Public Class frmSelectPCode

    ''' <summary>
    ''' Remembers Panel1's height while it is collapsed, so ShowPanel1 can grow the form back by the
    ''' same amount HidePanel1 took away.
    ''' </summary>
    Private mvarPanel1Height As Integer
    Public Property Panel1Height() As Integer
        Get
            Return mvarPanel1Height
        End Get
        Set(ByVal value As Integer)
            mvarPanel1Height = value
        End Set
    End Property

    ' Return the selected pcode
    Public ReadOnly Property SelectedPCode() As String
        Get
            Return GetSelectedPCodeValue("ProgramCode")
        End Get
    End Property

    Public ReadOnly Property SelectedPCodeDescription() As String
        Get
            Return Me.GetSelectedPCodeValue("Description")
        End Get
    End Property

    Public ReadOnly Property SelectedPCodePrice() As Double
        Get
            Dim strPrice As String = GetSelectedPCodeValue("ListPrice")
            ' The price comes from the raw ListPrice column, not from the "$"/"No Charge" text
            ' shown in the list.
            Return Types.SwDouble.Parse(strPrice, 0)
        End Get
    End Property

    Public ReadOnly Property SelectPCodeRow() As DataRow
        Get
            If lvProgrammingCodes.SelectedItems.Count = 0 Then Return Nothing
            ' Only the first selected item counts; its Tag holds the DataRow that ProcessRows
            ' stored.
            Return lvProgrammingCodes.SelectedItems(0).Tag
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no item is selected, otherwise the raw column value, which may be
    ''' DBNull.
    ''' </summary>
    Public Function GetSelectedPCodeValue(ByVal strColumnName As String) As Object
        Dim dRow As DataRow
        dRow = Me.SelectPCodeRow
        If dRow Is Nothing Then Return Nothing
        Return dRow.Item(strColumnName)
    End Function

    Public ReadOnly Property ConfigureMultiple() As Boolean
        Get
            Return chkConfigureMultiple.Checked
        End Get
    End Property

    Public ReadOnly Property SelectedRows() As List(Of ScheduleRow)
        Get
            'Return the selected rows
            Dim liRows As New List(Of ScheduleRow)
            ' DataBoundItem is a ScheduleRow because LoadValidListOfAssemblies binds a List(Of
            ' ScheduleRow); when the grid was never bound, the result is an empty list.
            For Each dgRow As DataGridViewRow In dgvScheduleRows.Rows
                If CBool(dgRow.Cells("colInclude").Value) Then
                    liRows.Add(dgRow.DataBoundItem)
                End If
            Next
            Return liRows
        End Get
    End Property

    Public Sub Initialize(ByVal sRow As ScheduleRow, ByVal scheduleRows As List(Of ScheduleRow))
        ' The row supplies both the code query and its current code, so that code is preselected.
        ProcessRows(scheduleRows, sRow.GetPCodeSqlSelect(), sRow.PCode)
    End Sub

    Public Sub ProcessRows(ByVal scheduleRows As List(Of ScheduleRow), ByVal strSql As String, ByVal strPCode As String)
        Dim dTable As DataTable
        Dim liStatus As ListViewItem = Nothing
        Dim strError As String = String.Empty
        ' On failure the result is Nothing and strError holds the message; the method then stops
        ' before the grid is formatted or filled.
        dTable = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(strSql, "ProgramCodes", strError)
        If dTable Is Nothing Then
            DalvirixMessageBox.ShowMessage(strError)
            Exit Sub
        End If
        For Each dRow As DataRow In dTable.Rows
            Dim strCode As String = SwDataRow.GetStringValue(dRow, "ProgramCode", "", "")
            Dim liItem As New ListViewItem(strCode)
            liItem.Tag = dRow
            liItem.SubItems.Add(SwDataRow.GetStringValue(dRow, "Description", "", ""))
            liItem.SubItems.Add(SwDataRow.GetStringValue(dRow, "ControlInput", "", ""))
            liItem.SubItems.Add(SwDataRow.GetStringValue(dRow, "FeedbackTypeRange", "", ""))
            liItem.SubItems.Add(SwDataRow.GetStringValue(dRow, "RunningTime", "", ""))
            liItem.SubItems.Add(SwDataRow.GetStringValue(dRow, "LossOfSignal", "", ""))
            Dim dblPrice As Double = SwDataRow.GetDoubleValue(dRow, "ListPrice", 0, 0)
            ' For example, 1234.5 gives "$1,234.50" under a culture using comma grouping; a price
            ' of exactly 0 is shown as "No Charge" instead.
            Dim strPrice As String = "$" & dblPrice.ToString("N2")
            If dblPrice = 0 Then strPrice = "No Charge"
            liItem.SubItems.Add(strPrice)
            lvProgrammingCodes.Items.Add(liItem)
            ' When several rows share the code, the last one listed is preselected.
            If strCode = strPCode Then liStatus = liItem
        Next
        If Not liStatus Is Nothing Then
            liStatus.Selected = True
            lvProgrammingCodes.SelectedIndices.Add(liStatus.Index)
        End If

        'Formate data grid
        SwDataGridView.FormatForReadOnlyTable(dgvScheduleRows, True, False)
        dgvScheduleRows.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvScheduleRows.MultiSelect = False

        LoadValidListOfAssemblies(scheduleRows)
    End Sub

    ''' <summary>
    ''' An actuator qualifies only when ProgramToActuators maps it to every code in the list. Rows
    ''' whose actuator qualifies are bound to the grid; if none qualify, the configure-multiple
    ''' checkbox is disabled.
    ''' </summary>
    Private Sub LoadValidListOfAssemblies(ByVal scheduleRows As List(Of ScheduleRow))
        Dim liValidRows As New List(Of ScheduleRow)
        'Get a list of the unique actuator mfg part numbers
        Dim liActuatorNos As New List(Of String)
        For Each sRow As ScheduleRow In scheduleRows
            ' Rows with no codes are never offered, so their actuators are not even queried.
            If sRow.PCodeCount > 0 Then
                If Not liActuatorNos.Contains(sRow.ActuatorMfgPartNumber) Then
                    liActuatorNos.Add(sRow.ActuatorMfgPartNumber)
                End If
            End If
        Next
        If liActuatorNos.Count <> 0 Then
            'Querry the data table
            Dim strWhere As String = String.Empty
            For Each strNo As String In liActuatorNos
                If strWhere <> String.Empty Then strWhere &= " OR "
                ' Quotes are doubled so part numbers stay inside the SQL literal; parts A and B'1
                ' give "(ActuatorMfgPartNumber = 'A') OR (ActuatorMfgPartNumber = 'B''1')".
                strWhere &= "(ActuatorMfgPartNumber = '" & Replace(strNo, "'", "''") & "')"
            Next
            Dim strSql As String = "SELECT * FROM ProgramToActuators WHERE " & strWhere
            Dim strError As String = String.Empty
            Dim dTable As DataTable = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(strSql, strError)
            'Note:
            'If a actuator's part number appears in the ProgramToActuator table for each pcode
            'in the lvProgrammingCodes then it is a valid acutator

            'Loop through each actuator in the list
            Dim liValidActuators As New List(Of String)
            ' If the query fails, no actuator is valid, and the grid stays empty.
            If Not dTable Is Nothing Then
                For Each strNo As String In liActuatorNos
                    Dim rows As DataRow() = dTable.Select("ActuatorMfgPartNumber = '" & Replace(strNo, "'", "''") & "'")
                    ' The mapping row count must equal the listed code count; with 3 codes listed,
                    ' an actuator having 2 mapping rows is rejected here.
                    If rows.Length <> lvProgrammingCodes.Items.Count Then Continue For 'Not a valid actuator
                    'Copy pcodes in listbox to a list
                    Dim liItems As New List(Of ListViewItem)
                    For Each liItem As ListViewItem In lvProgrammingCodes.Items
                        liItems.Add(liItem)
                    Next
                    ' Each mapping row removes at most one list item with the same code. With
                    ' codes X and Y listed and mappings X and X, Y is left over and the actuator
                    ' is rejected.
                    For Each dRow As DataRow In rows
                        If liItems.Count = 0 Then Exit For
                        Dim strCode As String = SwDataRow.GetStringValue(dRow, "ProgramCode", "", "")
                        'find the corresponding code in the listbox list
                        Dim liFound As ListViewItem = Nothing
                        For Each liItem As ListViewItem In liItems
                            If liItem.Text = strCode Then
                                liFound = liItem
                                Exit For
                            End If
                        Next
                        If Not liFound Is Nothing Then liItems.Remove(liFound)
                    Next
                    'if the lists are empty them the actuator is valid
                    If liItems.Count = 0 Then liValidActuators.Add(strNo)
                Next
            End If

            'Add the rows with acutators found in the validActuator list
            For Each sRow As ScheduleRow In scheduleRows
                If sRow.PCodeCount > 0 Then
                    If liValidActuators.Contains(sRow.ActuatorMfgPartNumber) Then
                        liValidRows.Add(sRow)
                    End If
                End If
            Next
        End If

        'Initialize the table
        If liValidRows.Count = 0 Then
            chkConfigureMultiple.Enabled = False
        Else
            dgvScheduleRows.DataSource = liValidRows
            For Each dgRow As DataGridViewRow In dgvScheduleRows.Rows
                ' The read-only table formatting locks every cell; only the include column is
                ' reopened for ticking.
                dgRow.Cells("colInclude").ReadOnly = False
            Next
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' OK requires a selection, so the Selected* properties return data after the dialog closes
        ' with OK.
        If lvProgrammingCodes.SelectedItems.Count = 0 Then
            DalvirixMessageBox.ShowMessage("Please Select a Programming Code.")
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub lvProgrammingCodes_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvProgrammingCodes.ItemChecked
        Dim liItem As ListViewItem = e.Item
        ' Unchecking is ignored; checking one item unchecks all the others, so at most one stays
        ' checked. Each of those unchecks raises this event again but exits here.
        If Not liItem.Checked Then Exit Sub
        For Each LI As ListViewItem In lvProgrammingCodes.CheckedItems
            If LI.Equals(liItem) Then Continue For
            LI.Checked = False
        Next
    End Sub

    Private Sub chkConfigureMultiple_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConfigureMultiple.CheckedChanged
        If chkConfigureMultiple.Checked Then
            ShowPanel1()
        Else
            HidePanel1()
        End If
    End Sub

    Private Sub HidePanel1()
        ' The height is read before collapsing, because a collapsed panel no longer reports its
        ' visible size.
        Me.Panel1Height = scConfigureMultiple.Panel1.Height
        scConfigureMultiple.Panel1Collapsed = True
        Me.Height -= Panel1Height
    End Sub

    Private Sub ShowPanel1()
        ' The panel is expanded before the splitter is placed, and the splitter is set to the
        ' remembered height so the grid panel returns to its former size.
        scConfigureMultiple.Panel1Collapsed = False
        Me.Height += Me.Panel1Height
        scConfigureMultiple.SplitterDistance = Me.Panel1Height
    End Sub

    Private Sub frmSelectPCode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form always opens with the grid panel hidden and the form shrunk by its height.
        HidePanel1()
    End Sub

End Class
