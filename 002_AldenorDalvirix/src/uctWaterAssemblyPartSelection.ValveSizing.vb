Imports Aldenor.Data
Imports Aldenor.Types

Partial Public Class uctWaterAssemblyPartSelection
    Inherits Aldenor.Dalvirix.DalvirixPartSelector

    ''' <summary>
    ''' This holds the input type for the pending debounced change, one of "Flow",
    ''' "DifferentialPressure" or "OutletPressure".
    ''' </summary>
    Private mvarCvInputChangedType As String
    Private mvarCvInputChangedTimer As Timer
    ''' <summary>
    ''' This is set when input changes while the timer is running, which delays the action by one
    ''' more tick.
    ''' </summary>
    Private mvarCvInputChanged As Boolean

#Region "Valves data grid view"

#Region "Converted Properties"
#End Region

#End Region

#Region "Actions"
    ''' <summary>
    ''' Validates that for EU steam valves, the ratio of the outlet pressure to differential pressure is greater than
    ''' or equal to the critical pressure ratio for the medium.
    ''' </summary>
    ''' <returns>A boolean value indicating if the user chose the resulting critical pressure ratio as valid or not</returns>
    Private Function CheckEuCriticalPressureRatio() As Boolean
        'Skip this check if we are in the AM region, but check again if AM region is changed to EU
        If DalvirixGlobals.Current.Region <> DalvirixRegion.EU OrElse SelectedMedium <> ValveMedium.Steam Then Return True
        If DalvirixCalculations.CheckEuCriticalPressureRatio(Me.DifferentialPressure, Me.OutletPressure) = False Then
            ' If the fields are already red, no branch returns a value. The function then returns
            ' the default False without showing the warning again.
            If txtDiffPressure.BackColor <> Color.Tomato Then
                txtDiffPressure.BackColor = Color.Tomato
                txtOutletPressure.BackColor = Color.Tomato

                Windows.Forms.SwMessageBox.ShowWarning(DalvirixTextTranslations.GetText("errEuCriticalRatioCheck", ""))
                Return False
            Else
                'Do not show the warning if the user already did
            End If
        Else
            'Pressure input is valid for critical pressure ratio so change background color back to normal
            txtDiffPressure.BackColor = SystemColors.ControlLightLight
            txtOutletPressure.BackColor = SystemColors.ControlLightLight
            Return True
        End If
    End Function

    ''' <summary>
    ''' Losing focus applies the change at once. The debounce timer may still run the same handler
    ''' later.
    ''' </summary>
    Private Sub txtFlow_LostFocus(sender As Object, e As System.EventArgs) Handles txtFlow.LostFocus
        FlowChanged()
    End Sub
    Private Sub txtDiffPressure_LostFocus(sender As Object, e As System.EventArgs) Handles txtDiffPressure.LostFocus
        DifferentialPressureChanged()
    End Sub
    Private Sub txtOutletPressure_LostFocus(sender As Object, e As System.EventArgs) Handles txtOutletPressure.LostFocus
        OutletPressureChanged()
    End Sub
    Private Sub FlowChanged()
        ' Pressure independent valves are filtered by flow directly, with no Kv/Cv recalculation.
        If IsPressureIndependent Then
            FilterValves()
        Else
            CalculateKvCv()

            'Reapply the valve filters if AM region butterfly valve and flow changes
            If IsButterflyValveTypeOnlyAm Then FilterValves()
        End If
    End Sub
    Private Sub DifferentialPressureChanged()
        CalculateKvCv()
        FilterValves()

        ' Actuators are refiltered only for differential pressure changes.
        If Not Me.ActuatorsDataView Is Nothing Then FilterActuators()
    End Sub
    Private Sub OutletPressureChanged()
        CalculateKvCv()
        FilterValves()
    End Sub

    Private Sub txtFlow_TextChanged(sender As Object, e As System.EventArgs) Handles txtFlow.TextChanged
        CvInputChanged("Flow")
    End Sub
    Private Sub txtDiffPressure_TextChanged(sender As Object, e As System.EventArgs) Handles txtDiffPressure.TextChanged
        CvInputChanged("DifferentialPressure")
    End Sub
    Private Sub txtOutletPressure_TextChanged(sender As Object, e As System.EventArgs) Handles txtOutletPressure.TextChanged
        CvInputChanged("OutletPressure")
    End Sub
    Private Sub CvInputChanged(ByVal strType As String)
        If IgnoreCvInputChanges Then
            Exit Sub
        End If

        If mvarCvInputChangedTimer Is Nothing Then
            'Initialize CvInputChangedTimer
            mvarCvInputChangedTimer = New Timer
            mvarCvInputChangedTimer.Interval = 1000
            AddHandler mvarCvInputChangedTimer.Tick, AddressOf CvInputChangedTimer_Tick
        End If

        ' Only the most recent input type is kept. If flow and then pressure are edited within one
        ' debounce window, only the pressure handler runs when the timer fires.
        mvarCvInputChangedType = strType
        If mvarCvInputChangedTimer.Enabled Then
            mvarCvInputChanged = True

        Else
            mvarCvInputChangedTimer.Start()
        End If
    End Sub
    ''' <summary>
    ''' This gives the debounce. A keystroke while the timer runs only sets the flag, and the tick
    ''' then waits another interval. The handler therefore fires one to two seconds after the last
    ''' keystroke.
    ''' </summary>
    Private Sub CvInputChangedTimer_Tick(sender As Object, e As System.EventArgs)
        If mvarCvInputChanged Then
            'Input was changed in the last second so try again later
            mvarCvInputChanged = False
        Else
            'Input has not been changed in the last second so perform action
            mvarCvInputChangedTimer.Stop()

            ' This is checked again because the flag may have been set during the wait, for
            ' example when text was changed from code.
            If IgnoreCvInputChanges Then Exit Sub

            Select Case mvarCvInputChangedType
                Case "Flow"
                    FlowChanged()
                Case "DifferentialPressure"
                    DifferentialPressureChanged()
                Case "OutletPressure"
                    OutletPressureChanged()
            End Select
        End If
    End Sub

    Private Sub btnCalcFlow_Click(sender As System.Object, e As System.EventArgs) Handles btnCalcFlow.Click
        If CalculationsForm Is Nothing Then
            CalculationsForm = New Aldenor.Dalvirix.frmCalculations
            ' Initialize runs only when the form is first created, so later region changes are not
            ' passed to it.
            CalculationsForm.Initialize(DalvirixGlobals.Current.Region)
        End If

        If CalculationsForm.ShowDialog() = DialogResult.OK Then
            ' Setting Text raises TextChanged, which also starts the debounce.
            txtFlow.Text = DalvirixCalculations.ConvertFlow(CalculationsForm.Flow, ApplicationMode).ToString("0.00")
        End If

        ' This runs even when the dialog is cancelled.
        CalculateKvCv()
    End Sub
    Private Sub btnCalcDifferentialPressure_Click(sender As System.Object, e As System.EventArgs) Handles btnCalcDifferentialPressure.Click
        Dim objForm As New frmCalcDifferentialPressure()

        objForm.Initialize(Me.DifferentialPressure)

        If objForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Me.DifferentialPressure = objForm.ConvertedPsi
        objForm.Dispose()
        CalculateKvCv()
    End Sub

    ''' <summary>
    ''' Adjusts valve cvs depending on valve size for certain valve sizes and valve types in the valve table.
    ''' </summary>
    ''' <remarks>Ported from VB6 method.</remarks>
    Private Sub AdjustValveCvs()
        If DalvirixGlobals.Current.Region = DalvirixRegion.EU OrElse Me.Valves Is Nothing Then Exit Sub

        Dim datValves As DataView
        ' This is a new view over the whole table, independent of any filter or sort on
        ' ValveDataView. Writes go to the shared rows.
        datValves = New DataView(Me.Valves.ValveDataView.Table)
        datValves.RowFilter = "ValveBodyStyle = " & 2 & " OR ValveBodyStyle = " & 7

        Dim strSql, strErr As String
        strSql = "SELECT * FROM ValveCvAdjustment"
        strErr = String.Empty
        Dim datAdjustments As DataTable = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(strSql, "ValveCvAdjustments", strErr)
        ' If the query fails, no valve Cv is adjusted.
        If strErr <> String.Empty Then Exit Sub

        Dim intValveBodySize As Integer = -1
        ' The selected pipe size overrides each valve's own body size, except in steam mode or
        ' when "-1" is selected.
        If cbxPipeSize.SelectedIndex >= 0 AndAlso cbxPipeSize.SelectedValue.ToString <> "-1" AndAlso Me.ApplicationMode <> ValveApplicationMode.Steam Then
            'Used selected pipe size from the pipe size drop down
            intValveBodySize = CType(cbxPipeSize.SelectedValue, Integer)
        End If

        'Set adjusted CV for each valve
        For Each drvValve As DataRowView In datValves
            Dim drValve As DataRow = drvValve.Row

            'Check if valve is in adjustment table with the valve size
            Dim strValve As String = SwDataRow.GetStringValue(drValve, "MfgPartNumber", "", "")
            Dim intPipeSize As Integer = 0
            If intValveBodySize = -1 Then
                intPipeSize = SwDataRow.GetIntegerValue(drValve, "ValveBodySize", 0, 0)
            Else
                intPipeSize = intValveBodySize
            End If

            ' Quotes are doubled for the Select expression. Only the first matching adjustment row
            ' is used.
            Dim drAdjustments() As DataRow = datAdjustments.Select("ValveMfgPartNumber = '" & strValve.Replace("'", "''") & "' AND PipeSize = " & intPipeSize)
            If drAdjustments.Length = 0 Then Continue For

            'Set adjusted CV
            drValve("ValveCvRating") = drAdjustments(0).Item("AdjustedCv")
        Next
    End Sub
    Private Sub dgvValves_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvValves.CellFormatting
        If e.RowIndex < 0 Then Exit Sub
        Dim dgcValves As DataGridViewTextBoxCell = DirectCast(dgvValves.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewTextBoxCell)

        'Format cell text if it contains more than one value
        If e.Value IsNot Nothing AndAlso e.Value.ToString.Contains(",") Then
            Dim strFormatValue As String = SwString.StrFindInsideDelimiters(e.Value.ToString, "[", "]")

            'If no indicator value, show the select text
            If strFormatValue = String.Empty Then
                e.Value = DalvirixTable.SelectText
            Else
                e.Value = strFormatValue
            End If
        End If

        'Create link cell for Select text value
        Dim datValves As DataTable = DirectCast(dgvValves.DataSource, DataTable)

        If e.Value IsNot Nothing AndAlso e.Value.ToString = DalvirixTable.SelectText Then
            DalvirixDataGridView.FormatLinkCell(dgcValves)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the valve groups.
    ''' </summary>
    Private Sub ValveDataView_Changed(sender As Object, e As System.EventArgs)
        LoadValveGroups()
    End Sub
    ''' <summary>
    ''' Reload the valve groups with available Cv values.
    ''' </summary>
    Private Sub LoadValveGroups()
        'Ignore valve group if it is currently being loaded
        If IgnoreValveGroup <> 0 Then Exit Sub

        dgvValvesGroup.SuspendLayout()

        'Find table with unique groups and associated Cv values
        Dim datGroups As DataTable = Valves.GetValvesByGroup(DalvirixGlobals.Current.Region, True, Me.IsPressureIndependent, Me.UseCv60), datValves As DataTable
        ' The group grid gets a copy of the table, while the valves grid binds to datGroups
        ' itself.
        datValves = New DataView(datGroups).ToTable()

        'Reset grid view sources before changing column count
        dgvValvesGroup.DataSource = Nothing
        dgvValves.DataSource = Nothing
        Dim intGroupCount As Integer = 6
        Dim intCount As Integer = -1

        ' Columns.Count is read on every pass, because case 1 inserts columns while the loop runs.
        ' Grid columns and group columns (from index 6 on) are walked in step.
        Do While intCount < dgvValves.Columns.Count - 1
            intCount += 1
            Dim dgc As DataGridViewColumn = dgvValves.Columns(intCount)

            If intGroupCount >= datGroups.Columns.Count Then
                ' Columns are hidden rather than removed, so they stay in the grid across reloads.
                dgc.Visible = False
                Continue Do
            End If

            ' Comparing two Booleans with <> works like exclusive or. Pressure independent mode
            ' shows only columns whose header contains "Flow", and other modes show only the rest.
            If Me.IsPressureIndependent <> dgc.HeaderText.Contains("Flow") Then
                dgc.Visible = False
                Continue Do
            End If

            Select Case Valves.CompareHeaderTexts(dgc.HeaderText, datGroups.Columns(intGroupCount).ColumnName, DalvirixGlobals.Current.Region)
                Case 0
                    dgc.Visible = True
                    intGroupCount += 1
                Case 1
                    ' The new column goes in at the current index, so the existing column moves up
                    ' one. The next pass compares it against the next group column.
                    Dim dgcInserted As DataGridViewTextBoxColumn = CreateValveGroupColumn(datGroups.Columns(intGroupCount).ColumnName)

                    dgcInserted.Visible = True
                    dgvValves.Columns.Insert(intCount, dgcInserted)

                    'Increment group count because a column was inserted
                    intGroupCount += 1
                ' The group column index is not advanced here. The same group column is compared
                ' with the next grid column.
                Case -1
                    dgc.Visible = False
            End Select
        Loop

        'Add remaining columns after the original number of columns
        If intGroupCount < datGroups.Columns.Count Then
            For intCount = intGroupCount To datGroups.Columns.Count - 1
                Dim dgc As DataColumn = datGroups.Columns(intCount)
                Dim dgcNew As DataGridViewTextBoxColumn = CreateValveGroupColumn(dgc.ColumnName)

                dgcNew.Visible = True

                dgvValves.Columns.Add(dgcNew)
            Next
        End If

        dgvValvesGroup.DataSource = datValves
        dgvValves.DataSource = datGroups

        'Resize the data grid view columns to be the same proportion of the entire DGV
        Dim objScrollBar As ScrollBar = Nothing
        For Each cvtControl As Control In dgvValves.Controls
            If TypeOf cvtControl Is ScrollBar Then
                objScrollBar = CType(cvtControl, ScrollBar)
                If TypeOf objScrollBar Is VScrollBar Then Exit For
                objScrollBar = Nothing
            End If
        Next

        Dim intAvailableWidth As Integer = dgvValves.Width
        If objScrollBar IsNot Nothing AndAlso objScrollBar.Visible Then intAvailableWidth -= objScrollBar.Width

        dgvValvesEffectiveDpv.Width = intAvailableWidth

        ' Each column takes a third of the width, so three columns fit. For example, 600 px less a
        ' 17 px scroll bar leaves 583, and each column gets CInt(194.33) = 194 px.
        Dim dblColWidth As Double = intAvailableWidth / 3
        For Each dgc As DataGridViewColumn In dgvValves.Columns
            dgc.Width = CInt(dblColWidth)
        Next

        CalculateEffectiveDpv()

        dgvValvesGroup.ResumeLayout()
        dgvValves.Refresh()

        FindDisplayedColumn()
    End Sub
    Private Function CreateValveGroupColumn(ByVal strHeaderText As String) As DataGridViewTextBoxColumn
        Dim dgcNew As New DataGridViewTextBoxColumn

        dgcNew.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        dgcNew.HeaderText = strHeaderText
        dgcNew.Resizable = DataGridViewTriState.False
        dgcNew.DataPropertyName = strHeaderText
        dgcNew.SortMode = DataGridViewColumnSortMode.NotSortable
        dgcNew.HeaderCell.Style.WrapMode = DataGridViewTriState.True
        dgcNew.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgcNew.Name = strHeaderText

        Return dgcNew
    End Function
    ''' <summary>
    ''' Calculates the effective pressure for each valve group.
    ''' </summary>
    Private Sub CalculateEffectiveDpv()
        'Ignore effective pressure calculation if it is already being calculated
        If Me.IgnoreEffectiveDpv <> 0 Then Exit Sub
        lblEffectiveDpv.Text = DalvirixTextTranslations.GetText("lblEffectiveDpv", "") & " (" & DalvirixGlobals.Current.PressureUnitsText & "):"
        If Me.IsButterflyValveTypeOnlyAm Then lblEffectiveDpv.Text = "Velocity (fps):"
        ' This counter guards against re-entry and must be decremented on every exit path.
        ' Otherwise later calls return at once.
        Me.IgnoreEffectiveDpv += 1

        'Clear grid view source before changing column count
        dgvValvesEffectiveDpv.DataSource = Nothing
        dgvValvesEffectiveDpv.Columns.Clear()

        Dim boolResetEffectiveDpv As Boolean = Me.IsButterflyValveTypeOnlyAm
        If Me.ApplicationMode <> ValveApplicationMode.Water Then boolResetEffectiveDpv = True
        If Me.Flow = Nothing OrElse Me.CvKvs = Nothing Then boolResetEffectiveDpv = True

        ' For AM butterfly valves the method carries on even when reset, so the velocity row is
        ' still built.
        If boolResetEffectiveDpv AndAlso Not Me.IsButterflyValveTypeOnlyAm Then
            dgvValvesEffectiveDpv.DataSource = Nothing
            Me.IgnoreEffectiveDpv -= 1

            Exit Sub
        End If

        'Create column for each valve group
        Dim datValvesDpv As New DataTable

        For Each dgcValvesGroup As DataGridViewColumn In dgvValves.Columns
            'Only display effective pressure for columns visible in valve group data grid view
            If dgcValvesGroup.Visible = False Then Continue For

            Dim dgcNew As New DataGridViewTextBoxColumn

            'Set column properties
            dgcNew.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            ' The width is copied so each value lines up under its group column.
            dgcNew.Width = dgcValvesGroup.Width
            dgcNew.DataPropertyName = dgcValvesGroup.HeaderText

            dgvValvesEffectiveDpv.Columns.Add(dgcNew)

            ' Duplicate headers get one grid column each, but they share a single data column.
            If datValvesDpv.Columns.Contains(dgcValvesGroup.HeaderText) Then Continue For

            'Create data column with pressure value for each column in data grid view
            datValvesDpv.Columns.Add(dgcValvesGroup.HeaderText)
        Next

        'Calculate effective pressure for each valve group and add it to the data table
        Dim dblFlow As Double = Me.Flow
        If Not boolResetEffectiveDpv Then
            Dim drvDpv As DataRow = datValvesDpv.NewRow

            For Each datColDpv As DataColumn In datValvesDpv.Columns
                'Clear the values if the effective pressure is reset
                If boolResetEffectiveDpv Then
                    drvDpv.Item(datColDpv.ColumnName) = 0
                Else
                    'Parse the Cv value from the column header
                    Dim strCvValue As String = SwString.StrFindInsideDelimiters(datColDpv.ColumnName, "=", vbNewLine)

                    Dim dblCvValue As Double = 0

                    Double.TryParse(strCvValue, dblCvValue)

                    ' A failed parse leaves 0, which is caught here. That cell stays empty and no
                    ' division by zero occurs.
                    If dblCvValue = Nothing Then Continue For

                    'Set to one decimal place
                    Dim dblDpv As Double = DalvirixCalculations.ConvertPressureForDisplay((dblFlow / dblCvValue) ^ 2)
                    dblDpv = Math.Round(dblDpv, 1)

                    drvDpv.Item(datColDpv.ColumnName) = dblDpv
                End If
            Next

            datValvesDpv.Rows.Add(drvDpv)
        End If

        If IsButterflyValveTypeOnlyAm Then
            Dim drvDpv As DataRow = datValvesDpv.NewRow

            For Each datColDpv As DataColumn In datValvesDpv.Columns
                ' This is a Double, so fractional pipe sizes are kept.
                Dim intPipeSize As Double

                intPipeSize = GetPipeSizeFromColumnName(datColDpv.ColumnName)

                Dim dblValue As Double

                ' This is the velocity shown under the "Velocity (fps)" label. For example, flow
                ' 100 with pipe size 4 gives 0.4085 * 100 / 16 = 2.55, shown as 2.6.
                dblValue = (0.4085 * dblFlow) / (intPipeSize ^ 2)

                drvDpv.Item(datColDpv.ColumnName) = Math.Round(dblValue, 1)
            Next

            datValvesDpv.Rows.Add(drvDpv)
        End If

        dgvValvesEffectiveDpv.DataSource = datValvesDpv

        Me.IgnoreEffectiveDpv -= 1
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Highlight the valves that should be displayed by the specified column.
    ''' </summary>
    Private Sub FindDisplayedColumn()
        'Clear recommend cell color
        For Each dgcValves As DataGridViewColumn In dgvValves.Columns
            dgcValves.DefaultCellStyle.BackColor = SystemColors.Window
        Next

        'Find applicable value to show type of valve to display
        Dim dblValue As Double = 0
        If Me.IsPressureIndependent OrElse (Me.IsButterflyValveTypeOnlyAm AndAlso Me.ApplicationMode = ValveApplicationMode.Water) Then
            dblValue = Me.Flow
        Else
            dblValue = Me.CvKvs
        End If

        ' Double compared with Nothing means zero. With no input, nothing is highlighted and no
        ' column is scrolled to.
        If dblValue = Nothing Then Exit Sub

        'Find recommended valves for selected application condition and flow
        FindRecommendedValves(dblValue)

        'Display column with a CV or KV rating less than or equal to the input value
        IncrementDisplayedValveColumn(0)
    End Sub
    ''' <summary>
    ''' Finds recommended valves for the current application condition and flow.
    ''' </summary>
    Private Sub FindRecommendedValves(ByVal dblValue As Double)
        Dim dgrValves As DataGridViewRow, drValves As DataRow

        'Find recommended valve
        For Each dgrValves In dgvValves.Rows
            drValves = DirectCast(dgrValves.DataBoundItem, DataRowView).Row

            If Me.IsPressureIndependent Then
                Dim dgcValve As DataGridViewColumn
                dgcValve = dgvValves.Columns.GetFirstColumn(DataGridViewElementStates.Visible)
                If dgcValve Is Nothing Then Exit For

                dgcValve.DefaultCellStyle.BackColor = Color.LightGreen

                ' Pressure independent mode highlights only the first visible column and returns
                ' here, so CenterRecommendColumn is skipped.
                Exit Sub
            End If

            If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
                FindRecommendedAmValves(drValves, dgrValves)
            Else
                FindRecommendedEuValves(drValves, dgrValves)
            End If
        Next

        CenterRecommendColumn()
    End Sub
    Private Sub FindRecommendedAmValves(ByVal drGroup As DataRow, ByVal drvGroup As DataGridViewRow)
        'For water applications, recommend lowest connection points within 5%-80% pressure drop recommendation.
        '   Lowest button valve within 5%-80% DpV for HS-type
        '   Lowest ball valve within 5%-80% DpV for SH/ESH/SHP-type
        If drGroup.Item("ValveBodyStyleText").ToString = "BFV" AndAlso Me.ApplicationMode = ValveApplicationMode.Water Then
            If Me.Flow = Nothing Then Exit Sub

            'Find recommended valve
            'Find the lowest ball or button valve with a Cv between the row flow condition
            Dim strButterflyType As String, drValves() As DataRow
            For Each strButterflyType In New String() {"HS", "SHP"}
                drValves = DalvirixButterflyTable.ButterflyTable.Select("ButterflyType = '" & strButterflyType & "' AND Flow >= " & Me.Flow.ToString(System.Globalization.CultureInfo.InvariantCulture))
                ' If no row of this type covers the flow, the next type is checked.
                If drValves.Length = 0 Then Continue For

                ' The minimum pipe size comes from the first row that Select returns for this
                ' type.
                Dim dblPipeSize As Double = DalvirixCalculations.ParseInches(drValves(0).Item("PipeSizeText").ToString)

                Dim intRecommendCount As Integer = 0
                Dim intColCount As Integer

                'Only the first six columns are for the valve description
                For intColCount = 0 To drGroup.Table.Columns.Count - 1
                    ' The first six columns hold the valve description, and group columns start at
                    ' index 6.
                    If intColCount < 6 Then Continue For

                    Dim strHeaderText As String
                    strHeaderText = drGroup.Table.Columns(intColCount).ColumnName

                    If drGroup(intColCount).ToString.Contains(strButterflyType) AndAlso _
                            GetPipeSizeFromColumnName(strHeaderText) >= dblPipeSize Then
                        drvGroup.Cells(strHeaderText).Style.BackColor = Color.LightGreen

                        intRecommendCount += 1
                    End If

                    'Only highlight the next two valves for the next pipe size
                    If intRecommendCount = 2 Then Exit For
                Next
            Next

            Exit Sub
        End If

        Dim lstColumnCv As New List(Of String), lstValveRecommend As New List(Of String)

        Dim dblCvKvs As Double = Me.CvKvs

        '1. Highlight first one or two columns with Cv values less than the current column
        Dim eColCount As Integer
        For eColCount = 0 To drGroup.Table.Columns.Count - 1
            If eColCount < 6 Then Continue For

            Dim strHeaderText As String
            strHeaderText = drGroup.Table.Columns(eColCount).ColumnName

            'Check if cell contaisn an empty value or if there is a header text value
            'Valves.GetValueFromHeaderText function returns no value if header text is not formatted properly
            If drGroup(eColCount).ToString = String.Empty Then
                Continue For
            ElseIf Valves.GetValueFromHeaderText(strHeaderText) < dblCvKvs Then
                If lstColumnCv.Count > 0 Then
                    'Clear prior entries if the new value is closer to the Cv than the prior ones
                    If Valves.GetValueFromHeaderText(lstColumnCv(0)) < Valves.GetValueFromHeaderText(strHeaderText) Then
                        lstColumnCv.Clear()
                    End If
                End If

                'If it is either the first column with a Cv value less than the current flow or less than previous Cvs
                lstColumnCv.Add(strHeaderText)
            Else
                lstValveRecommend.Add(strHeaderText)

                'Recommend the next available top CV section if the Cv values on both sides of the current flow are equal but not blank
                'This must be done because there may be two parts of a three-way valve (CR/CW) with the same ball Cv on both sides of the requested flow.
                eColCount += 1
                Do While eColCount < drGroup.Table.Columns.Count
                    Dim strNextHeaderText As String
                    strNextHeaderText = drGroup.Table.Columns(eColCount).ColumnName

                    ' Only following columns with the same header value and a non-empty cell are
                    ' added. The first mismatch stops the scan.
                    If drGroup(eColCount).ToString <> String.Empty AndAlso _
                        Valves.GetValueFromHeaderText(strHeaderText) = Valves.GetValueFromHeaderText(strNextHeaderText) Then

                        lstValveRecommend.Add(strNextHeaderText)
                    Else
                        Exit Do
                    End If
                    eColCount += 1
                Loop
                Exit For
            End If
        Next

        '2. Highlight column(s) with the next Cv value greater than or equal to the current column
        For Each strColumn As String In lstValveRecommend
            'Highlight recommend valve
            drvGroup.Cells(strColumn).Style.BackColor = Color.LightGreen
        Next

        '3. Highlight column(s) with Cv values less than the current column
        For Each strColumn As String In lstColumnCv
            drvGroup.Cells(strColumn).Style.BackColor = Color.LightGreen
        Next
    End Sub
    Private Sub FindRecommendedEuValves(ByVal drGroup As DataRow, ByVal drvGroup As DataGridViewRow)
        Dim dblCvKvs As Double = Me.CvKvs

        'Find the lowest value less than the current Cv
        Dim strModelValue(3) As String
        Dim eColCount As Integer
        For eColCount = 0 To drGroup.Table.Columns.Count - 1
            If eColCount < 6 Then Continue For

            Dim strHeaderText As String
            strHeaderText = drGroup.Table.Columns(eColCount).ColumnName

            If drGroup(eColCount).ToString = String.Empty Then
                Continue For
            ElseIf Valves.GetValueFromHeaderText(strHeaderText) < dblCvKvs Then
                strModelValue(0) = strModelValue(1)
                strModelValue(1) = strHeaderText
            ElseIf strModelValue(2) <> String.Empty Then
                strModelValue(3) = strHeaderText

                Exit For
            Else
                strModelValue(2) = strHeaderText
            End If
        Next

        'Highlight the two values if they are within 2% of the each other
        Dim lstValves As New List(Of String)
        Dim intValveIndex As Integer = 0

        If strModelValue(1) <> String.Empty AndAlso strModelValue(2) <> String.Empty Then
            'Is KVS within 2% of Cv (less than 2% above or below)
            Dim dblUpperRange As Double = Valves.GetValueFromHeaderText(strModelValue(1))
            Dim dblLowerRange As Double = Valves.GetValueFromHeaderText(strModelValue(2))
            Dim dblAverageRange As Double = (dblUpperRange + dblLowerRange) / 2

            ' This measures the average of slots 1 and 2 against CvKvs. For example, with 4.0 and
            ' 4.2 around 4.1, the difference is 0%, so a 2W pattern takes slot 1 and other
            ' patterns take slot 2.
            If Math.Abs((dblAverageRange - dblCvKvs) / dblCvKvs) <= 0.02 Then
                intValveIndex = If(drGroup("ValvePatternText").ToString.IndexOf("2W") >= 0, 1, 2)
            Else
                ' Otherwise the nearer side wins. For example, with 4 and 6.3 around 5, the
                ' average 5.15 is 3% off, and 5 - 4 = 1 is less than 6.3 - 5 = 1.3, so slot 1 is
                ' chosen.
                intValveIndex = If((dblLowerRange - dblCvKvs) < (dblCvKvs - dblUpperRange), 2, 1)
            End If

            'Highlight the neighbouring values of the selected value
            If strModelValue(intValveIndex - 1) <> String.Empty Then lstValves.Add(strModelValue(intValveIndex - 1))
            If strModelValue(intValveIndex + 1) <> String.Empty Then lstValves.Add(strModelValue(intValveIndex + 1))
        Else
            ' When only one side exists, that column is green and none are orange.
            If strModelValue(1) <> String.Empty Then intValveIndex = 1
            If strModelValue(2) <> String.Empty Then intValveIndex = 2
        End If

        If intValveIndex > 0 Then drvGroup.Cells(strModelValue(intValveIndex)).Style.BackColor = Color.LightGreen

        For Each strModel As String In lstValves
            drvGroup.Cells(strModel).Style.BackColor = Color.Orange
        Next
    End Sub
    ''' <summary>
    ''' Finds the first butterfly valve data grid view row whose first valve is HS-type.
    ''' </summary>
    ''' <returns>The DataGridViewRow object</returns>
    Private Function FindButterflyHsDataGridViewRow() As System.Windows.Forms.DataGridViewRow
        Dim drValves As DataRow, dgrValves As DataGridViewRow

        'Find recommended valve
        For Each dgrValves In dgvValves.Rows
            drValves = DirectCast(dgrValves.DataBoundItem, DataRowView).Row

            'For water applications, recommend lowest connection points within 5%-80% pressure drop recommendation.
            '   Lowest button valve within 5%-80% DpV for HS-type
            '   Lowest ball valve within 5%-80% DpV for SH/ESH/SHP-type
            If drValves.Item("ValveBodyStyleText").ToString = "BFV" AndAlso Me.ApplicationMode = ValveApplicationMode.Water Then
                'For butterfly valves, check the first butterfly valve column
                For intColCount As Integer = 0 To drValves.Table.Columns.Count - 1
                    'Only the first six columns are for the valve description
                    If intColCount < 6 Then Continue For

                    Dim strHeaderText As String
                    strHeaderText = drValves.Table.Columns(intColCount).ColumnName
                    Dim strValveCv As String = drValves(strHeaderText).ToString

                    ' Only the first non-empty group cell of a row is tested. A row whose first
                    ' cell is not HS is skipped.
                    If strValveCv = String.Empty Then
                        Continue For
                    ElseIf drValves(strHeaderText).ToString.Contains("HS") Then
                        Return dgrValves
                    Else
                        Exit For
                    End If
                Next
            End If
        Next

        ' This is returned when no row matches, or when the application mode is not water.
        Return Nothing
    End Function
#End Region

End Class
