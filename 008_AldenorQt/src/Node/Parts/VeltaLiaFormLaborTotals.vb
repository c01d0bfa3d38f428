' Shows a read-only grid with hours, cost and sell price for each labor code of a part manager's
' engineering node, plus a bold TOTAL row. Initialize defines the grid columns, stores the manager
' and the labor code list, then builds the first table. RefreshTotals rebuilds the whole table
' from the node's system totals, either on request or when IncludeChildParts changes. Each rebuild
' ends in ReformatDataGridView, which bolds the last row and fits the form to the grid. The bold
' font is kept in a field so each rebuild can replace it and Disposed can release it.
Imports Aldenor.Windows.Forms.SwDataGridView

Namespace Node.Parts
Public Class VeltaLiaFormLaborTotals

    Private mvarPartManager As VeltaLiaPartManager
    Private mvarLaborCodes As VeltaLiaLaborCodeList
    Private mvarIncludeChildParts As Boolean
    Private mvarBoldFont As Font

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

    Public Property IncludeChildParts() As Boolean
        Get
            Return mvarIncludeChildParts
        End Get
        Set(ByVal boolValue As Boolean)
            ' The grid is rebuilt only when the value actually changes. RefreshTotals reads
            ' PartManager and LaborCodes, so both must already be set before this changes.
            If Not mvarIncludeChildParts = boolValue Then
                mvarIncludeChildParts = boolValue
                RefreshTotals()
            End If
        End Set
    End Property

    Public Sub Initialize(ByVal qtPartManager As VeltaLiaPartManager, ByVal qtLaborCodes As VeltaLiaLaborCodeList)

        FormatForReadOnlyTable(dgvLaborTotals, True, False)
        ' With auto-generation off, only the columns added below are shown. Their first arguments
        ' match the column names of the DataTable built in RefreshTotals.
        dgvLaborTotals.AutoGenerateColumns = False

        Dim columnInitializer As New SwDataGridViewColumnInitializer(dgvLaborTotals)
        columnInitializer.AddColumnString("LaborCode", "Labor Code    ", DataGridViewContentAlignment.MiddleLeft)
        columnInitializer.AddColumnString("Description", "Description", DataGridViewContentAlignment.MiddleLeft)
        columnInitializer.AddColumnDouble("TotalHours", "Total Hours", "F2")
        columnInitializer.AddColumnDouble("HourlyRateCost", "Cost Rate", "C2")
        columnInitializer.AddColumnDouble("TotalCost", "Total Cost", "C2")
        columnInitializer.AddColumnDouble("HourlyRateEstimate", "Sell Price Rate", "C2")
        columnInitializer.AddColumnDouble("TotalCustomerPrice", "Total Sell Price", "C2")
        DisableColumnSorting(dgvLaborTotals)

        Me.PartManager = qtPartManager
        Me.LaborCodes = qtLaborCodes

        RefreshTotals()

    End Sub

    Public Sub RefreshTotals()

        Dim dblSellPriceTotal As Double
        Dim dblCostTotal As Double
        Dim dblHoursTotal As Double

        ' Hours per labor code come from the node's totals, covering child parts only when
        ' IncludeChildParts is set.
        Dim qtLf As VeltaLiaSystemTotals = PartManager.QtNode().GetSystemTotals(Me.IncludeChildParts, False)

        Dim dt As New DataTable
        dt.Columns.Add("LaborCode", GetType(String))
        dt.Columns.Add("Description", GetType(String))
        dt.Columns.Add("TotalHours", GetType(Double))
        dt.Columns.Add("HourlyRateCost", GetType(Double))
        dt.Columns.Add("TotalCost", GetType(Double))
        dt.Columns.Add("HourlyRateEstimate", GetType(Double))
        dt.Columns.Add("TotalCustomerPrice", GetType(Double))

        dblHoursTotal = 0
        dblCostTotal = 0
        dblSellPriceTotal = 0

        For Each qtLaborCode As VeltaLiaLaborCode In LaborCodes

            ' A labor code with no recorded hours gets the default 0, so it still shows as a row
            ' with zero hours and zero totals.
            Dim dblHours As Double = qtLf.LaborFactorTotals.GetLaborFactorValue(qtLaborCode.LaborCode, 0)

            ' Both totals are hours times the code's hourly rate. For example, 2.5 hours at a cost
            ' rate of 40 and a sell rate of 60 gives a cost of 100 and a sell price of 150.
            Dim dblLaborCodeCost As Double = dblHours * qtLaborCode.HourlyCostRate

            Dim dblLaborCodeSellPrice As Double = dblHours * qtLaborCode.HourlySellRate

            dt.Rows.Add(qtLaborCode.LaborCode, qtLaborCode.Description, dblHours, qtLaborCode.HourlyCostRate, dblLaborCodeCost, qtLaborCode.HourlySellRate, dblLaborCodeSellPrice)

            dblHoursTotal += dblHours
            dblCostTotal += dblLaborCodeCost
            dblSellPriceTotal += dblLaborCodeSellPrice

        Next

        ' The rate cells are DBNull because summing rates has no meaning, so they show blank in
        ' the TOTAL row.
        dt.Rows.Add("TOTAL", "", dblHoursTotal, DBNull.Value, dblCostTotal, DBNull.Value, dblSellPriceTotal)

        dgvLaborTotals.DataSource = dt

        ReformatDataGridView()

    End Sub

    Private Sub ReformatDataGridView()

        ' The TOTAL row is added last, so it is expected to be the grid's final row.
        Dim lastRow As DataGridViewRow = dgvLaborTotals.Rows(dgvLaborTotals.RowCount - 1)

        ' The new font is created and assigned before the old one is disposed, so the row never
        ' points at a disposed font.
        Dim previousFont As Font = mvarBoldFont
        mvarBoldFont = New Font(dgvLaborTotals.Font, FontStyle.Bold)

        Dim style As DataGridViewCellStyle = New DataGridViewCellStyle
        style.Font = mvarBoldFont

        lastRow.DefaultCellStyle = style
        If previousFont IsNot Nothing Then previousFont.Dispose()

        Dim usedSize As Size = GetUsedSize(dgvLaborTotals)

        ' The form grows to the grid's used area plus fixed margins for borders and caption.
        Me.Width = usedSize.Width + 40
        Me.Height = usedSize.Height + 80

    End Sub

    Private Sub VeltaLiaFormLaborTotals_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' After the form loads, this runs again so the bold row and the form size are applied to
        ' the displayed grid.
        ReformatDataGridView()

    End Sub

    Private Sub VeltaLiaFormLaborTotals_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        If mvarBoldFont IsNot Nothing Then
            mvarBoldFont.Dispose()
            mvarBoldFont = Nothing
        End If
    End Sub
End Class
End Namespace
