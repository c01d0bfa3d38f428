' Builds the filter dropdowns of a valve and actuator selection control and turns their selections
' into DataView row filter expressions. InitializeDropDowns fills each combo from a
' region-specific lookup table, renames it to its column name and wires it to the valve or
' actuator change handler. Those handlers, and the checkbox and Cv textbox handlers, call
' FilterValves or FilterActuators, which join clauses through AppendFilter and GetComboFilter and
' hand the result to Valves or ActuatorsDataView. The IgnoreValveFilter counter is shared: code
' that changes several controls at once raises it so the handlers' FilterValves calls return
' early, and FilterValves raises it while it builds. ConfigureApplicationMode sets labels, units,
' visibility and defaults for the water, steam or unknown mode in each region.
Imports Aldenor.Dalvirix.Data
Imports Aldenor.Data
Imports Aldenor.Globalization
Imports Aldenor.Windows.Forms

Partial Public Class uctWaterAssemblyPartSelection
  Inherits DalvirixPartSelector

  ''' <summary>
  ''' Every call attaches the change handlers again, so running it more than once makes each change
  ''' run the filters more than once.
  ''' </summary>
  Public Sub InitializeDropDowns()
    'Medium
    cbxMedium.Items.Clear()
    cbxMedium.Items.Add(WaterText)
    cbxMedium.Items.Add(SteamText)
    ' The index is set before the medium handler is attached below, so this default does not start
    ' a FilterValves pass.
    cbxMedium.SelectedIndex = 0

    'Load comboboxes that are common for Eu/Am
    LoadDropDownFromEnumeration(cbxApplication, "ValvePressureIndependent", True)
    LoadDropDownFromEnumeration(cbxControl, "ActuatorSignal", True)
    LoadDropDownFromEnumeration(cbxLeakageRate, "ValveLeakage", True)
    ' Passes False for handlers because pipe size gets its own handler below instead of the valve
    ' handler.
    LoadDropDownFromEnumeration(cbxPipeSize, "ValveBodySize", True, False)

    AddHandler cbxMedium.SelectedIndexChanged, AddressOf cbxValves_SelectedIndexChanged
    ' cbxControl was already wired to the valve handler when it was loaded with True, so a control
    ' change runs both FilterValves and FilterActuators.
    AddHandler cbxControl.SelectedIndexChanged, AddressOf cbxActuators_SelectedIndexChanged
    AddHandler cbxPipeSize.SelectedIndexChanged, AddressOf cbxPipeSize_SelectedIndexChanged

    'Diff pressure limits.
    cbxLimitsDiffPressure.Items.Clear()
    ' FilterValves compares against these exact strings, and "About" is used whenever the combo is
    ' disabled.
    cbxLimitsDiffPressure.Items.Add("About")
    cbxLimitsDiffPressure.Items.Add("Min")
    cbxLimitsDiffPressure.Items.Add("Max")
    cbxLimitsDiffPressure.SelectedIndex = 0
    AddHandler cbxLimitsDiffPressure.SelectedIndexChanged, AddressOf cbxValves_SelectedIndexChanged

    'Valve comboboxes
    ValveComboBoxes.Clear()
    ' Each key is both the lookup table name and the DataView column that FilterValves compares
    ' for equality.
    ValveComboBoxes.Add("ValveConnection", cbxConnection)
    ValveComboBoxes.Add("ValveBodyTrim", cbxTrim)
    ValveComboBoxes.Add("ValveBodySize", cbxBodySize)

    'Load valve comboboxes
    For Each setting As KeyValuePair(Of String, ComboBox) In ValveComboBoxes
      LoadDropDownFromEnumeration(setting.Value, setting.Key, True)
    Next setting

    'Am/Eu
    If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
      ' FilterValves matches the AM rating by equality and the EU rating as a pipe-delimited flag
      ' list.
      LoadDropDownFromEnumeration(cbxBodyRating, "ValveBodyRating", True)
    Else
      LoadDropDownFromEnumeration(cbxBodyRating, "ValveBodyRatingEu", True)
    End If
    LoadDropDownFromEnumeration(cbxPattern, "ValvePattern", True)

    LoadDropDownFromEnumeration(cbxMaxTemp, "ValveMaxTemp", True)

    'Actuator comboboxes
    ActuatorComboBoxes.Clear()
    ActuatorComboBoxes.Add("ActuatorAuxSwitches", cbxAuxSwitch)
    ActuatorComboBoxes.Add("ActuatorNemaRating", cbxNemaRating)
    ActuatorComboBoxes.Add("ActuatorRunningTime", cbxRunningTime)
    ActuatorComboBoxes.Add("ActuatorValveCloseOff", cbxCloseOff)

    'Load actuator comboboxes
    For Each setting As KeyValuePair(Of String, ComboBox) In ActuatorComboBoxes
      ' False wires these combos to the actuator handler, so their changes refilter actuators
      ' only.
      LoadDropDownFromEnumeration(setting.Value, setting.Key, False)
    Next setting

    ' These three are matched with LIKE on flag lists in FilterActuators, not through the
    ' ActuatorComboBoxes equality loop.
    LoadDropDownFromEnumeration(cbxSafetyFunction, "ActuatorFailSafePositionFlags", False)
    LoadDropDownFromEnumeration(cbxActuatorSignalRange, "ActuatorSignalRange", False)
    LoadDropDownFromEnumeration(cbxPowerSource, "ActuatorPowerSourceFlags", False)

  End Sub

  ''' <summary>
  ''' The combo is renamed to the column name, and the change handlers use that Name to find it in
  ''' AutoSelectedComboBoxes. The lookup table is chosen by that name and the current region.
  ''' </summary>
  Private Sub LoadDropDownFromEnumeration(ByVal cbx As ComboBox,
                                          ByVal strColumName As String,
                                          ByVal boolForValves As Boolean,
                                          Optional boolAddHandlers As Boolean = True)

    cbx.Name = strColumName

    Dim objLookup As LookUpTable = LookUpTableDictionary.FindLookUpTable(strColumName, DalvirixGlobals.Current.Region)
    LoadDropDownFromLookUpTable(cbx, objLookup)

    If Not boolAddHandlers Then
      Exit Sub
    End If

    If (boolForValves) Then
      AddHandler cbx.SelectedIndexChanged, AddressOf cbxValves_SelectedIndexChanged
    Else
      AddHandler cbx.SelectedIndexChanged, AddressOf cbxActuators_SelectedIndexChanged
    End If

  End Sub

  ''' <summary>
  ''' Input fields are cleared on every call except when boolPressureIndependentChanged is True and
  ''' the pressure-independent state has not changed since the previous call.
  ''' </summary>
  Public Sub ConfigureApplicationMode(Optional ByVal boolPressureIndependentChanged As Boolean = False)

    Dim objApplicationMode As ValveApplicationMode = ApplicationMode
    Dim boolOutletPressureVisible As Boolean = False
    Select Case objApplicationMode
      Case ValveApplicationMode.Water
        lblDifferentialPressure.Text = DalvirixTextTranslations.GetText("lblDifferentialPressure", "")
      Case ValveApplicationMode.Steam
        lblDifferentialPressure.Text = DalvirixTextTranslations.GetText("lblInletPressure", "")
    End Select

    ' The empty branch keeps the entered values. For example, a call with True while
    ' IsPressureIndependent is still equal to WasPressureIndependent keeps them, and a call with
    ' False always clears them.
    If boolPressureIndependentChanged AndAlso WasPressureIndependent = IsPressureIndependent Then
    Else
      txtFlow.Text = String.Empty
      txtDiffPressure.Text = String.Empty
      txtDiffPressure.Text = String.Empty
      txtOutletPressure.Text = String.Empty
      txtCv.Text = String.Empty
      txtDiffPressure.BackColor = SystemColors.ControlLightLight
      txtOutletPressure.BackColor = SystemColors.ControlLightLight
    End If
    ' Stored so the next call can tell whether the pressure-independent state flipped.
    WasPressureIndependent = IsPressureIndependent

    ' Flow stays editable except in EU steam, where it needs a control entry past index 0.
    Dim boolCanEditFlow As Boolean = True

    txtDiffPressure.ReadOnly = False

    Select Case DalvirixGlobals.Current.Region
      Case DalvirixRegion.Eu

        Select Case objApplicationMode
          Case ValveApplicationMode.Steam ' Steam
            lblFlowUnits.Text = "kg/h"
            ' EU steam forces application index 1 on every call, while water only sets it when
            ' nothing is selected yet.
            cbxApplication.SelectedIndex = 1
            boolCanEditFlow = (cbxControl.SelectedIndex > 0)
          Case ValveApplicationMode.Water ' Water         
            lblFlowUnits.Text = DalvirixGlobals.Current.FlowUnitsText
            If cbxApplication.SelectedIndex = -1 AndAlso cbxApplication.Items.Count > 0 Then
              cbxApplication.SelectedIndex = 1
            End If
          Case ValveApplicationMode.Unknown
            txtDiffPressure.ReadOnly = True
            txtDiffPressure.Text = "Only 5 - 50"
        End Select

      Case DalvirixRegion.AM

        ' The outlet pressure fields are shown only for AM steam.
        boolOutletPressureVisible = (objApplicationMode = ValveApplicationMode.Steam)

        Select Case objApplicationMode
          Case ValveApplicationMode.Water
            lblFlowUnits.Text = DalvirixGlobals.Current.FlowUnitsText
            If cbxApplication.SelectedIndex = -1 AndAlso cbxApplication.Items.Count > 0 Then
              cbxApplication.SelectedIndex = 2
            End If
            ' WasNotSteam lets AM steam reset the application to index 2 only on a switch from
            ' another mode, so a user's choice survives repeated steam calls.
            WasNotSteam = True
          Case ValveApplicationMode.Steam
            lblFlowUnits.Text = "lbs/h"
            If cbxApplication.Items.Count > 0 AndAlso WasNotSteam Then
              cbxApplication.SelectedIndex = 2
            End If
            WasNotSteam = False
          Case ValveApplicationMode.Unknown
            lblFlowUnits.Text = "l/s"
            txtDiffPressure.ReadOnly = True
            txtDiffPressure.Text = "Only 35-2xx"
            WasNotSteam = True
        End Select

    End Select

    'Button -> Calculate delta P
    btnCalcDifferentialPressure.Visible = (objApplicationMode <> ValveApplicationMode.Steam AndAlso DalvirixGlobals.Current.Region = DalvirixRegion.AM)

    ' Flow calculation is enabled in any known mode but visible only for water.
    btnCalcFlow.Enabled = (objApplicationMode <> ValveApplicationMode.Unknown)
    btnCalcFlow.Visible = (objApplicationMode = ValveApplicationMode.Water)

    'txtFlow and txtDiffPressure
    txtFlow.Enabled = boolCanEditFlow
    ' Differential pressure is always enabled or disabled together with flow.
    txtDiffPressure.Enabled = txtFlow.Enabled

    cbxControl.Visible = (objApplicationMode = ValveApplicationMode.Steam AndAlso DalvirixGlobals.Current.Region = DalvirixRegion.AM)
    lblControl.Visible = cbxControl.Visible

    lblMaxTemp.Visible = (objApplicationMode <> ValveApplicationMode.Steam)
    cbxMaxTemp.Visible = lblMaxTemp.Visible

    txtCv.Visible = Not IsPressureIndependent
    lblCvUnits.Visible = txtCv.Visible

    ' The label, textbox and unit label of outlet pressure are shown or hidden as one group.
    ValveSizer.SetControlsVisible(New Control() {lblOutletPressure, txtOutletPressure, lblOutletPressureUnits}, boolOutletPressureVisible)

    'Limits Delta P
    cbxLimitsDiffPressure.Enabled = (objApplicationMode = ValveApplicationMode.Water AndAlso Not IsPressureIndependent)

  End Sub

  ''' <summary>
  ''' Shared handler for the body-style checkboxes, told apart by Name. The filter runs once at the
  ''' end, however many combos it changed.
  ''' </summary>
  Private Sub chk_Checked(sender As Object, e As System.EventArgs)

    Dim chk As CheckBox = CType(sender, CheckBox)

    If chk.Name = "optBodyStyle10" Then
      ' The butterfly flag follows the checkbox in both directions.
      mvarButterflyValveTypeSelected = chk.Checked
    End If

    If chk.Checked And chk.Name = "optBodyStyle1" Then

      ' The counter stops the medium and application handlers from filtering halfway through this
      ' handler.
      IgnoreValveFilter += 1

      cbxMedium.SelectedItem = WaterText
      cbxApplication.SelectedValue = 2
      mvarPiccvTypeSelected = True

      IgnoreValveFilter -= 1

    ElseIf chk.Name = "optBodyStyle1" Then

      ' This runs without the counter raised, so the application combo's handler filters straight
      ' away as well as at the end.
      cbxApplication.SelectedIndex = -1
      mvarPiccvTypeSelected = False
    End If

    ' The count rises on check and falls on uncheck, so it stays correct only if each state change
    ' reaches this handler once.
    mvarCountOfSelectedValveTypes += If(chk.Checked, 1, -1)

    If IsButterflyValveTypeOnlyEu Then

      IgnoreValveFilter += 1

      cbxMedium.SelectedItem = WaterText
      cbxApplication.SelectedValue = 4

      IgnoreValveFilter -= 1

    End If

    If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then

      ' In AM, checking any style while the optBodyStyle1 selection is off clears the application
      ' choice.
      If chk.Checked AndAlso Not mvarPiccvTypeSelected Then

        IgnoreValveFilter += 1
        cbxApplication.SelectedIndex = -1
        IgnoreValveFilter -= 1

      End If

    End If

    FilterValves()

  End Sub

  ''' <summary>
  ''' Skipped while the user is typing in the box, so typed values are filtered on Leave. Text set
  ''' by code, as in CalculateKvCv, filters at once when the box lacks focus.
  ''' </summary>
  Private Sub txtCv_TextChanged(sender As Object, e As System.EventArgs) _
  Handles txtCv.TextChanged

    If txtCv.Focused Then
      Exit Sub
    End If

    FilterValves()
    CalculateEffectiveDpv()
    FindDisplayedColumn()

  End Sub

  Private Sub txtCv_Leave(sender As Object, e As System.EventArgs) _
  Handles txtCv.Leave

    FilterValves()
    CalculateEffectiveDpv()
    FindDisplayedColumn()

  End Sub

  ''' <summary>
  ''' A combo the user changes is dropped from AutoSelectedComboBoxes, matched by the Name set when
  ''' it was loaded.
  ''' </summary>
  Private Sub cbxValves_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    FilterValves()

    Dim cbx As ComboBox = CType(sender, ComboBox)

    If AutoSelectedComboBoxes.Contains(cbx.Name) Then
      AutoSelectedComboBoxes.Remove(cbx.Name)
    End If

  End Sub

  Private Sub nudWithin_ValueChanged(sender As System.Object, e As System.EventArgs)

    FilterValves()

  End Sub

  ''' <summary>
  ''' The index of the last matching row in dgvValvesGroup is used as a row index in dgvValves, so
  ''' both grids must list their rows in the same order.
  ''' </summary>
  Public Sub SelectValve(ByVal valveRow As DataRow)

    'Get group number
    Dim strValveGroupKey As String = SwDataRow.GetStringValue(valveRow, "ValveGroupKey", "", "")

    'No valve preselection: highlight the row in the current group and mark the part number in it.
    Dim rowIndex As Integer = -1

    For Each row As DataGridViewRow In dgvValvesGroup.Rows
      If SwDataRow.GetStringValue(CType(row.DataBoundItem, DataRowView).Row, "ValveGroupKey", "", "") <> strValveGroupKey Then Continue For
      rowIndex = row.Index
    Next

    ' With no row in the same group, nothing is selected.
    If rowIndex < 0 Then Exit Sub

    'Search for the part number in the selected row.
    Dim strPartNr As String = SwDataRow.GetStringValue(valveRow, "MfgPartNumber", "", "")

    For Each objCell As DataGridViewCell In dgvValves.Rows(rowIndex).Cells
      If objCell.Value Is Nothing Then Continue For
      Dim strvalue As String = objCell.Value.ToString
      ' Matches by substring, so the first cell whose text contains the part number is selected.
      If Not strvalue.Contains(strPartNr) Then Continue For
      ' For a multi-value cell the exact part is bracketed: "A1,B2,C3" with part "B2" becomes
      ' "A1,[B2],C3". Single-value cells are selected unchanged.
      If strvalue.Contains(",") Then
        Dim strNewValue As String = String.Empty
        For Each strValuepart As String In strvalue.Split(","c)
          If strNewValue <> String.Empty Then strNewValue &= ","
          If strValuepart = strPartNr Then
            strNewValue &= "[" & strValuepart & "]"
          Else
            strNewValue &= strValuepart
          End If
        Next
        objCell.Value = strNewValue
      End If

      dgvValves.ClearSelection()
      objCell.Selected = True
      Exit For
    Next

  End Sub

  ''' <summary>
  ''' Every row whose first cell equals the part number is selected without clearing earlier
  ''' selections, and the grid scrolls to the last match.
  ''' </summary>
  Public Sub SelectActuator(ByVal strActuatorMfgPartNumber As String)

    For Each row As DataGridViewRow In dgvActuators.Rows
      If row.Cells(0).Value.ToString <> strActuatorMfgPartNumber Then Continue For
      row.Selected = True
      dgvActuators.FirstDisplayedScrollingRowIndex = row.Index
    Next

  End Sub

  Public Sub FilterValves()

    ' The counter check stops nested runs started by control events while filtering or while
    ' another handler updates several controls.
    If IgnoreValveFilter <> 0 OrElse Valves Is Nothing OrElse Valves.ValveDataView Is Nothing Then Exit Sub

    IgnoreValveFilter += 1

    ' The "no valves" message appears only when filtering empties a view that had rows before.
    Dim boolStartReset As Boolean = Valves.ValveDataView.Count = 0
    Dim strFilter As String = String.Empty

    If cbxMedium.SelectedItem IsNot Nothing Then

      Dim strMedium As String = cbxMedium.SelectedItem.ToString.ToLower
      Select Case strMedium
        Case WaterText.ToLower
          ' The medium is compared to WaterText and SteamText without regard to case.
          strFilter = "ValveMediumLiquid <> 0"
        Case SteamText.ToLower
          strFilter = "ValveMediumSteam <> 0"
      End Select

    End If

    Dim strBodyFilter As String = GetCheckedBodyFilter()
    ' True skips the decimal-separator swap, because in a comma-decimal culture it would turn the
    ' IN list "1,10" into "1.10".
    strFilter = AppendFilter(strFilter, strBodyFilter, True)

    'Allow no-actuator [ID=1] on all valves
    If cbxControl.SelectedIndex > 1 Then
      ' Control values are matched inside a pipe-delimited list, so value 3 matches a row holding
      ' "|1|3|5|".
      strFilter = AppendFilter(strFilter, "ActuatorSignals LIKE '%|" & cbxControl.SelectedValue.ToString & "|%' ")
    End If
    strFilter = GetComboFilter(strFilter, cbxApplication, "ValvePressureIndependent")

    'Cv
    If Not IsPressureIndependent Then strFilter = AppendFilter(strFilter, "ValveCvRating > 0")

    'Flow
    Dim dblFlow As Double = Flow

    If (DalvirixGlobals.Current.Region = DalvirixRegion.AM AndAlso IsButterflyValveTypeOnlyAm AndAlso ApplicationMode = ValveApplicationMode.Water) Then
      ' AM water with only butterfly types filters on ValveMaxGpm against the flow instead of on
      ' the Cv band.
      If dblFlow > 0 Then strFilter = AppendFilter(strFilter, "ValveMaxGpm >= " & dblFlow)
    Else
      'Dpv for throttling
      Dim dblCv As Double = CvKvs
      Dim strCvColumn As String = "ValveCvRating"
      If Me.UseCv60 Then strCvColumn = "ValveCvRating60"
      If dblCv > 0 AndAlso Not IsPressureIndependent Then
        ' The Cv comparison mode is read only while the combo is enabled, otherwise "About" is
        ' used.
        Dim strLimitsDP As String = If(cbxLimitsDiffPressure.Enabled, cbxLimitsDiffPressure.SelectedItem.ToString, "About")
        Select Case strLimitsDP
          Case "Min"
            strFilter = AppendFilter(strFilter, strCvColumn & " <= " & dblCv)
            'Check if valve closure is less than 20% when in water mode.
            If ApplicationMode = ValveApplicationMode.Water AndAlso DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
              ' For example, a flow of 40 gives 40 / √20 ≈ 8.94, so only valves with a Cv of at
              ' least 8.94 remain.
              Dim dblMinCv As Double = Flow / Math.Sqrt(20)
              strFilter = AppendFilter(strFilter, strCvColumn & " >= " & dblMinCv)
            End If
          Case "Max"
            strFilter = AppendFilter(strFilter, strCvColumn & " >= " & dblCv)
          Case "About"
            ' For example, a Cv of 10 keeps ratings from 5.88 (10 / 1.7 rounded) through 17.
            Dim dblCvMax As Double = dblCv * 1.7
            Dim dblCvMin As Double = Math.Round(dblCv / 1.7, 2)
            strFilter = AppendFilter(strFilter, strCvColumn & " <= " & dblCvMax)
            strFilter = AppendFilter(strFilter, strCvColumn & " >= " & dblCvMin)
        End Select
      End If
    End If

    'Flow for pip
    If dblFlow > 0 AndAlso IsPressureIndependent Then
      ' Pressure-independent valves are filtered on ValveFlow and skip the Cv band above.
      strFilter = AppendFilter(strFilter, "ValveFlow >= " & dblFlow)
    End If

    'dps >= dpL (DifferentialPressure >= ActuatorValveMaxInlet)
    If SelectedMedium = ValveMedium.Steam And DifferentialPressure > 0 Then
      ' Rows holding 0 in either pressure column pass this test whatever the pressure.
      strFilter = AppendFilter(strFilter, "(" & "ActuatorValveMaxInletPressure = 0 OR ActuatorValveMaxInletPressure >= " & DifferentialPressure & ")")
      strFilter = AppendFilter(strFilter, "(" & "ValveMaxInletPressure = 0 OR ValveMaxInletPressure >= " & DifferentialPressure & ")")

    End If

    'Valve dp Max

    If SelectedMedium = ValveMedium.Water AndAlso DalvirixGlobals.Current.Region = DalvirixRegion.EU AndAlso DifferentialPressure > 0 Then
      ' For example, a differential pressure of 0.5 is compared as 50, and rows with 0 pass.
      Dim DifferentialPressureBar As Double = DifferentialPressure * 100
      strFilter = AppendFilter(strFilter, "(ValveMaxDiffPressureLiquid >= " & DifferentialPressureBar & " OR ValveMaxDiffPressureLiquid = 0)")
    End If


    'Pipe size
    strFilter = GetComboFilter(strFilter, cbxPipeSize, "ValveBodySize", "<=")

    strFilter = FilterOnPipeSize(strFilter)

    'Leakage rate
    strFilter = GetComboFilter(strFilter, cbxLeakageRate, "ValveLeakage")

    ' The application filter takes only the clauses built so far. The full string, with valve
    ' combos, temperature, pattern and rating added, goes to SetValveFilter.
    Valves.SetApplicationFilter(strFilter)

    For Each setting As KeyValuePair(Of String, ComboBox) In ValveComboBoxes
      strFilter = GetComboFilter(strFilter, setting.Value, setting.Key)
    Next setting

    'Max temp
    strFilter = GetComboFilter(strFilter, cbxMaxTemp, "ValveMaxTemp", ">=")

    'AM/EU
    If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then

      ' AM matches the pattern as a flag list and the rating by equality, and EU does the reverse.
      If cbxPattern.SelectedIndex <> -1 AndAlso cbxPattern.SelectedValue.ToString <> "-1" Then
        Dim value = cbxPattern.SelectedValue.ToString
        strFilter = AppendFilter(strFilter, "ValvePatternFlags LIKE '%|" & value & "|%'")
      End If

      strFilter = GetComboFilter(strFilter, cbxBodyRating, "ValveBodyRating")

    Else

      If cbxBodyRating.SelectedIndex <> -1 AndAlso cbxBodyRating.SelectedValue.ToString <> "-1" Then
        Dim value = cbxBodyRating.SelectedValue.ToString
        strFilter = AppendFilter(strFilter, "ValveBodyRatingEu LIKE '%|" & value & "|%'")
      End If

      strFilter = GetComboFilter(strFilter, cbxPattern, "ValvePattern")

    End If

    Valves.SetValveFilter(strFilter)

    ' Must stay paired with the increment above, or later FilterValves calls would all return
    ' early.
    IgnoreValveFilter -= 1

    'Nothing for selection after 
    If Valves.ValveDataView.Count = 0 And boolStartReset = False Then
      SwMessageBox.ShowMessage(DalvirixTextTranslations.GetText("errNoValvesForSelection", ""))
    End If

  End Sub

  ''' <summary>
  ''' Only checkboxes inside TableLayoutPanels placed directly in grpValveTypes are read. Each
  ''' name's suffix is its body style, so checked optBodyStyle1 and optBodyStyle10 give
  ''' "ValveBodyStyle IN (1,10) ".
  ''' </summary>
  Private Function GetCheckedBodyFilter() As String

    Dim strClause As String = String.Empty

    For Each ctlTlp As Control In grpValveTypes.Controls
      If TypeOf (ctlTlp) Is TableLayoutPanel Then
        For Each ctlChk As Control In ctlTlp.Controls
          If TypeOf (ctlChk) Is CheckBox Then
            Dim chk As CheckBox = DirectCast(ctlChk, CheckBox)
            If chk.Checked Then
              Dim strBodyStyle As String = chk.Name.Substring("optBodyStyle".Length)
              strClause &= "," & strBodyStyle
            End If
          End If
        Next
      End If
    Next

    If strClause = String.Empty Then
      Return String.Empty
    Else
      Return "ValveBodyStyle IN (" & strClause.Substring(1) & ") "
    End If

  End Function

  Private Function FilterOnPipeSize(ByVal strFilter As String) As String

    ' "-1" or no selection means no pipe-size limit.
    If cbxPipeSize.SelectedIndex < 0 OrElse cbxPipeSize.SelectedValue.ToString = "-1" Then Return strFilter

    Dim intPipeSize As Integer = CType(cbxPipeSize.SelectedValue, Integer)

    Dim intMinimumPipeSize As Integer = DalvirixCalculations.FindMinimumPipeSize(intPipeSize, DalvirixGlobals.Current.Region)
    ' When FindMinimumPipeSize returns -1, no lower bound is added.
    If intMinimumPipeSize = -1 Then Return strFilter

    Return AppendFilter(strFilter, "ValveBodySize >= " & intMinimumPipeSize)

  End Function

  ''' <summary>
  ''' strFilter is ByRef, so the caller's variable already gains " AND " before the return. Every
  ''' caller assigns the result back, so the final text is the same.
  ''' </summary>
  Private Function AppendFilter(ByRef strFilter As String, _
                                ByVal strClause As String, _
                                Optional ByVal boolIgnoreDecimalSeperator As Boolean = False) As String

    ' An empty clause returns the filter unchanged, with no dangling " AND ".
    If strClause = String.Empty Then Return strFilter
    If strFilter <> String.Empty Then strFilter &= " AND "

    If boolIgnoreDecimalSeperator Then
      Return strFilter & strClause & " "
    Else
      ' Numbers joined with & use the culture's separator, so "ValveCvRating <= 17,85" becomes
      ' "17.85" as the DataView expression needs.
      Return strFilter & strClause.Replace(Global.Globalization.SwCulture.DecimalSeparator, ".") & " "
    End If

  End Function

  Private Function GetComboFilter(ByVal strFilter As String,
                                  ByVal cbx As ComboBox,
                                  ByVal strColumnName As String,
                                  Optional ByVal strComparison As String = "=") As String

    ' A selected value of "-1" or no selection adds no constraint.
    If cbx.SelectedIndex = -1 OrElse cbx.SelectedValue.ToString = "-1" Then Return strFilter
    ' The value is inserted unquoted, so the column is compared as a number. For example, pipe
    ' size 50 with "<=" gives "ValveBodySize <= 50".
    Return AppendFilter(strFilter, strColumnName & " " & strComparison & " " & cbx.SelectedValue.ToString)

  End Function

  Private Sub cbxActuators_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    FilterActuators()

    Dim cbx As ComboBox = CType(sender, ComboBox)

    If AutoSelectedComboBoxes.Contains(cbx.Name) Then
      AutoSelectedComboBoxes.Remove(cbx.Name)
    End If

  End Sub

  ''' <summary>
  ''' Unlike FilterValves, no counter is raised here; only a nonzero IgnoreActuatorFilter blocks the
  ''' run.
  ''' </summary>
  Private Sub FilterActuators()

    If ActuatorsDataView Is Nothing OrElse IgnoreActuatorFilter <> 0 Then Exit Sub

    Dim boolSelectedIndex As Boolean = ActuatorsDataView.Count = 0
    Dim strFilter As String = String.Empty

    'Go through each combo box.
    For Each setting As KeyValuePair(Of String, ComboBox) In ActuatorComboBoxes
      strFilter = GetComboFilter(strFilter, setting.Value, setting.Key)
    Next setting

    strFilter = GetComboFilter(strFilter, cbxControl, "ActuatorSignal")

    If cbxPowerSource.SelectedIndex >= 0 AndAlso cbxPowerSource.SelectedValue.ToString <> "-1" Then
      Dim value = cbxPowerSource.SelectedValue.ToString
      strFilter = AppendFilter(strFilter, "ActuatorPowerSourceFlags LIKE '%|" & value & "|%'")
    End If

    If cbxActuatorSignalRange.SelectedIndex >= 0 AndAlso cbxActuatorSignalRange.SelectedValue.ToString <> "-1" Then
      Dim value = cbxActuatorSignalRange.SelectedValue.ToString
      strFilter = AppendFilter(strFilter, "ActuatorSignalRange LIKE '%|" & value & "|%'")
    End If

    If cbxSafetyFunction.SelectedIndex >= 0 AndAlso cbxSafetyFunction.SelectedValue.ToString <> "-1" Then
      Dim value = cbxSafetyFunction.SelectedValue.ToString
      ' This flag test is a plain substring match, without the pipe delimiters used for power
      ' source and signal range.
      strFilter = AppendFilter(strFilter, "ActuatorFailSafePositionFlags LIKE '%" & value & "%'")
    End If


    'Max inlet pressure
    If ApplicationMode = ValveApplicationMode.Steam And DifferentialPressure > 0 Then
      strFilter = AppendFilter(strFilter, "(MaxInletPressure = 0 OR MaxInletPressure >= " & DifferentialPressure & ")")
    End If

    ' The filter is applied straight to the view, and the message appears only if this empties a
    ' view that had rows.
    ActuatorsDataView.RowFilter = strFilter

    'Nothing for selection after 
    If ActuatorsDataView.Count = 0 AndAlso boolSelectedIndex = False Then
      SwMessageBox.ShowMessage(DalvirixTextTranslations.GetText("errNoActuatorsForSelection", ""))
    End If

  End Sub

  Private Sub CalculateKvCv()

    ' When the EU critical pressure ratio check fails, txtCv keeps its current value.
    If Not CheckEuCriticalPressureRatio() Then Exit Sub

    ' The result is written with two decimals, and the Cv TextChanged handler then refilters if
    ' the box lacks focus.
    txtCv.Text = DalvirixCalculations.CalculateKvCv(ApplicationMode,
                                                  Flow,
                                                  DifferentialPressure,
                                                  OutletPressure,
                                                  SelectedControl).ToString("0.00")

  End Sub

End Class
