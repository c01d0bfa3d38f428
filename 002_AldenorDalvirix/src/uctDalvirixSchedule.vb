' A user control that shows the schedule of selected valves and actuators in five tabbed grids:
' water, steam, pressure independent, damper actuator and retrofit. Each grid is bound through a
' BindingSource and a DataView sorted by PosNumeric to a table held by a ScheduleDataManager.
' Initialize must run first; it stores the owning sizer form, creates the manager, builds every
' grid's columns and handlers once, and then applies the chosen column set, which later option
' changes re-apply without rebuilding. Grid events wrap each bound row in a ScheduleRow to format
' link cells, open edit dialogs, renumber positions and recompute totals. Three ignore flags
' silence these handlers while the manager rewrites rows, and export, report and print calls hand
' the manager to a DalvirixProject.
Imports Aldenor.Data

Public Class uctDalvirixSchedule

    ''' <summary>
    ''' Owning sizer form, set by Initialize; grid formatting, control placement and starting or
    ''' cancelling a row edit all go through it, so it must be set before any of those run.
    ''' </summary>
    Private mvarValveSizer As frmValveSizer
    ''' <summary>
    ''' Created in Initialize; it supplies the column headers, the five schedule tables, totals and
    ''' all row changes that the grids display.
    ''' </summary>
    Private mvarSchedule As ScheduleDataManager
    ''' <summary>
    ''' Row picked with a grid's Edit button; UpdateCurrentScheduleRow writes the new valve and
    ''' actuator into it, so it must be set before that call.
    ''' </summary>
    Private mvarSelectedRow As ScheduleRow
    ''' <summary>
    ''' True while a row is deleted or positions are renumbered; DataBindingComplete and
    ''' CellFormatting then return at once so they do not wrap rows that are mid-change.
    ''' </summary>
    Private mvarIgnoreDatabinding As Boolean = False
    ''' <summary>
    ''' Stops CellValueChanged from re-entering itself when committing and renumbering a Pos value
    ''' changes grid cells again.
    ''' </summary>
    Private mvarIgnoreCellValueChanged As Boolean = False
    ''' <summary>
    ''' Pos value returned by the manager after renumbering; CellEndEdit selects and scrolls to the
    ''' matching row and then resets it to empty, which means nothing to select.
    ''' </summary>
    Private mvarNewPos As String = String.Empty
    ''' <summary>
    ''' Raised only for the span of a row deletion in dgcButtonClick.
    ''' </summary>
    Private mvarIgnoreCellValidating As Boolean = False

#Region "Properties"
    Protected Property DataManager() As ScheduleDataManager
        Get
            Return mvarSchedule
        End Get
        Set(value As ScheduleDataManager)
            mvarSchedule = value
        End Set
    End Property

    ''' <summary>
    ''' Technical and Ordering follow their option buttons; Custom is the fallback, so it is
    ''' returned both when the custom option is checked and when neither of the other two is.
    ''' </summary>
    Public ReadOnly Property SelectedColumnSet() As ScheduleColumnSets
        Get
            If optShowValveSelection.Checked = True Then
                Return ScheduleColumnSets.Technical
            ElseIf optShowPriceAndNotes.Checked = True Then
                Return ScheduleColumnSets.Ordering
            Else
                Return ScheduleColumnSets.Custom
            End If
        End Get
    End Property

    Public Property ValveSizer() As frmValveSizer
        Get
            Return mvarValveSizer
        End Get
        Set(value As frmValveSizer)
            mvarValveSizer = value
        End Set
    End Property

    Public Property SelectedRow() As ScheduleRow
        Get
            Return mvarSelectedRow
        End Get
        Set(ByVal value As ScheduleRow)
            mvarSelectedRow = value
        End Set
    End Property

    ''' <summary>
    ''' Compares the selected page by reference with each tab page; Unknown comes back when the
    ''' selected page is none of the five.
    ''' </summary>
    Public ReadOnly Property ActiveApplicationTab() As ScheduleTableName
        Get
            If tpWater.Equals(Me.tcSchedules.SelectedTab) Then
                Return ScheduleTableName.Water
            ElseIf tpSteam.Equals(Me.tcSchedules.SelectedTab) Then
                Return ScheduleTableName.Steam
            ElseIf tpPressureIndependent.Equals(Me.tcSchedules.SelectedTab) Then
                Return ScheduleTableName.PressureIndependent
            ElseIf tpDamperActuator.Equals(Me.tcSchedules.SelectedTab) Then
                Return ScheduleTableName.DamperActuator
            ElseIf tpRetrofit.Equals(Me.tcSchedules.SelectedTab) Then
                Return ScheduleTableName.Retrofit
            Else
                Return ScheduleTableName.Unknown
            End If
        End Get
    End Property
#End Region

#Region "Initialize"
    Public Sub Initialize(ByVal formValveSizer As frmValveSizer)
        ' The sizer must be stored before the formatting and positioning calls below, which all
        ' call into it.
        ValveSizer = formValveSizer

        DataManager = New ScheduleDataManager

        Call DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")

        FormatScheduleDataGridView(Me.dgvScheduleWater)
        FormatScheduleDataGridView(Me.dgvScheduleSteam)
        FormatScheduleDataGridView(Me.dgvSchedulePressureIndependent)
        FormatScheduleDataGridView(Me.dgvScheduleDamperActuator)
        FormatScheduleDataGridView(Me.dgvScheduleRetrofit)

        CorrectControlPositioning()
        ' The grand and per-application totals are shown only for the AM region; elsewhere the
        ' labels and boxes stay hidden.
        Me.ValveSizer.SetControlsVisible(New Control() {lblGrandTotal, txtGrandTotal, lblApplicationTotal, txtApplicationTotal}, (DalvirixGlobals.Current.Region = DalvirixRegion.AM))

        ' Outside developer mode the damper actuator and retrofit tabs are removed from view, but
        ' their grids are still built and loaded below.
        If DalvirixGlobals.Current.DeveloperMode = False Then
            tcSchedules.TabPages.Remove(tpDamperActuator)
            tcSchedules.TabPages.Remove(tpRetrofit)
        End If

        ' Runs last because it reads DataManager and the sizer, both set above.
        Call LoadScheduleManager()
    End Sub


    ''' <summary>
    ''' Applies the sizer's shared grid look, then fixes column widths and turns off read-only so
    ''' Pos, Qty and Tag can be edited in place.
    ''' </summary>
    Private Sub FormatScheduleDataGridView(dgv As DataGridView)
        ValveSizer.FormatDataGridView(dgv)
        dgv.AllowUserToResizeColumns = False
        dgv.ReadOnly = False
    End Sub

    ''' <summary>
    ''' Each call takes a control that is already placed as its second argument, so the order
    ''' matters: the custom option is placed against the button first, then each option against the
    ''' one placed just before it.
    ''' </summary>
    Private Sub CorrectControlPositioning()
        Call Me.ValveSizer.AdjustControlPositioning(Me.optShowCustom, Me.btnSelectCustomAttributes)
        Call Me.ValveSizer.AdjustControlPositioning(Me.optShowPriceAndNotes, Me.optShowCustom)
        Call Me.ValveSizer.AdjustControlPositioning(Me.optShowValveSelection, Me.optShowPriceAndNotes)
    End Sub

    ''' <summary>
    ''' Keeps the Y position and moves ctlLeft so its right edge sits 6 pixels left of ctlRight;
    ''' with ctlRight at X 200 and a width of 80, ctlLeft lands at X 114.
    ''' </summary>
    Private Sub AdjustPositioning(ByVal ctlLeft As Control, ByVal ctlRight As Control)
        ctlLeft.Location = New Point(ctlRight.Location.X - (ctlLeft.Width + 6), ctlLeft.Location.Y)
    End Sub
