' Binds a list of nodes to a WinForms DataGridView through a DataTable and DataView, and writes
' cell edits back to the nodes. Each Initialize overload first hooks the grid's events, optionally
' filters the nodes by interface, and then LoadDataGridView builds the table, a node-to-row
' dictionary and one column per requested name before binding. Edits made by typing, Delete,
' fill-down, paste or SetCellValues all end in StoreNewCellValue, which finds the node by QTNID in
' the current project graph. Changes made to a node elsewhere come back through
' dgv_PropertyChangedElsewhere, and column sorting is frozen into a hidden _SortIndex column.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Aldenor.Data
Imports Aldenor.Office
Imports Aldenor.Windows.Forms
Imports Aldenor.Xml
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.National
Imports Aldenor.Qt.Node.Property
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Interface

Public Class VeltaLiaDataGridViewManager

#Region "Member variables"
    ''' <summary>
    ''' Although declared WithEvents, the grid's events are hooked with AddHandler in
    ''' AddEventHandlers; this field also records which grid already has those handlers.
    ''' </summary>
    Private WithEvents mvarDataGridView As DataGridView
    ''' <summary>
    ''' Maps each node loaded into the table to its DataRow so that changes made elsewhere refresh
    ''' the right row. It is rebuilt on every load and emptied by ClearDataGrid; node keys must be
    ''' distinct, because Dictionary.Add throws on a repeated node.
    ''' </summary>
    Private mvarQtNodeToDataRowDictionary As New Dictionary(Of VeltaLiaNode, DataRow)
    Private mvarCurrentProject As VeltaLiaProject
    Private mvarShowNameInRowHeader As Boolean
    ''' <summary>
    ''' -1 means no column is sorted; dgv_ColumnHeaderMouseClick compares this with the clicked
    ''' column to pick the direction and to decide which glyph to clear.
    ''' </summary>
    Private mvarSortedColumnIndex As Integer = -1
    ''' <summary>
    ''' Read only when the same column is clicked again, to toggle between Ascending and Descending.
    ''' </summary>
    Private mvarSortedColumnDirection As ListSortDirection
#End Region


#Region "Constructors"

    ''' <summary>
    ''' The grid is not set here but by the first Initialize call, through AddEventHandlers; any
    ''' member that uses DataGridView needs that call to have happened first.
    ''' </summary>
    Public Sub New(ByVal currentProject As VeltaLiaProject)
        mvarCurrentProject = currentProject
    End Sub
#End Region

#Region "Properties"

    Public Property DataGridView() As DataGridView
        Get
            Return mvarDataGridView
        End Get
        Set(ByVal value As DataGridView)
            mvarDataGridView = value
        End Set
    End Property

    Public Property CurrentProject() As VeltaLiaProject
        Get
            Return mvarCurrentProject
        End Get
        Set(ByVal value As VeltaLiaProject)
            mvarCurrentProject = value
        End Set
    End Property

    Private ReadOnly Property QtNodeToDataRowDictionary() As Dictionary(Of VeltaLiaNode, DataRow)
        Get
            Return mvarQtNodeToDataRowDictionary
        End Get
    End Property

    Public Property SortedColumnIndex() As Integer
        Get
            Return mvarSortedColumnIndex
        End Get
        Set(ByVal value As Integer)
            mvarSortedColumnIndex = value
        End Set
    End Property

    Public Property SortedColumnDirection() As ListSortDirection
        Get
            Return mvarSortedColumnDirection
        End Get
        Set(ByVal value As ListSortDirection)
            mvarSortedColumnDirection = value
        End Set
    End Property


    Public Property ShowNameInRowHeader() As Boolean
        Get
            Return mvarShowNameInRowHeader
        End Get
        Set(ByVal value As Boolean)
            mvarShowNameInRowHeader = value
            ' The grid must already be assigned. True lets the headers size to the names shown,
            ' while False fixes them at 20 pixels and blocks resizing; FormatDataGridView applies
            ' the same rule on every load.
            If value Then
                DataGridView.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders
            Else
                DataGridView.RowHeadersWidth = 20
                DataGridView.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            End If
        End Set
    End Property


#End Region

