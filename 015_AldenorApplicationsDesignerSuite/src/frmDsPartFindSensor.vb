' Drives the sensor page of the part finder by supplying the hooks its base form calls.
' GetManufacturerListboxQuery limits the manufacturer list to companies that have sensor rows, and
' PopulateCustomStaticListBoxes fills and registers the filter controls. ResetCustomFilterControls
' returns those controls to their defaults, and GetQueryPartsInfo names the columns to fetch from
' the common parts table and the Parts_Sensors table. GetFilterConditions turns the control state
' into filter expression strings on those columns. The checkbox handlers enable a dependent
' control only while its checkbox is checked, and GetFilterConditions mostly reads those controls
' only in the same state. The reset sets SelectedIndex 0 on every combobox, so it needs the lists
' already filled, or WinForms throws.
Imports System.ComponentModel

Public Class frmDsPartFindSensor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub 'New

    ''' <summary>
    ''' The inner join drops any MfgID with no matching Companies.PartDbCompanyCode. GROUP BY
    ''' collapses the many part rows of one manufacturer into a single MfgID/CompanyName pair,
    ''' sorted by name.
    ''' </summary>
    Public Overrides Function GetManufacturerListboxQuery() As String
        Dim strQuery As String

        strQuery = "SELECT [Parts_Sensors].MfgID, Companies.CompanyName " & _
            "FROM [Parts_Sensors] INNER JOIN Companies " & _
            "ON [Parts_Sensors].MfgID = Companies.PartDbCompanyCode " & _
            "GROUP BY [Parts_Sensors].MfgID, Companies.CompanyName " & _
            "ORDER BY Companies.CompanyName"

        Return strQuery
    End Function 'GetManufacturerListboxQuery

    ''' <summary>
    ''' Each property-value list gets a leading "Any" entry except cbxOtherSensorType, filled with
    ''' NoBlankEntry, whose index 0 is a real sensor type. GetFilterConditions depends on that
    ''' difference. The function returns an empty string in every case.
    ''' </summary>
    Public Overrides Function PopulateCustomStaticListBoxes() As String
        DbParts.PopulateComboboxWithPropertyValues(cbxTempTransmitterSignalType, "Database.Part.Sensor.TempTransmitterSignalTypeFlags", PartsDb.PopulateComboboxEmptyText.Any)
        DbParts.PopulateComboboxWithPropertyValues(cbxRhTransmitterSignalType, "Database.Part.Sensor.RhTransmitterSignalTypeFlags", PartsDb.PopulateComboboxEmptyText.Any)
        DbParts.PopulateComboboxWithPropertyValues(cbxOtherSensorType, "Database.Part.Sensor.OtherSensorType", PartsDb.PopulateComboboxEmptyText.NoBlankEntry)
        DbParts.PopulateComboboxWithPropertyValues(cbxOtherSensorSignalType, "Database.Part.Sensor.OtherSensorSignalTypeFlags", PartsDb.PopulateComboboxEmptyText.Any)
        DbParts.PopulateComboboxWithPropertyValues(cbxOtherSensorMeasuredRange, "Database.Part.Sensor.OtherSensorMeasuredRange", PartsDb.PopulateComboboxEmptyText.Any)
        DbParts.PopulateComboboxWithPropertyValues(cbxMountingLocation, "Database.Part.Sensor.MountingLocation", PartsDb.PopulateComboboxEmptyText.Any)
        DbParts.PopulateComboboxWithPropertyValues(cbxCommunicationBus, "Database.Part.Sensor.CommunicationBus", PartsDb.PopulateComboboxEmptyText.Any)
        DbParts.PopulateComboboxWithPropertyValues(cbxPowerSource, "Database.Part.Sensor.PowerSourceFlags", PartsDb.PopulateComboboxEmptyText.Any)
        DbParts.PopulateComboboxWithPropertyValues(cbxDisplayFormat, "Database.Part.Sensor.DisplayFormat", PartsDb.PopulateComboboxEmptyText.Any)
        ' The I/O type and relay-count lists are built here in code rather than from property
        ' values.
        PopulateSensorIoTypeListBox()
        PopulateNumberOfRelaysListBox()
        ' This selects the first real sensor type, because this list has no "Any" entry.
        cbxOtherSensorType.SelectedIndex = 0

        'Add forms control listeners
        AddFilterControlListener(cbxProductLine)
        ' These are the controls this form adds. cbxProductLine is registered while still empty,
        ' because its items arrive only when a manufacturer is chosen.
        AddFilterControlListener(chkHasTempSensor)
        AddFilterControlListener(chkHasTempTransmitter)
        AddFilterControlListener(chkHasRhTransmitter)
        AddFilterControlListener(chkHasOtherSensor)
        AddFilterControlListener(cbxTempSensorIoType)
        AddFilterControlListener(cbxTempTransmitterSignalType)
        AddFilterControlListener(cbxRhTransmitterSignalType)
        AddFilterControlListener(cbxOtherSensorType)
        AddFilterControlListener(cbxOtherSensorSignalType)
        AddFilterControlListener(cbxOtherSensorMeasuredRange)
        AddFilterControlListener(cbxDisplayFormat)
        AddFilterControlListener(cbxNumberOfRelays)
        AddFilterControlListener(cbxMountingLocation)
        AddFilterControlListener(cbxCommunicationBus)
        AddFilterControlListener(cbxPowerSource)
        AddFilterControlListener(chkHasSetPtAdjust)
        AddFilterControlListener(chkHasPushButtonOverride)
        AddFilterControlListener(chkHasThermometer)
        AddFilterControlListener(chkHasDisplay)
        AddFilterControlListener(chkHasAudibleAlarm)
        AddFilterControlListener(chkHasRelays)
        AddFilterControlListener(chkAccuracy)
        AddFilterControlListener(nudAccuracy)

        Return String.Empty
    End Function 'PopulateCustomStaticListBoxes

    ''' <summary>
    ''' Restores every filter to its starting state. Unchecking a checkbox raises its CheckedChanged
    ''' handler, so the dependent comboboxes and nudAccuracy also end up disabled.
    ''' </summary>
    Public Overrides Function ResetCustomFilterControls() As String
        ' cbxProductLine stays empty until a manufacturer is chosen, and SelectedIndex 0 on an
        ' empty list would throw, hence the count check. The other comboboxes are filled in
        ' PopulateCustomStaticListBoxes and need no guard.
        If cbxProductLine.Items.Count > 0 Then cbxProductLine.SelectedIndex = 0
        chkHasTempSensor.Checked = False
        chkHasTempTransmitter.Checked = False
        chkHasRhTransmitter.Checked = False
        chkHasOtherSensor.Checked = False
        cbxTempSensorIoType.SelectedIndex = 0
        cbxTempTransmitterSignalType.SelectedIndex = 0
        cbxRhTransmitterSignalType.SelectedIndex = 0
        ' Unlike its neighbours, index 0 here is a concrete sensor type, not "Any".
        cbxOtherSensorType.SelectedIndex = 0
        cbxOtherSensorSignalType.SelectedIndex = 0
        cbxOtherSensorMeasuredRange.SelectedIndex = 0
        cbxDisplayFormat.SelectedIndex = 0
        cbxNumberOfRelays.SelectedIndex = 0
        cbxMountingLocation.SelectedIndex = 0
        cbxCommunicationBus.SelectedIndex = 0
        cbxPowerSource.SelectedIndex = 0
        chkHasSetPtAdjust.Checked = False
        chkHasPushButtonOverride.Checked = False
        chkHasThermometer.Checked = False
        chkHasDisplay.Checked = False
        chkHasAudibleAlarm.Checked = False
        chkHasRelays.Checked = False
        chkAccuracy.Checked = False
        ' Accuracy goes back to 5. CDec matches the Decimal type of NumericUpDown.Value.
        nudAccuracy.Value = CDec(5)

        Return String.Empty
    End Function

    ''' <summary>
    ''' Builds the temperature sensor I/O type list from two reads. tblIoTypes maps intIoType to
    ''' strDescription, and the distinct TempSensorIoType values in Parts_Sensors decide which types
    ''' are offered. Only types that are both used and described become items, each carrying its
    ''' integer as value text. One strError collects failures from all three calls and is shown once
    ''' at the end. If either table comes back Nothing, the combobox is left untouched.
    ''' </summary>
    Private Sub PopulateSensorIoTypeListBox()
        Dim strError As String = String.Empty

        'Read the property table which relates the integer value to the string description
        Dim strQuery As String = "SELECT * FROM tblIoTypes"
        Dim partProps As New PartPropsDb(DsGlobals)
        Dim tblProp As System.Data.DataTable = partProps.GetPartPropsTable(strQuery, strError)
        If tblProp Is Nothing = False Then
            Dim lutProp As New Aldenor.Data.SwLookupTable(tblProp)

            strQuery = "SELECT DISTINCT TempSensorIoType FROM Parts_Sensors ORDER BY TempSensorIoType"

            ' Taking only the values present in Parts_Sensors keeps types with no matching part
            ' out of the list.
            Dim tblUsed As System.Data.DataTable = DsGlobals.Application.PartsDb.ExecuteDataTable(strQuery, "TempSensorIoTypes", strError)
            If tblUsed Is Nothing = False Then
                cbxTempSensorIoType.Items.Clear()
                ' The "Any" item carries value "0". GetFilterConditions adds a TempSensorIoType
                ' condition only for values above 0, so a stored type of 0 would behave like
                ' "Any".
                cbxTempSensorIoType.Items.Add(New Aldenor.Windows.Forms.SwListBoxItem("Any", "0"))
                For Each rowIoType As System.Data.DataRow In tblUsed.Rows
                    Dim intIoType As Integer = Aldenor.Data.SwDataRow.GetIntegerValue(rowIoType, "TempSensorIoType", 0, 0)
                    Dim strIoType As String = String.Empty
                    Dim rowProp As System.Data.DataRow = lutProp.FindRow("intIoType", intIoType, strError)
                    ' A used type with no row in tblIoTypes is skipped, so such parts can be found
                    ' only through "Any".
                    If rowProp Is Nothing = False Then
                        strIoType = Aldenor.Data.SwDataRow.GetStringValue(rowProp, "strDescription", "", "")
                        cbxTempSensorIoType.Items.Add(New Aldenor.Windows.Forms.SwListBoxItem(strIoType, intIoType.ToString))
                    End If
                Next rowIoType
                cbxTempSensorIoType.SelectedIndex = 0
            End If
        End If

        If strError <> "" Then MessageBox.Show(strError, "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub 'PopulateSensorIoTypeListBox

    ''' <summary>
    ''' The item values "1" and "2" become the lower bounds in the NumberOfRelays condition built by
    ''' GetFilterConditions. "Any" is value "0".
    ''' </summary>
    Private Sub PopulateNumberOfRelaysListBox()
        Dim strError As String = String.Empty

        cbxNumberOfRelays.Items.Clear()
        cbxNumberOfRelays.Items.Add(New Aldenor.Windows.Forms.SwListBoxItem("Any", "0"))
        cbxNumberOfRelays.Items.Add(New Aldenor.Windows.Forms.SwListBoxItem("One or More", "1"))
        cbxNumberOfRelays.Items.Add(New Aldenor.Windows.Forms.SwListBoxItem("Two or More", "2"))
        cbxNumberOfRelays.SelectedIndex = 0

        If strError <> "" Then MessageBox.Show(strError, "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub 'PopulateNumberOfRelaysListBox

    ''' <summary>
    ''' Assumes cbxManufacturer holds SwListBoxItem entries and has a selection. An empty ValueText
    ''' means no manufacturer, so the product line list is cleared and disabled.
    ''' </summary>
    Private Sub MyBase_MfgSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MfgSelectedIndexChanged
        Dim strMfg As String = DirectCast(cbxManufacturer.SelectedItem, Aldenor.Windows.Forms.SwListBoxItem).ValueText
        If strMfg = "" Then
            cbxProductLine.Items.Clear()
            cbxProductLine.Enabled = False
            lblProductLine.Enabled = False
        Else

            'Enable the product line listbox
            cbxProductLine.Enabled = True
            lblProductLine.Enabled = True

            'Populate the control with values
            Dim strFilter As String = strMfg
            ' Product lines are the property values whose master value equals the manufacturer ID,
            ' led by an "Any" entry.
            DbParts.PopulateComboboxWithPropertyValuesByMasterValue(cbxProductLine, "Database.Part.Sensor.SensorProductLine", strFilter, PartsDb.PopulateComboboxEmptyText.Any)
        End If
    End Sub 'MyBase_MfgSelectedIndexChanged

    ''' <summary>
    ''' This handler and the ones below keep each dependent control enabled only while its checkbox
    ''' is checked.
    ''' </summary>
    Private Sub chkHasTempSensor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHasTempSensor.CheckedChanged
        cbxTempSensorIoType.Enabled = chkHasTempSensor.Checked
    End Sub 'chkHasTempSensor_CheckedChanged

    Private Sub chkHasTempTransmitter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHasTempTransmitter.CheckedChanged
        cbxTempTransmitterSignalType.Enabled = chkHasTempTransmitter.Checked
    End Sub 'chkHasTempTransmitter_CheckedChanged

    Private Sub chkHasRhTransmitter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHasRhTransmitter.CheckedChanged
        cbxRhTransmitterSignalType.Enabled = chkHasRhTransmitter.Checked
    End Sub 'chkHasRhTransmitter_CheckedChanged

    Private Sub chkHasOtherSensor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHasOtherSensor.CheckedChanged
        ' One checkbox gates all three other-sensor comboboxes, matching the single
        ' chkHasOtherSensor check that guards their conditions in GetFilterConditions.
        cbxOtherSensorType.Enabled = chkHasOtherSensor.Checked
        cbxOtherSensorSignalType.Enabled = chkHasOtherSensor.Checked
        cbxOtherSensorMeasuredRange.Enabled = chkHasOtherSensor.Checked
    End Sub 'chkHasOtherSensor_CheckedChanged

    Private Sub cbxOtherSensorType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxOtherSensorType.SelectedIndexChanged
    End Sub 'cbxOtherSensorType_SelectedIndexChanged

    Private Sub chkHasDisplay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHasDisplay.CheckedChanged
        cbxDisplayFormat.Enabled = chkHasDisplay.Checked
    End Sub 'chkHasDisplay_CheckedChanged

    Private Sub chkHasRelays_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHasRelays.CheckedChanged
        cbxNumberOfRelays.Enabled = chkHasRelays.Checked
    End Sub 'chkHasRelays_CheckedChanged

    Private Sub chkAccuracy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAccuracy.CheckedChanged
        nudAccuracy.Enabled = chkAccuracy.Checked
    End Sub 'chkAccuracy_CheckedChanged

    ''' <summary>
    ''' Describes the query to the base form. SubTableName and PartClassNames select the sensor
    ''' parts. Each field says which table it comes from, whether it is shown as a column, and how
    ''' it is joined. The DoNotDisplay fields are still listed, because GetFilterConditions writes
    ''' conditions on columns such as the *Flags fields, HasOtherSensor and TempSensorIoType. Keep
    ''' this list in step with the column names used there.
    ''' </summary>
    Public Overrides Function GetQueryPartsInfo() As frmDsPartFind.QueryPartsInfo
        Dim ptsData As New frmDsPartFind.QueryPartsInfo

        ptsData.SubTableName = "Parts_Sensors"
        ptsData.PartClassNames = New String() {"Database.Part.Sensor"}
        ptsData.Fields = New ArrayList
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("MfgPartNumber", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("MfgID", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("Description", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("MfgListPrice", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("VendorPrice", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("PDF", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("PdfSubmittal", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("PdfInstall", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("PdfOther", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("IsTopPart", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("IsTestedPart", frmDsPartFind.QueryPartsFromTable.PartsTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))
        ' From here on, every column comes from Parts_Sensors rather than the common parts table.
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("HasTempSensor", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("HasTempTransmitter", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ' The signal-type and power-source flags appear here through their *Display columns. The
        ' raw *Flags integers are listed hidden further down for the bit tests.
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("TempTransmitterSignalTypeDisplay", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("HasRhTransmitter", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("HasOtherSensor", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))
        ' IntegerPropertyValue marks the integer-coded columns whose filter comboboxes are filled
        ' from property values: OtherSensorType, OtherSensorMeasuredRange, MountingLocation,
        ' CommunicationBus and DisplayFormat.
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("OtherSensorType", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.IntegerPropertyValue, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("OtherSensorMeasuredRange", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.IntegerPropertyValue, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("RhTransmitterSignalTypeDisplay", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("MountingLocation", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.IntegerPropertyValue, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("CommunicationBus", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.IntegerPropertyValue, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("Accuracy", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("PowerSourceDisplay", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("HasSetPtAdjust", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("HasPushButtonOverride", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("HasThermometer", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("HasDisplay", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("HasAudibleAlarm", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("DisplayFormat", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.IntegerPropertyValue, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("NumberOfRelays", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("TempRange", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.Display, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("TempTransmitterSignalTypeFlags", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("RhTransmitterSignalTypeFlags", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("OtherSensorSignalTypeFlags", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("PowerSourceFlags", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))
        ptsData.Fields.Add(New frmDsPartFind.QueryPartsField("TempSensorIoType", frmDsPartFind.QueryPartsFromTable.SubTable, frmDsPartFind.QueryPartsDisplay.DoNotDisplay, frmDsPartFind.QueryPartsJoinType.None, ""))

        Return ptsData
    End Function 'GetQueryPartsInfo

    ''' <summary>
    ''' Appends one expression string per active condition to alRowFilters. Most conditions on
    ''' dependent controls are added only while their gating checkbox is checked. MountingLocation,
    ''' CommunicationBus and PowerSourceFlags are always passed on, whatever the checkbox state.
    ''' </summary>
    Public Overrides Sub GetFilterConditions(ByVal alRowFilters As System.Collections.ArrayList)
        AddRowFilterCondition(alRowFilters, cbxMountingLocation, "MountingLocation")

        If chkHasDisplay.Checked = True Then
            AddRowFilterCondition(alRowFilters, cbxDisplayFormat, "DisplayFormat")
        End If

        ' Counts how many of the three temperature/RH checkboxes are checked. blnNotSpecify is
        ' True only when exactly one is. For example, temp sensor alone gives i = 1 and True,
        ' while temp sensor plus RH transmitter gives i = 2 and False.
        Dim blnNotSpecify As Boolean
        Dim i As Integer
        i = 0
        i += Aldenor.Types.SwInteger.IIf(chkHasTempSensor.Checked, 1, 0)
        i += Aldenor.Types.SwInteger.IIf(chkHasTempTransmitter.Checked, 1, 0)
        i += Aldenor.Types.SwInteger.IIf(chkHasRhTransmitter.Checked, 1, 0)
        blnNotSpecify = (i = 1)

        AddRowFilterCondition(alRowFilters, chkHasTempSensor, "HasTempSensor", blnNotSpecify)
        AddRowFilterCondition(alRowFilters, chkHasTempTransmitter, "HasTempTransmitter", blnNotSpecify)
        AddRowFilterCondition(alRowFilters, chkHasRhTransmitter, "HasRhTransmitter", blnNotSpecify)

        ' The remaining feature checkboxes always pass False, whatever the count above.
        AddRowFilterCondition(alRowFilters, chkHasOtherSensor, "HasOtherSensor", False)
        AddRowFilterCondition(alRowFilters, chkHasSetPtAdjust, "HasSetPtAdjust", False)
        AddRowFilterCondition(alRowFilters, chkHasPushButtonOverride, "HasPushButtonOverride", False)
        AddRowFilterCondition(alRowFilters, chkHasThermometer, "HasThermometer", False)
        AddRowFilterCondition(alRowFilters, chkHasDisplay, "HasDisplay", False)
        AddRowFilterCondition(alRowFilters, chkHasAudibleAlarm, "HasAudibleAlarm", False)

        AddRowFilterCondition(alRowFilters, cbxCommunicationBus, "CommunicationBus")
        If chkHasOtherSensor.Checked = True Then
            ' This uses <> -1 rather than > 0, because index 0 of this NoBlankEntry list is a real
            ' type that must still be filterable. Measured range below has "Any" at index 0, so it
            ' skips that index.
            If cbxOtherSensorType.SelectedIndex <> -1 Then AddRowFilterCondition(alRowFilters, cbxOtherSensorType, "OtherSensorType")
            If cbxOtherSensorMeasuredRange.SelectedIndex > 0 Then AddRowFilterCondition(alRowFilters, cbxOtherSensorMeasuredRange, "OtherSensorMeasuredRange")
        End If

        'Temp transmitter signal type constraint
        Dim intCbxSelection As Integer
        ' Each signal-type and power-source selection is a bit position, tested against a flags
        ' column as 2 ^ position. For example, selection 3 gives intBitValue 8. VB's ^ returns
        ' Double, hence the CInt. Selection 0 ("Any") adds nothing. A position of 31 or more would
        ' overflow CInt.
        Dim intBitValue As Integer
        If chkHasTempTransmitter.Checked = True Then
            intCbxSelection = Me.GetFilterComboboxIntegerValue(cbxTempTransmitterSignalType)
            intBitValue = CInt(2 ^ intCbxSelection)
            If intCbxSelection > 0 Then alRowFilters.Add(Aldenor.Data.SwDataRow.ExpressionGetBit("TempTransmitterSignalTypeFlags", intBitValue.ToString()))
        End If
        If chkHasRhTransmitter.Checked = True Then
            intCbxSelection = Me.GetFilterComboboxIntegerValue(cbxRhTransmitterSignalType)
            intBitValue = CInt(2 ^ intCbxSelection)
            If intCbxSelection > 0 Then alRowFilters.Add(Aldenor.Data.SwDataRow.ExpressionGetBit("RhTransmitterSignalTypeFlags", intBitValue.ToString()))
        End If
        If chkHasOtherSensor.Checked = True Then
            intCbxSelection = Me.GetFilterComboboxIntegerValue(cbxOtherSensorSignalType)
            intBitValue = CInt(2 ^ intCbxSelection)
            If intCbxSelection > 0 Then alRowFilters.Add(Aldenor.Data.SwDataRow.ExpressionGetBit("OtherSensorSignalTypeFlags", intBitValue.ToString()))
        End If

        ' Power source has no gating checkbox, so its bit test applies whenever a value above 0 is
        ' selected.
        intCbxSelection = Me.GetFilterComboboxIntegerValue(cbxPowerSource)
        intBitValue = CInt(2 ^ intCbxSelection)
        If intCbxSelection > 0 Then alRowFilters.Add(Aldenor.Data.SwDataRow.ExpressionGetBit("PowerSourceFlags", intBitValue.ToString()))

        ' Relays are filtered through NumberOfRelays, not a Has* column. With the checkbox
        ' cleared, no relay condition is added at all, so parts with and without relays both
        ' match.
        If chkHasRelays.Checked = True Then
            If cbxNumberOfRelays.SelectedIndex > 0 Then
                ' The item values "1" and "2" make this "NumberOfRelays >= 1" or ">= 2". Index
                ' 0 is "Any" and still requires at least one relay.
                alRowFilters.Add("NumberOfRelays >= " & Aldenor.Windows.Forms.SwComboBox.GetSelectedSwListBoxItemValue(cbxNumberOfRelays))
            Else
                alRowFilters.Add("NumberOfRelays >= 1")
            End If
        End If

        ' A part matches when 0 < Accuracy <= the chosen value, so a stored accuracy of 0 never
        ' matches. InvariantCulture keeps the decimal point a dot, for example "2.5" rather than
        ' "2,5", in the expression text.
        If chkAccuracy.Checked = True Then
            Dim dblAccuracy As Double = CDbl(nudAccuracy.Value)
            alRowFilters.Add("Accuracy <= " & dblAccuracy.ToString(System.Globalization.CultureInfo.InvariantCulture))
            alRowFilters.Add("Accuracy > 0")
        End If

        If chkHasTempSensor.Checked = True Then
            ' The item value is the tblIoTypes integer. For example, an item with value "3" adds
            ' "TempSensorIoType = 3", while "Any" (0) adds no condition.
            Dim intTempSensorIoType As Integer = Aldenor.Windows.Forms.SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxTempSensorIoType)
            If intTempSensorIoType > 0 Then
                alRowFilters.Add("TempSensorIoType = " & intTempSensorIoType.ToString)
            End If
        End If
    End Sub 'GetFilterConditions


End Class
