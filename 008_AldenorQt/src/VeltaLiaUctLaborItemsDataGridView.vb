' A user control that lists the labor items of one engineering node in a grid, with one row per
' item and one numeric column for each labor code in the node's estimate model. Initialize creates
' the labor-code columns once, then binds to a node and subscribes to its labor item manager's
' ListChanged event, which rebuilds the bound DataTable through RefreshList. Each row keeps the
' item node itself, so grid edits are written straight back into that node before the manager's
' item-changed event is raised. Clicks on editable button cells delete the item, and RowsAdded
' decides per row whether its cells are editable, gray or hidden.
Imports Aldenor.Qt.Node.Parts
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Labor
Imports Aldenor.Qt.Node.Engineering

Public Class VeltaLiaUctLaborItemsDataGridView

#Region "Members"
  ''' <summary>
  ''' Set after the first Initialize so that later calls for another node do not add the labor-code
  ''' columns a second time.
  ''' </summary>
  Private mvarInitializedDataGridView As Boolean
  Private mvarEngineeringNode As VeltaLiaEngineeringNode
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

  ''' <summary>
  ''' Reads through EngineeringNode, so Initialize must have set a node before RefreshList or any
  ''' grid event uses this.
  ''' </summary>
  Public ReadOnly Property LaborItemManager() As VeltaLiaLaborItemManager
    Get
      LaborItemManager = EngineeringNode.LaborItemManager
    End Get
  End Property
