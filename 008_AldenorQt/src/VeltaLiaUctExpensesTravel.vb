' Provides an editing panel for an estimate's travel expenses: round-trip driving costs, trip
' counts and costs per labor code, hotel stays and one other expense, each rolled up into a grand
' total. Initialize must be called first; it binds the estimate node, loads the model values into
' the controls and then recomputes every derived total. Edits flow through event chains: a
' Validated handler writes to the model, which updates a read-only total textbox, whose
' TextChanged handler recalculates the next total up. The round-trip chain is
' CalculateRoundTripCost, then txtRoundTripCost, then LoadDataGridView, then txtLaborTravelTotal,
' then CalculateTotal.
Imports System.Windows.Forms

Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Windows.Forms
Imports Aldenor.Windows.Forms.SwTextboxWrapper

Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.Node.Parts

Public Class VeltaLiaUctExpensesTravel

#Region " Fields & Properties "

    Private mvarEstimateNode As VeltaLiaEstimateNode
    ''' <summary>
    ''' Guards the one-time setup, so a second Initialize call does not add the Validated handler
    ''' again and fire it twice per edit.
    ''' </summary>
    Private mvarInitialized As Boolean = False
    ''' <summary>
    ''' Set while model values are copied into the controls, so CalculateRoundTripCost does not save
    ''' half-loaded controls back into the model.
    ''' </summary>
    Private mvarBeingInitialized As Boolean = False

    Public Property EstimateNode() As VeltaLiaEstimateNode
        Get
            Return mvarEstimateNode
        End Get
        Set(ByVal value As VeltaLiaEstimateNode)
            mvarEstimateNode = value
        End Set
    End Property

    ''' <summary>
    ''' Reads through EstimateNode, so it is only usable after Initialize has set the node.
    ''' </summary>
    Public ReadOnly Property TravelExpenseModel() As VeltaLiaEstimateTravelExpenseModel
        Get
            Return EstimateNode.EstimateModel.TravelExpenseModel
        End Get
    End Property

#End Region

#Region "Construction, Setup, Initialization"


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub Initialize(ByVal qtEstimateNode As VeltaLiaEstimateNode)
        'Make sure the sub is not being reentered while it is executing
        EstimateNode = qtEstimateNode
        ' Setting nudTravelDistanceToJobSite below raises ValueChanged, which calls
        ' CalculateRoundTripCost. Without this flag, that call would save the controls' old speed
        ' and cost text into the model before they are loaded.
        mvarBeingInitialized = True

        If Not mvarInitialized Then ' We only initialize the control one time
            InitializeTextBoxes()
            InitializeDataGridView()
            mvarInitialized = True
        End If

        ' The one-way hours are loaded after distance and speed. The stored value therefore
        ' replaces the one that TravelCalculateOneWayHours computes from their ValueChanged
        ' events.
        InitializeValuesFromTravelModel()

        mvarBeingInitialized = False

        'non-user initializations
        CalculateRoundTripCost()
        ' Called explicitly because txtRoundTripCost.TextChanged only fires when the text differs,
        ' so an unchanged round-trip cost would leave the grid unbuilt.
        LoadDataGridView()
        CalculateHotelCost()
        CalculateOtherExpenseTotal()
        CalculateTotal()

    End Sub

    Private Sub InitializeTextBoxes()
        'Set textboxes for currency
        For Each txtBox As TextBox In _
                        {txtCostPerMile, _
                         txtTollsPerRoundTrip, _
                         txtParkingPerRoundTrip, _
                         txtOtherCostsPerRoundTrip, _
                         txtCostOfHotelStay, _
                         txtOtherExpenseCost, _
                         txtTotalHotel, _
                         txtLaborTravelTotal, _
                         txtOtherExpensesTotal, _
                         txtTotal}
            ' Each currency box gets a range of 0 to Double.MaxValue. All of them, including the
            ' computed totals, share one Validated handler that reformats the text and recomputes
            ' the round-trip cost.
            Dim wrapper As New SwTextboxWrapper(txtBox, SwTextboxValidationType.Currency, 0, Double.MaxValue)
            txtBox.TextAlign = HorizontalAlignment.Right
            AddHandler txtBox.Validated, AddressOf txtRoundTripCosts_Validated
        Next

        Dim wrapperNumberHotelStays As New SwTextboxWrapper(txtNumberHotelStays, _
            SwTextboxValidationType.Integer, 0, Double.MaxValue)

    End Sub

    Private Sub InitializeDataGridView()

        SwDataGridView.FormatForReadOnlyTable(dgvTravelCostsByLaborCode, True, True)
        dgvTravelCostsByLaborCode.AutoGenerateColumns = False

    End Sub

    ''' <summary>
    ''' Only copies values into controls; the derived totals are filled in by the calculations
    ''' Initialize runs afterwards.
    ''' </summary>
    Private Sub InitializeValuesFromTravelModel()
        Dim travelExpeseModel As VeltaLiaEstimateTravelExpenseModel = EstimateNode.EstimateModel.TravelExpenseModel

        nudTravelDistanceToJobSite.Value = travelExpeseModel.DistancePerOneWayTrip
        nudTravelSpeed.Value = travelExpeseModel.AverageTravelSpeed
        nudTravelOneWayHours.Value = travelExpeseModel.TravelTimePerOnWayTrip

        txtCostPerMile.Text = travelExpeseModel.CostPerMile.ToString("C2")
        txtTollsPerRoundTrip.Text = travelExpeseModel.TollsPerRoundTrip.ToString("C2")
        txtParkingPerRoundTrip.Text = travelExpeseModel.ParkingPerRoundTrip.ToString("C2")
        txtOtherCostsPerRoundTrip.Text = travelExpeseModel.OtherCostsPerRoundTrip.ToString("C2")

        txtNumberHotelStays.Text = travelExpeseModel.NumberOfHotelStays.ToString
        txtCostOfHotelStay.Text = Me.TravelExpenseModel.CostOfHotelStay.ToString("C2")
        txtOtherExpenseCost.Text = TravelExpenseModel.OtherExpenseValue.ToString("C2")
        txtOtherExpenseDescription.Text = Me.TravelExpenseModel.OtherExpenseDescription


    End Sub

#End Region

#Region " Save "

    ''' <summary>
    ''' Writes only the round-trip fields; the hotel and other-expense fields are already written to
    ''' the model by their own Validated handlers.
    ''' </summary>
    Public Sub Save()

        SaveTravelExpensesToModel()

    End Sub

    Private Sub SaveTravelExpensesToModel()

        Dim travelExpeseModel As VeltaLiaEstimateTravelExpenseModel = EstimateNode.EstimateModel.TravelExpenseModel

        travelExpeseModel.DistancePerOneWayTrip = nudTravelDistanceToJobSite.Value
        travelExpeseModel.AverageTravelSpeed = nudTravelSpeed.Value
        travelExpeseModel.TravelTimePerOnWayTrip = nudTravelOneWayHours.Value

        ' Text that cannot be parsed is stored as 0.
        travelExpeseModel.CostPerMile = CDec(SwDouble.Parse(txtCostPerMile.Text, 0))
        travelExpeseModel.TollsPerRoundTrip = CDec(SwDouble.Parse(txtTollsPerRoundTrip.Text, 0))
        travelExpeseModel.ParkingPerRoundTrip = CDec(SwDouble.Parse(txtParkingPerRoundTrip.Text, 0))
        travelExpeseModel.OtherCostsPerRoundTrip = CDec(SwDouble.Parse(txtOtherCostsPerRoundTrip.Text, 0))

    End Sub

#End Region

    ''' <summary>
    ''' Row order comes from CreateDataTableFromLaborCodes. The last row (Total Cost) shows as
    ''' currency, and rows 0 and 1 (task and on-site hours) show two decimals. Column 0, the row
    ''' header, is left unformatted.
    ''' </summary>
    Private Sub dgvTravelCostsByLaborCode_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvTravelCostsByLaborCode.CellFormatting

        If e.RowIndex = dgvTravelCostsByLaborCode.Rows.Count - 1 AndAlso e.ColumnIndex > 0 Then
            e.Value = String.Format("{0:C2}", e.Value)
            e.FormattingApplied = True
        ElseIf e.RowIndex > -1 AndAlso e.RowIndex < 2 AndAlso e.ColumnIndex > 0 Then
            e.Value = String.Format("{0:F2}", e.Value)
            e.FormattingApplied = True
        End If


    End Sub

    Private Sub LoadDataGridView()

        Dim laborTotalsDataTable As DataTable = CreateDataTableFromLaborCodes()
        dgvTravelCostsByLaborCode.SuspendLayout()
        ' Columns are rebuilt on every load because the set of travel labor codes can change
        ' between loads.
        dgvTravelCostsByLaborCode.Columns.Clear()

        Dim ci As New SwDataGridView.SwDataGridViewColumnInitializer(dgvTravelCostsByLaborCode)
        ci.AddColumnString("RowHeader", "", DataGridViewContentAlignment.MiddleLeft)

        For Each column As DataColumn In laborTotalsDataTable.Columns
            ' RowHeader was already added above as a left-aligned string column, so it is skipped
            ' here to avoid a duplicate.
            If column.ColumnName = "RowHeader" Then
                'Do Nothing
            Else
                ci.AddColumnDouble(column.ColumnName, column.ColumnName)
            End If
        Next

        dgvTravelCostsByLaborCode.DataSource = laborTotalsDataTable
        dgvTravelCostsByLaborCode.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Builds a table with one Double column per labor code that requires travel, plus five fixed
    ''' rows. As a side effect it sets txtLaborTravelTotal, whose TextChanged handler updates the
    ''' grand total.
    ''' </summary>
    Private Function CreateDataTableFromLaborCodes() As DataTable
        Dim laborTotals As DataTable = EstimateNode.LaborItemManager.GetLaborTotalsAsDataTable(True, Nothing)
        Dim laborCodeList As VeltaLiaLaborCodeList = EstimateNode.EstimateModel.LaborCodes
        Dim returnDataTable As New DataTable

        returnDataTable.Columns.Add("RowHeader")

        For Each lc As VeltaLiaLaborCode In laborCodeList

            If Not lc.RequiresTravel Then
                'Do nothing
            Else
                returnDataTable.Columns.Add(lc.LaborCode, GetType(Double))
            End If

        Next

        Dim totalTaskHoursRow As DataRow = returnDataTable.NewRow
        Dim totalOnSiteHoursRow As DataRow = returnDataTable.NewRow
        Dim hoursPerVisitRow As DataRow = returnDataTable.NewRow
        Dim numberOfTripsRow As DataRow = returnDataTable.NewRow
        Dim totalCostRow As DataRow = returnDataTable.NewRow

        totalTaskHoursRow("RowHeader") = "Total Task Hours"
        totalOnSiteHoursRow("RowHeader") = "Total On Site Hours"
        hoursPerVisitRow("RowHeader") = "Hours Per Visit"
        numberOfTripsRow("RowHeader") = "Number Of Trips"
        totalCostRow("RowHeader") = "Total Cost"

        Dim roundTripCost As Double = EstimateNode.EstimateModel.TravelExpenseModel.GetRoundTripCost
        Dim lineTotal As Double
        Dim totalCost As Double = 0.0

        For Each lc As VeltaLiaLaborCode In laborCodeList

            If Not lc.RequiresTravel Then
                'Do Nothing
            Else
                ' Expects laborTotals to hold a row for each travel labor code; an empty Select
                ' result makes the (0) index throw.
                Dim laborTotalsDataRow As DataRow = laborTotals.Select("LaborCode = " & SwString.StrSql(lc.LaborCode))(0)
                Dim hoursWorked As Double = SwDataRow.GetDoubleValue(laborTotalsDataRow, "Total", 0, 0)
                totalTaskHoursRow(lc.LaborCode) = hoursWorked
                ' Example: 40 task hours with a PercentOnSite of 0.75 gives 30 on-site hours.
                Dim onSiteHours As Double = hoursWorked * lc.PercentOnSite
                totalOnSiteHoursRow(lc.LaborCode) = onSiteHours
                hoursPerVisitRow(lc.LaborCode) = lc.HoursPerVisit
                ' Example: 30 on-site hours at 8 hours per visit is 3.75, rounded up to 4 trips. A
                ' HoursPerVisit of zero gives no trips.
                Dim numberOfTrips As Double = If(lc.HoursPerVisit <> 0, Math.Ceiling(onSiteHours / lc.HoursPerVisit), 0.0)
                numberOfTripsRow(lc.LaborCode) = numberOfTrips
                ' Example: a round-trip cost of $120 over 4 trips gives $480 for this code, which
                ' is added to the labor travel total.
                lineTotal = roundTripCost * numberOfTrips
                totalCostRow(lc.LaborCode) = lineTotal
                totalCost += lineTotal
            End If


        Next

        txtLaborTravelTotal.Text = totalCost.ToString("C2")

        returnDataTable.Rows.Add(totalTaskHoursRow)
        returnDataTable.Rows.Add(totalOnSiteHoursRow)
        returnDataTable.Rows.Add(hoursPerVisitRow)
        returnDataTable.Rows.Add(numberOfTripsRow)
        returnDataTable.Rows.Add(totalCostRow)

        Return returnDataTable

    End Function


#Region " TextChanged Event Handlers "

    Private Sub txtRoundTripCosts_Validated(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim txtBox As TextBox = CType(sender, TextBox)
        ' Unparseable text becomes 0, so the box always ends up holding a two-decimal currency
        ' value.
        txtBox.Text = String.Format("{0:C2}", SwDouble.Parse(txtBox.Text, 0))
        CalculateRoundTripCost()

    End Sub

    Private Sub txtRoundTripCost_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtRoundTripCost.TextChanged

        LoadDataGridView()

    End Sub

    Private Sub nudTravelSpeed_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudTravelSpeed.ValueChanged

        TravelCalculateOneWayHours()

    End Sub


    Private Sub nudTravelDistanceToJobSite_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudTravelDistanceToJobSite.ValueChanged

        TravelCalculateOneWayHours()
        CalculateRoundTripCost()

    End Sub

    Private Sub TravelCalculateOneWayHours()

        ' Example: a distance of 60 at a speed of 30 gives 2 hours. NumericUpDown throws if the
        ' result falls outside its Minimum/Maximum.
        nudTravelOneWayHours.Value = SwDouble.Divide(CDbl(nudTravelDistanceToJobSite.Value), CDbl(nudTravelSpeed.Value))

    End Sub

    Private Sub CalculateRoundTripCost()

        ' Skipped during Initialize; Initialize calls this again once every control is loaded.
        If mvarBeingInitialized Then Exit Sub

        ' GetRoundTripCost reads from the model, so the current control values must be saved
        ' first.
        SaveTravelExpensesToModel()

        Dim rtCost As Double = EstimateNode.EstimateModel.TravelExpenseModel.GetRoundTripCost

        txtRoundTripCost.Text = rtCost.ToString("C2")

    End Sub

#End Region


#Region " Travel Costs By Labor Code "

    Private Sub btnViewEstimateModel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewEstimateModel.Click

        Dim estimateModelView As New VeltaLiaFormEstimate
        estimateModelView.Initialize(EstimateNode, VeltaLiaLaborCodeFields.TravelFields)
        estimateModelView.ShowDialog()
        ' Rebuilds the grid after the modal dialog closes, so it reflects the labor-code data as
        ' it stands then.
        LoadDataGridView()

    End Sub

#End Region

#Region " Other Expenses "

    Private Sub txtNumberHotelStays_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNumberHotelStays.Validated
        ' Unparseable text is stored as 0 hotel stays.
        TravelExpenseModel.NumberOfHotelStays = SwInteger.Parse(txtNumberHotelStays.Text, 0, "")
        CalculateHotelCost()
    End Sub

    Private Sub txtCostOfHotelStay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCostOfHotelStay.Validated
        TravelExpenseModel.CostOfHotelStay = SwDouble.Parse(txtCostOfHotelStay.Text, 0)
        CalculateHotelCost()
    End Sub

    Private Sub CalculateHotelCost()
        ' Updating this text fires txtTotalHotel.TextChanged, which carries the change on to the
        ' other-expense total and the grand total.
        txtTotalHotel.Text = Me.TravelExpenseModel.GetHotelCost.ToString("C2")
    End Sub

    Private Sub txtTotalHotel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTotalHotel.TextChanged
        CalculateOtherExpenseTotal()
    End Sub

    Private Sub txtOtherExpenseCost_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOtherExpenseCost.Validated
        TravelExpenseModel.OtherExpenseValue = SwDouble.Parse(txtOtherExpenseCost.Text, 0)
        CalculateOtherExpenseTotal()
    End Sub

    Private Sub txtOtherExpenseDescription_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOtherExpenseDescription.Validated
        TravelExpenseModel.OtherExpenseDescription = txtOtherExpenseDescription.Text
    End Sub


    Private Sub CalculateOtherExpenseTotal()
        ' Parses the displayed currency text rather than reading the model. Example: $50.00 other
        ' expense plus $300.00 hotel gives $350.00.
        txtOtherExpensesTotal.Text = (SwDouble.Parse(txtOtherExpenseCost.Text, 0) + SwDouble.Parse(txtTotalHotel.Text, 0)).ToString("C2")

    End Sub

    Private Sub txtOtherExpensesTotal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOtherExpensesTotal.TextChanged
        CalculateTotal()
    End Sub

    Private Sub txtLaborTravelTotal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLaborTravelTotal.TextChanged
        CalculateTotal()
    End Sub

    Private Sub CalculateTotal()
        ' Example: $350.00 of other expenses plus $480.00 of labor travel gives $830.00. Both
        ' inputs call this from their TextChanged handlers.
        txtTotal.Text = (SwDouble.Parse(txtOtherExpensesTotal.Text, 0) + SwDouble.Parse(txtLaborTravelTotal.Text, 0)).ToString("C2")
    End Sub


#End Region


End Class