#End Region

#Region "Load Schedules"
    Private Sub LoadScheduleManager()
        ' First-time load builds and binds every grid, then applies the column set.
        LoadScheduleTables(True)
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the option turning off as well as on; the early exit gives one
    ''' reload per switch.
    ''' </summary>
    Private Sub optShowValveSelection_CheckedChanged(sender As Object, e As EventArgs) Handles optShowValveSelection.CheckedChanged
        If optShowValveSelection.Checked = False Then Exit Sub
        Call LoadScheduleTables(False)
    End Sub
    Private Sub optShowPriceAndNotes_CheckedChanged(sender As Object, e As EventArgs) Handles optShowPriceAndNotes.CheckedChanged
        If optShowPriceAndNotes.Checked = False Then Exit Sub
        Call LoadScheduleTables(False)
    End Sub

    Private Sub optShowCustom_CheckedChanged(sender As Object, e As EventArgs) Handles optShowCustom.CheckedChanged
        If optShowCustom.Checked = False Then Exit Sub
        Call LoadScheduleTables(False)
    End Sub

    ''' <summary>
    ''' The dialog edits the manager's custom column choices for the selected tab. If Custom was not
    ''' checked, checking it raises its CheckedChanged, which reloads; otherwise the reload is
    ''' called directly, so either way the grids reload once.
    ''' </summary>
    Private Sub btnSelectCustomAttributes_Click(sender As Object, e As EventArgs) Handles btnSelectCustomAttributes.Click
        Dim frm As New frmCustomScheduleAttributes

        frm.Initialize(DataManager, tcSchedules.SelectedTab.Name)
        If frm.ShowDialog = DialogResult.OK Then
            If optShowCustom.Checked = False Then
                optShowCustom.Checked = True
            Else
                Call LoadScheduleTables(False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds a grid's columns from scratch: the Edit and Del image buttons first, with no Tag,
    ''' then one column per manager header that belongs to this schedule. LoadScheduleTable later
    ''' treats untagged columns as always visible and places them first. Binding and handler wiring
    ''' happen only when a table is given.
    ''' </summary>
    Public Sub InitializeScheduleTable(intScheduleTableName As ScheduleTableName, dgv As DalvirixDataGridView, dt As DataTable)
        Dim intColumnSet As ScheduleColumnSets = SelectedColumnSet
        Dim dgvButtonColumn As DataGridViewImageButtonColumn

        ' Selection events stay suppressed while columns are cleared and added; re-enabling
        ' happens only inside the binding block below.
        dgv.IgnoreSelectionChanged = True

        dgv.Columns.Clear()

        dgvButtonColumn = New DataGridViewImageButtonColumn
        With dgvButtonColumn
            .Text = "Edit"
            .Name = "Edit"
            .HeaderText = ""
            .UseColumnTextForButtonValue = False
            .MinimumWidth = 25
            ' The image path is built from the application folder, with backslashes turned into
            ' forward slashes before loading.
            .Image = Image.FromFile((Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources/arrow.bmp").Replace("\", "/"))
        End With
        dgv.Columns.Add(dgvButtonColumn)

        dgvButtonColumn = New DataGridViewImageButtonColumn
        With dgvButtonColumn
            .Text = "Del"
            .Name = "Del"
            .HeaderText = ""
            .UseColumnTextForButtonValue = False
            .MinimumWidth = 25
            .Image = Image.FromFile((Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources/delete.bmp").Replace("\", "/"))
        End With
        dgv.Columns.Add(dgvButtonColumn)

        ' The manager's header order sets the initial column order; headers whose table list lacks
        ' this schedule are skipped.
        For Each columnHeader As ScheduleColumnHeader In DataManager.ColumnHeaders
            If columnHeader.HasScheduleTable(intScheduleTableName) = False Then
                Continue For
            End If
            dgv.Columns.Add(columnHeader.GetDgvHeader)
        Next

        If dt IsNot Nothing Then
            Dim dv As New DataView(dt)
            Dim bsScheduleData As BindingSource
            ' Rows are shown in PosNumeric order, not in the table's own row order.
            dv.Sort = "PosNumeric ASC"

            bsScheduleData = New BindingSource()
            bsScheduleData.DataSource = dv
            dgv.DataSource = bsScheduleData

            dgv.IgnoreSelectionChanged = False
            dgv.EditMode = DataGridViewEditMode.EditOnEnter
            dgv.ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable
            ' LoadScheduleTables calls this once per grid, so each handler is attached once;
            ' calling it again for the same grid would add a second copy of every handler.
            AddHandler dgv.DataBindingComplete, AddressOf Me.dgv_DataBindingComplete
            AddHandler dgv.CellFormatting, AddressOf Me.dgv_CellFormatting
            AddHandler dgv.CellEndEdit, AddressOf Me.dgv_CellEndEdit
            AddHandler dgv.CellValidating, AddressOf Me.dgv_CellValidating
            AddHandler dgv.CellValidated, AddressOf Me.dgv_CellValidated
            AddHandler dgv.CellValueChanged, AddressOf Me.dgv_CellValueChanged
            AddHandler dgv.EditingControlShowing, AddressOf Me.dgv_EditControlShown
            AddHandler dgv.RowPrePaint, AddressOf Me.dgv_RowPrePaint
            AddHandler dgv.SelectionChanged, AddressOf Me.dgv_SelectionChanged
            AddHandler dgv.CellClick, AddressOf dgv_CellClick
            AddHandler dgv.RowsAdded, AddressOf dgv_RowsAdded
            ' Mono's grid raises neither RowsAdded nor DataBindingComplete for a row added to the
            ' bound table, so there the list's own event runs the same two handlers.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                ' Only ItemAdded passes; the new item's index is wrapped as a one-row RowsAdded
                ' event, followed by a full reformat of the grid.
                AddHandler bsScheduleData.ListChanged, Sub(sender As Object, e As System.ComponentModel.ListChangedEventArgs)
                                                           If e.ListChangedType <> System.ComponentModel.ListChangedType.ItemAdded Then Exit Sub
                                                           dgv_RowsAdded(dgv, New DataGridViewRowsAddedEventArgs(e.NewIndex, 1))
                                                           dgv_DataBindingComplete(dgv, e)
                                                       End Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' On the first call the five grids are built and bound and the tab handler is hooked; every
    ''' call then re-applies the chosen column set to each grid.
    ''' </summary>
    Public Sub LoadScheduleTables(boolFirstTime As Boolean)
        If boolFirstTime Then
            Call InitializeScheduleTable(ScheduleTableName.Water, dgvScheduleWater, DataManager.WaterSchedule)
            Call InitializeScheduleTable(ScheduleTableName.Steam, dgvScheduleSteam, DataManager.SteamSchedule)
            Call InitializeScheduleTable(ScheduleTableName.PressureIndependent, dgvSchedulePressureIndependent, DataManager.PressureIndependentSchedule)
            Call InitializeScheduleTable(ScheduleTableName.DamperActuator, dgvScheduleDamperActuator, DataManager.DamperActuatorSchedule)
            Call InitializeScheduleTable(ScheduleTableName.Retrofit, dgvScheduleRetrofit, DataManager.RetrofitSchedule)
            AddHandler tcSchedules.SelectedIndexChanged, AddressOf Me.TcSchedules_SelectedIndexChanged

            ' Run once by hand so the totals label and application total match the tab selected at
            ' start.
            Call TcSchedules_SelectedIndexChanged(Nothing, Nothing)
        End If

        If DataManager Is Nothing Then
            Return
        End If

        Call LoadScheduleTable(ScheduleTableName.Water, dgvScheduleWater)
        Call LoadScheduleTable(ScheduleTableName.Steam, dgvScheduleSteam)
        Call LoadScheduleTable(ScheduleTableName.PressureIndependent, dgvSchedulePressureIndependent)
        Call LoadScheduleTable(ScheduleTableName.DamperActuator, dgvScheduleDamperActuator)
        Call LoadScheduleTable(ScheduleTableName.Retrofit, dgvScheduleRetrofit)
    End Sub

    ''' <summary>
    ''' Shows and orders columns for the chosen column set without rebuilding them. Untagged button
    ''' columns take the first display indices; a tagged column is visible only if its ColumnId is
    ''' in the set, and its index is the number of button columns plus its place in the set. With
    ''' Edit and Del at 0 and 1 and a set of Pos then Qty, Pos gets 2 and Qty 3.
    ''' </summary>
    Public Sub LoadScheduleTable(intScheduleTableName As ScheduleTableName, dgv As DalvirixDataGridView)
        Dim scheduleColumnHeadersInColumnSet As ScheduleColumnHeaderList
        Dim intColumnSet As ScheduleColumnSets = SelectedColumnSet

        dgv.SuspendLayout()
        ' Selection events are ignored while visibility and display order change, so the sizer's
        ' row edit is not cancelled by the reshuffle.
        dgv.IgnoreSelectionChanged = True

        scheduleColumnHeadersInColumnSet = DataManager.GetColumns(intScheduleTableName, intColumnSet)

        Dim nextVisibleColumnIndex As Integer = 0
        For Each dgvColumn As DataGridViewColumn In DirectCast(dgv.Columns, IEnumerable)
            ' Buttons were added first, so nextVisibleColumnIndex has reached its final count
            ' before any tagged column is met.
            If dgvColumn.Tag Is Nothing Then
                dgvColumn.Visible = True
                dgvColumn.DisplayIndex = nextVisibleColumnIndex
                nextVisibleColumnIndex += 1
                Continue For
            End If
            Dim columnHeader As ScheduleColumnHeader = DirectCast(dgvColumn.Tag, ScheduleColumnHeader)
            Dim visibleHeader As ScheduleColumnHeader = scheduleColumnHeadersInColumnSet.FindByColumnId(columnHeader.ColumnId)
            If Not visibleHeader Is Nothing Then
                dgvColumn.Visible = True
                dgvColumn.DisplayIndex = nextVisibleColumnIndex + scheduleColumnHeadersInColumnSet.IndexOf(visibleHeader)
            Else
                dgvColumn.Visible = False
            End If
            dgvColumn.Visible = (scheduleColumnHeadersInColumnSet.FindByColumnId(columnHeader.ColumnId) IsNot Nothing)
        Next

        dgv.IgnoreSelectionChanged = False
        dgv.ResumeLayout()
        dgv.Refresh()
    End Sub

    ''' <summary>
    ''' Writes the newly chosen valve and actuator into the edited row, then reapplies the same link
    ''' rules as DataBindingComplete to that grid row and refreshes totals. It needs SelectedRow
    ''' set, the active tab to be water, steam or pressure independent, and a selected row in that
    ''' grid.
    ''' </summary>
    Public Sub UpdateCurrentScheduleRow(valveRow As DataRow, actuatorRow As DataRow)
        SelectedRow.UpdateScheuleRowWithNewValveActuator(valveRow, actuatorRow)

        Dim dgv As DataGridView = Nothing
        Select Case ActiveApplicationTab
            Case ScheduleTableName.Water
                dgv = dgvScheduleWater
            Case ScheduleTableName.Steam
                dgv = dgvScheduleSteam
            Case ScheduleTableName.PressureIndependent
                dgv = dgvSchedulePressureIndependent
        End Select
        Dim dgvRow As DataGridViewRow = dgv.SelectedRows(0)

        If SelectedRow.HasAccessories Then
            DalvirixDataGridView.FormatLinkCell("AccessoryMfgPartNumber", dgvRow, dgv)
        Else
            DalvirixDataGridView.RemoveFormatting("AccessoryMfgPartNumber", dgvRow, dgv)
        End If

        If SelectedRow.HasSetupCodes Then
            DalvirixDataGridView.FormatLinkCell("SetupCode", dgvRow, dgv)
        Else
            DalvirixDataGridView.RemoveFormatting("SetupCode", dgvRow, dgv)
        End If

        ' PCode and its description become links only when there is more than one PCode to choose
        ' from.
        If SelectedRow.PCodeCount > 1 Then
            DalvirixDataGridView.FormatLinkCell("PCode", dgvRow, dgv)
            DalvirixDataGridView.FormatLinkCell("PCodeDescription", dgvRow, dgv)
        Else
            DalvirixDataGridView.RemoveFormatting("PCode", dgvRow, dgv)
            DalvirixDataGridView.RemoveFormatting("PCodeDescription", dgvRow, dgv)
        End If

        UpdatePrices()
    End Sub

#End Region

#Region "Add To Schedule"
    ''' <summary>
    ''' Switches to the damper actuator tab so the application total follows this schedule, then
    ''' lets the manager add the part to that table.
    ''' </summary>
    Public Sub AddDamperActuatorToSchedule(selectedRow As DataRow, parameters As DamperActuatorParameters)
        tcSchedules.SelectedTab = tpDamperActuator
        DataManager.AddPart(selectedRow, parameters, ScheduleTableName.DamperActuator)
        tcSchedules.SelectedTab = tpDamperActuator
    End Sub

    Public Sub AddRetrofitToSchedule(retrofitPartSelector As uctDamperActuatorRetrofitPartSelection)
        tcSchedules.SelectedTab = tpRetrofit
    End Sub

    ''' <summary>
    ''' Gathers the chosen valve, actuator and sizing values from the part selector into
    ''' ValveApplicationParameters, lets the manager add the assembly, and then shows the tab for
    ''' the medium. Pressure handling depends on the medium; pressure independent sets only flow,
    ''' pipe size, CvKvs and the EU values.
    ''' </summary>
    Public Sub AddWaterValveToSchedule(waterAssemblyPartSelector As uctWaterAssemblyPartSelection)
        ' Without a medium there is no tab or pressure rule to apply, so nothing is added.
        If waterAssemblyPartSelector.ApplicationMode = ValveApplicationMode.Unknown Then
            DalvirixMessageBox.ShowMessage("Please select a Medium in the Application Parameters section.")
            Exit Sub
        End If

        Dim valveRow As DataRow = waterAssemblyPartSelector.Valves.GetValveRow(waterAssemblyPartSelector.SelectedValveMfgPartNumber)
        ' Takes the first selected actuator row, so one must be selected in the selector's
        ' actuator grid.
        Dim actuatorRow As DataRow = DirectCast(waterAssemblyPartSelector.dgvActuators.SelectedRows(0).DataBoundItem, DataRowView).Row
        Dim params As New ValveApplicationParameters
        Dim cv As Double
        Dim dpactual As Double
        Dim dpin As Double
        Dim dpout As Double
        Dim dpdrop As Double

        params.Flow = waterAssemblyPartSelector.Flow
        params.PipeSize = waterAssemblyPartSelector.PipeSize
        If waterAssemblyPartSelector.ApplicationMode = ValveApplicationMode.Water Then
            'For water, just put in the difference in the differential pressure in and out.
            params.DifferentialPressure = waterAssemblyPartSelector.DifferentialPressure

            'Calculate actual dp for water
            cv = SwDataRow.GetDoubleValue(valveRow, "ValveCvRating", 0, 0)
            ' Actual drop is (flow / Cv) squared, converted for display and rounded to one
            ' decimal; flow 10 and Cv 4 give 6.25 before conversion. A zero Cv skips the division
            ' and leaves the actual drop unset.
            If cv > 0 Then
                dpactual = DalvirixCalculations.ConvertPressureForDisplay((params.Flow / cv) ^ 2)
                dpactual = Math.Round(dpactual, 1)
                params.ActualDifferentialPressure = dpactual
            End If
        ElseIf waterAssemblyPartSelector.ApplicationMode = ValveApplicationMode.Steam Then
            'For steam, put in both the in and out with the difference
            dpin = waterAssemblyPartSelector.DifferentialPressure
            ' Reset so the AM calculation starts from zero; it fills drop and outlet from the
            ' inlet pressure and the selected control.
            dpdrop = 0
            dpout = 0
            If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
                'Get the pressure remaining out dependent on the control (TR or TR-3)
                Call DalvirixCalculations.CalculateAmSteamPressureDrop(dpin, dpdrop, dpout, waterAssemblyPartSelector.SelectedControl)
            Else
                'First get the downstream pressure
                dpout = waterAssemblyPartSelector.OutletPressure
                ' Outside AM the outlet comes from the selector and the drop is the difference;
                ' inlet 15 and outlet 10 give a drop of 5.
                dpdrop = dpin - dpout
            End If
            params.InletPressure = dpin
            params.OutletPressure = dpout
            params.DifferentialPressure = dpdrop
        End If
        ' Temperature difference and power are added only for EU and only when the selector has a
        ' calculations form open.
        If (DalvirixGlobals.Current.Region = DalvirixRegion.EU) AndAlso (waterAssemblyPartSelector.CalculationsForm IsNot Nothing) Then
            params.DeltaTemp = waterAssemblyPartSelector.CalculationsForm.DeltaTEu
            params.Power = waterAssemblyPartSelector.CalculationsForm.Power
        End If
        params.CvKvs = waterAssemblyPartSelector.CvKvs

        ' Unknown is passed as the table, and the tab switch below follows the application mode
        ' instead.
        DataManager.AddPart(valveRow, actuatorRow, params, waterAssemblyPartSelector, ScheduleTableName.Unknown)
        Select Case waterAssemblyPartSelector.ApplicationMode
            Case ValveApplicationMode.Water
                Me.tcSchedules.SelectedTab = tpWater
            Case ValveApplicationMode.Steam
                Me.tcSchedules.SelectedTab = tpSteam
            Case ValveApplicationMode.PressureIndependent
                Me.tcSchedules.SelectedTab = tpPressureIndependent
        End Select
    End Sub

    Public Sub UpdateTotalPrices()
        ' The format puts a literal dollar sign before two decimals whatever the culture; 1234.5
        ' shows as $1234.50.
        txtGrandTotal.Text = DataManager.GetTotalPrices().ToString("$0.00")
    End Sub

    Public Sub UpdateApplicationPrice()
        ' Total for the tab in view only, in the same literal dollar format.
        txtApplicationTotal.Text = DataManager.GetApplicationTotal(ActiveApplicationTab).ToString("$0.00")
    End Sub

    Public Sub UpdatePrices()
        UpdateTotalPrices()
        UpdateApplicationPrice()
    End Sub

#End Region

#Region "Grid Events"
    ''' <summary>
    ''' Builds the label from the tab's enum name, cancels any row edit started on the previous tab,
    ''' and shows the new tab's total.
    ''' </summary>
    Sub TcSchedules_SelectedIndexChanged(sender As Object, e As EventArgs)
        lblApplicationTotal.Text = Types.SwString.StrUncram(ActiveApplicationTab.ToString) & " Total:"
        ValveSizer.CancelEditScheduleRow()
        Call UpdateApplicationPrice()
    End Sub

    ''' <summary>
    ''' Any change of selection abandons a row edit the sizer had started.
    ''' </summary>
    Public Sub dgv_SelectionChanged(sender As Object, e As EventArgs)
        ValveSizer.CancelEditScheduleRow()
    End Sub

    ''' <summary>
    ''' Every row is forced to 25 pixels before it paints; the check avoids setting the height again
    ''' when it already matches.
    ''' </summary>
    Public Sub dgv_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs)
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)

        If Not dgv.Rows(e.RowIndex).Height = 25 Then dgv.Rows(e.RowIndex).Height = 25
    End Sub

    ''' <summary>
    ''' Walks every row and reapplies the per-row rules: accessory rows hide the Edit button, lose
    ''' link formatting and get read-only grey Pos and Tag cells, while assemblies get a datasheet
    ''' link and a Tag link when Qty is above 1. It is also called directly with e as Nothing after
    ''' deletes and renumbering, so it must not read e.
    ''' </summary>
    Public Sub dgv_DataBindingComplete(sender As Object, e As EventArgs)
        If (mvarIgnoreDatabinding = True) Then Exit Sub

        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim sw As Stopwatch = New Stopwatch
        sw.Start()
        ' The loop time is written to debug output.
        For Each dgvRow As DataGridViewRow In dgv.Rows
            Dim dr As ScheduleRow = New ScheduleRow(CType(dgvRow.DataBoundItem, DataRowView).Row)
            Dim cell As DataGridViewImageButtonCell
            cell = CType(dgvRow.Cells("Edit"), DataGridViewImageButtonCell)
            cell.DisplayButton = Not dr.IsAccessory

            If dr.HasAccessories Then
                DalvirixDataGridView.FormatLinkCell("AccessoryMfgPartNumber", dgvRow, dgv)
            Else
                DalvirixDataGridView.RemoveFormatting("AccessoryMfgPartNumber", dgvRow, dgv)
            End If

            If dr.HasSetupCodes Then
                DalvirixDataGridView.FormatLinkCell("SetupCode", dgvRow, dgv)
            Else
                DalvirixDataGridView.RemoveFormatting("SetupCode", dgvRow, dgv)
            End If

            If dr.PCodeCount > 1 Then
                DalvirixDataGridView.FormatLinkCell("PCode", dgvRow, dgv)
                DalvirixDataGridView.FormatLinkCell("PCodeDescription", dgvRow, dgv)
            Else
                DalvirixDataGridView.RemoveFormatting("PCode", dgvRow, dgv)
                DalvirixDataGridView.RemoveFormatting("PCodeDescription", dgvRow, dgv)
            End If

            If (dr.Qty > 1) AndAlso (dr.IsAccessory = False) Then
                DalvirixDataGridView.FormatLinkCell("Tag", dgvRow, dgv)
            Else
                DalvirixDataGridView.RemoveFormatting("Tag", dgvRow, dgv)
            End If

            If dr.IsAccessory = False Then
                DalvirixDataGridView.FormatLinkCell("AssemblyDatasheet", dgvRow, dgv)
            Else
                DalvirixDataGridView.RemoveFormatting("AssemblyDatasheet", dgvRow, dgv)
            End If

            ' Not every schedule has a Tag column; Pos is expected in all of them.
            If dgv.Columns.Contains("Tag") Then
                dgvRow.Cells("Tag").ReadOnly = dr.IsAccessory
                dgvRow.Cells("Tag").Style.BackColor = If(dr.IsAccessory = False, Color.LightGreen, SystemColors.ControlLightLight)
            End If
            dgvRow.Cells("Pos").ReadOnly = dr.IsAccessory
            dgvRow.Cells("Pos").Style.BackColor = If(dr.IsAccessory = False, Color.LightGreen, SystemColors.ControlLightLight)
        Next
        sw.Stop()
        Debug.WriteLine("dgv_DataBindingComplete: " & sw.Elapsed.TotalSeconds & "seconds")

    End Sub

    ''' <summary>
    ''' Expects the BindingSource-over-DataView binding set up by InitializeScheduleTable.
    ''' </summary>
    Protected Function GetDgvDataView(dgv As DataGridView) As DataView
        Dim bsScheduleData As BindingSource = CType(dgv.DataSource, BindingSource)

        Return CType(bsScheduleData.DataSource, DataView)
    End Function

    ''' <summary>
    ''' Changes only the shown text; stored values stay as they are. Pressures are converted for
    ''' assemblies, flow is converted only in the table named Water, a Tag with Qty above 1 shows a
    ''' translated Add or Edit prompt, and other columns use their own Format. Setting
    ''' FormattingApplied makes the grid show e.Value unchanged.
    ''' </summary>
    Public Sub dgv_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        If e.RowIndex < 0 Then Exit Sub

        If (mvarIgnoreDatabinding = True) Then Exit Sub

        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim dr As ScheduleRow = New ScheduleRow(DirectCast((dgv.Rows(e.RowIndex).DataBoundItem), DataRowView).Row)
        Dim strColumn As String = dgv.Columns(e.ColumnIndex).DataPropertyName
        Dim dv As DataView
        Dim dblValue As Double
        Dim strFormat As String

        If (strColumn = "DifferentialPressure" OrElse strColumn = "InletPressure" OrElse strColumn = "OutletPressure") AndAlso (dr.IsAccessory = False) Then
            ' The cell text is parsed with 0 as the fallback argument, converted for display and
            ' shown with two decimals.
            e.Value = DalvirixCalculations.ConvertPressureForDisplay(Types.SwDouble.Parse(e.Value.ToString, 0)).ToString("F2")
        ElseIf (strColumn = "Flow") AndAlso Not (dr.IsAccessory) Then
            dv = GetDgvDataView(dgv)
            ' Flow in tables other than Water is left for the grid to format normally.
            If dv.Table.TableName <> "Water" Then
                Exit Sub
            Else
                e.Value = DalvirixCalculations.ConvertFlowForDisplay(Types.SwDouble.Parse(e.Value.ToString, 0), ValveApplicationMode.Water).ToString("F2")
            End If
        ElseIf (strColumn = "Tag") AndAlso Not (dr.IsAccessory) Then
            If (dr.Qty > 1) Then
                ' The prompt shows whether any tags have been entered yet.
                If e.Value.ToString.Trim = String.Empty Then
                    e.Value = DalvirixTextTranslations.GetText("lblAddTags", "") & "..."
                Else
                    e.Value = DalvirixTextTranslations.GetText("lblEditTags", "") & "..."
                End If
            Else
                Exit Sub
            End If
        Else
            ' Empty or DBNull values are left for the grid to show.
            If (e.Value Is Nothing) OrElse (e.Value.Equals(DBNull.Value)) Then
                Exit Sub
            End If

            strFormat = dgv.Columns(e.ColumnIndex).DefaultCellStyle.Format

            ' Columns without a Format are untouched; C2 is swapped for the literal dollar format,
            ' so 12.5 shows as $12.50.
            If strFormat = String.Empty Then
                Exit Sub
            ElseIf strFormat = "C2" Then
                strFormat = "$0.00"
            End If
            dblValue = Types.SwDouble.Parse(e.Value.ToString, 0)
            e.Value = dblValue.ToString(strFormat)
        End If
        e.FormattingApplied = True
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked column's DataPropertyName. Link columns act only when the cell's
    ''' font is underlined, which is how link-formatted cells are recognised; the button columns
    ''' have no property name and go to dgcButtonClick.
    ''' </summary>
    Public Sub dgv_CellClick(sender As Object, e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 Then Exit Sub
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim dgvColumn As DataGridViewColumn = dgv.Columns(e.ColumnIndex)
        Dim dgc As DataGridViewCell = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex)
        Dim dgvRow As DataGridViewRow = dgv.Rows(e.RowIndex)
        Dim dr As ScheduleRow = New ScheduleRow(dgvRow)
        Dim mfgPartNumValve As String = dr.ValveMfgPartNumber
        Dim mfgPartNumActuator As String = dr.ActuatorMfgPartNumber
        Dim strProperty As String = dgvColumn.DataPropertyName
        Dim frm As frmEditTags
        Dim frmSC As frmSetupCode
        Dim allScheduleRows As List(Of ScheduleRow)
        Dim selectedSetupCodeValue As Integer
        Dim setupCodeRow As ScheduleRow
        Dim frmPCode As frmSelectPCode
        Dim rowSchedules As List(Of ScheduleRow)
        Dim scRow As ScheduleRow
        Dim tablesource As String
        Dim frmAddAcc As frmAddAccessory

        Select Case strProperty
            Case "Tag"
                If (dgc.Style.Font Is Nothing) OrElse (dgc.Style.Font.Underline = False) Then Exit Sub

                frm = New frmEditTags
                ' The tag dialog starts from the row's quantity and tags; on OK the tags are
                ' stored and the Qty and Tag colours are checked again.
                Call frm.Initialize(dr.Qty, dr.Tag)
                If frm.ShowDialog = DialogResult.OK Then
                    dr.SetTag(frm.GetTag)
                    UpdateTagQtyColors(dr, dgvRow)
                End If
            Case "SetupCode"
                If (dgc.Style.Font Is Nothing) OrElse (dgc.Style.Font.Underline = False) Then Exit Sub

                ' Every schedule row is passed so the dialog can apply one setup code to several
                ' rows; each changed row then rebuilds its assembly part number, and the columns
                ' are resized for the longer or shorter text.
                allScheduleRows = DataManager.GetAllScheduleRows
                frmSC = New frmSetupCode
                Call frmSC.Initialize(mfgPartNumValve, mfgPartNumActuator, dr.SetupCode, DalvirixGlobals.Current.DalvirixConnection, DalvirixGlobals.Current.Region, allScheduleRows)

                If frmSC.ShowDialog = DialogResult.OK Then
                    selectedSetupCodeValue = frmSC.SelectedSetupCodeValue
                    If frmSC.ConfigureMultiple = True Then
                        For Each setupCodeRow In frmSC.SelectedRows
                            setupCodeRow.SetSetupCode(frmSC.SelectedSetupCodeValue, frmSC.SelectedSetupCode)
                            setupCodeRow.UpdateAssemblyPartNumber()
                        Next
                    Else
                        dr.SetSetupCode(frmSC.SelectedSetupCodeValue, frmSC.SelectedSetupCode)
                        dr.UpdateAssemblyPartNumber()
                    End If
                    dgv.Refresh()
                    dgv.AutoResizeColumns()
                End If
            Case "PCode", "PCodeDescription"
                If (dgc.Style.Font Is Nothing) OrElse (dgc.Style.Font.Underline = False) Then Exit Sub

                rowSchedules = DataManager.GetAllScheduleRows()
                frmPCode = New frmSelectPCode
                Call frmPCode.Initialize(dr, rowSchedules)

                If frmPCode.ShowDialog = DialogResult.OK Then
                    If frmPCode.ConfigureMultiple Then
                        For Each scRow In frmPCode.SelectedRows
                            scRow.PCode = frmPCode.SelectedPCode
                            scRow.PCodeDescription = frmPCode.SelectedPCodeDescription
                            scRow.UpdateAssemblyPartNumber()
                            scRow.PCodePrice = frmPCode.SelectedPCodePrice
                            scRow.UpdatePrices()
                        Next
                    Else
                        dr.PCode = frmPCode.SelectedPCode
                        dr.PCodeDescription = frmPCode.SelectedPCodeDescription
                        dr.UpdateAssemblyPartNumber()
                        dr.PCodePrice = frmPCode.SelectedPCodePrice
                        dr.UpdatePrices()
                    End If
                    UpdatePrices()
                    dgv.Refresh()
                    dgv.AutoResizeColumns()
                End If
            Case "AccessoryMfgPartNumber"
                If (dgc.Style.Font Is Nothing) OrElse (dgc.Style.Font.Underline = False) Then Exit Sub

                frmAddAcc = New frmAddAccessory
                Call frmAddAcc.Initialize(dr, DalvirixGlobals.Current.Region, tcSchedules.SelectedTab.Name)
                ' The accessory dialog's result is not read here.
                frmAddAcc.ShowDialog()

            Case "AssemblyDatasheet"
                ' Opens the row's datasheet only when it names a file.
                tablesource = SwDataRow.GetStringValue(dr.Row, "AssemblyDatasheet", "", "")
                If tablesource <> String.Empty Then
                    DalvirixGlobals.Current.ShowPdfFile(tablesource)
                End If
            ' Only the Edit and Del image button columns have an empty property name.
            Case ""
                If TypeOf (dgc) Is DataGridViewButtonCell Then
                    dgcButtonClick(dgv, e)
                    Exit Sub
                End If
            Case Else
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Handles the Edit and Del buttons, told apart by the column Text set in
    ''' InitializeScheduleTable. Del asks for confirmation unless the ini flag says not to; Edit
    ''' hands an assembly row to the sizer for reselection.
    ''' </summary>
    Private Sub dgcButtonClick(dgv As DataGridView, e As DataGridViewCellEventArgs)
        Dim dr As ScheduleRow = New ScheduleRow(dgv.Rows(e.RowIndex))
        Dim cell As DataGridViewButtonCell = CType(dgv.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewButtonCell)
        Dim dgic As DataGridViewImageButtonColumn = CType(dgv.Columns(e.ColumnIndex), DataGridViewImageButtonColumn)
        Dim t As String = dgic.Text

        If t = "Del" Then
            If Not DalvirixGlobals.Current.IniFile.ReadBoolean("Application", "IgnoreConfirmDelete", False) Then
                Dim frm As New frmConfirmDelete
                Dim result As DialogResult = frm.ShowDialog
                ' The checkbox state is saved as the ignore flag, so checking it stops later
                ' confirmations; any result other than Cancel goes on to delete.
                DalvirixGlobals.Current.IniFile.WriteEntry("Application", "IgnoreConfirmDelete", frm.chkConfirmAsk.Checked.ToString)

                If result = DialogResult.Cancel Then Exit Sub
            End If

            dgv.SuspendLayout()
            ' Binding handlers are silenced while the manager removes the row, then the whole grid
            ' is reformatted once and totals refreshed.
            mvarIgnoreDatabinding = True
            mvarIgnoreCellValidating = True

            DataManager.DeleteRow(dr)

            mvarIgnoreDatabinding = False
            mvarIgnoreCellValidating = False
            dgv_DataBindingComplete(dgv, Nothing)
            UpdatePrices()
            dgv.ResumeLayout()
        ElseIf t = "Edit" Then
            ' Accessory rows cannot be reselected; their Edit button is also hidden. The row is
            ' remembered for UpdateCurrentScheduleRow.
            If dr.IsAccessory Then Exit Sub
            RedoScheduleRow(dr)

            SelectedRow = dr
        End If
    End Sub

    ''' <summary>
    ''' Totals are refreshed once per batch, then Qty and Tag colours are set for each added row
    ''' from e.RowIndex to e.RowIndex + e.RowCount - 1; RowIndex 3 with RowCount 2 covers rows 3 and
    ''' 4.
    ''' </summary>
    Sub dgv_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim dgvRow As DataGridViewRow = dgv.Rows(e.RowIndex)
        Dim dr As ScheduleRow = New ScheduleRow(CType(dgvRow.DataBoundItem, DataRowView).Row)

        UpdateTotalPrices()
        UpdateApplicationPrice()
        UpdateTagQtyColors(dr, dgvRow)
        For i As Integer = e.RowIndex + 1 To e.RowIndex + e.RowCount - 1
            dgvRow = dgv.Rows(i)
            dr = New ScheduleRow(CType(dgvRow.DataBoundItem, DataRowView).Row)
            UpdateTagQtyColors(dr, dgvRow)
        Next
    End Sub

    ''' <summary>
    ''' The grid reuses its editing control across cells, so both handlers are removed before being
    ''' added again to avoid duplicates. The digit filter is attached only for Qty and Pos, while
    ''' the copy handler is attached for every column.
    ''' </summary>
    Public Sub dgv_EditControlShown(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)

        RemoveHandler dgv.EditingControl.KeyDown, AddressOf dgv_CellKeyDown
        RemoveHandler dgv.EditingControl.KeyPress, AddressOf dgv_CellKeyPress
        AddHandler dgv.EditingControl.KeyDown, AddressOf dgv_CellKeyDown
        If (dgv.Columns(dgv.CurrentCell.ColumnIndex).DataPropertyName = "Qty") OrElse (dgv.Columns(dgv.CurrentCell.ColumnIndex).DataPropertyName = "Pos") Then
            AddHandler dgv.EditingControl.KeyPress, AddressOf dgv_CellKeyPress
        End If
    End Sub

    ''' <summary>
    ''' Reacts only to Pos changes outside a renumber. It commits the pending edit so the manager
    ''' sees the new value, lets the manager renumber the rows, and when a new Pos comes back
    ''' refreshes and reformats the grid; CellEndEdit then selects that row.
    ''' </summary>
    Public Sub dgv_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If (dgv.Columns(e.ColumnIndex).DataPropertyName = "Pos") AndAlso (mvarIgnoreCellValueChanged = False) Then

        Else
            Exit Sub
        End If


        Dim dgvRow As DataGridViewRow = dgv.Rows(e.RowIndex)
        Dim dgc As DataGridViewCell = dgvRow.Cells(e.ColumnIndex)
        Dim dr As ScheduleRow = New ScheduleRow(dgv.Rows(e.RowIndex))
        Dim sw As Stopwatch = New Stopwatch

        sw.Start()

        ' Set before committing, since the commit and the renumber change cells and would raise
        ' this event again.
        mvarIgnoreCellValueChanged = True
        mvarIgnoreDatabinding = True

        If dgv.InvokeRequired Then

        End If
        Dim bsScheduleData As BindingSource = CType(dgv.DataSource, BindingSource)
        bsScheduleData.EndEdit()

        mvarNewPos = DataManager.UpdateRowPosition(dr, String.Empty)
        mvarIgnoreDatabinding = False

        sw.Stop()
        Debug.WriteLine("Renumber Pos: " & sw.Elapsed.TotalSeconds & " seconds")

        If mvarNewPos <> String.Empty Then
            dgv.Refresh()
            dgv_DataBindingComplete(dgv, Nothing)
        End If

        mvarIgnoreCellValueChanged = False
    End Sub

    Public Sub dgv_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs)

    End Sub

    Public Sub dgv_CellValidated(sender As Object, e As DataGridViewCellEventArgs)

    End Sub

    ''' <summary>
    ''' After an edit: Pos selects and scrolls to the renumbered row; Qty stores a quantity of at
    ''' least 1 and makes Tag read-only and a link when above 1, so tags are then edited in the
    ''' dialog; Tag stores the typed text. Qty and Tag edits then refresh totals and colours.
    ''' </summary>
    Public Sub dgv_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Debug.WriteLine("dgv_CellEndEdit")

        ' Nothing is done when the bound view has no rows.
        If GetDgvDataView(dgv).Count = 0 Then Exit Sub

        Dim strColumn As String = dgv.Columns(e.ColumnIndex).DataPropertyName
        Dim dgvRow As DataGridViewRow = dgv.Rows(e.RowIndex)
        Dim dgc As DataGridViewCell = dgvRow.Cells(e.ColumnIndex)
        Dim dr As ScheduleRow = New ScheduleRow(dgv.Rows(e.RowIndex))

        Select Case strColumn
            Case "Pos"
                If (mvarNewPos <> String.Empty) Then
                    dgv.ClearSelection()
                    ' Every row whose Pos matches is selected, and the view scrolls to the last
                    ' one found.
                    For Each dgvr As DataGridViewRow In dgv.Rows
                        Dim dros As ScheduleRow = New ScheduleRow(dgvr)

                        If dros.Pos = mvarNewPos Then
                            dgvr.Selected = True
                            dgv.FirstDisplayedScrollingRowIndex = dgvr.Index
                        End If
                    Next
                    mvarNewPos = String.Empty
                End If
                Exit Sub
            Case "Qty"
                Dim intQty As Integer = 0
                ' A failed parse leaves 0, so empty or overflowing text becomes 1 on the next
                ' line; "" gives a quantity of 1.
                Int32.TryParse(dgc.Value.ToString, intQty)
                If intQty = 0 Then intQty = 1

                dr.SetQty(intQty)

                If dr.Row.Table.Columns.Contains("Tag") Then
                    Dim dgcTag As DataGridViewCell = dgvRow.Cells("Tag")

                    dgcTag.ReadOnly = (intQty > 1)
                    If (intQty > 1) Then
                        DalvirixDataGridView.FormatLinkCell(dgcTag)
                    Else
                        dgcTag.Style = New DataGridViewCellStyle
                    End If
                End If
            Case "Tag"
                dr.SetTag(dgc.Value.ToString)
            Case Else
                Exit Sub
        End Select
        UpdateTotalPrices()
        UpdateApplicationPrice()
        UpdateTagQtyColors(dr, dgvRow)
    End Sub

    ''' <summary>
    ''' Marks Qty and Tag red with a tooltip when more than one tag is entered and the count differs
    ''' from a positive Qty; Qty 3 with 2 tags is red, while Qty 3 with 1 tag stays green.
    ''' Accessories and damper actuator or retrofit rows are left alone.
    ''' </summary>
    Private Sub UpdateTagQtyColors(sRow As ScheduleRow, dgvRow As DataGridViewRow)
        If (sRow.IsAccessory = True) OrElse (sRow.ScheduleName = ScheduleTableName.DamperActuator) OrElse (sRow.ScheduleName = ScheduleTableName.Retrofit) Then
            Exit Sub
        End If
        Dim c As Color
        Dim strToolTip As String = String.Empty
        If (sRow.Qty > 0) AndAlso (sRow.NumTags > 1) AndAlso (sRow.Qty <> sRow.NumTags) Then
            c = Color.Tomato
            strToolTip = "The number of tags(" & sRow.NumTags & ") and the selected quantity(" & sRow.Qty & ") do not match"
        Else
            c = Color.LightGreen
        End If
        dgvRow.Cells("Qty").Style.BackColor = c
        dgvRow.Cells("Qty").ToolTipText = strToolTip
        dgvRow.Cells("Tag").Style.BackColor = c
        dgvRow.Cells("Tag").ToolTipText = strToolTip
    End Sub

    ''' <summary>
    ''' While Qty or Pos is edited, only digits and Backspace reach the text box.
    ''' </summary>
    Private Sub dgv_CellKeyPress(sender As Object, e As KeyPressEventArgs)
        Dim dgvtb As DataGridViewTextBoxEditingControl = CType(sender, DataGridViewTextBoxEditingControl)
        Dim dgv As DataGridView = dgvtb.EditingControlDataGridView

        If (dgv.Columns(dgv.CurrentCell.ColumnIndex).DataPropertyName = "Qty") OrElse (dgv.Columns(dgv.CurrentCell.ColumnIndex).DataPropertyName = "Pos") Then
            If Not (e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c) AndAlso (e.KeyChar <> ChrW(Keys.Back)) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copy from the grid is switched off in InitializeScheduleTable, so plain Ctrl+C copies the
    ''' editing box's selected text itself; with Shift or Alt held the key is not handled here.
    ''' </summary>
    Private Sub dgv_CellKeyDown(sender As Object, e As KeyEventArgs)
        Dim dgvtb As DataGridViewTextBoxEditingControl = CType(sender, DataGridViewTextBoxEditingControl)

        If (e.Control = True) AndAlso (e.KeyCode = Keys.C) AndAlso (e.Shift = False) AndAlso (e.Alt = False) Then
            If dgvtb.SelectedText <> String.Empty Then Clipboard.SetText(dgvtb.SelectedText)
            e.Handled = True
        End If
    End Sub

#End Region

#Region "Show Related Forms/Dialogs"
    ''' <summary>
    ''' Editing a row is carried out by the sizer form.
    ''' </summary>
    Private Sub RedoScheduleRow(sRow As ScheduleRow)
        ValveSizer.EditScheduleRow(sRow)
    End Sub

    ''' <summary>
    ''' Unknown or any other value falls back to the water grid.
    ''' </summary>
    Public Function GetDataGridView(intApplication As ScheduleTableName) As DalvirixDataGridView
        Select Case intApplication
            Case ScheduleTableName.Water
                Return dgvScheduleWater
            Case ScheduleTableName.Steam
                Return dgvScheduleSteam
            Case ScheduleTableName.PressureIndependent
                Return dgvSchedulePressureIndependent
            Case ScheduleTableName.DamperActuator
                Return dgvScheduleDamperActuator
            Case ScheduleTableName.Retrofit
                Return dgvScheduleRetrofit
            Case Else
                Return dgvScheduleWater
        End Select
    End Function

    ''' <summary>
    ''' Returns the headers of visible tagged columns in collection order, not display order; the
    ''' untagged button columns are left out.
    ''' </summary>
    Public Function GetVisibleScheduleColumnHeaders(intApplication As ScheduleTableName) As ScheduleColumnHeaderList
        Dim dgv As DalvirixDataGridView
        Dim columnList As ScheduleColumnHeaderList = New ScheduleColumnHeaderList

        dgv = GetDataGridView(intApplication)
        For Each column As DataGridViewColumn In dgv.Columns
            If Not column.Visible Then

            ElseIf column.Tag Is Nothing Then

            Else
                columnList.Add(DirectCast(column.Tag, ScheduleColumnHeader))
            End If
        Next

        Return columnList
    End Function

    ''' <summary>
    ''' Rows come in grid order, which follows the PosNumeric sort rather than the table's row
    ''' order.
    ''' </summary>
    Public Function GetDataRows(intScheduleTableName As ScheduleTableName) As List(Of DataRow)
        Dim dgv As DalvirixDataGridView = GetDataGridView(intScheduleTableName)
        Dim list As List(Of DataRow) = New List(Of DataRow)

        For Each dgvRow As DataGridViewRow In dgv.Rows
            list.Add(DirectCast(dgvRow.DataBoundItem, DataRowView).Row)
        Next

        Return list
    End Function

    Public Sub ClearScheduleTables()
        DataManager.ClearScheduleTables()
    End Sub

    Public Function ValidateAssembliesForSaving() As String
        Return DataManager.ValidateAssembliesForSaving()
    End Function

    Public Function LoadSchedulesFromXml(valves As ValveTable, xmlDoc As System.Xml.XmlDocument, intRegion As DalvirixRegion) As String
        Return DataManager.LoadSchedulesFromXml(valves, xmlDoc, intRegion)
    End Function

    ''' <summary>
    ''' Net prices are recalculated by the manager before the totals are shown again.
    ''' </summary>
    Public Sub UpdateNetPrices()
        DataManager.UpdateNetPrices()
        UpdatePrices()
    End Sub

    ''' <summary>
    ''' Each export builds a new DalvirixProject from the sizer and the manager.
    ''' </summary>
    Public Function CreateBelXmlDocument() As System.Xml.XmlDocument
        Dim beProj As DalvirixProject

        beProj = New DalvirixProject(ValveSizer, DataManager)
        Return beProj.CreateBelXmlDocument
    End Function

    Public Function GenerateHtmlReport(ByRef strError As String, Optional intColumnSet As ScheduleColumnSets = ScheduleColumnSets.Technical) As String
        Dim beProj As DalvirixProject

        beProj = New DalvirixProject(ValveSizer, DataManager)
        Return beProj.GenerateHtmlReport(strError, intColumnSet)
    End Function

    ''' <summary>
    ''' Returns an empty string on success or the first error met. The Excel path returns the
    ''' workbook error as is; the CSV path builds the report with no column set, writes it and
    ''' confirms the file name in a message.
    ''' </summary>
    Public Function SaveToExcel(strSaveAsFileName As String, boolUseExcel As Boolean) As String
        Dim strError As String = String.Empty
        Dim beProj As DalvirixProject

        beProj = New DalvirixProject(ValveSizer, DataManager)

        If (boolUseExcel) Then
            strError = beProj.GenerateExcelWorkbook(strSaveAsFileName)
            If strError <> String.Empty Then
                Return strError
            End If
        Else
            Dim strCsv As String = beProj.GenerateCsvReport(strError, ScheduleColumnSets.None)
            If strError <> String.Empty Then
                Return strError
            End If
            strError = Aldenor.IO.SwFile.FileWriteAll(strSaveAsFileName, strCsv)
            If strError <> String.Empty Then
                Return strError
            End If
            MessageBox.Show("File saved as '" & Aldenor.IO.SwFile.FileSpecFileName(strSaveAsFileName) & "'.", DalvirixGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Return strError
    End Function

    Public Function HasPdfsToPrint() As Boolean
        ' Builds the whole list of datasheets just to count it.
        Return (PdfsToPrint().Count > 0)
    End Function
    Public Function PdfsToPrint() As List(Of String)
        Return Me.PdfsToPrint(DataManager.GetAllScheduleRows)
    End Function
    ''' <summary>
    ''' Collects distinct non-empty datasheet paths in first-seen order; rows with datasheets A,
    ''' none, A, B give A and B.
    ''' </summary>
    Public Function PdfsToPrint(listScheduleRows As List(Of ScheduleRow)) As List(Of String)
        Dim strListPrinted As List(Of String) = New List(Of String)

        For Each sRow As ScheduleRow In listScheduleRows
            If (sRow.AssemblyDatasheet <> String.Empty) AndAlso (strListPrinted.Contains(sRow.AssemblyDatasheet) = False) Then
                strListPrinted.Add(sRow.AssemblyDatasheet)
            End If
        Next

        Return strListPrinted
    End Function

    ''' <summary>
    ''' The user picks rows, then their distinct datasheets print one by one under a progress form.
    ''' Abort is checked before each file, and after a print error the user chooses whether to go
    ''' on.
    ''' </summary>
    Public Sub PrintPdfs()
        Dim strError As String = String.Empty
        Dim frmPrint As frmPdfPrint = New frmPdfPrint
        Dim proc As Process
        Dim frmProgress As Aldenor.Windows.Forms.frmSwProgressForm
        Dim strList As List(Of String)

        Call frmPrint.Initialize(DataManager.GetAllScheduleRows)
        If (frmPrint.ShowDialog() = DialogResult.Cancel) Then Exit Sub

        strList = Me.PdfsToPrint(frmPrint.SelectedRows)

        frmProgress = New Aldenor.Windows.Forms.frmSwProgressForm
        Call frmProgress.Initialize(False)
        frmProgress.Text = "Printing PDFs..."
        frmProgress.ResetMainProgress(strList.Count)
        frmProgress.ShowOnTop()
        proc = Nothing

        For Each strPdf As String In strList
            If frmProgress.Abort Then Exit For
            frmProgress.MainMessage = "Printing '" & strPdf & "'"
            ' Progress advances before each print, so it counts files attempted rather than files
            ' printed.
            frmProgress.IncrementMainProgress()
            strError = DalvirixGlobals.Current.PrintPdf(strPdf)
            If (strError <> String.Empty) Then
                If (DalvirixMessageBox.ShowConfirmMessage("There was an error printing the PDF: " & strError & vbCrLf & vbCrLf & "Do you want to continue print?",
                                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No) Then Exit For
            End If
        Next

        frmProgress.Close()
    End Sub



#End Region


End Class
