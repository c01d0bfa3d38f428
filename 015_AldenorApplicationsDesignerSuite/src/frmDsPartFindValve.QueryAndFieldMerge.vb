' Builds the part search for the valve find form and turns its filter controls into row-filter
' expressions. GetQueryPartsInfo picks a sub-table and part class names from whichever of three
' option buttons is checked. It then builds the column list, records each column in the shared
' master list through MergeFieldLists, and loads the cached data table. GetFilterConditions
' appends string conditions to a list the caller supplies, adding only those that apply to the
' selected part kind. EntryListMaster builds up across calls, so it must be assigned before
' MergeFieldLists runs; each field name ends up with one entry flagged for every grid kind it has
' been seen in.
Imports Aldenor.Data
Imports Aldenor.Windows.Forms
Imports Aldenor.Types
Imports Aldenor.Applications.DesignerSuite.Part

Partial Public Class frmDsPartFindValve
    Inherits frmDsPartFind

    ''' <summary>
    ''' Columns are added in a fixed order: shared Parts-table columns first, then sub-table groups.
    ''' Assemblies fall into every OrElse branch, so they get the assembly, body and actuator groups
    ''' together. The same list becomes qpi.Fields and also feeds the master field list.
    ''' </summary>
    Public Overrides Function GetQueryPartsInfo() As QueryPartsInfo
        Dim qpi As New QueryPartsInfo
        Dim qpf As QueryPartsField
        Dim alFields As ArrayList

        ' If none of the three options is checked, SubTableName and PartClassNames keep their
        ' initial values from the new QueryPartsInfo, but the shared Parts-table columns are still
        ' added.
        If optValveBodies.Checked Then
            qpi.SubTableName = "Parts_ValveBodies"
            qpi.PartClassNames = New String() {"Database.Part.ValveBody"}
        ElseIf optActuators.Checked Then
            qpi.SubTableName = "Parts_Actuators"
            qpi.PartClassNames = New String() {"Database.Part.Actuator"}
        ElseIf optValveAssemblies.Checked Then
            qpi.SubTableName = "qryParts_ValveAssembliesEx"
            ' The assembly view lists three class names, one for the assembly and one for each of
            ' its two component kinds.
            qpi.PartClassNames = New String() {"Database.Part.ValveAssembly", "Database.Part.ValveBody", "Database.Part.Actuator"}
        End If

        alFields = New ArrayList

        qpf = Nothing

        alFields.Add(New QueryPartsField("MfgPartNumber", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display))
        ' The visibility of MfgID is not fixed like the other columns. SwInteger.IIf yields 1 or 0
        ' depending on StandAloneValveSizer, and that number is cast to QueryPartsDisplay.
        alFields.Add(New QueryPartsField("MfgID", QueryPartsFromTable.PartsTable, CType(SwInteger.IIf(StandAloneValveSizer, 1, 0), QueryPartsDisplay)))
        alFields.Add(New QueryPartsField("Description", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display))
        alFields.Add(New QueryPartsField("MfgListPrice", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display))
        alFields.Add(New QueryPartsField("VendorPrice", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display))
        alFields.Add(New QueryPartsField("PDF", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display))
        ' DoNotDisplay columns are still part of the query. Several of them, such as
        ' IsNewConstructionPart, are referenced by the row filters that GetFilterConditions
        ' builds.
        alFields.Add(New QueryPartsField("PdfSubmittal", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay))
        alFields.Add(New QueryPartsField("PdfInstall", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay))
        alFields.Add(New QueryPartsField("PdfOther", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay))
        alFields.Add(New QueryPartsField("IsTopPart", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay))
        alFields.Add(New QueryPartsField("IsTestedPart", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay))
        alFields.Add(New QueryPartsField("IsNewConstructionPart", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay))

        If optValveAssemblies.Checked Then
            ' These assembly-only columns sit before the body columns. The order added is the
            ' order stored in qpi.Fields and merged into the master list.
            alFields.Add(New QueryPartsField("ValvePartBody", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValvePartActuator", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveFailSafePosition", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ValveAssemblySignalRange", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveAssemblySignalRangeCodes", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
        End If

        If optValveBodies.Checked OrElse optValveAssemblies.Checked Then
            ' This block runs for both valve bodies and assemblies, so an assembly row carries the
            ' body columns as well.
            alFields.Add(New QueryPartsField("ValveActualPressureDrop", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.DoubleCalculated))
            alFields.Add(New QueryPartsField("ValvePattern", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ValveBodyStyle", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ValveBodySize", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ValveBodyMaterial", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ValveBodySsTrim", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveBodyRating", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ValveFlowCharacteristics", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ValveConnection", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ValveCvRating", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            ' Kv is derived from Cv by the expression passed to the field. For example, a Cv
            ' rating of 10 gives 10 * 0.8569 = 8.569.
            alFields.Add(New QueryPartsField("ValveKvRating", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.DoubleCalculated, "ValveCvRating * 0.8569"))
            alFields.Add(New QueryPartsField("ValveMediumLiquid", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveMediumSteam", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveMaxGPM", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveMinFluidTempF", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveMaxFluidTempF", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveMaxDiffPressure", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveImageFileName", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
        End If

        ' This block runs for actuators and assemblies.
        If optActuators.Checked OrElse optValveAssemblies.Checked Then
            alFields.Add(New QueryPartsField("ActuatorProductLine", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ActuatorType", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ActuatorSubType", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ActuatorSignal", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ActuatorPositionFeedback", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ActuatorSignalSubType", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
            alFields.Add(New QueryPartsField("ActuatorStrokeMovement", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
            alFields.Add(New QueryPartsField("ActuatorAuxSwitches", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
            alFields.Add(New QueryPartsField("ActuatorPowerSourceDisplay", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ActuatorSignalRange", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ActuatorSignalRangeCodes", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
            alFields.Add(New QueryPartsField("ActuatorNemaRating", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display, QueryPartsJoinType.IntegerPropertyValue))
            alFields.Add(New QueryPartsField("ActuatorAcFreq50", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ActuatorAcFreq60", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            ' The torque field is built into qpf first so its NullText can be set to an empty
            ' string before it is added. Every other field is added as constructed.
            qpf = New QueryPartsField("ActuatorTorqueInLb", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display)
            qpf.NullText = String.Empty
            alFields.Add(qpf)
            alFields.Add(New QueryPartsField("ActuatorHasFailSafe", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ActuatorHasFeedback", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ActuatorHasPositioner", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ActuatorIsDoubleActing", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ActuatorPowerSourceFlags", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
            alFields.Add(New QueryPartsField("ActuatorDeviceValve", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
            alFields.Add(New QueryPartsField("ActuatorDeviceDamper", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
            alFields.Add(New QueryPartsField("ActuatorShapeClass", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
            alFields.Add(New QueryPartsField("ActuatorImageFileName", QueryPartsFromTable.SubTable, QueryPartsDisplay.DoNotDisplay))
        End If

        If optValveAssemblies.Checked Then
            ' Close-off ratings exist only in the assembly view. GetFilterConditions compares them
            ' against the system pressure.
            alFields.Add(New QueryPartsField("ValveCloseOffStemUp15Psi", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveCloseOffStemDown15Psi", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
            alFields.Add(New QueryPartsField("ValveAssemblyHasPositioner", QueryPartsFromTable.SubTable, QueryPartsDisplay.Display))
        End If

        qpi.Fields = alFields
        ' The merge is keyed on DataGridContains, not on the option buttons. The flags set in the
        ' master list are therefore only as accurate as that value's match to the checked option.
        MergeFieldLists(alFields, DataGridContains)

        ' The table is taken from the DbParts cache by the string name of the DataGridContains
        ' value.
        qpi.DataTable = DbParts.GetDataTableFromCache(DataGridContains.ToString)
        Return qpi
    End Function

    ''' <summary>
    ''' Conditions are only appended; alRowFilters is never cleared here, so anything the caller
    ''' already placed in it stays. Each block adds only the conditions for the columns that
    ''' GetQueryPartsInfo includes for the same option.
    ''' </summary>
    Public Overrides Sub GetFilterConditions(ByVal alRowFilters As ArrayList)
        Dim lngPattern As Integer
        Dim strCondition As String
        Dim intPowerSourceFlagsValue As Integer
        Dim intPowerSourceBitValue As Integer
        Dim intActuatorSignalRange As Integer
        Dim intAssemblySignalRange As Integer
        Dim dblCheckNoDecimal As Double
        Dim intAuxSwitchesCount As Integer

        AddRowFilterCondition(alRowFilters, chkNewConstructionParts, "IsNewConstructionPart", False)

        If optValveBodies.Checked OrElse optValveAssemblies.Checked Then
            AddRowFilterCondition(alRowFilters, cbxBodyStyle, "ValveBodyStyle")
            AddRowFilterCondition(alRowFilters, cbxConnection, "ValveConnection")
            AddRowFilterCondition(alRowFilters, cbxBodyMaterial, "ValveBodyMaterial")
            AddRowFilterCondition(alRowFilters, cbxBodyRating, "ValveBodyRating")
            AddRowFilterCondition(alRowFilters, cbxFlowCharacteristics, "ValveFlowCharacteristics")
            AddRowFilterCondition(alRowFilters, cbxBodySize, "ValveBodySize")
            AddRowFilterCondition(alRowFilters, optMediumLiquid, "ValveMediumLiquid")
            AddRowFilterCondition(alRowFilters, optMediumSteam, "ValveMediumSteam")
            ' A selected pattern of 0 adds nothing. Patterns 4 and 5 each also accept rows whose
            ' pattern is 9; for example, 5 produces "(ValvePattern = 5 OR ValvePattern = 9)". Any
            ' other value gives a plain equality, so 3 produces "ValvePattern = 3".
            lngPattern = SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxPattern)
            Select Case lngPattern
                Case 0
                    'No filter
                Case 4
                    alRowFilters.Add(String.Format("(ValvePattern = 4 OR ValvePattern = 9)"))
                Case 5
                    alRowFilters.Add(String.Format("(ValvePattern = 5 OR ValvePattern = 9)"))
                Case Else
                    alRowFilters.Add(String.Format("ValvePattern = {0}", lngPattern.ToString))
            End Select

            If chkCvRange.Checked Then
                ' Both bounds are inclusive. They are read as numbers in the user's culture and
                ' written into the expression in invariant form; no filter is added unless both parse.
                Dim decCvMin As Decimal
                Dim decCvMax As Decimal
                If Decimal.TryParse(txtCvMin.Text, decCvMin) AndAlso Decimal.TryParse(txtCvMax.Text, decCvMax) Then
                    ' With min 1 and max 4 the condition is "(ValveCvRating >= 1 AND ValveCvRating
                    ' <= 4)". If min is greater than max, no row can satisfy it.
                    strCondition = String.Format(System.Globalization.CultureInfo.InvariantCulture, "(ValveCvRating >= {0} AND ValveCvRating <= {1})", decCvMin, decCvMax)
                    alRowFilters.Add(strCondition)
                End If
            End If
        End If

        If optActuators.Checked OrElse optValveAssemblies.Checked Then
            AddRowFilterCondition(alRowFilters, cbxProductLine, "ActuatorProductLine")
            AddRowFilterCondition(alRowFilters, cbxType, "ActuatorType")
            AddRowFilterCondition(alRowFilters, cbxSubType, "ActuatorSubType")
            ' The extra string pairs selected values with replacement expressions. Signals 1 and 2
            ' also accept rows with signal 4, and on the next line subtypes 1 and 4 also accept
            ' subtype 6.
            AddRowFilterCondition(alRowFilters, cbxSignal, "ActuatorSignal", "1:(ActuatorSignal = 1 OR ActuatorSignal = 4);2:(ActuatorSignal = 2 OR ActuatorSignal = 4)")
            AddRowFilterCondition(alRowFilters, cbxSignalSubType, "ActuatorSignalSubType", "1:(ActuatorSignalSubType = 1 OR ActuatorSignalSubType = 6);4:(ActuatorSignalSubType = 4 OR ActuatorSignalSubType = 6)")
            AddRowFilterCondition(alRowFilters, cbxStrokeMovement, "ActuatorStrokeMovement")
            AddRowFilterCondition(alRowFilters, cbxPositionFeedback, "ActuatorPositionFeedback")
            AddRowFilterCondition(alRowFilters, chkHasFailSafe, "ActuatorHasFailSafe", False)
            AddRowFilterCondition(alRowFilters, chkHasFeedback, "ActuatorHasFeedback", False)
            AddRowFilterCondition(alRowFilters, chkHasPositioner, "ActuatorHasPositioner", False)

            ' The aux-switch choice is read as a double. A fractional value means "at least": 2.5
            ' floors to 2, differs from 2, and gives "ActuatorAuxSwitches >= 2". A whole 2 gives
            ' "= 2". Anything below 1, including 0.5, floors to 0 or less and adds no condition.
            dblCheckNoDecimal = GetFilterComboboxDoubleValue(cbxAuxSwitches)
            intAuxSwitchesCount = CInt(System.Math.Floor(dblCheckNoDecimal))
            If intAuxSwitchesCount > 0 Then
                If dblCheckNoDecimal <> intAuxSwitchesCount Then
                    alRowFilters.Add("ActuatorAuxSwitches >= " & intAuxSwitchesCount.ToString)
                Else
                    alRowFilters.Add("ActuatorAuxSwitches = " & intAuxSwitchesCount.ToString)
                End If
            End If

            ' The selection is treated as a bit index, so 3 gives a bit value of 2^3 = 8, tested
            ' in ActuatorPowerSourceFlags. The bit is computed before the check, but index 0 (bit
            ' value 1) adds no filter.
            intPowerSourceFlagsValue = GetFilterComboboxIntegerValue(cbxPowerSource)
            intPowerSourceBitValue = CInt(System.Math.Pow(2, intPowerSourceFlagsValue))
            If intPowerSourceFlagsValue > 0 Then
                alRowFilters.Add(SwDataRow.ExpressionGetBit("ActuatorPowerSourceFlags", intPowerSourceBitValue.ToString))
            End If

            intActuatorSignalRange = GetFilterComboboxIntegerValue(cbxActuatorSignalRange)
            If intActuatorSignalRange > 0 Then
                ' The code is wrapped in pipes inside the LIKE pattern. A value of 3 therefore
                ' matches text containing |3| but not |13| or |31|.
                alRowFilters.Add("ActuatorSignalRangeCodes LIKE '%|" & intActuatorSignalRange.ToString & "|%'")
            End If
        End If

        If optValveAssemblies.Checked Then
            AddRowFilterCondition(alRowFilters, cbxFailSafePosition, "ValveFailSafePosition")
            AddRowFilterCondition(alRowFilters, chkAssemblyHasPositioner, "ValveAssemblyHasPositioner", False)

            ' Both close-off ratings must be at least the entered system pressure. The number is
            ' written in invariant form so the expression always uses "." as the decimal
            ' separator, for example 25.5.
            If chkSystemPressure.Checked Then
                alRowFilters.Add("ValveCloseOffStemUp15Psi >= " & nudSystemPressure.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
                alRowFilters.Add("ValveCloseOffStemDown15Psi >= " & nudSystemPressure.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
            End If

            ' This works the same way as the actuator signal-range test, using the pipe-wrapped
            ' codes column of the assembly.
            intAssemblySignalRange = GetFilterComboboxIntegerValue(cbxAssemblySignalRange)
            If intAssemblySignalRange > 0 Then
                alRowFilters.Add("ValveAssemblySignalRangeCodes LIKE '%|" & intAssemblySignalRange.ToString & "|%'")
            End If

        End If

    End Sub

    ''' <summary>
    ''' MergeFieldLists reads and appends to this list, so it must be assigned before any merge.
    ''' Enumerating Nothing would throw a NullReferenceException.
    ''' </summary>
    Public Property EntryListMaster As MergedFieldList
        Get
            EntryListMaster = mvarEntryListMaster
        End Get
        Set(ByVal Value As MergedFieldList)
            mvarEntryListMaster = Value
        End Set
    End Property
    Public Property EntryListCurrent As MergedFieldList
        Get
            EntryListCurrent = mvarEntryListCurrent
        End Get
        Set(ByVal Value As MergedFieldList)
            mvarEntryListCurrent = Value
        End Set
    End Property

    ''' <summary>
    ''' Each field is looked up in the master list by FieldName with a linear scan. On a match, only
    ''' that grid kind's Is and Show flags are set, and flags for other kinds are left as they were.
    ''' For example, after merging the body columns and then the actuator columns, the MfgPartNumber
    ''' entry is flagged for both, while ActuatorType is appended as a new entry flagged only for
    ''' actuators.
    ''' </summary>
    Public Sub MergeFieldLists(ByVal fields As ArrayList, ByVal intDataGridContains As DataGridContainsType)
        Dim o As QueryPartsField
        Dim entry As MergedFieldListEntry
        Dim entryNew As MergedFieldListEntry
        Dim blnIsFound As Boolean

        For Each o In fields
            blnIsFound = False
            For Each entry In EntryListMaster
                ' A matched entry keeps the QueryPartsField object it was created with. The
                ' incoming field with the same name is not stored.
                If entry.Field.FieldName = o.FieldName Then
                    Select Case intDataGridContains
                        Case DataGridContainsType.ValveBodies
                            entry.IsInValveBodies = True
                            entry.ShowInValveBodies = True
                        Case DataGridContainsType.ValveAssemblies
                            entry.IsInValveAssemblies = True
                            entry.ShowInValveAssemblies = True
                        Case DataGridContainsType.Actuators
                            entry.IsInActuators = True
                            entry.ShowInActuators = True
                    End Select
                    blnIsFound = True
                    ' Only the first entry with a matching name is updated, so if the master list
                    ' already held duplicate names, the later ones would keep their old flags.
                    Exit For
                End If
            Next
            If Not blnIsFound Then
                ' If intDataGridContains is none of the three handled kinds, the entry is still
                ' appended but with no flags set.
                entryNew = New MergedFieldListEntry

                entryNew.Field = o
                Select Case intDataGridContains
                    Case DataGridContainsType.ValveBodies
                        entryNew.IsInValveBodies = True
                        entryNew.ShowInValveBodies = True
                    Case DataGridContainsType.ValveAssemblies
                        entryNew.IsInValveAssemblies = True
                        entryNew.ShowInValveAssemblies = True
                    Case DataGridContainsType.Actuators
                        entryNew.IsInActuators = True
                        entryNew.ShowInActuators = True
                End Select
                ' The add happens after the inner loop has finished enumerating EntryListMaster,
                ' so the collection is not changed while it is being enumerated.
                EntryListMaster.Add(entryNew)
            End If
        Next
    End Sub

End Class
