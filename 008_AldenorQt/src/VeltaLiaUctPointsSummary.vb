' Shows a read-only grid of point counts by type for one engineering node, with a bold "Total" row
' appended at the end. Initialize must run before anything else: it builds the grid columns once,
' moves the point-manager event handlers from any previous node to the new one, then fills the
' grid. Every list or point change on the current node rebuilds and rebinds the whole table, and
' disposal detaches the handlers.
#Region " Imports "

Option Strict On
Option Explicit On
Option Infer On

Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Windows.Forms

#End Region

Public Class VeltaLiaUctPointsSummary

#Region " Fields "

    Private mvarEngineeringNode As VeltaLiaEngineeringNode
    Private mvarIncludeChildren As Boolean
    ''' <summary>
    ''' Keeps the grid columns from being added again when Initialize is called for another node,
    ''' which would duplicate them.
    ''' </summary>
    Private mvarInitialized As Boolean = False

#End Region

#Region " Properties "

    Public Property EngineeringNode() As VeltaLiaEngineeringNode
        Get
            Return mvarEngineeringNode
        End Get
        Set(ByVal Value As VeltaLiaEngineeringNode)
            mvarEngineeringNode = Value
        End Set
    End Property

    Public Property IncludeChildren() As Boolean
        Get
            Return mvarIncludeChildren
        End Get
        Set(ByVal Value As Boolean)
            mvarIncludeChildren = Value
        End Set
    End Property

    Public ReadOnly Property IsSystemNode() As Boolean
        Get
            ' False when no node is set, because TypeOf on Nothing yields False.
            Return TypeOf EngineeringNode Is VeltaLiaSystemNode
        End Get
    End Property

#End Region

#Region " Methods "

    Public Sub Initialize(ByVal qtNode As VeltaLiaEngineeringNode)

        If Not mvarInitialized Then
            InitializeDataGridView()
            mvarInitialized = True
        End If

        ' Detaching before switching means the old node's events stop refreshing this grid, and
        ' re-initializing with the same node leaves one subscription instead of two.
        If EngineeringNode IsNot Nothing Then
            RemoveHandler EngineeringNode.PointManager.ListChanged, AddressOf Points_ListChanged
            RemoveHandler EngineeringNode.PointManager.PointChanged, AddressOf Points_ListChanged
        End If

        EngineeringNode = qtNode

        ' qtNode must not be Nothing, since its PointManager is read here.
        AddHandler EngineeringNode.PointManager.ListChanged, AddressOf Points_ListChanged
        AddHandler EngineeringNode.PointManager.PointChanged, AddressOf Points_ListChanged

        EngineeringNode = qtNode

        RefreshPointCounts()

    End Sub

    Private Sub InitializeDataGridView()

        SwDataGridView.FormatForReadOnlyTable(dgvPointsSummary, True, True)
        ' Only the two bound columns are shown, not every column of the table.
        dgvPointsSummary.AutoGenerateColumns = False

        AddColumn("colPointType", "Point Type", "PointTypeDescription")
        AddColumn("colTotal", "Total", "Total")

    End Sub

    Private Function AddColumn(ByVal strColumnName As String, ByVal strHeaderText As String, ByVal strDataPropertyName As String, Optional ByVal strFormatString As String = "") As DataGridViewColumn

        Dim thisColumn As New DataGridViewTextBoxColumn()
        With thisColumn
            .Name = strColumnName
            .HeaderText = strHeaderText
            .DefaultCellStyle.Format = strFormatString
            .DataPropertyName = strDataPropertyName
        End With
        ' Columns.Add returns the new column's index, which is used to return the added column.
        Dim intIndex As Integer = dgvPointsSummary.Columns.Add(thisColumn)
        Return dgvPointsSummary.Columns(intIndex)

    End Function

    Private Sub Points_ListChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        RefreshPointCounts()

    End Sub

    Private Sub RefreshPointCounts()

        Dim dt As DataTable = EngineeringNode.PointManager.GetPointCountsAsDataTable(Not IsSystemNode, Nothing)
        Dim dblTotal As Double = 0
        For Each row As DataRow In dt.Rows
            ' Sums the per-type totals, so rows of 3 and 5 give 8.
            dblTotal += SwDataRow.GetDoubleValue(row, "Total", 0, 0)
        Next
        ' The summary row is added after summing so it is not counted in itself; it is always
        ' last, which BoldLastRow depends on.
        Dim dr As DataRow = dt.NewRow
        dr.Item("PointTypeDescription") = "Total"
        dr.Item("Total") = dblTotal
        dt.Rows.Add(dr)
        dgvPointsSummary.DataSource = dt

        SwDataGridView.BoldLastRow(dgvPointsSummary)

    End Sub

    Private Sub VeltaLiaUctPointsSummary_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        ' Bolds the Total row again whenever visibility changes, so it stays bold once the control
        ' is shown.
        SwDataGridView.BoldLastRow(dgvPointsSummary)

    End Sub

    Private Sub VeltaLiaUctPointsSummary_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        ' Unhooks the node so it neither keeps this control alive nor refreshes its grid.
        If EngineeringNode IsNot Nothing Then
            RemoveHandler EngineeringNode.PointManager.ListChanged, AddressOf Points_ListChanged
            RemoveHandler EngineeringNode.PointManager.PointChanged, AddressOf Points_ListChanged
        End If

    End Sub

#End Region

End Class