#End Region

  Public Sub Initialize(qtNode As VeltaLiaEngineeringNode)

    If Not mvarInitializedDataGridView Then
      Aldenor.Windows.Forms.SwDataGridView.FormatForReadOnlyTable(dgvLabor, True, False)
      dgvLabor.AutoGenerateColumns = False
      dgvLabor.EditMode = DataGridViewEditMode.EditOnEnter


      ' The columns come only from the node passed on the first call, and a later node keeps that
      ' column set. DataPropertyName equals the labor code, so each column binds to the same-named
      ' DataTable column that RefreshList adds.
      For Each qtLaborCode As VeltaLiaLaborCode In qtNode.EstimateModel.LaborCodes
        Dim da As New DataGridViewTextBoxColumn
        da.DataPropertyName = qtLaborCode.LaborCode
        da.HeaderText = qtLaborCode.LaborCode
        da.ReadOnly = True
        da.DefaultCellStyle.Format = "F2"
        da.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        da.DefaultCellStyle.BackColor = Color.PowderBlue
        dgvLabor.Columns.Add(da)
      Next

      mvarInitializedDataGridView = True
    End If

    ' Detaches from the previous node's manager first; otherwise its list changes would keep
    ' rebuilding this grid after the switch.
    If Not EngineeringNode Is Nothing Then RemoveHandler EngineeringNode.LaborItemManager.ListChanged, AddressOf LaborItems_ListChanged
    EngineeringNode = qtNode

    AddHandler EngineeringNode.LaborItemManager.ListChanged, AddressOf LaborItems_ListChanged

    RefreshList()
  End Sub

  Public Sub RefreshList()

    ' Item list, then generic node list, then DataTable; the table supplies the item columns and
    ' the "VeltaLiaNode" column read below.
    Dim qtLaborItemList As VeltaLiaLaborItemList = LaborItemManager.GetLaborItemList(True)
    Dim qtNodeList As List(Of VeltaLiaNode) = VeltaLiaNodeList.ConvertList(Of VeltaLiaLaborItemNode, VeltaLiaNode)(qtLaborItemList)
    Dim dt As DataTable = VeltaLiaNodeList.LoadDataTable(qtNodeList, New VeltaLiaLaborItemNode, VeltaLiaNodeList.LoadDataTableOptions.None, Nothing, Nothing)

    ' Each labor code gets a Double column defaulting to 0.0, so an item with no factor for a code
    ' shows 0 there.
    For Each qtLaborCode As VeltaLiaLaborCode In EngineeringNode.EstimateModel.LaborCodes
      Dim dc As DataColumn = dt.Columns.Add(qtLaborCode.LaborCode, GetType(Double))
      dc.DefaultValue = 0.0
    Next
    dt.Columns.Add("TempRelativePath", GetType(String))

    For Each dr As DataRow In dt.Rows
      ' The "VeltaLiaNode" column holds the item node itself; click, edit and row setup all read it
      ' back from here.
      Dim qtLaborItem As VeltaLiaLaborItemNode = dr("VeltaLiaNode")
      For Each qtLaborFactor As VeltaLiaLaborCodeFactorNode In qtLaborItem.LaborFactors
        ' Factors whose code is not a column are skipped. With model codes A and B, an item
        ' holding A=1.5 and C=2 gets A=1.5 and B=0.
        If dt.Columns.Contains(qtLaborFactor.LaborCode.Value) Then dr(qtLaborFactor.LaborCode.Value) = qtLaborFactor.LaborFactor.Value
      Next
      dr("TempRelativePath") = qtLaborItem.TempRelativePath
    Next

    ' Rebinding raises RowsAdded for the new rows, which applies the per-row editability and
    ' hiding.
    dgvLabor.DataSource = dt

  End Sub

  Private Sub LaborItems_ListChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    RefreshList()
  End Sub

  ''' <summary>
  ''' Deletes only from button columns whose cell is editable; read-only button cells are painted
  ''' blank in CellPainting, so the two checks match.
  ''' </summary>
  Private Sub dgvLabor_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLabor.CellClick
    If e.RowIndex < 0 Then Exit Sub
    Dim dgr As DataGridViewRow = dgvLabor.Rows(e.RowIndex)
    Dim column As DataGridViewColumn = dgvLabor.Columns(e.ColumnIndex)

    If Not TypeOf column Is DataGridViewButtonColumn Then Exit Sub
    If dgr.Cells(e.ColumnIndex).ReadOnly = True Then Exit Sub
    Dim dgrv As DataRowView = dgr.DataBoundItem
    Dim qtLaborItem As VeltaLiaLaborItemNode = dgrv("VeltaLiaNode")
    EngineeringNode.LaborItemManager.DeleteLaborItem(qtLaborItem, True)
  End Sub

  Private Sub dgvLabor_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvLabor.CellFormatting
    ' Empty values in "F2" columns are shown as "0.00" instead of a blank cell.
    If (e.Value Is Nothing OrElse e.Value.Equals(DBNull.Value)) AndAlso e.CellStyle.Format = "F2" Then
      e.Value = "0.00"
      e.FormattingApplied = True
    End If
  End Sub

  Private Sub dgvLabor_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvLabor.CellPainting

    If e.RowIndex < 0 Then Exit Sub

    Dim dgr As DataGridViewRow = dgvLabor.Rows(e.RowIndex)
    Dim column As DataGridViewColumn = dgvLabor.Columns(e.ColumnIndex)

    If Not TypeOf column Is DataGridViewButtonColumn Then Exit Sub
    ' Only read-only button cells get here; they are drawn with just border and background, so no
    ' button appears.
    If Not dgr.Cells(e.ColumnIndex).ReadOnly = True Then Exit Sub

    e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)
    e.PaintBackground(e.ClipBounds, (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected)
    e.Handled = True
  End Sub

  Private Sub dgvLabor_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLabor.CellValueChanged

    If e.RowIndex < 0 Then Exit Sub
    Dim dgr As DataGridViewRow = dgvLabor.Rows(e.RowIndex)
    Dim dgrv As DataRowView = dgr.DataBoundItem
    Dim qtLaborItem As VeltaLiaLaborItemNode = dgrv("VeltaLiaNode")
    Dim column As DataGridViewColumn = dgvLabor.Columns(e.ColumnIndex)
    Dim value As Object = dgr.Cells(e.ColumnIndex).Value

    ' The column's DataPropertyName selects the target: item name, the IsNotTypical flag, or
    ' otherwise a labor code whose factor is set from the parsed cell text, with 0.0 as the
    ' parse's second argument.
    If column.DataPropertyName = "Name" Then
      qtLaborItem.Name.Value = value.ToString()
    ElseIf column.DataPropertyName = "IsNotTypical" Then
      qtLaborItem.IsNotTypical.Value = Global.Aldenor.Types.SwBoolean.Parse(value.ToString())
    Else
      Dim lf As Double = Global.Aldenor.Types.SwDouble.Parse(value.ToString, 0.0)
      qtLaborItem.LaborFactors.SetLaborFactorValue(column.DataPropertyName, lf, True)
    End If

    ' Notifies the manager's listeners that this item's values changed.
    EngineeringNode.LaborItemManager.RaiseLaborItemChangedEvent(qtLaborItem)
  End Sub

  Private Sub dgvLabor_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvLabor.RowsAdded

    For i As Integer = e.RowIndex To (e.RowIndex + e.RowCount) - 1
      Dim dgr As DataGridViewRow = dgvLabor.Rows(i)
      Dim dgrv As DataRowView = dgr.DataBoundItem
      Dim qtLaborItem As VeltaLiaLaborItemNode = dgrv("VeltaLiaNode")
      For Each cell As DataGridViewCell In dgr.Cells
        ' Cells are editable only for LineItemLabor items when the SsEstimator module is present;
        ' all other rows get read-only gray cells.
        If qtLaborItem.LaborItemType.Value = VeltaLiaLaborItemType.LineItemLabor AndAlso VeltaLiaGlobals.Current.HasModuleSsEstimator Then
          cell.ReadOnly = False
          cell.Style.BackColor = Color.White
        Else
          If qtLaborItem.LaborFactors.Count = 0 Then
            ' A DataGridView refuses to hide the row at the currency manager's current position,
            ' so binding is suspended around the hide. Rows of items with no labor factors are
            ' hidden.
            Dim cm As CurrencyManager = CType(dgvLabor.BindingContext(dgvLabor.DataSource, dgvLabor.DataMember), CurrencyManager)
            cm.SuspendBinding()
            dgr.Visible = False
            cm.ResumeBinding()
          End If
          cell.ReadOnly = True
          cell.Style.BackColor = Color.LightGray
        End If
      Next
    Next

  End Sub

  Private Sub VeltaLiaUctLaborItemsDataGridView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    ' Detaches from the current node's manager so it no longer calls into a disposed control.
    If Not EngineeringNode Is Nothing Then RemoveHandler EngineeringNode.LaborItemManager.ListChanged, AddressOf LaborItems_ListChanged
  End Sub
End Class