#Region "Methods"

    ''' <summary>
    ''' Resolves a grid row index to its DataRow through the row's bound DataRowView, which holds
    ''' while the grid is bound to the DataView that LoadDataGridView sets up.
    ''' </summary>
    Public Function GetDataRow(ByVal intRowIndex As Integer) As DataRow

        Dim gridrow As DataGridViewRow
        Dim drv As DataRowView
        Dim dr As DataRow

        gridrow = DataGridView.Rows(intRowIndex)
        drv = CType(gridrow.DataBoundItem, DataRowView)
        dr = drv.Row

        Return dr
    End Function

    Public Function GetQtNode(ByVal dr As DataRow) As VeltaLiaNode

        Dim qtn As VeltaLiaNode

        ' The hidden VeltaLiaNode column holds the node object itself.
        qtn = CType(dr("VeltaLiaNode"), VeltaLiaNode)
        Return qtn
    End Function

    ''' <summary>
    ''' Row-index form: maps the grid row to its DataRow with GetDataRow and then reads the node
    ''' from it.
    ''' </summary>
    Public Function GetQtNode(ByVal intRowIndex As Integer) As VeltaLiaNode

        Dim dr As DataRow

        dr = GetDataRow(intRowIndex)
        If dr Is Nothing Then
            Return Nothing
        End If

        Return GetQtNode(dr)
    End Function

    ''' <summary>
    ''' Hooks the events once per grid: when dgv is already the managed grid it returns at once, so
    ''' repeated Initialize calls on the same grid add no duplicate handlers. Passing a different
    ''' grid makes it the managed one, while any handlers on the previous grid stay attached.
    ''' </summary>
    Private Sub AddEventHandlers(ByVal dgv As DataGridView)

        If dgv Is DataGridView Then
            Return
            ' event handlers already set for this dgv
        End If
        DataGridView = dgv

        AddHandler dgv.CellValueChanged, AddressOf dgv_CellValueChanged

        AddHandler dgv.DataError, AddressOf dgv_DataError
        AddHandler dgv.CurrentCellDirtyStateChanged, AddressOf dgv_CurrentCellDirtyStateChanged
        AddHandler dgv.KeyDown, AddressOf dgv_KeyDown
        AddHandler dgv.CellValidated, AddressOf dgv_CellValidated
        AddHandler dgv.CellValidating, AddressOf dgv_CellValidating
        AddHandler dgv.ColumnHeaderMouseClick, AddressOf dgv_ColumnHeaderMouseClick
        AddHandler dgv.CellFormatting, AddressOf dgv_CellFormatting

    End Sub

    ''' <summary>
    ''' Tree-node overload: converts the tree nodes to plain nodes, optionally keeps only those that
    ''' satisfy the interface list, then loads them using a fresh T as the sample for the column
    ''' definitions.
    ''' </summary>
    Public Sub Initialize(Of T As {VeltaLiaNode, New})(ByVal dgv As DataGridView, _
                                                   ByVal listTreeNodes As VeltaLiaTreeNodeList, _
                                                   ByVal listColumnNames As List(Of String), _
                                                   ByVal boolReadOnly As Boolean, _
                                                   Optional tnRelativeToTreeNode As VeltaLiaTreeNode = Nothing, _
                                                   Optional ByVal listInterfaces As VeltaLiaNodeInterfaceList = Nothing)

        AddEventHandlers(dgv)


        Dim listNodes As List(Of VeltaLiaNode) = listTreeNodes.ConvertToListOf(Of VeltaLiaNode)()
        ' A new T supplies the property definitions used to build the columns, so the columns
        ' exist even when the node list is empty.
        Dim qtSample As New T

        If listInterfaces IsNot Nothing Then
            ' we have a list of interfaces that must be satisfied
            ' filter the list of nodes to match the filter type required i.e. if any or all 
            Dim listFilteredNodes As New List(Of VeltaLiaNode)


            For Each qtn As VeltaLiaNode In listNodes
                ' And keeps nodes that implement every listed interface, while Or keeps those that
                ' implement at least one. Any other filter type adds no node, which leaves the
                ' grid empty.
                Select Case listInterfaces.PropertySheetFilterType
                    Case VeltaLiaNodeInterfaceList.PropertySheetFilterTypes.And
                        If qtn.ImplementsAllInterfaces(listInterfaces) Then
                            listFilteredNodes.Add(qtn)
                        End If
                    Case VeltaLiaNodeInterfaceList.PropertySheetFilterTypes.Or
                        If qtn.ImplementsAnyInterface(listInterfaces) Then
                            listFilteredNodes.Add(qtn)
                        End If
                End Select
            Next

            ' use the filtered list of nodes
            listNodes = listFilteredNodes

        End If

        LoadDataGridView(dgv, listNodes, listColumnNames, qtSample, boolReadOnly, tnRelativeToTreeNode, listInterfaces)

    End Sub

    ''' <summary>
    ''' Typed-list overload: converts List(Of T) to base nodes and loads them as editable, with no
    ''' relative tree node and no interface list.
    ''' </summary>
    Public Sub Initialize(Of T As {VeltaLiaNode, New})(ByVal dgv As DataGridView, ByVal listNodes As List(Of T), ByVal listColumnNames As List(Of String))

        AddEventHandlers(dgv)

        Dim listBaseNodes As List(Of VeltaLiaNode) = VeltaLiaNodeList.ConvertList(Of T, VeltaLiaNode)(listNodes)

        LoadDataGridView(dgv, listBaseNodes, listColumnNames, New T, False)

    End Sub

    ''' <summary>
    ''' Overload for an existing base-node list, where the caller supplies the sample node instead
    ''' of a New T.
    ''' </summary>
    Public Sub Initialize(ByVal dgv As DataGridView, ByVal listNodes As List(Of VeltaLiaNode), ByVal qtSample As VeltaLiaNode, ByVal listColumnNames As List(Of String))

        AddEventHandlers(dgv)

        LoadDataGridView(dgv, listNodes, listColumnNames, qtSample, False)

    End Sub

    ''' <summary>
    ''' Empties the node dictionary and forgets the sorted column before any reload; the grid's
    ''' columns and data source are cleared only when a grid is assigned.
    ''' </summary>
    Public Sub ClearDataGrid()
        QtNodeToDataRowDictionary.Clear()
        SortedColumnIndex = -1
        If DataGridView IsNot Nothing Then

            DataGridView.Columns.Clear()
            DataGridView.DataSource = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Allows a column to be added per interface element required
    ''' </summary>
    ''' <param name="boolReadOnly">If collection could  not be changed</param>
    Private Sub LoadDataGridView(Of T As {VeltaLiaNode, New})(ByVal dgv As DataGridView, _
                                                   ByVal listNodes As List(Of T), _
                                                   ByVal listColumnNames As List(Of String), _
                                                   ByVal boolReadOnly As Boolean, _
                                                   Optional tnRelativeToTreeNode As VeltaLiaTreeNode = Nothing, _
                                                   Optional ByVal listInterfaces As VeltaLiaNodeInterfaceList = Nothing)

        ' This generic form only converts the typed list and creates the sample, then defers to
        ' the non-generic overload.
        Dim qtSample As New T
        Dim listBaseNodes As List(Of VeltaLiaNode)

        listBaseNodes = VeltaLiaNodeList.ConvertList(Of T, VeltaLiaNode)(listNodes)


        LoadDataGridView(dgv, listBaseNodes, listColumnNames, qtSample, boolReadOnly, tnRelativeToTreeNode, listInterfaces)

    End Sub


    ''' <summary>
    ''' Builds the grid from scratch. It clears the previous state, asks LoadDataTable for a table
    ''' that includes any starred extra columns, indexes the rows by node, creates one grid column
    ''' per requested name, and then binds the view and formats the grid.
    ''' </summary>
    Private Sub LoadDataGridView(ByVal dgv As DataGridView, _
                                 ByVal listNodes As List(Of VeltaLiaNode), _
                                 ByVal listColumnNames As List(Of String), _
                                 ByVal qtSample As VeltaLiaNode, _
                                 ByVal boolReadOnly As Boolean, _
                                 Optional tnRelativeToTreeNode As VeltaLiaTreeNode = Nothing, _
                                 Optional ByVal listInterfaces As VeltaLiaNodeInterfaceList = Nothing)

        Dim dtFromNodes As DataTable
        Dim qtn As VeltaLiaNode
        Dim dv As DataView
        Dim strColumnName As String
        Dim strPropertyName As String
        Dim strSubNodeName As String
        Dim dgvtcSpecial As DataGridViewTextBoxColumn
        Dim dgvtc As DataGridViewTextBoxColumn
        Dim qtp As VeltaLiaNodeProperty
        Dim qtsn As VeltaLiaNodeSubNode
        Dim qtni As VeltaLiaNodeInterface
        Dim dgvc As DataGridViewColumn
        Dim qtpinstance As VeltaLiaNodeProperty

        ' Must run first so the dictionary starts empty; otherwise the Add calls below would throw
        ' for nodes left from a previous load.
        ClearDataGrid()

        ' We will first find out and tell the load table function which columns we want 
        Dim optionsLoadTable As VeltaLiaNodeList.LoadDataTableOptions = New VeltaLiaNodeList.LoadDataTableOptions


        ' A starred name asks LoadDataTable for an extra computed column. Example: *RelativePath
        ' sets AddRelativePathColumn here and later becomes a read-only grid column named
        ' RelativePath.
        If listColumnNames.Contains("*RelativePath") Then
            optionsLoadTable = optionsLoadTable Or VeltaLiaNodeList.LoadDataTableOptions.AddRelativePathColumn
        End If
        If listColumnNames.Contains("*ItemType") Then
            optionsLoadTable = optionsLoadTable Or VeltaLiaNodeList.LoadDataTableOptions.AddItemTypeColumn
        End If

        dtFromNodes = VeltaLiaNodeList.LoadDataTable(listNodes, qtSample, optionsLoadTable, tnRelativeToTreeNode, listInterfaces)


        ' We will now add an additional column for sorting the table
        dtFromNodes.Columns.Add("_SortIndex", GetType(Integer))

        ' Create a dictionary correlating the qtn objects to the datarows
        For Each dr As DataRow In dtFromNodes.Rows
            QtNodeToDataRowDictionary.Add(CType(dr("VeltaLiaNode"), VeltaLiaNode), dr)
        Next

        ' Create a dataview to convert the table into a dataview
        dv = New DataView(dtFromNodes)

        ' Change appearance on data grid view
        dgv.AutoGenerateColumns = False

        ' Grid columns are created in the order of listColumnNames. Names that resolve to nothing
        ' are skipped, so the grid can end up with fewer columns than names.
        For Each strColumnName In listColumnNames

            If strColumnName.StartsWith("*") Then
                ' the column name must be treated specially
                strColumnName = Mid(strColumnName, 2)
                dgvtcSpecial = New DataGridViewTextBoxColumn()
                dgvtcSpecial.Name = strColumnName
                dgvtcSpecial.DataPropertyName = strColumnName
                dgvtcSpecial.HeaderText = Global.Aldenor.Types.SwString.StrUncram(strColumnName)

                dgv.Columns.Add(dgvtcSpecial)
                dgvtcSpecial.ReadOnly = True
                dgvtcSpecial.CellTemplate.Style.BackColor = Color.LightGray
            ElseIf strColumnName.Contains(".") Then
                ' it is a subnodeproperty
                strSubNodeName = Global.Aldenor.Types.SwString.StrLeftBeforeString(strColumnName, ".", "")
                ' Example: for X.Y, X names the sub node on the sample and Y the property on that
                ' sub node's node. If either is missing, no column is created for that name.
                qtsn = qtSample.CreateSubNodeList(True)(strSubNodeName)
                If qtsn Is Nothing Then
                    Continue For
                End If
                strPropertyName = Global.Aldenor.Types.SwString.StrRightAfterString(strColumnName, ".")
                qtp = qtsn.QtNode.NodeProperties.FindPropertyByName(strPropertyName)
                If qtp Is Nothing Then
                    Continue For
                End If
                dgvtc = New DataGridViewTextBoxColumn()
                dgvtc.Name = strColumnName
                ' Sub node columns bind to the table column that carries the full dotted name, and
                ' they are always read-only and shaded grey.
                dgvtc.DataPropertyName = strColumnName
                dgvtc.HeaderText = qtp.PropertyDefintion.ColumnHeading
                dgv.Columns.Add(dgvtc)
                dgvtc.ReadOnly = True
                dgvtc.CellTemplate.Style.BackColor = Color.LightGray
            Else
                ' it is a normal property
                qtp = qtSample.NodeProperties.FindPropertyByName(strColumnName)
                If qtp Is Nothing AndAlso listInterfaces IsNot Nothing Then
                    For Each qtni In listInterfaces
                        qtp = qtni.NodeProperties.FindPropertyByName(strColumnName)
                        If qtp IsNot Nothing Then
                            Exit For
                        End If
                    Next
                End If
                If qtp IsNot Nothing Then

                    ' The property builds its own column type. If it returns Nothing, no column is
                    ' added, but the value-changed handlers below are still attached.
                    dgvc = qtp.GetDataGridViewColumn()
                    If dgvc IsNot Nothing Then
                        dgv.Columns.Add(dgvc)
                    End If

                    ' if user is not allowed to edit then make it read only
                    If dgvc IsNot Nothing AndAlso (qtp.PropertyDefintion.DontAllowUserEdit OrElse boolReadOnly) Then
                        dgvc.ReadOnly = True
                        dgvc.CellTemplate.Style.BackColor = Color.LightGray
                    End If

                    ' Subscribes to this property on every loaded node, so that edits made outside
                    ' the grid refresh the matching row through dgv_PropertyChangedElsewhere.
                    For Each qtn In listNodes
                        qtpinstance = qtn.NodeProperties.FindPropertyByName(strColumnName)
                        If qtpinstance IsNot Nothing Then
                            qtpinstance.PropertyValue.AddValueChangedHandler(AddressOf dgv_PropertyChangedElsewhere)
                        End If
                    Next

                End If

            End If

        Next


        ' Bound only after the columns exist. With AutoGenerateColumns off, unlisted table columns
        ' such as VeltaLiaNode and _SortIndex stay hidden.
        dgv.DataSource = dv

        ' Must follow binding, because it sets the sort mode on every column that now exists.
        FormatDataGridView(dgv)
    End Sub


    Private Sub FormatDataGridView(ByVal dgv As DataGridView)

        Dim dgvColLast As DataGridViewColumn
        Dim dgvCol As DataGridViewColumn

        dgv.AllowUserToAddRows = False
        dgv.AllowUserToDeleteRows = False
        dgv.AllowUserToOrderColumns = True
        dgv.AllowUserToResizeRows = False
        dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgv.RowHeadersVisible = False
        dgv.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
        dgv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dgv.RowHeadersVisible = True
        ' Mirrors the ShowNameInRowHeader setter, so each load applies the current setting to the
        ' grid passed in.
        If ShowNameInRowHeader Then
            dgv.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders
        Else
            dgv.RowHeadersWidth = 20
            dgv.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        End If

        SwDataGridView.MakeLastColumnFill(dgv)

        ' Guarded because a grid with no resolved columns would make ColumnCount - 1 equal -1.
        If dgv.Columns.Count > 0 Then
            dgvColLast = dgv.Columns(dgv.ColumnCount - 1)
            dgvColLast.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If
        ' Programmatic mode stops the grid from sorting on its own; sorting happens only in
        ' dgv_ColumnHeaderMouseClick, which also sets the glyphs.
        For Each dgvCol In dgv.Columns
            dgvCol.SortMode = DataGridViewColumnSortMode.Programmatic
        Next


        ' The grid stays editable as a whole; the per-column ReadOnly flags set during loading
        ' decide which cells accept input.
        dgv.ReadOnly = False

    End Sub

    ''' <summary>
    ''' When names are shown in row headers, each formatting pass copies the row's Name value into
    ''' that row's header cell.
    ''' </summary>
    Private Sub dgv_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)

        Dim gridrow As DataGridViewRow
        Dim datarow As DataRow

        If ShowNameInRowHeader Then
            gridrow = DataGridView.Rows(e.RowIndex)
            datarow = GetDataRow(e.RowIndex)
            gridrow.HeaderCell.Value = SwDataRow.GetStringValue(datarow, "Name", "", "")
        End If

    End Sub

    ''' <summary>
    ''' sender must be a VeltaLiaDxBase. Only the changed property's cell in the owner node's row is
    ''' refreshed. Nodes not in this grid are ignored.
    ''' </summary>
    Private Sub dgv_PropertyChangedElsewhere(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)

        Dim dx As VeltaLiaDxBase
        Dim qtn As VeltaLiaNode
        Dim dr As DataRow

        dx = CType(sender, VeltaLiaDxBase)
        ' The owning node comes from the property's owner set, and it must be the same object that
        ' was used as the dictionary key at load time.
        qtn = dx.OwnerNodeProperty.OwnerSet.Owner

        If Not QtNodeToDataRowDictionary.ContainsKey(qtn) Then
            Return
        End If

        dr = QtNodeToDataRowDictionary.Item(qtn)
        ' FillDataRow writes into the table row, and the grid picks up the change through its
        ' binding to the view.
        dx.FillDataRow(dr, dx.OwnerNodeProperty.PropertyDefintion.PropertyName)
    End Sub

    ''' <summary>
    ''' Reacts to single left clicks only. Clicking the sorted column again flips Ascending to
    ''' Descending and Descending back to Ascending, while clicking another column clears the old
    ''' glyph and starts at Ascending.
    ''' </summary>
    Private Sub dgv_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)

        Dim dgvc As DataGridViewColumn
        Dim dv As DataView
        Dim direction As ListSortDirection
        Dim dgvcLast As DataGridViewColumn
        Dim intRow As Integer

        If e.Button <> MouseButtons.Left OrElse e.Clicks <> 1 Then
            Return
        End If

        direction = ListSortDirection.Ascending

        If SortedColumnIndex = e.ColumnIndex Then
            If SortedColumnDirection = ListSortDirection.Ascending Then
                direction = ListSortDirection.Descending
            End If
        ElseIf SortedColumnIndex <> -1 Then
            dgvcLast = DataGridView.Columns(SortedColumnIndex)
            dgvcLast.HeaderCell.SortGlyphDirection = SortOrder.None
        End If

        dgvc = DataGridView.Columns(e.ColumnIndex)
        ' On a grid bound to a DataView this sorts the view itself, so the view's rows are read
        ' back in the new order below.
        DataGridView.Sort(dgvc, direction)
        dv = DataGridView.DataSource

        'This is our new sort index
        'Use the values in the sortindex column to resort the DataView
        For intRow = 0 To dv.Count - 1
            dv(intRow).Row("_SortIndex") = intRow + 1
        Next
        dv.Sort = "_SortIndex"


        ' Remembered so the next click can toggle the direction or clear this column's glyph.
        SortedColumnIndex = e.ColumnIndex
        SortedColumnDirection = direction

        If direction = ListSortDirection.Ascending Then
            dgvc.HeaderCell.SortGlyphDirection = SortOrder.Ascending
        Else
            dgvc.HeaderCell.SortGlyphDirection = SortOrder.Descending
        End If
    End Sub

    Private Sub dgv_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)


    End Sub


    ''' <summary>
    ''' Writes one cell back to its node. The row index is a DataView index, which matches the grid
    ''' row because the grid is bound to that view. The node is looked up by QTNID in VeltaLiaGlobals'
    ''' current project graph. If no node or property matches, the edit stays only in the row.
    ''' </summary>
    Private Sub StoreNewCellValue(ByVal intRowIndex As Integer, ByVal intColumnIndex As Integer)

        Dim dv As DataView
        Dim dr As DataRow
        Dim strPropertyName As String
        Dim intQTNID As Integer
        Dim qtg As VeltaLiaGraphNode
        Dim qtp As VeltaLiaNodeProperty


        dv = DataGridView.DataSource
        dr = dv(intRowIndex).Row

        ' The column's DataPropertyName serves both as the row field to read and as the node
        ' property name to update.
        strPropertyName = DataGridView.Columns(intColumnIndex).DataPropertyName

        intQTNID = SwDataRow.GetIntegerValue(dr, "QTNID", 0, 0)

        ' The node is fetched from the global current project's graph, not from this manager's
        ' CurrentProject or from the row's VeltaLiaNode column.
        qtg = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.FindNodeByQtnid(intQTNID)

        If qtg Is Nothing Then
            ' The QTN is not in memory so no need to do any more
            Return
        End If

        qtp = qtg.NodeProperties.FindPropertyByName(strPropertyName)
        If qtp Is Nothing Then
            Return
        End If

        ' The property parses its new value from the row field of the same name; a non-empty
        ' ErrorMessage afterwards marks the value as rejected.
        qtp.PropertyValue.LoadFromDatarow(dr, strPropertyName)

        If qtp.PropertyValue.ErrorMessage <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to update " & DataGridView.Columns(intColumnIndex).HeaderText & ": " & qtp.PropertyValue.ErrorMessage)
            ' When the value is rejected, the cell is reset to the property's current text after
            ' the error is shown.
            DataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value = qtp.PropertyValue.ToString()
        End If
    End Sub

    Private Sub dgv_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        ' Because this event is handled, the grid does not show its default data error dialog.
        e.Cancel = True
    End Sub


    Private Sub dgv_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)


        ' Committing on every dirty change pushes values at once, so check box and combo box cells
        ' update the row without waiting for the cell to lose focus.
        If DataGridView.IsCurrentCellDirty Then
            DataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+D fills down, Ctrl+C copies, Ctrl+V pastes. Delete empties every selected editable
    ''' cell and writes each one back.
    ''' </summary>
    Private Sub dgv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Dim cellranges As List(Of List(Of DataGridViewCell))
        Dim cellrange As List(Of DataGridViewCell)
        Dim dgvc As DataGridViewCell


        ' Only the Ctrl checks come before Delete and none of them match Delete, so Ctrl+Delete
        ' also clears cells.
        If e.Control AndAlso e.KeyCode = Keys.D Then
            EditFillDown()

        ElseIf e.Control AndAlso e.KeyCode = Keys.C Then
            EditCopy()

        ElseIf e.Control AndAlso e.KeyCode = Keys.V Then
            EditPaste()


        ElseIf e.KeyCode = Keys.Delete Then
            cellranges = SwDataGridView.GetSelectedCellsAsColumnRanges(DataGridView)
            For Each cellrange In cellranges
                For Each dgvc In cellrange
                    If Not dgvc.ReadOnly Then
                        dgvc.Value = String.Empty
                        StoreNewCellValue(dgvc.RowIndex, dgvc.ColumnIndex)
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the highest row index among the selected cells, or -1 when nothing is selected; row
    ''' position, not selection order, decides.
    ''' </summary>
    Public Function GetLastSelectedRowIndex() As Integer
        Dim intResult As Integer = -1
        Dim dgvc As DataGridViewCell

        For Each dgvc In DataGridView.SelectedCells
            intResult = Math.Max(intResult, dgvc.RowIndex)
        Next

        Return intResult

    End Function

    ''' <summary>
    ''' Copies only when exactly one cell is selected and its displayed text is not empty; every
    ''' other case, and any clipboard failure, beeps instead.
    ''' </summary>
    Public Sub EditCopy()
        Dim cellrowlist As List(Of List(Of DataGridViewCell))
        Dim cellrow As List(Of DataGridViewCell)
        Dim dgvc As DataGridViewCell
        Dim strValue As String
        Dim ex As Exception

        ' We will now copy the contents of the data grid view to the clipboard
        ' The multipile selection process does not apply
        ' As a test, we will only accept single entries

        cellrowlist = SwDataGridView.GetSelectedCellsAsColumnRanges(DataGridView)

        If cellrowlist.Count <> 1 Then
            GoTo DisallowCopy
        End If

        cellrow = cellrowlist(0)
        If cellrow.Count <> 1 Then
            GoTo DisallowCopy
        End If

        dgvc = cellrow(0)

        ' EditedFormattedValue gives the text as shown, including an edit in progress, rather than
        ' the stored value.
        strValue = dgvc.EditedFormattedValue.ToString()
        If strValue = String.Empty Then
            GoTo DisallowCopy
        End If

        Try
            Clipboard.SetText(strValue)
        Catch ex
            GoTo DisallowCopy

        End Try


        ' Leaves before the DisallowCopy label so that a successful copy does not beep.
        Exit Sub


DisallowCopy:
        Beep()

    End Sub

    Public Sub EditCut()


    End Sub

    ''' <summary>
    ''' Pastes data in the clipboard to the selected range
    ''' </summary>
    Public Sub EditPaste()

        Dim strClipboard As String
        Dim idoc As XmlDocument
        Dim dgvcFirst As DataGridViewCell
        Dim stream As MemoryStream
        Dim root As XmlElement
        Dim xmlTable As XmlElement
        Dim intRowIndexFirst As Integer
        Dim intColumnIndexFirst As Integer
        Dim xmlRow As XmlElement
        Dim strCellValue As String
        Dim listValues As List(Of String)
        Dim ex As Exception
        Dim cellranges As List(Of List(Of DataGridViewCell))
        Dim cellrange As List(Of DataGridViewCell)
        Dim dgvc As DataGridViewCell


        ' First check if the clipboard contains data in XML Format
        If System.Windows.Forms.Clipboard.ContainsData("XML Spreadsheet") Then
            idoc = New XmlDocument()
            ' With no resolver, loading the clipboard XML does not fetch any external DTDs or
            ' entities.
            idoc.XmlResolver = Nothing
            Try
                If DataGridView.SelectedCells.Count = 1 Then
                    dgvcFirst = DataGridView.SelectedCells(0)

                Else
                    GoTo Paste_Only_Cell_One
                End If


                stream = Clipboard.GetData("XML Spreadsheet")
                idoc.Load(stream)
                root = idoc.DocumentElement
                xmlTable = SwXml.XmlProperties.GetPropertyElement(root, "Worksheet.Table")
                ' Without a Worksheet.Table element the plain-text path runs instead.
                If xmlTable Is Nothing Then
                    GoTo Paste_Only_Cell_One
                End If

                intRowIndexFirst = dgvcFirst.RowIndex
                intColumnIndexFirst = dgvcFirst.ColumnIndex
                listValues = New List(Of String)
                ' Each XML Row supplies one value, from its Cell.Data, written down the anchor's
                ' column. Example: with the anchor in row 4 and three Rows, rows 4, 5 and 6 are
                ' filled, and a read-only cell is skipped but still counts. Pasting stops at the
                ' last grid row.
                For Each xmlRow In SwXml.FindChildElementsByName(xmlTable, "Row")
                    strCellValue = SwXml.XmlProperties.GetPropertyString(xmlRow, "Cell.Data", "")
                    listValues.Add(strCellValue)
                    If Not dgvcFirst.ReadOnly Then
                        dgvcFirst.Value = strCellValue
                        StoreNewCellValue(intRowIndexFirst, dgvcFirst.ColumnIndex)
                    End If
                    intRowIndexFirst = intRowIndexFirst + 1
                    If intRowIndexFirst >= DataGridView.Rows.Count Then
                        Exit For
                    End If
                    dgvcFirst = DataGridView.Rows(intRowIndexFirst).Cells(intColumnIndexFirst)
                Next


            Catch ex
                ' give up on XML
                GoTo Paste_Only_Cell_One
            End Try
            ' After a successful XML paste, the text path is skipped.
            Return
        End If


