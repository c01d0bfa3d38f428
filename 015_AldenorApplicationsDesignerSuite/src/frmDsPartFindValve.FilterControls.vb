' Drives a parts search form for valve bodies, actuators and valve assemblies: it fills the filter
' combo boxes, keeps dependent lists in step, and swaps the grid between three cached parts
' tables. Initialize runs the base setup, resets the filters, selects a table, blanks zero torque
' values and applies the saved column order. Picking a table option saves the grid's current table
' style under the old table and binds the cached table for the new one, querying only when the
' table or its style is missing. Combo handlers chain from manufacturer to product line to type to
' signal to signal sub type to signal range, and some of them lock their dependants. Fixed
' parameter values are applied last on every reset, so a reset never unlocks them.
Imports System.Runtime.InteropServices.Marshal
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Windows.Forms


Partial Public Class frmDsPartFindValve
   Inherits frmDsPartFind

#Region " Windows Form Designer generated code "

#End Region

   ''' <summary>
   ''' When True, Initialize hides btnOptions and skips loading the column order from the ini file.
   ''' </summary>
   Public Property StandAloneValveSizer As Boolean
      Get
         Return mvarStandAloneValveSizer
      End Get
      Set(ByVal Value As Boolean)
         mvarStandAloneValveSizer = Value
      End Set
   End Property

   ''' <summary>
   ''' Besides storing the flag, the setter shows or hides both image boxes and their label
   ''' together.
   ''' </summary>
   Public Property ShowImages As Boolean
      Get
         Return mvarShowImages
      End Get
      Set(ByVal Value As Boolean)
         mvarShowImages = Value
         pbxImage1.Visible = Value
         pbxImage2.Visible = Value
         lblImages.Visible = Value
      End Set
   End Property

   Public Property ImagePath As String
      Get
         Return mvarImagePath
      End Get
      Set(ByVal Value As String)
         mvarImagePath = Value
      End Set
   End Property

   ''' <summary>
   ''' Selects which of the three parts tables the grid is showing. It also serves as the cache key
   ''' through ToString and as the slot index in DataGridTableStyles.
   ''' </summary>
   Public Property DataGridContains As DataGridContainsType
      Get
         Return mvarDataGridContains
      End Get
      Set(ByVal Value As DataGridContainsType)
         mvarDataGridContains = Value
      End Set
   End Property

   ''' <summary>
   ''' Holds one grid table style for each table kind, indexed by the enum's integer value.
   ''' OnChangeDisplayedTable saves the outgoing style here and reuses it when that kind is shown
   ''' again.
   ''' </summary>
   Default Public Property DataGridTableStyles(ByVal intIx As DataGridContainsType) As DataGridTableStyle
      Get
         Return mvarDataGridTableStyles(CInt(intIx))
      End Get
      Set(ByVal Value As DataGridTableStyle)
         mvarDataGridTableStyles(CInt(intIx)) = Value
      End Set
   End Property

   Public Overloads Function Initialize(ByVal dsGlobals As DsGlobals, Optional ByVal boolStandAloneValveSizer As Boolean = False) As String
      Dim strMsg As String
      Dim dt As DataTable
      Dim ml As MergedFieldList

      ' The flag is stored before the base Initialize call, so it is already set for the later
      ' check that decides whether btnOptions is shown.
      StandAloneValveSizer = boolStandAloneValveSizer
      strMsg = MyBase.Initialize(dsGlobals)

      ' Runs before the option buttons are checked, so the table-switch logic sees the filters
      ' already in their default state.
      ResetCustomFilterControls()

      ' Each assignment can raise that button's CheckedChanged and so OnChangeDisplayedTable.
      ' Valve assemblies are checked last, so they end up as the selection when the three buttons
      ' share a group.
      optValveBodies.Checked = True
      optActuators.Checked = True
      optValveAssemblies.Checked = True

      ' Replace zero torque values with NULL
      dt = DbParts.GetDataTableFromCache(DataGridContainsType.Actuators.ToString())
      ' Both the actuator table and the assembly table carry the torque column. Each cached table
      ' is cleaned separately, because each is fetched from the cache by its own enum name.
      NullOutZeroValues(dt, "ActuatorTorqueInLb")

      dt = DbParts.GetDataTableFromCache(DataGridContainsType.ValveAssemblies.ToString())
      NullOutZeroValues(dt, "ActuatorTorqueInLb")

      If Me.StandAloneValveSizer Then
         btnOptions.Visible = False
      Else
         ' Only a non-null list replaces EntryListCurrent and restyles the grid. When the ini file
         ' has no usable column order, the master order set up earlier stays in place.
         ml = MergedFieldList.LoadEntryListFromIniFile(dsGlobals.Application.IniFile, "ColumnOrder", EntryListMaster)
         If Not ml Is Nothing Then
            EntryListCurrent = ml
            UpdateTableStyles(ml)
         End If
      End If
      Return strMsg
   End Function

   ''' <summary>
   ''' Works on the rows of the given table, so the change lasts for as long as that table object is
   ''' used. A null table or a missing column makes it a no-op.
   ''' </summary>
   Private Sub NullOutZeroValues(ByVal dt As DataTable, ByVal strColumnName As String)
      Dim intIx As Integer
      Dim dr As DataRow
      Dim varValue As Object

      If dt IsNot Nothing Then
         intIx = dt.Columns.IndexOf(strColumnName)
         If intIx >= 0 Then
            Debug.WriteLine(Now & vbTab & "NULLing out column values for " & strColumnName & ": Start")
            For Each dr In dt.Rows
               varValue = dr(intIx)
               ' DBNull is checked first because CInt would fail on it. CInt rounds half to even,
               ' so any value from -0.5 to 0.5 counts as zero; 0.4 and 0.5 are nulled, 0.6 is not.
               If varValue IsNot DBNull.Value AndAlso CInt(varValue) = 0 Then
                  dr(intIx) = DBNull.Value
               End If
            Next
            Debug.WriteLine(Now & vbTab & "NULLing out column values for " & strColumnName & ": End")
         End If
      End If
   End Sub

   Public Overrides Function GetManufacturerListboxQuery() As String
      Dim strSql As String

      ' Joins the valve manufacturer IDs to Companies on PartDbCompanyCode and keeps only rows
      ' flagged IsMfg. It returns ID and name pairs sorted by company name for the manufacturer
      ' list.
      strSql = "SELECT qryParts_ValveMfgIDs.MfgID, Companies.CompanyName " & _
               "FROM qryParts_ValveMfgIDs INNER JOIN Companies ON qryParts_ValveMfgIDs.MfgID = Companies.PartDbCompanyCode " & _
               "WHERE Companies.IsMfg = True " & _
               "ORDER BY Companies.CompanyName"

      GetManufacturerListboxQuery = strSql
   End Function

   Public Overrides Function PopulateCustomStaticListBoxes() As String
      ' Every list gets the Any empty entry, so each filter can stand for no restriction.
      DbParts.PopulateComboboxWithPropertyValues(cbxPattern, "Database.Part.ValveBody.ValvePattern", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxBodyStyle, "Database.Part.ValveBody.ValveBodyStyle", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxConnection, "Database.Part.ValveBody.ValveConnection", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxBodyMaterial, "Database.Part.ValveBody.ValveBodyMaterial", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxBodyRating, "Database.Part.ValveBody.ValveBodyRating", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxFlowCharacteristics, "Database.Part.ValveBody.ValveFlowCharacteristics", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxBodySize, "Database.Part.ValveBody.ValveBodySize", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxType, "Database.Part.Actuator.ActuatorType", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxSignal, "Database.Part.Actuator.ActuatorSignal", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxPowerSource, "Database.Part.Actuator.ActuatorPowerSourceFlags", PartsDb.PopulateComboboxEmptyText.Any)
      ' The auxiliary switch list is filled with numbers rather than property values. The 3 is
      ' passed straight through to PartsDb.
      DbParts.PopulateComboboxWithAtLeastNumbers(cbxAuxSwitches, 3, PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxStrokeMovement, "Database.Part.Actuator.ActuatorStrokeMovement", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxPositionFeedback, "Database.Part.Actuator.ActuatorPositionFeedback", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxActuatorSignalRange, "Database.Part.Actuator.ActuatorSignalRange", PartsDb.PopulateComboboxEmptyText.Any)
      ' Added after the database values, so Floating sits at the end of the signal list with value
      ' 99. cbxSignal's handler turns that value into signal 1 with sub type 1.
      cbxSignal.Items.Add(New SwListBoxItem("Floating", "99"))

      DbParts.PopulateComboboxWithPropertyValues(cbxFailSafePosition, "Database.Part.ValveAssembly.ValveFailSafePosition", PartsDb.PopulateComboboxEmptyText.Any)
      DbParts.PopulateComboboxWithPropertyValues(cbxAssemblySignalRange, "Database.Part.Actuator.ActuatorSignalRange", PartsDb.PopulateComboboxEmptyText.Any)

      ' Add listener to filter controls
      AddFilterControlListener(cbxPattern)
      ' cbxType and cbxSignal are not registered here; their own SelectedIndexChanged handlers
      ' call OnFilterValueChanged once their dependent lists are updated.
      AddFilterControlListener(cbxBodyStyle)
      AddFilterControlListener(cbxConnection)
      AddFilterControlListener(cbxBodyMaterial)
      AddFilterControlListener(cbxBodyRating)
      AddFilterControlListener(cbxFlowCharacteristics)
      AddFilterControlListener(cbxBodySize)
      AddFilterControlListener(optMediumLiquid)
      AddFilterControlListener(optMediumSteam)
      AddFilterControlListener(chkCvRange)
      AddFilterControlListener(txtCv)
      AddFilterControlListener(chkNewConstructionParts)
      AddFilterControlListener(cbxProductLine)
      AddFilterControlListener(cbxSubType)
      AddFilterControlListener(cbxSignalSubType)
      AddFilterControlListener(cbxPowerSource)
      AddFilterControlListener(cbxAuxSwitches)
      AddFilterControlListener(cbxStrokeMovement)
      AddFilterControlListener(cbxPositionFeedback)
      AddFilterControlListener(chkHasFailSafe)
      AddFilterControlListener(chkHasFeedback)
      AddFilterControlListener(chkHasPositioner)
      AddFilterControlListener(cbxActuatorSignalRange)
      AddFilterControlListener(cbxFailSafePosition)
      AddFilterControlListener(chkAssemblyHasPositioner)
      AddFilterControlListener(chkSystemPressure)
      AddFilterControlListener(nudSystemPressure)
      AddFilterControlListener(cbxAssemblySignalRange)

      Return String.Empty
   End Function

   Public Overrides Function ResetCustomFilterControls() As String
      ResetFilterControl(chkNewConstructionParts)
      ResetFilterControl(cbxType)
      ResetFilterControl(cbxSignal)
      ResetFilterControl(cbxPowerSource)
      ResetFilterControl(cbxAuxSwitches)
      ResetFilterControl(cbxStrokeMovement)
      ResetFilterControl(cbxPositionFeedback)
      ResetFilterControl(cbxProductLine)
      ResetFilterControl(cbxSubType)
      ResetFilterControl(cbxSignalSubType)
      ResetFilterControl(cbxPowerSource)
      ResetFilterControl(cbxAuxSwitches)
      ResetFilterControl(cbxStrokeMovement)
      ResetFilterControl(cbxPositionFeedback)
      ResetFilterControl(cbxActuatorSignalRange)
      ResetFilterControl(chkHasFailSafe)
      ResetFilterControl(chkHasFeedback)
      ResetFilterControl(chkHasPositioner)
      ResetFilterControl(cbxPattern)
      ResetFilterControl(cbxBodyStyle)
      ResetFilterControl(cbxConnection)
      ResetFilterControl(cbxBodyMaterial)
      ResetFilterControl(cbxBodyRating)
      ResetFilterControl(cbxFlowCharacteristics)
      ResetFilterControl(cbxBodySize)
      ResetFilterControl(cbxFailSafePosition)
      ResetFilterControl(chkAssemblyHasPositioner)
      ResetFilterControl(chkSystemPressure)
      ' Numeric controls are reset with an explicit decimal default of zero, while the other
      ' controls use the single-argument form.
      ResetFilterControl(nudSystemPressure, 0D)
      ResetFilterControl(nudFlowGpm, 0D)
      ResetFilterControl(nudLbsHr, 0D)
      ResetFilterControl(nudSteamInletPressure, 0D)
      ResetFilterControl(cbxAssemblySignalRange)

      ' These flow, medium and Cv controls are set directly instead of through ResetFilterControl.
      optFlowGpm.Checked = True
      optMediumLiquid.Checked = True
      chkCvRange.Checked = False
      txtCv.Text = String.Empty

      ' Set and lock special filter controls that are not part of the FilterList
      FreezeFixedFilterControls()

      Return String.Empty
   End Function

   ''' <summary>
   ''' Only four parameter names are recognised; any other fixed parameter is ignored. Each match
   ''' sets its combo to the given value and disables it. cbxType's handler later checks
   ''' FixedPropertyValues for ActuatorSignal, so it does not re-enable a signal combo locked here.
   ''' </summary>
   Public Sub FreezeFixedFilterControls()
      ' Freeze special filter controls that are not part of the FilterList
      Dim parm As SwParameter
      Dim strParm As String

      If FixedPropertyValues Is Nothing Then Return

      For Each parm In FixedPropertyValues
         strParm = parm.ParameterName
         If strParm = "ActuatorType" Then
            SwComboBox.SetValueText(cbxType, parm.ParameterValue, False, "")
            cbxType.Enabled = False
         ElseIf strParm = "ActuatorSignal" Then
            SwComboBox.SetValueText(cbxSignal, parm.ParameterValue, False, "")
            cbxSignal.Enabled = False
         ElseIf strParm = "ValvePattern" Then
            SwComboBox.SetValueText(cbxPattern, parm.ParameterValue, False, "")
            cbxPattern.Enabled = False
         ElseIf strParm = "ValveBodyMaterial" Then
            SwComboBox.SetValueText(cbxBodyMaterial, parm.ParameterValue, False, "")
            cbxBodyMaterial.Enabled = False
         End If
      Next
   End Sub

   ''' <summary>
   ''' Each repeat call for the same selection finds DataGridContains already matching and skips the
   ''' table work. If no option is checked, boolTableChanged stays False and nothing is rebound.
   ''' </summary>
   Private Sub OnChangeDisplayedTable()
      Dim boolTableChanged As Boolean
      Dim dt As DataTable
      Dim tsCurrent As DataGridTableStyle

      If optValveBodies.Checked Then
         grpValveBodyProperties.Enabled = True
         grpActuatorProperties.Enabled = False
         lblFailSafePosition.Enabled = False
         cbxFailSafePosition.Enabled = False
         chkAssemblyHasPositioner.Enabled = False
         chkSystemPressure.Enabled = False
         nudSystemPressure.Enabled = False
         grpActualPressureDrop.Enabled = True
         lblAssemblySignalRange.Enabled = False
         cbxAssemblySignalRange.Enabled = False
         grpCv.Enabled = True
         boolTableChanged = (DataGridContains <> DataGridContainsType.ValveBodies)
      ElseIf optActuators.Checked Then
         grpValveBodyProperties.Enabled = False
         grpActuatorProperties.Enabled = True
         lblFailSafePosition.Enabled = False
         cbxFailSafePosition.Enabled = False
         chkAssemblyHasPositioner.Enabled = False
         chkSystemPressure.Enabled = False
         nudSystemPressure.Enabled = False
         lblAssemblySignalRange.Enabled = False
         cbxAssemblySignalRange.Enabled = False
         grpActualPressureDrop.Enabled = False
         grpCv.Enabled = False
         boolTableChanged = (DataGridContains <> DataGridContainsType.Actuators)
      ElseIf optValveAssemblies.Checked Then
         grpValveBodyProperties.Enabled = True
         grpActuatorProperties.Enabled = True
         lblFailSafePosition.Enabled = True
         cbxFailSafePosition.Enabled = True
         chkAssemblyHasPositioner.Enabled = True
         chkSystemPressure.Enabled = True
         ' In assembly mode the pressure box follows its check box, the same rule
         ' chkMaxSystemPressure_CheckedChanged applies. In the other two modes both are disabled.
         nudSystemPressure.Enabled = chkSystemPressure.Checked
         grpActualPressureDrop.Enabled = True
         lblAssemblySignalRange.Enabled = True
         cbxAssemblySignalRange.Enabled = True
         grpCv.Enabled = True
         boolTableChanged = (DataGridContains <> DataGridContainsType.ValveAssemblies)
      End If

      ' While Initializing is set, only the enabled states change and DataGridContains keeps its
      ' old value. The first switch after initialization then does the rebinding.
      If boolTableChanged AndAlso Not Initializing Then
         ' The style at index 0 is saved under the outgoing kind before DataGridContains changes.
         ' For example, moving from Actuators to ValveBodies stores the current style in the
         ' Actuators slot and then reads the ValveBodies slot.
         DataGridTableStyles(DataGridContains) = dgParts.TableStyles(0)

         If optValveBodies.Checked Then
            DataGridContains = DataGridContainsType.ValveBodies
         ElseIf optValveAssemblies.Checked Then
            DataGridContains = DataGridContainsType.ValveAssemblies
         ElseIf optActuators.Checked Then
            DataGridContains = DataGridContainsType.Actuators
         End If

         dt = DbParts.GetDataTableFromCache(DataGridContains.ToString())
         tsCurrent = DataGridTableStyles(DataGridContains)

         ' Both the cached table and a saved style are needed to rebind without a query. Otherwise
         ' QueryParts runs, and its completion handler caches the result under the new kind.
         If (dt Is Nothing) OrElse (tsCurrent Is Nothing) Then
            QueryParts()
         Else
            dgParts.DataSource = New DataView(dt)
            ' The old style is removed before the saved one is added, so the grid keeps exactly
            ' one table style at index 0 for the next save.
            dgParts.TableStyles.RemoveAt(0)
            dgParts.TableStyles.Add(tsCurrent)
         End If

         ' Runs on both paths so the current filter values apply to the newly shown rows.
         RefilterParts()
      End If
   End Sub

   Private Sub MyBase_QueryPartsComplete(ByVal sender As Object, ByVal e As EventArgs) Handles Me.QueryPartsComplete
      ' Stores the query result under the name of the kind shown at completion, which lets a later
      ' switch back to this kind reuse the table.
      DbParts.StoreDataTableInCache(DataView.Table, DataGridContains.ToString())
   End Sub

   Private Sub optValveBodies_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optValveBodies.CheckedChanged
      OnChangeDisplayedTable()
   End Sub

   Private Sub optValveAssemblies_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optValveAssemblies.CheckedChanged
      OnChangeDisplayedTable()
   End Sub

   Private Sub optActuators_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optActuators.CheckedChanged
      OnChangeDisplayedTable()
   End Sub

   Private Sub chkMaxSystemPressure_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSystemPressure.CheckedChanged
      nudSystemPressure.Enabled = chkSystemPressure.Checked
   End Sub

   ''' <summary>
   ''' An empty manufacturer ID is the Any entry: the product line list is emptied and disabled. Any
   ''' other ID refills the product line list with that manufacturer's lines.
   ''' </summary>
   Private Sub MyBase_MfgSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MfgSelectedIndexChanged
      Dim strMfgID As String
      Dim item As SwListBoxItem

      item = CType(cbxManufacturer.SelectedItem, SwListBoxItem)
      strMfgID = item.ValueText

      If strMfgID = "" Then
         cbxProductLine.Items.Clear()
         cbxProductLine.Enabled = False
         lblProductLine.Enabled = False
      Else
         cbxProductLine.Enabled = True
         lblProductLine.Enabled = True

         DbParts.PopulateComboboxWithPropertyValuesByMasterValue(cbxProductLine, "Database.Part.Actuator.ActuatorProductLine", strMfgID, PartsDb.PopulateComboboxEmptyText.Any)
      End If
   End Sub

   Private Sub cbxProductLine_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxProductLine.SelectedIndexChanged
      Dim item As SwListBoxItem
      Dim intProductLine As Integer

      ' A blank or unparsable value becomes 0, which sets the type to "0" and leaves it editable.
      item = CType(cbxProductLine.SelectedItem, SwListBoxItem)
      intProductLine = SwInteger.Parse(item.ValueText, 0, "")

      Select Case intProductLine
         Case 0
            SwComboBox.SetValueText(cbxType, "0", False, "")
            cbxType.Enabled = True
         ' These product lines fix the actuator type and disable its combo. Setting cbxType can
         ' run cbxType's handler, which then updates the type's dependants. The last group also
         ' resets the sub type to "0".
         Case 7
            SwComboBox.SetValueText(cbxType, "2", False, "")
            cbxType.Enabled = False
         Case 1, 2, 3, 5, 8, 9, 10, 37
            SwComboBox.SetValueText(cbxType, "1", False, "")
            cbxType.Enabled = False
            SwComboBox.SetValueText(cbxSubType, "0", False, "")
         ' Product lines not listed here only re-enable the type combo and leave its current value
         ' as it is.
         Case Else
            cbxType.Enabled = True
      End Select
   End Sub

   Private Sub cbxType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxType.SelectedIndexChanged
      Dim item As SwListBoxItem
      Dim strActuatorType As String

      item = CType(cbxType.SelectedItem, SwListBoxItem)
      ' An empty value is treated as type 0, so CInt below always gets a number for the Any entry.
      strActuatorType = item.ValueText

      If strActuatorType = "" Then
         strActuatorType = "0"
      End If

      ' Set the SubType Combobox based on the Type value
      Select Case CInt(strActuatorType) - 1
         Case 0
            DbParts.PopulateComboboxWithPropertyValuesByMasterValue(cbxSubType, "Database.Part.Actuator.ActuatorSubType", 1, PartsDb.PopulateComboboxEmptyText.Any)
            cbxSubType.Visible = True
         Case 1
            cbxSubType.Items.Clear()
            cbxSubType.Visible = False
            ' The signal is set before its sub type, because cbxSignal's handler refills the sub
            ' type list from the signal value.
            SwComboBox.SetValueText(cbxSignal, "2", False, "")
            cbxSignal.Enabled = False
            SwComboBox.SetValueText(cbxSignalSubType, "3", False, "")
            cbxSignalSubType.Enabled = False
            SwComboBox.SetValueText(cbxPowerSource, "1", False, "")
            cbxPowerSource.Enabled = False
         Case Else ' All other actuator types
            cbxSubType.Items.Clear()
            cbxSubType.Visible = False
      End Select

      ' A disabled signal list not fixed by the caller marks the locks set for type 2. Any other
      ' type releases them and resets the three lists to 0.
      If CInt(strActuatorType) <> 2 AndAlso Not cbxSignal.Enabled AndAlso (FixedPropertyValues Is Nothing OrElse FixedPropertyValues("ActuatorSignal") Is Nothing) Then

         cbxSignal.Enabled = True
         cbxSignalSubType.Enabled = True
         cbxPowerSource.Enabled = True
         SwComboBox.SetValueText(cbxSignal, "0", False, "")
         SwComboBox.SetValueText(cbxSignalSubType, "0", False, "")
         SwComboBox.SetValueText(cbxPowerSource, "0", False, "")
      End If

      OnFilterValueChanged()
   End Sub

   ''' <summary>
   ''' The Static flag belongs to this form instance. It makes nested calls return at once, which
   ''' matters when the Floating case below reselects cbxSignal itself.
   ''' </summary>
   Private Sub cbxSignal_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxSignal.SelectedIndexChanged
      Static boolProcessing As Boolean
      Dim item As SwListBoxItem
      Dim intActuatorSignal As Integer

      If boolProcessing Then Exit Sub

      boolProcessing = True

      item = CType(cbxSignal.SelectedItem, SwListBoxItem)
      intActuatorSignal = SwInteger.Parse(item.ValueText, 0, "")

      ' Set the SignalSubType Combobox based on the Signal value
      Select Case intActuatorSignal
         Case 1, 2
            DbParts.PopulateComboboxWithPropertyValuesByMasterValue(cbxSignalSubType, "Database.Part.Actuator.ActuatorSignalSubType", intActuatorSignal, PartsDb.PopulateComboboxEmptyText.Any)
            cbxSignalSubType.Visible = True
         ' Setting cbxSignal to "1" re-raises this handler, but the guard skips that nested call.
         ' The sub type list is therefore filled for master 1 here, before both values are chosen.
         Case 99 ' "Floating"
            DbParts.PopulateComboboxWithPropertyValuesByMasterValue(cbxSignalSubType, "Database.Part.Actuator.ActuatorSignalSubType", 1, PartsDb.PopulateComboboxEmptyText.Any)
            cbxSignalSubType.Visible = True
            SwComboBox.SetValueText(cbxSignal, "1", False, "")
            SwComboBox.SetValueText(cbxSignalSubType, "1", False, "")
         Case Else
            cbxSignalSubType.Items.Clear()
            cbxSignalSubType.Visible = False
      End Select

      ' Runs once for the outer call only; nested calls return early because of the guard.
      OnFilterValueChanged()

      boolProcessing = False
   End Sub

   ''' <summary>
   ''' Uses the same Static reentrancy guard as the signal handler, so refilling the range lists
   ''' below cannot re-enter this handler.
   ''' </summary>
   Private Sub cbxSignalSubType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxSignalSubType.SelectedIndexChanged
      Static boolProcessing As Boolean
      Dim item As SwListBoxItem
      Dim intActuatorSignalSubType As Integer

      If boolProcessing Then Exit Sub

      boolProcessing = True
      item = CType(cbxSignalSubType.SelectedItem, SwListBoxItem)
      intActuatorSignalSubType = SwInteger.Parse(item.ValueText, 0, "")

      ' A positive sub type limits both signal range lists to that sub type's ranges. Zero, which
      ' includes blank or unparsable values, restores the full lists, so the actuator and assembly
      ' ranges always stay in step.
      If intActuatorSignalSubType > 0 Then
         DbParts.PopulateComboboxWithPropertyValuesByMasterValue(cbxActuatorSignalRange, "Database.Part.Actuator.ActuatorSignalRange", intActuatorSignalSubType, PartsDb.PopulateComboboxEmptyText.Any)
         DbParts.PopulateComboboxWithPropertyValuesByMasterValue(cbxAssemblySignalRange, "Database.Part.Actuator.ActuatorSignalRange", intActuatorSignalSubType, PartsDb.PopulateComboboxEmptyText.Any)
      Else
         DbParts.PopulateComboboxWithPropertyValues(cbxActuatorSignalRange, "Database.Part.Actuator.ActuatorSignalRange", PartsDb.PopulateComboboxEmptyText.Any)
         DbParts.PopulateComboboxWithPropertyValues(cbxAssemblySignalRange, "Database.Part.Actuator.ActuatorSignalRange", PartsDb.PopulateComboboxEmptyText.Any)
      End If

      OnFilterValueChanged()
      boolProcessing = False
   End Sub

End Class
