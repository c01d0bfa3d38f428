' Presents diagnostic views of a valve table passed in by a valve sizer form: the raw valve rows,
' a per-group summary, and a grouped table whose grid columns are built by hand. Initialize must
' run first, because it stores the table that the grouped view reads and hooks the table's view so
' that any list change rebuilds the grouped grid. The body-size checkbox rebuilds the same grid
' with a different grouping option. The recommendation section reads flow or Cv from text boxes
' and walks the displayed groups to reach their valves.
Imports Aldenor
Imports Aldenor.Windows.Forms
Imports Aldenor.Data

Public Class frmDiagnostic

#Region "Properties"

    ''' <summary>
    ''' Set by Initialize; LoadGroupDisplayTest and RecommendPressureDependent read it, so they need
    ''' it assigned first.
    ''' </summary>
    Private mvarValves As ValveTable
    Private mvarValveForm As frmValveSizer

    Public Property ValveForm() As frmValveSizer
        Get
            Return mvarValveForm
        End Get
        Set(ByVal Value As frmValveSizer)
            mvarValveForm = Value
        End Set
    End Property

    Public Property Valves() As ValveTable
        ' ==============================================================================
        '   Invocation:
        '
        '   Arguments:
        '     none
        '   
        '   Return values:
        '     none
        ' ==============================================================================
        Get
            Return mvarValves
        End Get
        Set(ByVal Value As ValveTable)
            mvarValves = Value
        End Set
    End Property

#End Region

#Region "Public Methods"

    Public Sub Initialize(ByVal frm As frmValveSizer, ByVal valveData As ValveTable)
        ' All three grids are made read-only before any data is bound to them.
        SwDataGridView.FormatForReadOnlyTable(dgvValves, True, True)
        SwDataGridView.FormatForReadOnlyTable(dgvGroups, True, True)
        SwDataGridView.FormatForReadOnlyTable(dgvGroupDisplayTest, True, True)
        ' Set valve form
        ValveForm = frm
        ' Setup validation with valve data view events
        AddHandler valveData.ValveDataView.ListChanged, AddressOf ValvesDv_ListChanged
        ' Set the valves object
        Valves = valveData

        ' Turning off automatic columns means only the columns LoadGroupDisplayTest builds are
        ' shown; that call comes after Valves is set because it reads the table through that
        ' property.
        dgvGroupDisplayTest.AutoGenerateColumns = False
        LoadGroupDisplayTest()
        ' Format the datagrids for display
        dgvValves.DataSource = Valves.ValveDataView
    End Sub
#End Region

