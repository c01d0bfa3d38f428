' Drives the valve and actuator grids of the water assembly part selector and moves selections to
' and from the schedule. Valve selection triggers LoadActuators, which reloads the actuator table
' for the chosen valve part number and narrows the actuator drop-downs to the values present in
' it. The counters IgnoreValveFilter, IgnoreValveGroup and IgnoreActuatorFilter are raised around
' batches of control changes and lowered afterwards, so that FilterValves or FilterActuators then
' runs once for the batch. EditScheduleRow loads a saved row into the inputs and then filters,
' selects the valve, loads actuators and selects the actuator, in that order, because each step
' needs the grid that the previous one filled.
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Dalvirix.Data

Partial Public Class uctWaterAssemblyPartSelection
    Inherits DalvirixPartSelector

    ''' <summary>
    ''' Scrolls the valve grid so the recommended body size column is the second visible column,
    ''' leaving one smaller size in view to its left.
    ''' </summary>
    Private Sub CenterRecommendColumn()
        ' Pressure independent mode has no recommended column to center.
        If IsPressureIndependent Then Return
        Dim intCenterColumn As Integer = FindCenterColumn()
        If intCenterColumn < 0 Then Return
        Dim dgvc0 As DataGridViewColumn = dgvValves.Columns.GetFirstColumn(DataGridViewElementStates.Visible)
        Dim dgvc1 As DataGridViewColumn = dgvValves.Columns.Item(intCenterColumn)
        Dim dgvc2 As DataGridViewColumn = dgvValves.Columns.GetPreviousColumn(dgvc1, DataGridViewElementStates.Visible, DataGridViewElementStates.None)
        ' Nothing is scrolled when fewer than four columns are visible or when the target is
        ' already the first visible column.
        If dgvValves.Columns.GetColumnCount(DataGridViewElementStates.Visible) < 4 OrElse dgvc1.Equals(dgvc0) OrElse dgvc2.Equals(dgvc1) Then Return
        dgvValves.FirstDisplayedScrollingColumnIndex = dgvc2.Index
        ' An amount of zero moves nothing; it only resynchronises the effective Dpv grid offset
        ' and the previous and next buttons after the scroll above.
        IncrementDisplayedValveColumn(0)
    End Sub

    ''' <summary>
    ''' Returns the grid column index of the body size to recommend, or -1 when none is found.
    ''' </summary>
    Private Function FindCenterColumn() As Integer
        ' For butterfly-only selections with a flow, the recommendation is the cell coloured
        ' LightGreen in the butterfly row, if there is one.
        If IsButterflyValveTypeOnlyAm AndAlso Flow > 0 Then
            Dim dgvr As DataGridViewRow = FindButterflyHsDataGridViewRow()
            If dgvr IsNot Nothing Then
                Dim dr As DataRow = DirectCast(dgvr.DataBoundItem, DataRowView).Row
                For i As Integer = 0 To dr.Table.Columns.Count - 1
                    ' The first six table columns are skipped, so only columns from index 6 onward
                    ' are searched for the highlighted cell.
                    If i < 6 Then Continue For
                    Dim strColName As String = dr.Table.Columns(i).ColumnName
                    Dim strText As String = dr(strColName).ToString
                    If strText = String.Empty Then Continue For
                    If dgvr.Cells(strColName).Style.BackColor = Color.LightGreen Then
                        Return dgvr.Cells(strColName).ColumnIndex
                    End If
                Next
            ElseIf ApplicationMode = ValveApplicationMode.Water Then
                Return -1
            End If
        End If

        Dim Low As Integer = 0
        Dim High As Integer = 0
        Dim strLowHeader As String = String.Empty
        Dim strHighHeader As String = String.Empty
        Dim sngCvKvs As Double = CvKvs

        ' Find the body sizes with Cv/Kvs just below and just above the calculated Cv/Kvs
        For Each col As DataGridViewColumn In dgvValves.Columns
            If Not col.Visible Then Continue For
            Dim header As String = col.HeaderText
            Dim valveKvs As Double = Valves.GetValueFromHeaderText(header)
            If valveKvs < sngCvKvs Then
                strLowHeader = col.HeaderText
                Low = col.Index
            Else
                strHighHeader = col.HeaderText
                High = col.Index
                Exit For ' only need the first one above the calculated Cv/Kvs
            End If
        Next

        ' Index 0 counts as not found here. Example: CvKvs 10 with visible headers 4, 6.3 and 16
        ' at indexes 1, 2 and 3 gives Low 2 and High 3; 16 - 10 = 6 is not less than 10 - 6.3 =
        ' 3.7, so Low is returned. Equal distances also return Low.
        If High > 0 AndAlso Low > 0 Then ' If a lower and higher valve is found
            If Valves.GetValueFromHeaderText(strHighHeader) - sngCvKvs < sngCvKvs - Valves.GetValueFromHeaderText(strLowHeader) Then
                Return High ' If the higher valve is closer to the calc Cv/Kvs return High 
            Else
                Return Low
            End If
        End If
        ' Otherwise return the lower valve if found, else the higher one
        If Low > 0 Then Return Low
        If High > 0 Then Return High
        ' If no valves are found to center, return -1
        Return -1
    End Function

    ''' <summary>
    ''' The column name must contain at least one vbNewLine. The trimmed text after the first line
    ''' break is parsed as a pipe size in inches.
    ''' </summary>
    Private Function GetPipeSizeFromColumnName(strColumnName As String) As Double
        Dim strPipeSize As String = strColumnName.Split(New String() {vbNewLine}, StringSplitOptions.None)(1).Trim
        Return DalvirixCalculations.ParseInches(strPipeSize)
    End Function

    ''' <summary>
    ''' On vertical scrolling, the group grid is scrolled to the same first row so its rows stay
    ''' level with the valve rows.
    ''' </summary>
    Private Sub dgvValves_Scroll(sender As Object, e As ScrollEventArgs) Handles dgvValves.Scroll
        If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then Return 'Ignore if event was horizontal scrolling
        dgvValvesGroup.FirstDisplayedScrollingRowIndex = dgvValves.FirstDisplayedScrollingRowIndex
    End Sub

    Private Sub btnPreviousValveColumn_Click(sender As Object, e As EventArgs) Handles btnPreviousValveColumn.Click
        If dgvValves.FirstDisplayedScrollingColumnIndex = 0 Then Return
        IncrementDisplayedValveColumn(-1)
    End Sub

    Private Sub btnNextValveColumn_Click(sender As Object, e As EventArgs) Handles btnNextValveColumn.Click
        If dgvValves.FirstDisplayedScrollingColumnIndex = dgvValves.Columns.Count Then Return 'Scrolled all the way to the right
        IncrementDisplayedValveColumn(1)
    End Sub

    ''' <summary>
    ''' Moves the first displayed valve column by intAmount and skips hidden columns in that
    ''' direction. It then copies the horizontal offset to the effective Dpv grid and updates the
    ''' two navigation buttons.
    ''' </summary>
    Private Sub IncrementDisplayedValveColumn(intAmount As Integer)
        Dim lngColIndex As Integer = dgvValves.FirstDisplayedScrollingColumnIndex
        If lngColIndex > -1 Then
            Do
                lngColIndex += intAmount
                ' The hidden-column check only applies while the index is above 0, so the loop
                ' stops at index 0 or below even if that column is hidden.
                If lngColIndex > 0 AndAlso Not dgvValves.Columns(lngColIndex).Visible Then Continue Do
                Exit Do
            Loop
            dgvValves.FirstDisplayedScrollingColumnIndex = lngColIndex
        End If
        ' The effective Dpv grid follows only when it is enabled and bound.
        If dgvValvesEffectiveDpv.Enabled And dgvValvesEffectiveDpv.DataSource IsNot Nothing Then
            dgvValvesEffectiveDpv.HorizontalScrollingOffset = dgvValves.HorizontalScrollingOffset
        End If

        btnPreviousValveColumn.Enabled = dgvValves.HorizontalScrollingOffset > 0

        ' Enable next button based on if last postion column is displayed
        Dim dgvc As DataGridViewColumn = dgvValves.Columns.GetLastColumn(DataGridViewElementStates.Visible, DataGridViewElementStates.None)
        ' Next stays enabled while the last visible column is not on screen, so it turns off once
        ' the right edge is reached.
        btnNextValveColumn.Enabled = dgvc IsNot Nothing AndAlso Not dgvc.Displayed

    End Sub

    ''' <summary>
    ''' The group grid is never left showing a selection; the first selected row is deselected as
    ''' soon as it is selected.
    ''' </summary>
    Private Sub dgvValvesGroup_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvValvesGroup.SelectionChanged
        If dgvValvesGroup.SelectedRows.Count = 0 Then Return
        dgvValvesGroup.SelectedRows(0).Selected = False
    End Sub

    ''' <summary>
    ''' A new valve selection resyncs the buttons and reloads the actuators that fit the selected
    ''' valve.
    ''' </summary>
    Private Sub dgvValves_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvValves.SelectionChanged
        IncrementDisplayedValveColumn(0)

        LoadActuators()
    End Sub

    ''' <summary>
    ''' Underlined cells hold a comma-separated list of part numbers, with the chosen one in square
    ''' brackets. Clicking such a cell opens a picker over those parts and writes the choice back
    ''' into the cell.
    ''' </summary>
    Private Sub dgvValves_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvValves.CellClick
        If e.RowIndex < 0 Then Return
        Dim cell As DataGridViewTextBoxCell = DirectCast(dgvValves.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewTextBoxCell)
        If cell.Style.Font IsNot Nothing AndAlso cell.Style.Font.Underline Then
            Dim dt As DataTable = DirectCast(dgvValves.DataSource, DataTable)
            Dim strBodySizeName As String = dt.Rows(e.RowIndex).Item("ValveGroupKey").ToString
            Dim strFilter As String = String.Empty
            Dim list As String = cell.Value.ToString
            Dim arr As String() = list.Split(","c)
            For Each strValue As String In arr
                ' For a cell value P1,[P2] the filter becomes MfgPartNumber = 'P1' OR
                ' MfgPartNumber = 'P2'; the brackets are removed before matching.
                If strFilter <> String.Empty Then strFilter &= " OR "
                strFilter &= " MfgPartNumber = '" & strValue.Replace("[", "").Replace("]", "") & "'"
            Next
            Dim matches As DataRow() = Valves.ValveDataView.Table.Select(strFilter)
            Dim found As New frmValveSelection
            found.Initialize(matches)
            found.ShowDialog()
            Dim strMfgPartNumber As String = found.SelectedPartNumber
            ' The cell is rebuilt from the matched rows in their returned order, with brackets
            ' around the picked part. An empty pick leaves the cell unchanged.
            If strMfgPartNumber <> String.Empty Then
                Dim strValue As String = String.Empty
                For Each dr As DataRow In matches
                    If strValue <> String.Empty Then strValue &= ","
                    Dim strCellValue As String = SwDataRow.GetStringValue(dr, "MfgPartNumber", "", "")
                    If strCellValue = strMfgPartNumber Then
                        strCellValue = ("[" & strCellValue & "]")
                    End If
                    strValue &= strCellValue
                Next
                cell.Value = strValue
            End If
            LoadActuators()
        End If
        ' The datasheet button is enabled only when a data sheet is found for the selected valve,
        ' whichever cell was clicked.
        btnViewValvePdf.Enabled = Valves.GetDataSheetForValve(SelectedValveMfgPartNumber) <> String.Empty
    End Sub

    ''' <summary>
    ''' Refilters every valve drop-down to the values left in the application view. AM reads the
    ''' pattern from the ValvePatternFlags column, other regions from ValvePattern, and both use the
    ''' ValvePattern lookup table.
    ''' </summary>
    Private Sub ValvesApplicationDataView_Changed(sender As Object, e As EventArgs)
        For Each de As KeyValuePair(Of String, ComboBox) In ValveComboBoxes
            FilterValveActuatorDropDowns(de.Value, de.Key, True)
        Next
        If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
            FilterValveActuatorDropDowns(cbxPattern, "ValvePatternFlags", True, "ValvePattern")
        Else
            FilterValveActuatorDropDowns(cbxPattern, "ValvePattern", True, "ValvePattern")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a drop-down so it offers only the lookup values that occur in the distinct values
    ''' of strColumName. The source is the valve application view when boolValves is True and the
    ''' actuator table otherwise.
    ''' </summary>
    Private Sub FilterValveActuatorDropDowns(cbx As ComboBox, strColumName As String, boolValves As Boolean, Optional strEnumerationName As String = "")
        If strEnumerationName = String.Empty Then strEnumerationName = strColumName
        Dim tbl As DataTable
        If boolValves Then
            tbl = Valves.ValveApplicationDataView.ToTable(True, strColumName)
        Else
            tbl = New DataView(ActuatorsDataView.Table).ToTable(True, strColumName)
        End If
        FilterDropDowns(cbx, strColumName, tbl, strEnumerationName, AutoSelectedComboBoxes)
        Dim SelectedValue As LookUpValue = Nothing
        If strEnumerationName = String.Empty Then strEnumerationName = strColumName
        ' Index 0 and entries that were chosen automatically are not treated as a user selection,
        ' so only a manual choice is kept for restoring.
        If cbx.SelectedIndex > 0 AndAlso Not AutoSelectedComboBoxes.Contains(cbx.Name) Then
            SelectedValue = DirectCast(cbx.SelectedItem, LookUpValue)
        End If

        'Get All Available Values
        Dim allValues As New List(Of Integer)
        Dim strValues As String
        Dim arrValues As String()
        For Each dr As DataRow In tbl.Rows
            ' String columns hold pipe-delimited sets: |2||5| becomes 2,5 and yields 2 and 5.
            ' Parts that parse to -1 are skipped.
            If tbl.Columns(strColumName).DataType.Equals(GetType(String)) Then
                strValues = SwDataRow.GetStringValue(dr, strColumName, "", "")
                strValues = strValues.Replace("||", ",").Replace("|", "")
                arrValues = strValues.Split(","c)
                For Each strValue As String In arrValues
                    Dim intValue As Integer = SwInteger.Parse(strValue, -1, "")
                    If intValue = -1 Then Continue For
                    If Not allValues.Contains(intValue) Then allValues.Add(intValue)
                Next
            ElseIf tbl.Columns(strColumName).DataType.Equals(GetType(Boolean)) Then
                ' Boolean columns add 1 or 0, and other columns add the absolute integer value,
                ' with 0 for a missing value; duplicates are added once.
                Dim intValue As Integer = If(SwDataRow.GetBooleanValue(dr, strColumName), 1, 0)
                If Not allValues.Contains(intValue) Then allValues.Add(intValue)
            Else
                Dim intValue As Integer = Math.Abs(SwDataRow.GetIntegerValue(dr, strColumName, 0, 0))
                If Not allValues.Contains(intValue) Then allValues.Add(intValue)
            End If
        Next

        Dim luv As Data.LookUpTable = Data.LookUpTableDictionary.FindLookUpTable(strEnumerationName)
        ' Without a lookup table for the enumeration name, the drop-down is left as
        ' FilterDropDowns set it.
        If luv Is Nothing Then Return

        Dim luvMulti As LookUpTable = luv.FilterByValues(allValues)

        ' An exception while loading the filtered values is caught and ignored, so the selection
        ' logic below still runs.
        Try
            LoadDropDownFromLookUpTable(cbx, luvMulti)
        Catch ex As Exception
        End Try
        ' A previous manual choice is restored if it is still available. Otherwise a list of two
        ' items backed by a single value gets that value selected and is recorded as
        ' auto-selected, so a later pass will not keep it as a user choice.
        If SelectedValue IsNot Nothing AndAlso allValues.Contains(SelectedValue.Value) Then
            cbx.SelectedValue = SelectedValue.Value
        ElseIf cbx.Items.Count = 2 And allValues.Count = 1 Then
            cbx.SelectedIndex = 1
            If Not AutoSelectedComboBoxes.Contains(cbx.Name) Then AutoSelectedComboBoxes.Add(cbx.Name)
        End If
    End Sub

    Private Sub btnViewValvePdf_Click(sender As Object, e As EventArgs) Handles btnViewValvePdf.Click
        Dim strPdf As String = Valves.GetDataSheetForValve(SelectedValveMfgPartNumber)
        If strPdf <> String.Empty Then
            DalvirixGlobals.Current.ShowPdfFile(strPdf)
        End If
    End Sub

    Public Overrides Sub CancelEditScheduleRow()

        btnUpdateSchedule.Enabled = False

    End Sub

    ''' <summary>
    ''' Raising the counters lets the inputs be set without each change refiltering; they are
    ''' lowered before the single FilterValves call below.
    ''' </summary>
    Public Overrides Sub EditScheduleRow(sRow As ScheduleRow)

        IgnoreValveGroup += 1
        IgnoreValveFilter += 1
        Me.IgnoreCvInputChanges = True
        ClearFormFilters()

        Select Case sRow.Application
            Case ValveApplicationMode.Water
                ApplicationMode = ValveApplicationMode.Water
                ' Water values are converted for display and flow is rounded to two decimals.
                ' Steam values are used as stored, with InletPressure placed in
                ' DifferentialPressure. Pressure independent rows supply only RequiredFlow.
                Flow = Math.Round(DalvirixCalculations.ConvertFlowForDisplay(SwDataRow.GetDoubleValue(sRow.Row, "Flow", 0.0, 0.0), ValveApplicationMode.Water), 2)
                DifferentialPressure = DalvirixCalculations.ConvertPressureForDisplay(SwDataRow.GetDoubleValue(sRow.Row, "DifferentialPressure", 0.0, 0.0))
                CvKvs = SwDataRow.GetDoubleValue(sRow.Row, "RequiredCvKvs", 0.0, 0.0)
            Case ValveApplicationMode.Steam
                ApplicationMode = ValveApplicationMode.Steam
                Flow = SwDataRow.GetDoubleValue(sRow.Row, "Flow", 0.0, 0.0)
                OutletPressure = SwDataRow.GetDoubleValue(sRow.Row, "OutletPressure", 0.0, 0.0)
                DifferentialPressure = SwDataRow.GetDoubleValue(sRow.Row, "InletPressure", 0.0, 0.0)
                CvKvs = SwDataRow.GetDoubleValue(sRow.Row, "RequiredCvKvs", 0.0, 0.0)
            Case ValveApplicationMode.PressureIndependent
                ApplicationMode = ValveApplicationMode.PressureIndependent
                Flow = SwDataRow.GetDoubleValue(sRow.Row, "RequiredFlow", 0.0, 0.0)
        End Select
        PipeSize = SwDataRow.GetStringValue(sRow.Row, "PipeSize", "", "")

        For Each de As KeyValuePair(Of String, ComboBox) In ValveComboBoxes
            FilterDropDownOnRow(sRow.ValveRow, de.Key, de.Value)
        Next
        ' The body rating column is ValveBodyRating for AM and ValveBodyRatingEu elsewhere.
        FilterDropDownOnRow(sRow.ValveRow, "ValvePattern", cbxPattern)
        If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
            FilterDropDownOnRow(sRow.ValveRow, "ValveBodyRating", cbxBodyRating)
        Else
            FilterDropDownOnRow(sRow.ValveRow, "ValveBodyRatingEu", cbxBodyRating)
        End If
        IgnoreValveFilter -= 1
        IgnoreValveGroup -= 1
        Me.IgnoreCvInputChanges = False

        ' The valves are filtered before the valve is selected, and actuators are loaded before
        ' the actuator is selected, so each selection finds its row.
        FilterValves()
        SelectValve(sRow.ValveRow)
        LoadActuators()
        SelectActuator(sRow.ActuatorMfgPartNumber)

        btnUpdateSchedule.Enabled = True

    End Sub

    ''' <summary>
    ''' Selects the item whose value equals the integer in the column, with 0 for a missing value.
    ''' If nothing matches the selection is left unchanged, and if several match the last one wins.
    ''' </summary>
    Private Sub FilterDropDownOnRow(dr As DataRow, strColumnName As String, cbx As ComboBox)
        Dim Value As Integer = SwDataRow.GetIntegerValue(dr, strColumnName, 0, 0)
        For Each luv As LookUpValue In cbx.Items
            If luv.Value = Value Then
                cbx.SelectedItem = luv
            End If
        Next
    End Sub

    Private Sub LoadActuators()
        ' The current actuator is remembered so it can be selected again after the actuator table
        ' is reloaded.
        If SelectedActuatorMfgPartNumber <> String.Empty Then mvarPreviouslySelectedActuator = SelectedActuatorMfgPartNumber

        Dim strMfgPartNumber As String = SelectedValveMfgPartNumber
        If strMfgPartNumber = String.Empty Then
            ActuatorsDataView = Nothing
            dgvActuators.DataSource = Nothing
            Return
        Else
            ActuatorsDataView = ActuatorTable.LoadActuatorTable(strMfgPartNumber)
            If ActuatorsDataView Is Nothing Then Return
        End If

        ' The drop-downs are narrowed with actuator filtering suspended, and FilterActuators then
        ' runs once on the result.
        IgnoreActuatorFilter += 1

        For Each de As KeyValuePair(Of String, ComboBox) In ActuatorComboBoxes
            FilterValveActuatorDropDowns(de.Value, de.Key, False)
        Next
        FilterValveActuatorDropDowns(cbxPowerSource, "ActuatorPowerSourceFlags", False)
        FilterValveActuatorDropDowns(cbxActuatorSignalRange, "ActuatorSignalRange", False)
        FilterValveActuatorDropDowns(cbxSafetyFunction, "ActuatorFailSafePositionFlags", False)
        IgnoreActuatorFilter -= 1
        FilterActuators()
        ' The handler is detached while the grid is bound and the remembered actuator is
        ' reselected, so those changes raise no selection events. It is then called once by hand
        ' to set the add button.
        RemoveHandler dgvActuators.SelectionChanged, AddressOf dgvActuators_SelectionChanged
        dgvActuators.DataSource = ActuatorsDataView
        If mvarPreviouslySelectedActuator <> String.Empty Then SelectActuator(mvarPreviouslySelectedActuator)
        AddHandler dgvActuators.SelectionChanged, AddressOf dgvActuators_SelectionChanged
        dgvActuators_SelectionChanged(Nothing, Nothing)

    End Sub

    Private Sub dgvActuators_SelectionChanged(sender As Object, e As EventArgs)

        ' Adding to the schedule needs a selected actuator row; the valve is checked again in the
        ' click handler.
        btnAddToSchedule.Enabled = (dgvActuators.SelectedRows.Count > 0)

        If DalvirixGlobals.Current.Region = DalvirixRegion.EU OrElse dgvActuators.SelectedRows.Count = 0 Then Return
    End Sub

    Private Sub dgvActuators_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvActuators.CellFormatting
        If e.RowIndex < 0 Then Return
    End Sub

    Private Sub dgvActuators_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvActuators.CellContentClick
        ' Only the datasheet column reacts; it opens the actuator's PDF when the row names one.
        If e.ColumnIndex = dgcDatasheet.Index Then
            Dim dr As DataRow = DirectCast(dgvActuators.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            Dim strPdf As String = SwDataRow.GetStringValue(dr, "ActuatorDatasheet", "", "")
            If strPdf <> String.Empty Then
                DalvirixGlobals.Current.ShowPdfFile(strPdf)
            End If
        End If
    End Sub

    Private Sub cbxMedium_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxMedium.SelectedIndexChanged
        ConfigureApplicationMode(False)
    End Sub

    Private Sub cbxControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxControl.SelectedIndexChanged
        ConfigureApplicationMode(False)
    End Sub

    ''' <summary>
    ''' Only an application change passes True to ConfigureApplicationMode; medium and control
    ''' changes pass False.
    ''' </summary>
    Private Sub cbxApplication_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxApplication.SelectedIndexChanged
        ConfigureApplicationMode(True)
    End Sub

    Private Sub cbxPipeSize_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Valve Cv values are adjusted for the new pipe size with grouping suspended, then the
        ' valves are filtered once.
        IgnoreValveGroup += 1
        AdjustValveCvs()
        IgnoreValveGroup -= 1
        FilterValves()

    End Sub

    ''' <summary>
    ''' Resets the valve type check boxes, inputs and drop-downs, and clears CalculationsForm. The
    ''' valve counter is held up meanwhile so FilterValves runs once at the end. Actuator drop-downs
    ''' are reset with actuator filtering suspended, and FilterActuators is not called here.
    ''' </summary>
    Public Overrides Sub ClearFormFilters()

        dgvValvesGroup.SuspendLayout()

        IgnoreValveFilter += 1
        CalculationsForm = Nothing

        ' Only check boxes placed directly inside table layout panels of the valve types group are
        ' cleared.
        For Each ctrl As Control In grpValveTypes.Controls
            If TypeOf ctrl Is TableLayoutPanel Then
                For Each ctrl2 As Control In ctrl.Controls
                    If TypeOf ctrl2 Is CheckBox Then
                        DirectCast(ctrl2, CheckBox).Checked = False
                    End If
                Next
            End If
        Next


        mvarCountOfSelectedValveTypes = 0
        mvarButterflyValveTypeSelected = False
        ' Medium returns to its first entry when it has entries, while the other selectors are
        ' cleared to no selection.
        If cbxMedium.Items.Count > 0 Then cbxMedium.SelectedIndex = 0
        cbxControl.SelectedIndex = -1
        cbxApplication.SelectedIndex = -1
        txtCv.Text = "" : txtDiffPressure.Text = "" : txtFlow.Text = "" : txtOutletPressure.Text = ""


        For Each de As KeyValuePair(Of String, ComboBox) In ValveComboBoxes
            de.Value.SelectedIndex = -1
        Next
        cbxMaxTemp.SelectedIndex = -1
        cbxBodyRating.SelectedIndex = -1
        cbxPattern.SelectedIndex = -1
        cbxPipeSize.SelectedIndex = -1
        cbxLeakageRate.SelectedIndex = -1

        IgnoreValveFilter -= 1

        FilterValves()

        dgvValvesGroup.ResumeLayout()

        ' The first selected cell is deselected after filtering, so no valve stays chosen.
        If dgvValves.SelectedCells.Count > 0 Then dgvValves.SelectedCells(0).Selected = False


        IgnoreActuatorFilter += 1

        dgvActuators.SuspendLayout()

        For Each de As KeyValuePair(Of String, ComboBox) In ActuatorComboBoxes
            de.Value.SelectedIndex = -1
        Next
        cbxSafetyFunction.SelectedIndex = -1
        cbxActuatorSignalRange.SelectedIndex = -1
        cbxPowerSource.SelectedIndex = -1

        dgvActuators.ResumeLayout()

        IgnoreActuatorFilter -= 1

    End Sub

    Private Sub btnUpdateSchedule_Click(sender As Object, e As EventArgs) Handles btnUpdateSchedule.Click
        ' With no valve or actuator selected the row is left as it was. The button is enabled
        ' only while a schedule row is being edited.
        Dim drActuator As DataRow = SelectedActuatorRow
        Dim drValve As DataRow = Valves.GetValveRow(SelectedValveMfgPartNumber)
        If drValve Is Nothing OrElse drActuator Is Nothing Then Exit Sub
        ScheduleManager.UpdateCurrentScheduleRow(drValve, drActuator)
    End Sub

    Private Sub btnAddToSchedule_Click(sender As Object, e As EventArgs) Handles btnAddToSchedule.Click
        Dim drValve As DataRow = SelectedValveRow, drActuator As DataRow = SelectedActuatorRow
        If drValve Is Nothing OrElse drActuator Is Nothing Then Exit Sub

        ' Valves with body style 2 and the ValveNoDisc flag get a warning when the actuator's
        ' pipe-delimited signal range contains any of the listed values.
        If SwDataRow.GetIntegerValue(drValve, "ValveBodyStyle", 0, 0) = 2 AndAlso SwDataRow.GetBooleanValue(drValve, "ValveNoDisc") Then
            Dim intSelectedSignalValues As Integer() = {2, 3, 4, 5, 7, 9}
            Dim strSignalRange As String = SwDataRow.GetStringValue(drActuator, "ActuatorSignalRange", "", "")
            Dim boolFound As Boolean = False
            For Each intSignalValue As Integer In intSelectedSignalValues
                If strSignalRange.Contains("|" & intSignalValue.ToString & "|") Then
                    boolFound = True
                    Exit For
                End If
            Next
            If boolFound Then
                ' The warning can be turned off through the IgnoreNoDiscWarning entry. Whenever
                ' the dialog is shown, its check box state is written back, and Cancel stops the
                ' add.
                If Not DalvirixGlobals.Current.IniFile.ReadBoolean("Application", "IgnoreNoDiscWarning", False) Then
                    Dim frmWarning As New frmNoDiscWarning
                    Dim dr As DialogResult = frmWarning.ShowDialog()
                    DalvirixGlobals.Current.IniFile.WriteEntry("Application", "IgnoreNoDiscWarning", frmWarning.chkConfirmAsk.Checked.ToString)
                    If dr = System.Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' Adding ends any schedule row edit, so updating is disabled.
        btnUpdateSchedule.Enabled = False

        ' The add is timed and the duration is written to the debug output only.
        Dim sw As Stopwatch = New Stopwatch
        sw.Start()

        ScheduleManager.AddWaterValveToSchedule(Me)

        sw.Stop()
        System.Diagnostics.Debug.WriteLine("Add To Schedule: " & sw.Elapsed.TotalSeconds & " seconds")

    End Sub


End Class
