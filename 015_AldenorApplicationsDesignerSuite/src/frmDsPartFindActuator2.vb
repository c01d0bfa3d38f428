' Adapts the generic part-search form to actuator parts by overriding the hooks that frmDsPartFind
' calls. The overrides supply the manufacturer list query, fill and register the actuator filter
' controls, reset them, describe the tables and columns to fetch, and turn the current control
' values into row-filter strings. Three selection handlers keep dependent lists in step:
' manufacturer drives product line, type drives subtype, and signal drives signal subtype. Each of
' these handlers refills its child box before the filter is re-evaluated, so the child's contents
' are current when conditions are gathered.
Imports System.Windows.Forms

Imports Aldenor.Data
Imports Aldenor.Database
Imports Aldenor.Types
Imports Aldenor.Windows.Forms


Public Class frmDsPartFindActuator2
	Inherits frmDsPartFind
	
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	''' <summary>
	''' Groups by manufacturer code and name so each manufacturer with at least one actuator part
	''' appears once. The inner join drops codes with no matching Companies row.
	''' </summary>
	Public Overrides Function GetManufacturerListboxQuery() As String
		Dim strQuery As String
		strQuery = "SELECT [Parts_Actuators].MfgID, Companies.CompanyName" & _
		" FROM [Parts_Actuators] INNER JOIN Companies ON [Parts_Actuators].MfgID = Companies.PartDbCompanyCode" & _
		" GROUP BY [Parts_Actuators].MfgID, Companies.CompanyName" & _
		" ORDER BY Companies.CompanyName"

		Return strQuery
	End Function

	''' <summary>
	''' Every list gets an "Any" empty entry so a control can leave its column unfiltered. cbxType
	''' and cbxSignal are not registered as listeners here; their own SelectedIndexChanged handlers
	''' refill the child list first and then call OnFilterValueChanged themselves.
	''' </summary>
	Public Overrides Function PopulateCustomStaticListBoxes() As String

		DbParts.PopulateComboboxWithPropertyValues(cbxType, "Database.Part.Actuator.ActuatorType", PartsDb.PopulateComboboxEmptyText.Any)
		DbParts.PopulateComboboxWithPropertyValues(cbxSignal, "Database.Part.Actuator.ActuatorSignal", PartsDb.PopulateComboboxEmptyText.Any)
		DbParts.PopulateComboboxWithPropertyValues(cbxPowerSource, "Database.Part.Actuator.ActuatorPowerSourceFlags", PartsDb.PopulateComboboxEmptyText.Any)
		' GetFilterConditions reads this box as a Double, where a fractional value turns the
		' condition into "at least".
		DbParts.PopulateComboboxWithAtLeastNumbers(cbxAuxSwitches, 3, PartsDb.PopulateComboboxEmptyText.Any)
		DbParts.PopulateComboboxWithPropertyValues(cbxStrokeMovement, "Database.Part.Actuator.ActuatorStrokeMovement", PartsDb.PopulateComboboxEmptyText.Any)
		DbParts.PopulateComboboxWithPropertyValues(cbxPositionFeedback, "Database.Part.Actuator.ActuatorPositionFeedback", PartsDb.PopulateComboboxEmptyText.Any)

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
		AddFilterControlListener(chkIsDoubleActing)
		AddFilterControlListener(optDeviceDamper)
		AddFilterControlListener(optDeviceValve)

		Return String.Empty
	End Function

	''' <summary>
	''' Returns an empty string, like PopulateCustomStaticListBoxes. The option buttons are restored
	''' by checking the valve button, which makes valve the default device choice after a reset.
	''' </summary>
	Public Overrides Function ResetCustomFilterControls() As String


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
		ResetFilterControl(chkHasFailSafe)
		ResetFilterControl(chkHasFeedback)
		ResetFilterControl(chkHasPositioner)
		ResetFilterControl(chkIsDoubleActing)
		optDeviceValve.Checked = True

		Return String.Empty
	End Function

	''' <summary>
	''' Product lines are looked up per manufacturer, with the manufacturer code as the master
	''' value. An empty ValueText means the "Any" entry is selected; in that case the product line
	''' list is emptied and disabled, so no stale lines from an earlier manufacturer stay
	''' selectable.
	''' </summary>
	Private Sub MyBase_MfgSelectedIndexChanged( _
		ByVal sender As Object, _
		ByVal e As EventArgs _
		) Handles MyBase.MfgSelectedIndexChanged


		Dim sMfg As String
		sMfg = CType(cbxManufacturer.SelectedItem, SwListBoxItem).ValueText
		If sMfg = "" Then

			cbxProductLine.Items.Clear()
			cbxProductLine.Enabled = False
			lblProductLine.Enabled = False

		Else
			cbxProductLine.Enabled = True
			lblProductLine.Enabled = True
			DbParts.PopulateComboboxWithPropertyValuesByMasterValue(cbxProductLine, "Database.Part.Actuator.ActuatorProductLine", sMfg, PartsDb.PopulateComboboxEmptyText.Any)
		End If

	End Sub

	''' <summary>
	''' An empty ValueText from the "Any" entry becomes "0" so CInt does not fail, and 0 falls to
	''' Case Else. Only type 1 has a subtype list, loaded with master value 1. Any other type clears
	''' and hides the subtype box.
	''' </summary>
	Private Sub cbxType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxType.SelectedIndexChanged
		Dim strValue As String
		Dim iValue As Integer

		strValue = CType(cbxType.SelectedItem, SwListBoxItem).ValueText
		If strValue = "" Then strValue = "0"
		iValue = CInt(strValue)

		Select Case iValue

			Case 1

				DbParts.PopulateComboboxWithPropertyValuesByMasterValue(cbxSubType, "Database.Part.Actuator.ActuatorSubType", 1, PartsDb.PopulateComboboxEmptyText.Any)
				cbxSubType.Visible = True

			Case Else
				cbxSubType.Items.Clear()
				cbxSubType.Visible = False
		End Select

		' The filter is refreshed only after the subtype box has been rebuilt, because cbxType has
		' no registered filter listener.
		OnFilterValueChanged()

    End Sub

    Private Sub cbxSignal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxSignal.SelectedIndexChanged
		Dim iValue As Integer

		' Whatever SwInteger.Parse returns for the "Any" entry lands in Case Else unless it is 1
		' or 2.
		iValue = SwInteger.Parse(CType(cbxSignal.SelectedItem, SwListBoxItem).ValueText, 0, "")

		Select Case iValue

			Case 1, 2

				' The signal value itself is the master value, so signals 1 and 2 each load their
				' own subtype list. For example, signal 2 loads the subtypes stored under master
				' value 2.
				DbParts.PopulateComboboxWithPropertyValuesByMasterValue(cbxSignalSubType, "Database.Part.Actuator.ActuatorSignalSubType", iValue, PartsDb.PopulateComboboxEmptyText.Any)
				cbxSignalSubType.Visible = True

			Case Else
				cbxSignalSubType.Items.Clear()
				cbxSignalSubType.Visible = False
		End Select

		OnFilterValueChanged()

	End Sub

	''' <summary>
	''' Builds the table name, part class and column list that the base form uses to query actuator
	''' parts. When a shape is attached and its actuator subclass is not Generic, a where clause
	''' limits results to that shape class. For example, a subclass whose enum value is 3 adds
	''' "ActuatorShapeClass = 3". With no shape, or a Generic one, all actuators are returned.
	''' </summary>
	Public Overrides Function GetQueryPartsInfo() As QueryPartsInfo
		Dim qp As QueryPartsInfo

		qp.SubTableName = "Parts_Actuators"
		qp.PartClassNames = New String() {"Database.Part.Actuator"}

		Dim alWhereClauses As New ArrayList
		Dim actuatorClass As frmDsPartPropertiesActuator.ActuatorShapeSubClasses
		If Not Shape Is Nothing Then
			actuatorClass = frmDsPartPropertiesActuator.GetActuatorShapeSubClass(Shape.GetShapeClassName())
			If actuatorClass <> frmDsPartPropertiesActuator.ActuatorShapeSubClasses.Generic Then
				alWhereClauses.Add("ActuatorShapeClass = " & CInt(actuatorClass).ToString)
			End If
		End If
		qp.WhereClauses = alWhereClauses

		' Common part columns come from the parts table, and actuator columns come from the
		' sub-table. Columns marked DoNotDisplay are still fetched, so they can be filtered on
		' without being shown.
		Dim alFields As New ArrayList
		alFields.Add( _
			New QueryPartsField( _
			"MfgPartNumber", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"MfgID", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"Description", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"MfgListPrice", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"VendorPrice", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"PDF", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"PdfSubmittal", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.DoNotDisplay, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"PdfInstall", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.DoNotDisplay, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"PdfOther", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.DoNotDisplay, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"IsTopPart", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.DoNotDisplay, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"IsTestedPart", _
			QueryPartsFromTable.PartsTable, _
			QueryPartsDisplay.DoNotDisplay, _
			QueryPartsJoinType.None, ""))

		' Coded actuator columns use the IntegerPropertyValue join type, in line with the
		' property-value lists that fill the matching combo boxes.
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorProductLine", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.IntegerPropertyValue, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorType", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.IntegerPropertyValue, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorSubType", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.IntegerPropertyValue, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorSignal", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.IntegerPropertyValue, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorSignalSubType", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.IntegerPropertyValue, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorStrokeMovement", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.IntegerPropertyValue, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorPositionFeedback", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.IntegerPropertyValue, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorAuxSwitches", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.IntegerPropertyValue, ""))
		' The readable power source column is shown. The flags column further down stays hidden
		' but is the one the power source bit filter tests.
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorPowerSourceDisplay", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorHasFailSafe", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorHasFeedback", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorHasPositioner", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorIsDoubleActing", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.Display, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorPowerSourceFlags", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.DoNotDisplay, _
			QueryPartsJoinType.None, ""))
		' The valve and damper columns are hidden but must be fetched, because the option-button
		' filters in GetFilterConditions refer to them.
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorDeviceValve", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.DoNotDisplay, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorDeviceDamper", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.DoNotDisplay, _
			QueryPartsJoinType.None, ""))
		alFields.Add( _
			New QueryPartsField( _
			"ActuatorShapeClass", _
			QueryPartsFromTable.SubTable, _
			QueryPartsDisplay.DoNotDisplay, _
			QueryPartsJoinType.None, ""))
		qp.Fields = alFields

		Return qp
	End Function

	''' <summary>
	''' Appends one filter expression per active control to alRowFilters. Controls left on "Any" add
	''' nothing for the combo boxes with special handling at the end.
	''' </summary>
	Public Overrides Sub GetFilterConditions(ByVal alRowFilters As System.Collections.ArrayList)

		Dim dblValue As Double
		Dim iValue As Integer
		Dim iTempValue As Integer

		AddRowFilterCondition(alRowFilters, cbxProductLine, "ActuatorProductLine")
		AddRowFilterCondition(alRowFilters, cbxType, "ActuatorType")
		AddRowFilterCondition(alRowFilters, cbxSubType, "ActuatorSubType")
		' The extra argument maps selected values to custom expressions: value 1 to
		' (ActuatorSignal = 1 OR ActuatorSignal = 4) and value 2 to (ActuatorSignal = 2 OR
		' ActuatorSignal = 4). As a result, parts stored with signal 4 match either choice.
		AddRowFilterCondition(alRowFilters, cbxSignal, "ActuatorSignal", "1:(ActuatorSignal = 1 OR ActuatorSignal = 4);2:(ActuatorSignal = 2 OR ActuatorSignal = 4)")
		' Subtype 6 is handled the same way: it matches when either subtype 1 or subtype 4 is
		' selected.
		AddRowFilterCondition(alRowFilters, cbxSignalSubType, "ActuatorSignalSubType", "1:(ActuatorSignalSubType = 1 OR ActuatorSignalSubType = 6);4:(ActuatorSignalSubType = 4 OR ActuatorSignalSubType = 6)")
		AddRowFilterCondition(alRowFilters, cbxStrokeMovement, "ActuatorStrokeMovement")
		AddRowFilterCondition(alRowFilters, cbxPositionFeedback, "ActuatorPositionFeedback")
		AddRowFilterCondition(alRowFilters, chkHasFailSafe, "ActuatorHasFailSafe", False)
		AddRowFilterCondition(alRowFilters, chkHasFeedback, "ActuatorHasFeedback", False)
		AddRowFilterCondition(alRowFilters, chkHasPositioner, "ActuatorHasPositioner", False)
		AddRowFilterCondition(alRowFilters, chkIsDoubleActing, "ActuatorIsDoubleActing", False)
		AddRowFilterCondition(alRowFilters, optDeviceValve, "ActuatorDeviceValve")
		AddRowFilterCondition(alRowFilters, optDeviceDamper, "ActuatorDeviceDamper")
		AddRowFilterCondition(alRowFilters, optDeviceDamper, "ActuatorDeviceDamper")

		' The fractional part of the value decides the operator. For example, 2.5 floors to 2 and
		' yields "ActuatorAuxSwitches >= 2", while 2.0 yields "ActuatorAuxSwitches = 2". Values
		' that floor to 0 or below add no condition.
		dblValue = GetFilterComboboxDoubleValue(cbxAuxSwitches)
		iTempValue = CInt(Math.Floor(dblValue))
		If iTempValue > 0 Then
			If dblValue <> iTempValue Then
				alRowFilters.Add("ActuatorAuxSwitches >= " & iTempValue.ToString)
			Else
				alRowFilters.Add("ActuatorAuxSwitches = " & iTempValue.ToString)
			End If
		End If

		' The selected power source value is a bit index turned into a mask. For example, value 3
		' gives 2^3 = 8, which is passed to ExpressionGetBit to test that bit of
		' ActuatorPowerSourceFlags. A value of 0 or below adds no condition.
		iValue = GetFilterComboboxIntegerValue(cbxPowerSource)
		iTempValue = CInt(Math.Pow(2, iValue))
		If iValue > 0 Then
			alRowFilters.Add(SwDataRow.ExpressionGetBit("ActuatorPowerSourceFlags", iTempValue.ToString))
		End If

	End Sub

End Class