#Region "Control Events"

    Private Sub frmDiagnostic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Raised on each add, delete, change or reset in the valve view, so the grouped grid is
    ''' rebuilt in full every time.
    ''' </summary>
    Private Sub ValvesDv_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        LoadGroupDisplayTest()
    End Sub

    Private Sub SetValvesCount()
        ' Shows the number of rows in the valve grid, which follows its bound view.
        txtTotalValves.Text = dgvValves.RowCount.ToString
    End Sub

    Private Sub UpdateGroupsTable()
        Const blnDebug As Boolean = True
        If blnDebug Then
            Exit Sub
        End If
        If dgvValves.DataSource Is Nothing Then
            Exit Sub
        End If
        Dim dv As DataView = dgvValves.DataSource
        ' Maps each group key to its summary row so later valves of that group update it in place;
        ' Cv values 10, 25 and 15 in one group end as Count 3, MinCv 10, MaxCv 25.
        Dim groups As New Dictionary(Of String, DataRow)
        Dim dt As New DataTable
        dt.Columns.Add("GroupKey")
        dt.Columns.Add("Count")
        dt.Columns.Add("MinCv")
        dt.Columns.Add("MaxCv")
        For Each drv As DataRowView In dv

            Dim groupKey As String = SwDataRow.GetStringValue(drv.Row, "ValveGroupKey", "", "")
            If Not groups.ContainsKey(groupKey) Then
                Dim dr1 As DataRow = dt.NewRow
                dr1("GroupKey") = groupKey
                dr1("Count") = 1
                dr1("MinCv") = drv.Item("ValveCvRating")
                dr1("MaxCv") = drv.Item("ValveCvRating")
                dt.Rows.Add(dr1)
                groups.Add(groupKey, dr1)
            Else
                Dim dr1 As DataRow = groups.Item(groupKey)
                dr1("Count") = SwDataRow.GetIntegerValue(dr1, "Count", 0, 0) + 1

                Dim minCv As Integer = SwDataRow.GetIntegerValue(dr1, "MinCv", 0, 0)
                Dim maxCv As Integer = SwDataRow.GetIntegerValue(dr1, "MaxCv", 0, 0)
                Dim valveCv As Integer = SwDataRow.GetIntegerValue(drv.Row, "ValveCvRating", 0, 0)
                If minCv > valveCv Then
                    dr1("MinCv") = valveCv
                End If
                If maxCv < valveCv Then
                    dr1("MaxCv") = valveCv
                End If
            End If
        Next
        dgvGroups.DataSource = dt
        txtGroupCount.Text = groups.Count.ToString
    End Sub

    Private Sub LoadGroupDisplayTest()
        Dim dt As DataTable = Valves.GetValvesByGroup(DalvirixGlobals.Current.Region, chkIncludeBodySize.Checked, False, False)
        ' The data source is detached before the columns are cleared and rebuilt, then reattached
        ' once the new columns exist.
        dgvGroupDisplayTest.DataSource = Nothing
        dgvGroupDisplayTest.Columns.Clear()
        ' Starting at 1 leaves column 0 of the returned table out of the grid.
        For index As Integer = 1 To dt.Columns.Count - 1

            Dim dc As New DataGridViewTextBoxColumn
            dc.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Dim columnName As String = dt.Columns(index).ColumnName
            ' Names containing Text lose their last four characters, so PriceText is headed Price.
            If columnName.Contains("Text") Then
                dc.HeaderText = columnName.Substring(0, columnName.Length - 4)
            Else
                dc.HeaderText = columnName
            End If
            dc.DataPropertyName = columnName
            dc.SortMode = DataGridViewColumnSortMode.NotSortable
            ' Indices 1 to 5 are the first five displayed columns, which stay frozen while the
            ' rest scroll sideways.
            If index <= 5 Then
                dc.Frozen = True
            End If
            dgvGroupDisplayTest.Columns.Add(dc)
        Next
        dgvGroupDisplayTest.DataSource = dt
    End Sub

#End Region

    Private Sub chkIncludeBodySize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeBodySize.CheckedChanged
        LoadGroupDisplayTest()
    End Sub

#Region "Recommended"
    Private Sub btnShowRecommended_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowRecommended.Click
        ShowRecommended()
    End Sub

    Private Sub ShowRecommended()

    End Sub

    Private Sub RecommendPressureIndependent()
        ' first need the flow to determine the recommendation
        Dim flow As Double = 0
        Double.TryParse(txtFlow.Text, flow)
        If flow = 0 Then

        End If
    End Sub

    Private Sub RecommendPressureDependent()
        Dim Cv As Double = 0
        ' TryParse leaves 0 when the text is not a number, so blank, invalid and zero input all
        ' return early.
        Double.TryParse(txtCv.Text, Cv)
        If Cv = 0 Then

            Return
        End If
        Dim groupKey As String = String.Empty
        ' Filtering a separate DataView over a copied table leaves the view bound to dgvValves
        ' unchanged.
        Dim dv As New DataView(Valves.ValveDataView.ToTable)
        For Each dvr As DataGridViewRow In dgvGroupDisplayTest.Rows
            Dim dr As DataRow = CType(dvr.DataBoundItem, DataRowView).Row
            groupKey = SwDataRow.GetStringValue(dr, "ValveGroupKey", "", "")
            ' Apostrophes are doubled so that a key containing one still forms a valid filter
            ' expression.
            dv.RowFilter = "ValveGroupKey = '" & groupKey.Replace("'", "''") & "'"
            For Each drv As DataRowView In dv
                Dim valveDr As DataRow = drv.Row
                Dim valveCv As Double = SwDataRow.GetDoubleValue(valveDr, "ValveCvRating", 0, 0)

            Next

        Next
    End Sub

#End Region

End Class