' The whole clipboard text, tabs and line breaks included, goes unsplit into every selected editable cell.
' Empty text changes nothing; a failed read beeps.
Paste_Only_Cell_One:

        strClipboard = String.Empty
        Try
            strClipboard = Clipboard.GetText()
        Catch ex
            GoTo PasteBadData
        End Try

        If strClipboard <> String.Empty Then

            ' We will do a simple fill right

            cellranges = SwDataGridView.GetSelectedCellsAsColumnRanges(DataGridView)
            For Each cellrange In cellranges
                For Each dgvc In cellrange
                    If Not dgvc.ReadOnly Then
                        dgvc.Value = strClipboard
                        StoreNewCellValue(dgvc.RowIndex, dgvc.ColumnIndex)
                    End If
                Next
            Next
        End If
        Exit Sub

PasteBadData:
        Beep()
    End Sub

    ''' <summary>
    ''' In each column range, cellrange(0)'s value is copied to the other editable cells and each is written
    ''' back. Ranges of one cell are left as they are.
    ''' </summary>
    Public Sub EditFillDown()

        ' We will now fill down for the multiple cell entry
        Dim cellranges As List(Of List(Of DataGridViewCell))
        Dim cellrange As List(Of DataGridViewCell)
        Dim intRowIndex As Integer
        Dim dgvcFirst As DataGridViewCell
        Dim dgvcNext As DataGridViewCell

        cellranges = SwDataGridView.GetSelectedCellsAsColumnRanges(DataGridView)
        For Each cellrange In cellranges
            If cellrange.Count > 1 Then
                dgvcFirst = cellrange(0)
                For intRowIndex = 1 To cellrange.Count - 1
                    dgvcNext = cellrange(intRowIndex)
                    If Not dgvcNext.ReadOnly Then
                        ' Copies the first cell's raw value object, and then each target goes
                        ' through StoreNewCellValue exactly as a typed edit would.
                        dgvcNext.Value = dgvcFirst.Value
                        StoreNewCellValue(dgvcNext.RowIndex, dgvcNext.ColumnIndex)
                    End If
                Next
            End If
        Next


    End Sub

    ''' <summary>
    ''' Writes the values down one column from intRowIndexStart, storing each one into its node.
    ''' Unlike paste and fill-down, it does not skip read-only cells, and intRowIndexStart must be a
    ''' valid row. Example: three values starting at row 8 of a 10-row grid fill rows 8 and 9 only.
    ''' </summary>
    Public Sub SetCellValues(listValues As List(Of String), ByVal intRowIndexStart As Integer, ByVal intColumnIndex As Integer)


        Dim intRowIndex As Integer
        Dim strValue As String
        Dim dgvc As DataGridViewCell

        intRowIndex = intRowIndexStart
        For Each strValue In listValues
            dgvc = DataGridView.Rows(intRowIndex).Cells(intColumnIndex)
            dgvc.Value = strValue
            StoreNewCellValue(intRowIndex, dgvc.ColumnIndex)
            intRowIndex = intRowIndex + 1
            If intRowIndex >= DataGridView.Rows.Count Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fires whenever a cell loses focus after validation, whether or not it was edited; this is
    ''' where typed edits reach the node.
    ''' </summary>
    Private Sub dgv_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        StoreNewCellValue(e.RowIndex, e.ColumnIndex)
    End Sub

    Private Sub dgv_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)


    End Sub

    ''' <summary>
    ''' Builds a new worksheet with the headers on row 1 and the grid rows from row 2. When no grid
    ''' is assigned it returns Nothing with strError set; when the workbook cannot be created,
    ''' strError holds whatever NewWorkbook set.
    ''' </summary>
    Public Function ExportToExcel(ByRef strError As String) As Microsoft.Office.Interop.Excel.Worksheet

        Dim excelworksheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim dgvc As DataGridViewColumn
        Dim i As Integer
        Dim j As Integer
        Dim strValue As String


        If DataGridView Is Nothing Then
            strError = "There is no data available"
            Return Nothing
        End If


        excelworksheet = SwExcel.Application.NewWorkbook(strError, Nothing)
        If excelworksheet Is Nothing Then
            Return Nothing
        End If

        ' we will now export the column headers
        For i = 1 To DataGridView.Columns.Count
            dgvc = DataGridView.Columns(i - 1)
            SwExcel.Cell.SetCellValue(excelworksheet, 1, i, dgvc.HeaderText)
        Next

        ' we will now export the column contents
        For j = 1 To DataGridView.Rows.Count
            For i = 0 To DataGridView.Columns.Count - 1
                strValue = DataGridView.Rows(j - 1).Cells(i).Value.ToString()
                SwExcel.Cell.SetCellValue(excelworksheet, j + 1, i + 1, strValue)

            Next
        Next

        SwExcel.ManualReports.CsvBoldHeadingRow(excelworksheet, 1, True)
        SwExcel.Range.AutoFitColumns(excelworksheet, 1, DataGridView.Columns.Count, -1)
        SwExcel.ManualReports.SetPageSetup(excelworksheet, Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait)

        Return excelworksheet
    End Function

#End Region


End Class
