' Shows a part manager's parts in an editable grid, one row per part, with a read-only column per
' labor code plus net cost and sell price. Initialize must run first: it formats the grid, adds
' the labor columns, stores the manager and calls RefreshList, which builds a DataTable from the
' manager's part list and binds it. Each row holds its part node in the "VeltaLiaNode" column, and
' every grid event maps a row index back to that node through GetPartByRowIndex. Edited cells are
' copied into the matching node property and then reported through the manager's part-changed
' event. Deletes also go through the manager, and parts with a non-empty LockedToModule are shown
' gray and read-only and cannot be deleted.
Imports System.ComponentModel
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Base

Namespace Node.Parts
Public Class VeltaLiaUctPartsDataGridView
    'qtPartManager manages a list of parts in this user control. 
    ' Temporary assemblies may be created and deleted as parts are changed.
    ' PartManager.PartChanged event notifies host that data has been changed on one of the parts
    Private mvarPartManager As VeltaLiaPartManager
    'LaborCodes is a list of labor codes that determine what value labor codes are converted to
    'when they are changed. 
    Private mvarLaborCodes As VeltaLiaLaborCodeList
    'If True, then child parts will be included in the data grid view
    Private mvarIncludeChildParts As Boolean
    ''' <summary>
    ''' Set after the first Initialize, so grid formatting and labor columns are added once; a later
    ''' call with other labor codes still adds their DataTable columns in RefreshList but no new
    ''' grid columns.
    ''' </summary>
    Private mvarInitializedDataGridView As Boolean

    Public Property PartManager() As VeltaLiaPartManager
        Get
            Return mvarPartManager
        End Get
        Set(ByVal value As VeltaLiaPartManager)
            mvarPartManager = value
        End Set
    End Property
    Public Property LaborCodes() As VeltaLiaLaborCodeList
        Get
            Return mvarLaborCodes
        End Get
        Set(ByVal value As VeltaLiaLaborCodeList)
            mvarLaborCodes = value
        End Set
    End Property

    Public Sub Initialize(ByVal qtPartManager As VeltaLiaPartManager, ByVal qtLaborCodes As VeltaLiaLaborCodeList)
        'Initializes this user control using the input qtPartManager and displays the parts in the input assembly.
        LaborCodes = qtLaborCodes
        If mvarInitializedDataGridView = False Then
            SwDataGridView.FormatForReadOnlyTable(Me.dgvParts, True, False)
            Me.dgvParts.AutoGenerateColumns = False
            Me.dgvParts.EditMode = DataGridViewEditMode.EditOnEnter
            'Color all cells in readonly columns
            For Each dataGridViewColumn As DataGridViewColumn In dgvParts.Columns
                If dataGridViewColumn.ReadOnly Then
                    dataGridViewColumn.DefaultCellStyle.BackColor = Color.LightGray
                End If
            Next
            'Now, create a binding column for each labor code
            For Each qtLaborCode As VeltaLiaLaborCode In LaborCodes
                ' DataPropertyName equals the labor code, which is the DataTable column name
                ' RefreshList adds, so the cell binds by name; with AutoGenerateColumns off, only
                ' such defined columns appear.
                Dim laborColumn As New DataGridViewTextBoxColumn
                laborColumn.DataPropertyName = qtLaborCode.LaborCode
                laborColumn.HeaderText = qtLaborCode.LaborCode
                laborColumn.ReadOnly = True
                ' Two decimals, so a factor of 1.5 shows as 1.50.
                laborColumn.DefaultCellStyle.Format = "F2"
                laborColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                laborColumn.DefaultCellStyle.BackColor = Color.PowderBlue
                dgvParts.Columns.Add(laborColumn)
            Next
            mvarInitializedDataGridView = True
        End If
        ' RefreshList reads both PartManager and LaborCodes, so both are assigned before it runs.
        Me.PartManager = qtPartManager
        Me.RefreshList()
    End Sub
    Public Property IncludeChildParts() As Boolean
        Get
            Return mvarIncludeChildParts
        End Get
        Set(ByVal value As Boolean)
            ' Rebuilds the table only on an actual change, not on every assignment.
            If mvarIncludeChildParts <> value Then
                mvarIncludeChildParts = value
                Me.RefreshList()
            End If
        End Set
    End Property


    Public Sub RefreshList()
        ' The location column is only meaningful when child parts are listed.
        colLocation.Visible = IncludeChildParts
        Dim qtPartList As VeltaLiaPartList = Me.PartManager.GetPartList(IncludeChildParts, Nothing, "")
        Dim nodeList As List(Of VeltaLiaNode) = VeltaLiaNodeList.ConvertList(Of VeltaLiaPartNode, VeltaLiaNode)(qtPartList)
        Dim treeViewBindingClass As New VeltaLiaPartNode
        Dim dataTable As DataTable = VeltaLiaNodeList.LoadDataTable(nodeList, treeViewBindingClass, VeltaLiaNodeList.LoadDataTableOptions.None, Nothing, Nothing)
        For Each qtLaborCode As VeltaLiaLaborCode In LaborCodes
            ' A part with no factor for a code keeps the default and shows 0.00.
            Dim laborCodeColumn As DataColumn = dataTable.Columns.Add(qtLaborCode.LaborCode, GetType(Double))
            laborCodeColumn.DefaultValue = 0.0#
        Next
        dataTable.Columns.Add("NetCost", GetType(Double))
        dataTable.Columns.Add("SellPrice", GetType(Double))
        dataTable.Columns.Add("TempRelativePath", GetType(String))
        'Set calculated values in the data row
        For Each dr As DataRow In dataTable.Rows
            ' Each row carries its own node in the VeltaLiaNode column. All row-to-part lookups depend
            ' on it.
            Dim qtPart As VeltaLiaPartNode = dr("VeltaLiaNode")
            SetCalculatedValues(dr, qtPart)
            For Each qtLaborFactor As VeltaLiaLaborCodeFactorNode In qtPart.LaborFactors
                ' Factors whose code is not in LaborCodes have no column and are skipped instead
                ' of raising an error on the unknown column name.
                If dataTable.Columns.Contains(qtLaborFactor.LaborCode.Value) Then
                    dr(qtLaborFactor.LaborCode.Value) = qtLaborFactor.LaborFactor.Value
                End If
            Next
            dr("TempRelativePath") = qtPart.TempRelativePath
        Next
        ' Binding raises DataBindingComplete, which then styles the locked rows.
        Me.dgvParts.DataSource = dataTable
    End Sub
    Private Sub dgvParts_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgvParts.DataBindingComplete
        For Each dgvRow As DataGridViewRow In dgvParts.Rows
            Dim qtPartNOde As VeltaLiaPartNode = GetPartByRowIndex(dgvRow.Index)
            ' Row styling is reapplied after every bind, because each RefreshList replaces the
            ' DataSource and its rows.
            If qtPartNOde.LockedToModule.Value <> String.Empty Then
                dgvRow.DefaultCellStyle.BackColor = Color.LightGray
                dgvRow.ReadOnly = True
            End If
        Next
    End Sub

    Private Sub dgvParts_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvParts.CellPainting
        ' Header cells have row index -1 and have no part behind them.
        If e.RowIndex < 0 Then Exit Sub
        If dgvParts.Columns(e.ColumnIndex).Name = "colDelete" Then
            Dim qtPartNode As VeltaLiaPartNode = Me.GetPartByRowIndex(e.RowIndex)
            If qtPartNode.LockedToModule.Value <> String.Empty Then
                ' Paints only the background, so the delete button is hidden on locked rows; the
                ' background uses the selected look when this is the selected row.
                e.PaintBackground(e.ClipBounds, SwDataGridView.SelectedRowIndex(Me.dgvParts) = e.RowIndex)
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by RefreshList and RefereshPart, so the computed cost columns are filled the same way
    ''' on a full rebuild and on a single-row refresh.
    ''' </summary>
    Private Sub SetCalculatedValues(ByVal dr As DataRow, ByVal qtPart As VeltaLiaPartNode)
        dr("NetCost") = qtPart.NetCost
        dr("SellPrice") = qtPart.SellPrice
    End Sub

    Private Function GetDataTable() As DataTable
        Return CType(Me.dgvParts.DataSource, DataTable)
    End Function
    ''' <summary>
    ''' Matches by object identity, so only rows holding that exact node instance are refreshed;
    ''' updating the bound DataRow in place updates the grid without rebinding.
    ''' </summary>
    Public Sub RefereshPart(ByVal qtPartToRefresh As VeltaLiaPartNode)
        For Each dr As DataRow In Me.GetDataTable.Rows
            Dim qtPart As VeltaLiaPartNode = dr("VeltaLiaNode")
            If qtPart Is qtPartToRefresh Then
                qtPart.FillDataRow(dr)
                Me.SetCalculatedValues(dr, qtPart)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns Nothing for negative indexes; the cast holds because the DataSource is always a
    ''' DataTable, whose bound items are DataRowViews.
    ''' </summary>
    Private Function GetDataRowByRowIndex(ByVal intRowIndex As Integer) As DataRow
        If intRowIndex < 0 Then Return Nothing
        Dim dgvRow As DataGridViewRow = Me.dgvParts.Rows(intRowIndex)
        Return DirectCast(dgvRow.DataBoundItem, DataRowView).Row
    End Function
    Private Function GetPartByRowIndex(ByVal intRowIndex As Integer) As VeltaLiaPartNode
        Dim dr As DataRow = Me.GetDataRowByRowIndex(intRowIndex)
        If dr Is Nothing Then Return Nothing
        Return DirectCast(dr("VeltaLiaNode"), VeltaLiaPartNode)
    End Function

    Private Sub dgvParts_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvParts.CellClick
        ' Clicks on headers have a negative index and are ignored.
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
        Dim dgvcColumn As DataGridViewColumn = dgvParts.Columns(e.ColumnIndex)
        If dgvcColumn.Name = "colDelete" Then
            Dim qtPart As VeltaLiaPartNode = Me.GetPartByRowIndex(e.RowIndex)
            If qtPart Is Nothing Then Exit Sub
            ' Locked parts cannot be deleted, matching the hidden button drawn in CellPainting.
            If qtPart.LockedToModule.Value <> String.Empty Then Exit Sub
            qtPart.PartManager.DeletePart(qtPart, True)
        End If
    End Sub

    Private Sub dgvParts_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvParts.CellValidating
        Dim dgvColumn As DataGridViewColumn = dgvParts.Columns(e.ColumnIndex)
        Select Case dgvColumn.Name
            Case "colQty", "colCostMultiplier", "colSellPriceMultiplier"
                ' Text that does not parse yields the Double.MinValue fallback, for example "abc",
                ' and cancelling keeps the cell in edit until a number is entered.
                Dim dblVal As Double = SwDouble.Parse(e.FormattedValue.ToString, Double.MinValue)
                If dblVal = Double.MinValue Then
                    e.Cancel = True
                End If
        End Select
    End Sub

    Private Sub dgvParts_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvParts.CellValueChanged
        Me.OnPartPropertyChanged(e.RowIndex, e.ColumnIndex)
    End Sub
    ''' <summary>
    ''' Copies the new value from the bound DataRow into the node property named by the column's
    ''' DataPropertyName, then notifies the host; a negative row index finds no part and exits.
    ''' </summary>
    Private Sub OnPartPropertyChanged(ByVal intRowIndex As Integer, ByVal intColumnIndex As Integer)
        Dim qtPart As VeltaLiaPartNode = Me.GetPartByRowIndex(intRowIndex)
        If qtPart Is Nothing Then Exit Sub
        Dim dgvColumn As DataGridViewColumn = dgvParts.Columns(intColumnIndex)
        Dim dr As DataRow = Me.GetDataRowByRowIndex(intRowIndex)
        qtPart.NodeProperties.FindPropertyByName(dgvColumn.DataPropertyName).PropertyValue.LoadFromDatarow(dr, dgvColumn.DataPropertyName)
        qtPart.PartManager.RaisePartChangedEvent(qtPart)
    End Sub

    Private Sub dgvParts_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvParts.CurrentCellDirtyStateChanged
        ' Checkbox cells otherwise commit only when the cell is left, so committing on the dirty
        ' state makes CellValueChanged fire as soon as the box is toggled.
        If dgvParts.CurrentCell.GetType Is GetType(DataGridViewCheckBoxCell) Then
            dgvParts.CommitEdit(DataGridViewDataErrorContexts.CurrentCellChange)
        End If
    End Sub
End Class
End Namespace
