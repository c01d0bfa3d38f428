' Controls which merged fields appear as columns in the valve body, actuator and valve assembly
' grids, and also runs the Cv range filter, the Cv calculator, the pressure drop column and the
' row images. Column choices are written to an ini section as a field name plus a bitmask.
' LoadEntryListFromIniFile rebuilds the current list from those values by reusing the master
' list's entries, the options dialog edits that list, and UpdateTableStyles applies it to the
' grids. Changes to flow mode, flow values or inlet pressure go through
' RecalcuateAcutalPressureDrop. That method fills ValveActualPressureDrop in the cached
' ValveBodies and ValveAssemblies tables by calling ActualPressureDrop for every row, and skips
' the work when the inputs have not changed.
Option Explicit On
Option Strict On

Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Partial Public Class frmDsPartFindValve
    Inherits frmDsPartFind

    ''' <summary>
    ''' Each value is passed to the form's default indexer in UpdateTableStyles to get the table
    ''' style for that kind of grid.
    ''' </summary>
    Public Enum DataGridContainsType As Integer
        ValveBodies = 1
        ValveAssemblies = 2
        Actuators = 3
        ValveBodyAndActuatorAssemblies = 4
    End Enum

#Region " MergedFieldListEntry and MergedFieldList classes "

    ''' <summary>
    ''' One record per field across all three grids. IsIn says the field exists in that grid, ShowIn
    ''' says whether it should be visible there, ColumnHeader and ColumnWidth hold the original
    ''' column look so a hidden column can be restored, and Flag marks entries matched during an ini
    ''' load.
    ''' </summary>
    Class MergedFieldListEntry
        Public Field As QueryPartsField
        Public IsInValveBodies As Boolean
        Public IsInActuators As Boolean
        Public IsInValveAssemblies As Boolean
        Public ShowInValveBodies As Boolean
        Public ShowInActuators As Boolean
        Public ShowInValveAssemblies As Boolean
        Public ColumnHeader As String
        Public ColumnWidth As Integer
        Public Flag As Boolean
    End Class

    ''' <summary>
    ''' The order of the list is the column order that UpdateTableStyles applies.
    ''' </summary>
    Class MergedFieldList
        Inherits List(Of MergedFieldListEntry)

        ''' <summary>
        ''' Linear search returning the first entry whose field name equals the argument, or Nothing
        ''' when none matches.
        ''' </summary>
        Public Function FindEntryByFieldName(ByVal strFieldName As String) As MergedFieldListEntry
            For Each entry As MergedFieldListEntry In Me
                If entry.Field.FieldName = strFieldName Then
                    Return entry
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Resets visibility to the default: a field is shown in every grid that contains it.
        ''' </summary>
        Public Sub CopyIsInFieldsToShowInFields()
            For Each entry As MergedFieldListEntry In Me
                entry.ShowInValveBodies = entry.IsInValveBodies
                entry.ShowInActuators = entry.IsInActuators
                entry.ShowInValveAssemblies = entry.IsInValveAssemblies
            Next
        End Sub

        ''' <summary>
        ''' LoadEntryListFromIniFile needs this first, because it uses Flag to tell which master
        ''' entries the ini file did not name.
        ''' </summary>
        Public Sub ClearFlags()
            For Each entry As MergedFieldListEntry In Me
                entry.Flag = False
            Next
        End Sub

        ''' <summary>
        ''' Writes ColumnCount=n, then Column1 to Columnn as "FieldName,mask", where mask adds 1 for
        ''' bodies, 2 for actuators and 4 for assemblies. For example, a field shown in bodies and
        ''' assemblies is saved with mask 5.
        ''' </summary>
        Public Sub WriteEntryListToIniFile(ByVal iniFile As SwIniFile, ByVal strSectionName As String)

            iniFile.WriteEntry(strSectionName, "ColumnCount", Count.ToString)
            For intColumn As Integer = 1 To Count

                ' Keys are numbered from 1 while the list is indexed from 0.
                Dim entry As MergedFieldListEntry = CType(Me(intColumn - 1), MergedFieldListEntry)
                Dim intShowValue As Integer = SwInteger.IIf(entry.ShowInValveBodies, 1, 0) + _
                                              SwInteger.IIf(entry.ShowInActuators, 2, 0) + _
                                              SwInteger.IIf(entry.ShowInValveAssemblies, 4, 0)
                iniFile.WriteEntry(strSectionName, "Column" & intColumn.ToString, _
                                                   entry.Field.FieldName & "," & intShowValue.ToString)
            Next

        End Sub

        ''' <summary>
        ''' Entries named in the ini come first, in saved order, with visibility taken from their
        ''' masks. Master entries not named follow with default visibility. The entries returned are
        ''' the same objects held in listMaster, so ShowIn changes made here are seen through both
        ''' lists. Names not found in the master list are dropped.
        ''' </summary>
        Public Shared Function LoadEntryListFromIniFile(ByVal iniFile As SwIniFile, _
                                                        ByVal strSectionName As String, _
                                                        ByVal listMaster As MergedFieldList) _
                                                        As MergedFieldList

            Dim intColumnCount As Integer

            ' Create new entry list to return.
            Dim listReturn As New MergedFieldList

            ' Clear flags on all fieldentries in master list.
            listMaster.ClearFlags()

            ' Load ColumnCount value from inifile.
            intColumnCount = iniFile.ReadInteger(strSectionName, "ColumnCount", 0)
            ' The caller gets Nothing instead of an empty list. btnOptions_Click treats both cases
            ' the same and falls back to the master list.
            If intColumnCount = 0 Then
                ' Return null list if no entries in inifile.
                Return Nothing
            End If

            For intColumn As Integer = 1 To intColumnCount

                ' Read an entry from inifile.
                Dim strEntry As String = iniFile.ReadEntry(strSectionName, "Column" & intColumn.ToString, "", False)
                ' Split entry into array of 2 strings.
                Dim strValues As String() = strEntry.Split(New Char() {","c})
                ' A missing key reads as "" and has no comma, so it is skipped. Only the first two
                ' comma parts are used. A mask that does not parse falls back to 0, which hides
                ' the field in all three grids.
                If strValues.Length >= 2 Then
                    Dim strFieldName As String = strValues(0)
                    Dim intShowValue As Integer = SwInteger.Parse(strValues(1), 0, "")
                    ' Find the fieldname in master list.
                    Dim entry As MergedFieldListEntry = listMaster.FindEntryByFieldName(strFieldName)
                    If Not entry Is Nothing Then
                        ' Found entry in master list - set ShowIn flags from inifile values.
                        entry.ShowInValveBodies = SwInteger.GetBit(intShowValue, 0)
                        entry.ShowInActuators = SwInteger.GetBit(intShowValue, 1)
                        entry.ShowInValveAssemblies = SwInteger.GetBit(intShowValue, 2)
                        ' The flag keeps the loop below from appending this entry again. A field
                        ' named twice in the ini is added twice, and the later mask wins.
                        entry.Flag = True
                        listReturn.Add(entry)
                    End If
                End If
            Next

            ' Add dropped entries from master list.
            For Each entry As MergedFieldListEntry In listMaster
                ' Fields absent from the saved section, for example ones added after it was
                ' written, get the default of showing wherever they exist.
                If Not entry.Flag Then
                    entry.ShowInValveBodies = entry.IsInValveBodies
                    entry.ShowInActuators = entry.IsInActuators
                    entry.ShowInValveAssemblies = entry.IsInValveAssemblies
                    listReturn.Add(entry)
                End If
            Next

            Return listReturn

        End Function

    End Class

#End Region

    ''' <summary>
    ''' Each entry is applied in list order, and each touched column is moved to the end of its
    ''' style. After the loop, the listed columns follow list order, placed after any columns the
    ''' list does not mention.
    ''' </summary>
    Public Sub UpdateTableStyles(ByVal listEntries As MergedFieldList)

        Dim tsValveBodies As DataGridTableStyle = Me(DataGridContainsType.ValveBodies)
        Dim tsActuators As DataGridTableStyle
        Dim tsValveAssemblies As DataGridTableStyle
        tsActuators = Me(DataGridContainsType.Actuators)
        tsValveAssemblies = Me(DataGridContainsType.ValveAssemblies)

        For Each entry As MergedFieldListEntry In listEntries
            Dim strMappingName As String = entry.Field.FieldName
            ' Integer property joins are shown through a text column, so a field X maps to the
            ' column style named XDisplayText.
            If entry.Field.JoinType = QueryPartsJoinType.IntegerPropertyValue Then
                strMappingName &= "DisplayText"
            End If
            If entry.IsInValveBodies Then
                UpdateTableStyleColumn(tsValveBodies, strMappingName, entry, entry.ShowInValveBodies)
            End If
            If entry.IsInActuators Then
                UpdateTableStyleColumn(tsActuators, strMappingName, entry, entry.ShowInActuators)
            End If
            If entry.IsInValveAssemblies Then
                UpdateTableStyleColumn(tsValveAssemblies, strMappingName, entry, entry.ShowInValveAssemblies)
            End If
        Next

    End Sub

    ''' <summary>
    ''' A column is hidden by setting width 0 and an empty header instead of removing it, so it can
    ''' be shown again later. The original width and header are captured the first time they are
    ''' empty on the entry. Because the entry is shared across grids, the first grid processed
    ''' (valve bodies) supplies them for the other two.
    ''' </summary>
    Private Sub UpdateTableStyleColumn(ByVal ts As DataGridTableStyle, _
                                       ByVal strMappingName As String, _
                                       ByVal entry As MergedFieldListEntry, _
                                       ByVal boolEntryShowFlag As Boolean)

        If ts IsNot Nothing AndAlso ts.GridColumnStyles.Contains(strMappingName) Then
            Dim cs As DataGridColumnStyle = ts.GridColumnStyles(strMappingName)
            If Not cs Is Nothing Then
                ' Remember original column width and header.
                If entry.ColumnWidth = 0 Then entry.ColumnWidth = cs.Width
                If entry.ColumnHeader = String.Empty Then entry.ColumnHeader = cs.HeaderText
                If Not boolEntryShowFlag Then
                    ' Hide column.
                    cs.Width = 0
                    cs.HeaderText = String.Empty
                Else
                    cs.Width = entry.ColumnWidth
                    cs.HeaderText = entry.ColumnHeader
                End If
                ' NullText is only overridden when the field defines one, so the column's own
                ' setting stays otherwise.
                If Not entry.Field.NullText Is Nothing Then cs.NullText = entry.Field.NullText
                ' Move column to end so columns follow list order.
                ts.GridColumnStyles.Remove(cs)
                ts.GridColumnStyles.Add(cs)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The Cv range inputs and the calculator button can only be used while the range box is
    ''' checked.
    ''' </summary>
    Private Sub chkCvRange_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCvRange.CheckedChanged
        Dim boolEnabled As Boolean = chkCvRange.Checked
        txtCv.Enabled = boolEnabled
        txtCvMin.Enabled = boolEnabled
        txtCvMax.Enabled = boolEnabled
        nudCvMin.Enabled = boolEnabled
        nudCvMax.Enabled = boolEnabled
        btnCvCalc.Enabled = boolEnabled
    End Sub

    ''' <summary>
    ''' Min and max are percentages of the entered Cv. For example, Cv 10 with 80 and 120 gives
    ''' "8.00" and "12.00". Text that is not a number counts as Cv 0, so both show "0.00".
    ''' </summary>
    Private Sub CvRangeRecalc()
        Dim dblCv As Double = SwDouble.Parse(txtCv.Text, 0)
        txtCvMin.Text = SwDouble.Format(dblCv * CDbl(nudCvMin.Value) / 100, "0.00", False)
        txtCvMax.Text = SwDouble.Format(dblCv * CDbl(nudCvMax.Value) / 100, "0.00", False)
        OnFilterValueChanged()
    End Sub

    Private Sub nudCvMin_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudCvMin.ValueChanged
        CvRangeRecalc()
    End Sub

    Private Sub nudCvMin_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudCvMin.TextChanged
        ' Typed text outside 0 to 100, or text that is not a number (parsed as -1), reverts to the
        ' control's current Value.
        Dim intValue As Integer = SwInteger.Parse(nudCvMin.Text, -1, "")
        If intValue < 0 Or intValue > 100 Then nudCvMin.Text = nudCvMin.Value.ToString
        CvRangeRecalc()
    End Sub

    Private Sub nudCvMax_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudCvMax.ValueChanged
        ' The same revert rule applies here with a range of 100 to 999, but it runs on value
        ' changes rather than text changes.
        Dim intValue As Integer = SwInteger.Parse(nudCvMax.Text, -1, "")
        If intValue < 100 Or intValue > 999 Then nudCvMax.Text = nudCvMax.Value.ToString
        CvRangeRecalc()
    End Sub

    Private Sub txtCv_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCv.TextChanged
        CvRangeRecalc()
    End Sub

    ''' <summary>
    ''' The calculator form is created once and kept in a field, so its inputs carry over between
    ''' openings. Setting txtCv after OK raises txtCv_TextChanged, which recomputes the Cv range.
    ''' </summary>
    Private Sub btnCvCalc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCvCalc.Click

        Dim dblFlowGpm As Double
        Dim dblLbsHr As Double
        Dim dblInletPressure As Double
        Dim strSource As String

        If frmCvCalc Is Nothing Then
            frmCvCalc = New frmValveCvCalculator
            frmCvCalc.Icon = Me.Icon
            frmCvCalc.Initialize()
        End If

        ' Pass current filter values to calculator.
        If optFlowGpm.Checked Then
            frmCvCalc.cboSource.Text = "Hot Water"
            frmCvCalc.txtFlowGPM.Text = nudFlowGpm.Value.ToString
        ElseIf optLbsHr.Checked Then
            frmCvCalc.cboSource.Text = "Steam"
            frmCvCalc.txtFlowHR.Text = nudLbsHr.Value.ToString
            frmCvCalc.txtInletPressure.Text = nudSteamInletPressure.Value.ToString
        End If

        If frmCvCalc.ShowDialog() = DialogResult.OK Then
            txtCv.Text = SwDouble.Format(frmCvCalc.Cv, "0.00", False)

            ' Parsing uses NaN as the fallback so that empty or non-numeric calculator fields
            ' leave the matching control unchanged.
            dblFlowGpm = SwDouble.Parse(frmCvCalc.txtFlowGPM.Text, Double.NaN)
            If Not Double.IsNaN(dblFlowGpm) Then SwNumericUpDown.SetValue(nudFlowGpm, CDec(dblFlowGpm))
            dblLbsHr = SwDouble.Parse(frmCvCalc.txtFlowHR.Text, Double.NaN)
            If Not Double.IsNaN(dblLbsHr) Then SwNumericUpDown.SetValue(nudLbsHr, CDec(dblLbsHr))
            dblInletPressure = SwDouble.Parse(frmCvCalc.txtInletPressure.Text, Double.NaN)
            If Not Double.IsNaN(dblInletPressure) Then SwNumericUpDown.SetValue(nudSteamInletPressure, CDec(dblInletPressure))

            strSource = frmCvCalc.cboSource.Text
            ' Any other source text leaves the flow mode as it is.
            Select Case strSource
                Case "Hot Water", "Cold Water"
                    optFlowGpm.Checked = True
                Case "Steam"
                    optLbsHr.Checked = True
            End Select

            ' Called directly because the values just set may have changed without the active
            ' mode's handlers running.
            RecalcuateAcutalPressureDrop()
        End If

    End Sub

    ''' <summary>
    ''' Shows up to two small images. The valve image goes first, and the actuator image takes the
    ''' first free box. For example, with no valve file but an actuator file, the actuator shows in
    ''' box 1 and box 2 is hidden.
    ''' </summary>
    Public Overrides Sub OnSelectedRowChange()

        MyBase.OnSelectedRowChange()

        Dim dr As DataRow
        Dim strImage1 As String
        Dim strImage2 As String
        Dim strActuatorImage As String
        Dim strValveImage As String

        If ShowImages Then
            dr = SelectedDataRow
            strValveImage = ImagePath & "small\" & SwDataRow.GetStringValue(dr, "ValveImageFileName", "", "")
            strActuatorImage = ImagePath & "small\" & SwDataRow.GetStringValue(dr, "ActuatorImageFileName", "", "")
            strImage1 = String.Empty
            strImage2 = String.Empty
            If SwFile.FileExists(strValveImage) Then strImage1 = strValveImage
            If SwFile.FileExists(strActuatorImage) Then
                If strImage1 = String.Empty Then
                    strImage1 = strActuatorImage
                Else
                    strImage2 = strActuatorImage
                End If
            End If
            ' A box keeps the image it already has: Mono's picture box throws when a load starts
            ' while the last one still runs, as when the grid reports the same row twice.
            pbxImage1.Visible = strImage1 <> String.Empty
            If strImage1 <> String.Empty AndAlso pbxImage1.ImageLocation <> strImage1 Then pbxImage1.ImageLocation = strImage1
            pbxImage2.Visible = strImage2 <> String.Empty
            If strImage2 <> String.Empty AndAlso pbxImage2.ImageLocation <> strImage2 Then pbxImage2.ImageLocation = strImage2
            ' The label follows box 1, which is filled whenever any image exists.
            lblImages.Visible = pbxImage1.Visible
        End If

    End Sub

    ''' <summary>
    ''' Looks for the same file name in the large folder and opens it with the shell's default
    ''' handler. Failures to start it are ignored.
    ''' </summary>
    Private Sub pbxImage1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pbxImage1.Click
        Dim strSmallImage As String = pbxImage1.ImageLocation
        Dim strLargeImage As String = ImagePath & "large\" & SwFile.FileSpecFileName(strSmallImage)
        If SwFile.FileExists(strLargeImage) Then
            Try
                Process.Start(strLargeImage)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub pbxImage2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pbxImage2.Click
        Dim strSmallImage As String = pbxImage2.ImageLocation
        Dim strLargeImage As String = ImagePath & "large\" & SwFile.FileSpecFileName(strSmallImage)
        If SwFile.FileExists(strLargeImage) Then
            Try
                Process.Start(strLargeImage)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Water mode applies whenever flow is above 0 and computes (gpm/Cv)^2, so 20 gpm and Cv 10
    ''' give 4. Cv 0 returns 0 before any division.
    ''' </summary>
    Public Function ActualPressureDrop(ByVal dblFlowGpm As Double, _
                                       ByVal dblLbsHr As Double, _
                                       ByVal dblCv As Double, _
                                       ByVal dblSteamInletPressure As Double) _
                                       As Double

        If dblCv = 0 Then Return 0
        Dim dblActualPressureDrop As Double = 0
        If dblFlowGpm > 0 Then
            ' Hot or cold water system.
            dblActualPressureDrop = ((dblFlowGpm / dblCv) ^ 2)
        Else
            ' Steam system.
            If dblSteamInletPressure <= 15 Then
                ' Upstream pressure less than 15 psig.
                dblActualPressureDrop = _
                    ((dblLbsHr / (3 * dblCv)) ^ 2) / _
                    (14.7 + (dblSteamInletPressure * 0.2))
            Else
                ' Upstream pressure greater than 15 psig.
                dblActualPressureDrop = _
                    dblSteamInletPressure - _
                    Math.Sqrt((dblSteamInletPressure + 14.7) ^ 2 - _
                              (dblLbsHr / 2.11 / dblCv) ^ 2) + _
                    14.7
                ' A negative value under Math.Sqrt yields NaN, which this check turns into 0.
                If Not SwDouble.IsNumber(dblActualPressureDrop) Then
                    dblActualPressureDrop = 0
                End If
            End If
        End If
        Return dblActualPressureDrop
    End Function

    ''' <summary>
    ''' The static values start at -1, so the first call always computes. They are saved only after
    ''' a recalculation, so calls made while DbParts is Nothing keep retrying. The result is written
    ''' into the cached tables, and the return value is always an empty string.
    ''' </summary>
    Public Function RecalcuateAcutalPressureDrop() As String

        Static dblFlowGpmOld As Double = -1
        Static dblLbsHrOld As Double = -1
        Static dblSteamInletPressureOld As Double = -1
        Dim dblFlowGpm As Double
        Dim dblLbsHr As Double
        Dim dblSteamInletPressure As Double
        Dim dtValveBodies As DataTable
        Dim dtValveAssemblies As DataTable

        ' Get current filter values.
        dblFlowGpm = Me.nudFlowGpm.Value
        ' Forcing flow to 0 in lbs/hr mode makes ActualPressureDrop take the steam branch.
        If optLbsHr.Checked Then dblFlowGpm = 0
        dblLbsHr = Me.nudLbsHr.Value
        dblSteamInletPressure = Me.nudSteamInletPressure.Value

        ' Compare current filter values to prior values.
        If dblFlowGpm = dblFlowGpmOld _
       AndAlso dblLbsHr = dblLbsHrOld _
       AndAlso dblSteamInletPressure = dblSteamInletPressureOld Then

            ' The early return leaves the cursor untouched, since it was never changed on this
            ' path.
            Return String.Empty
        End If

        If Me.DbParts Is Nothing Then
            ' No parts database - do not attempt to recalculate.
        Else
            Me.Cursor = Cursors.WaitCursor
            ' DoEvents lets the wait cursor paint before the loops over the tables start.
            Application.DoEvents()

            ' Recalculate 'ValveActualPressureDrop' for every record 
            ' in ValveBodies table.
            dtValveBodies = DbParts.GetDataTableFromCache("ValveBodies")
            If Not dtValveBodies Is Nothing Then
                ' Column positions are looked up once per table, so each row access uses an index.
                Dim intCvCol As Integer = dtValveBodies.Columns.IndexOf("ValveCvRating")
                Dim intApdCol As Integer = dtValveBodies.Columns.IndexOf("ValveActualPressureDrop")
                For Each dr As DataRow In dtValveBodies.Rows
                    Dim dblCv As Double = CDbl(dr.Item(intCvCol))
                    dr.Item(intApdCol) = ActualPressureDrop( _
                        dblFlowGpm, dblLbsHr, dblCv, dblSteamInletPressure)
                Next
            End If

            ' Recalculate 'ValveActualPressureDrop' for every record 
            ' in ValveAssemblies table.
            dtValveAssemblies = DbParts.GetDataTableFromCache("ValveAssemblies")
            If Not dtValveAssemblies Is Nothing Then
                Dim intCvCol As Integer = dtValveAssemblies.Columns.IndexOf("ValveCvRating")
                Dim intApdCol As Integer = dtValveAssemblies.Columns.IndexOf("ValveActualPressureDrop")
                For Each dr As DataRow In dtValveAssemblies.Rows
                    Dim dblCv As Double = CDbl(dr.Item(intCvCol))
                    dr.Item(intApdCol) = ActualPressureDrop( _
                        dblFlowGpm, dblLbsHr, dblCv, dblSteamInletPressure)
                Next
            End If

            ' Save current filter values.
            dblFlowGpmOld = dblFlowGpm
            dblLbsHrOld = dblLbsHr
            dblSteamInletPressureOld = dblSteamInletPressure
        End If

        ' Restores the cursor on both the database and no-database paths.
        Me.Cursor = Cursors.Default
        Application.DoEvents()

        Return String.Empty

    End Function

    ''' <summary>
    ''' The memo inside RecalcuateAcutalPressureDrop lets a repeated call with unchanged values,
    ''' such as when both radio handlers fire, return at once.
    ''' </summary>
    Private Sub optFlowGpm_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optFlowGpm.CheckedChanged
        EnableDisableApdControls()
        RecalcuateAcutalPressureDrop()
    End Sub

    Private Sub optLbsHr_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optLbsHr.CheckedChanged
        EnableDisableApdControls()
        RecalcuateAcutalPressureDrop()
    End Sub

    ''' <summary>
    ''' Inlet pressure only applies to steam, so it is enabled together with the lbs/hr input.
    ''' </summary>
    Private Sub EnableDisableApdControls()
        nudFlowGpm.Enabled = optFlowGpm.Checked
        nudLbsHr.Enabled = optLbsHr.Checked
        nudSteamInletPressure.Enabled = optLbsHr.Checked
    End Sub

    Private Sub nudFlowGpm_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudFlowGpm.ValueChanged
        RecalcuateAcutalPressureDrop()
    End Sub

    Private Sub nudLbsHr_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudLbsHr.ValueChanged
        RecalcuateAcutalPressureDrop()
    End Sub

    Private Sub nudSteamInletPressure_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudSteamInletPressure.ValueChanged
        RecalcuateAcutalPressureDrop()
    End Sub

    ''' <summary>
    ''' With no current list yet, the master list is used. On OK, the edited list becomes current,
    ''' is applied to the grids, and the parts are filtered again. The dialog is closed explicitly
    ''' after ShowDialog returns.
    ''' </summary>
    Private Sub btnOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOptions.Click

        Dim frmOptions As frmValveOptions

        If EntryListCurrent Is Nothing OrElse EntryListCurrent.Count = 0 Then
            EntryListCurrent = EntryListMaster
        End If

        frmOptions = New frmValveOptions
        frmOptions.EntryListMaster = EntryListMaster
        frmOptions.Initialize(EntryListCurrent, Me.DsGlobals, Me.DsGlobals.Application.IniFile, _
                              Me.DsGlobals.Application.ApplicationTitle, _
                              Me.DsGlobals.Application.PreferredPartsTextFile(), False)
        If frmOptions.ShowDialog() = DialogResult.OK Then
            EntryListCurrent = frmOptions.EntryListCurrent
            UpdateTableStyles(frmOptions.EntryListCurrent)
            RefilterParts()
        End If
        frmOptions.Close()

    End Sub

End Class
