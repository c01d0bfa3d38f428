' A user control that shows, for one engineering node, a read-only two-column grid of labor totals
' per labor code followed by a bold grand-total row. Initialize builds the columns once, then
' binds to the node and attaches one handler to both ListChanged and LaborItemChanged of its labor
' item manager, so added, removed or edited items all recompute the totals. RefreshTotals gets the
' totals table from the manager, appends the sum row and rebinds the grid.
Imports Microsoft.Office.Interop

Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Parts
Imports Aldenor.Qt.Node.Labor
Imports Aldenor.Qt.Node.Engineering

Public Class VeltaLiaUctLaborItemsSummary

#Region "Members"
  Private mvarEngineeringNode As VeltaLiaEngineeringNode
  Private mvarIncludeChildren As Boolean
  Private mvarInitialized As Boolean = False
#End Region

#Region "Properties"

  Public Property EngineeringNode() As VeltaLiaEngineeringNode
    Get
      EngineeringNode = mvarEngineeringNode
    End Get
    Set(ByVal value As VeltaLiaEngineeringNode)
      mvarEngineeringNode = value
    End Set
  End Property

  Public Property IncludeChildren() As Boolean
    Get
      IncludeChildren = mvarIncludeChildren
    End Get
    Set(ByVal value As Boolean)
      mvarIncludeChildren = value
    End Set
  End Property

  ''' <summary>
  ''' Decides the first argument that RefreshTotals passes to GetLaborTotalsAsDataTable.
  ''' </summary>
  Public ReadOnly Property IsSystemNode() As Boolean
    Get
      IsSystemNode = (TypeOf EngineeringNode Is VeltaLiaSystemNode)
    End Get
  End Property

#End Region

  Public Sub Initialize(qtNode As VeltaLiaEngineeringNode)

    If mvarInitialized = False Then
      InitializeDataGridView()
      mvarInitialized = True
    End If

    ' Both events are detached from the previous node so that only the current node's changes
    ' refresh this grid.
    If Not EngineeringNode Is Nothing Then
      RemoveHandler EngineeringNode.LaborItemManager.ListChanged, AddressOf LaborItems_ListChanged
      RemoveHandler EngineeringNode.LaborItemManager.LaborItemChanged, AddressOf LaborItems_ListChanged
    End If
    EngineeringNode = qtNode
    AddHandler EngineeringNode.LaborItemManager.ListChanged, AddressOf LaborItems_ListChanged
    AddHandler EngineeringNode.LaborItemManager.LaborItemChanged, AddressOf LaborItems_ListChanged
    RefreshTotals()
    RefreshTotals()
  End Sub

  Private Sub InitializeDataGridView()

    SwDataGridView.FormatForReadOnlyTable(dgvLaborItemsSummary, True, True)
    dgvLaborItemsSummary.AutoGenerateColumns = False

    ' The labor-code column has no number format and is left-aligned; the Total column keeps the
    ' defaults "F2" and right alignment.
    AddColumn("colLaborCode", "Labor Code", "LaborCode", "", DataGridViewContentAlignment.MiddleLeft)
    AddColumn("colTotal", "Total", "Total")
  End Sub

  Private Function AddColumn(ByVal strColumnName As String, _
                             ByVal strHeaderText As String, _
                             ByVal strDataPropertyName As String, _
                             Optional ByVal strFormatString As String = "F2", _
                             Optional ByVal intAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleRight) As DataGridViewColumn

    Dim dtxc As New DataGridViewTextBoxColumn
    dtxc.Name = strColumnName
    dtxc.HeaderText = strHeaderText
    dtxc.DataPropertyName = strDataPropertyName
    ' The columns cannot be sorted, so the appended total row stays last for BoldLastRow.
    dtxc.SortMode = DataGridViewColumnSortMode.NotSortable
    dtxc.DefaultCellStyle.Format = strFormatString
    dtxc.DefaultCellStyle.Alignment = intAlignment
    dgvLaborItemsSummary.Columns.Add(dtxc)
    Return dtxc
  End Function

  Private Sub LaborItems_ListChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    RefreshTotals()
  End Sub

  Private Sub RefreshTotals()

    ' The returned table must have "LaborCode" and "Total" columns, because the total row below
    ' writes to both.
    Dim dt As DataTable = Me.EngineeringNode.LaborItemManager.GetLaborTotalsAsDataTable( _
                                                                      Not IsSystemNode, Nothing)

    Dim dblTotal As Double = 0.0
    ' Rows with Total 2.5 and 4.0 add up to 6.5 in the appended "Total" row.
    For Each dr As DataRow In dt.Rows
      dblTotal += Aldenor.Data.SwDataRow.GetDoubleValue(dr, "Total", 0.0, 0.0)
    Next

    Dim drh As DataRow = dt.NewRow
    drh("LaborCode") = "Total"
    drh("Total") = dblTotal
    dt.Rows.Add(drh)

    dgvLaborItemsSummary.DataSource = dt
    ' Runs after every rebind because the new rows replace the old formatting.
    SwDataGridView.BoldLastRow(Me.dgvLaborItemsSummary)
  End Sub

  ''' <summary>
  ''' Bolds the last row again when the control's visibility changes, so the total row stays
  ''' emphasized.
  ''' </summary>
  Private Sub VeltaLiaUctLaborItemsSummary_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
    SwDataGridView.BoldLastRow(Me.dgvLaborItemsSummary)
  End Sub

  Private Sub VeltaLiaUctLaborItemsSummary_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    ' Removes the handler from both manager events it was attached to in Initialize.
    If Not EngineeringNode Is Nothing Then
      RemoveHandler EngineeringNode.LaborItemManager.ListChanged, AddressOf LaborItems_ListChanged
      RemoveHandler EngineeringNode.LaborItemManager.LaborItemChanged, AddressOf LaborItems_ListChanged
    End If
  End Sub
End Class
