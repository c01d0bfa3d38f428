' Defines the actuator parts table by registering 88 named property definitions, exposing one
' lazily created typed holder for each of them, and reporting fixed names for display, class
' lookup and storage. InitializePropertyDefinitions fills the definition list only once, on the
' first read of NodePropertyDefinitions, and keeps it in a Shared field, so every instance of the
' class uses the same list. Four definitions get PzInfo settings that tie them to other
' definitions: a filter string over fifteen contained members, a code list over the signal range,
' a flag set over twelve supply booleans, and display text over that flag set.
' PopulateAutoGenerateTab then looks up each of the 88 names and places it in the Details group of
' the generated tab. Each name is typed by hand in three places (a definition, a holder property
' and a tab row), and those places must agree.
Option Explicit On
Option Strict On

Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Types

''' <summary>
''' The class overrides the definition list, the tab population and the three name properties, and
''' declares one holder property for each definition. Behaviour not written here, including how
''' NodeProperties finds a property by name, comes from VeltaLiaPzDataTable.
''' </summary>
Public Class VeltaLiaPzDtPartsActuators
	Inherits VeltaLiaPzDataTable


#Region "NodePropertyDefinitions Property"
	''' <summary>
	''' One list serves the whole class rather than each instance. It stays Nothing until the first
	''' read of NodePropertyDefinitions and then keeps the finished list while the type stays
	''' loaded, because no shown code resets it.
	''' </summary>
	Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

	''' <summary>
	''' The field is assigned before InitializePropertyDefinitions runs. A read of this property
	''' made during the fill would therefore get the same partly filled list instead of starting a
	''' second build. Every later read returns the completed list.
	''' </summary>
	Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
		Get
			' The Nothing check is the only guard. After the first build, each call skips the fill
			' and returns the one shared object.
			If mvarNodePropertyDefinitions Is Nothing Then
				mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
				InitializePropertyDefinitions(mvarNodePropertyDefinitions)
			End If
			Return mvarNodePropertyDefinitions
		End Get
	End Property

	''' <summary>
	''' Fills the list it is given. NodePropertyDefinitions passes a fresh empty list. Each
	''' AddPropertyDefinition call takes a name, a label, the InDatabase flag, and three empty
	''' strings, and it returns the new definition so the caller can set PzInfo or nest it. Every
	''' definition here passes InDatabase. The labels are blank for PartUID, ImportSourceID,
	''' ActuatorFilterString, the six section flags and the C, R, S and V groups. No code here
	''' checks whether a name is already in the list, so a second run on the same list would
	''' register every name twice.
	''' </summary>
	Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As Qt.Node.Base.VeltaLiaNodePropertyDefinitionList)
		' The base definitions are added first, so the inherited entries come before this table's
		' 88 in the list order.
		MyBase.InitializePropertyDefinitions(listDefinitions)

		' Both identity definitions are plain entries with no PzInfo settings and no containing
		' group, unlike the filter, code-list and flag definitions below.
		listDefinitions.AddPropertyDefinition("PartUID", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("ImportSourceID", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")

		' The outer With keeps the filter-string definition in scope so that its PzInfo can be set
		' and its contained list filled. SetValues gives it a string variant type and the
		' FilterString function. The first of its three Nothing arguments is the slot where
		' ActuatorSignalRangeCodes and ActuatorPowerSourceDisplay pass their source definition.
		With listDefinitions.AddPropertyDefinition("ActuatorFilterString", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
			.PzInfo.SetValues(SwVariantType.t_bstr, VeltaLiaNodePropertyPzCalcFunction.FilterString, Nothing, Nothing, Nothing)
			' Each line inside this With does two things. AddPropertyDefinition registers a normal
			' top-level definition, and .Add puts that same returned definition into the filter's
			' ContainedProperties. So each of the fifteen members exists both on its own and as an
			' input of ActuatorFilterString. Removing a line removes the member from both places
			' at once.
			With .PzInfo.ContainedProperties
				' The first nine members are integers, from here through ActuatorShapeClass. The
				' last six are booleans, from ActuatorDeviceValve through ActuatorHasFailSafe. So
				' the group holds 9 + 6 = 15 members, and these types match the holders declared
				' further down.
				.Add(listDefinitions.AddPropertyDefinition("ActuatorProductLine", "Product Line", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorType", "Type", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorSubType", "Sub-Type", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorSignal", "Signal", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorSignalSubType", "Signal Sub-Type", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorAuxSwitches", "Aux Switches", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorStrokeMovement", "Stroke Movement", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorPositionFeedback", "Position Feedback", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorShapeClass", "Shape Class", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				' The six boolean members are the only filter members whose labels end in a
				' question mark. Valve and damper are separate booleans, so a part can be marked
				' for both, one or neither.
				.Add(listDefinitions.AddPropertyDefinition("ActuatorDeviceValve", "For Valve?", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorDeviceDamper", "For Damper?", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorHasFeedback", "Has Feedback?", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorHasPositioner", "Has Positioner?", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorIsDoubleActing", "Double Acting?", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
				.Add(listDefinitions.AddPropertyDefinition("ActuatorHasFailSafe", "Has Fail Safe?", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			End With
		End With

		' The signal-range definition is kept in a local because the next statement passes it to
		' SetValues. It must therefore be added before ActuatorSignalRangeCodes. It is a top-level
		' definition and is not a filter member.
		Dim defSignalRange As VeltaLiaNodePropertyDefinition = listDefinitions.AddPropertyDefinition("ActuatorSignalRange", "Signal Range", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		' This definition uses PropertyValueCodeList with defSignalRange in the source slot and a
		' string variant type. Unlike the filter block, nothing is added to ContainedProperties
		' here. It uses the label Signal Range, which is the same label as its source.
		listDefinitions.AddPropertyDefinition("ActuatorSignalRangeCodes", "Signal Range", VeltaLiaNodePropertyFlags.InDatabase, "", "", "").PzInfo.SetValues(SwVariantType.t_bstr, _
			VeltaLiaNodePropertyPzCalcFunction.PropertyValueCodeList, defSignalRange, Nothing, Nothing)

		' The flags definition is kept in a local for two uses. Its contained list is filled in
		' the With below, and ActuatorPowerSourceDisplay later names it as its source. So it has
		' to exist before both.
		Dim defPowerSourceFlags As VeltaLiaNodePropertyDefinition = listDefinitions.AddPropertyDefinition("ActuatorPowerSourceFlags", "Power Source", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		' The flag set uses the FlagsString function with a string variant type and, like the
		' filter string, has no source definition. Its inputs come only from ContainedProperties.
		defPowerSourceFlags.PzInfo.SetValues(SwVariantType.t_bstr, VeltaLiaNodePropertyPzCalcFunction.FlagsString, Nothing, Nothing, Nothing)
		' Each supply is its own boolean, so a part can list several supplies at once, such as
		' Pneumatic and 24 VAC. A new supply needs three things: an Add here, a VeltaLiaDxBoolean
		' property, and a row in PopulateAutoGenerateTab.
		With defPowerSourceFlags.PzInfo.ContainedProperties
			' The twelve supplies are added in this order: pneumatic first, then the voltages from
			' 12 VAC up to 277 VAC, with 12 VDC and 24 VDC placed right after their AC partners.
			' As in the filter block, each supply is also registered as a top-level definition in
			' its own right.
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSourcePneumatic", "Pneumatic", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource12Vac", "12 VAC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource12Vdc", "12 VDC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource24Vac", "24 VAC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource24Vdc", "24 VDC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource110Vac", "110 VAC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource120Vac", "120 VAC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource208Vac", "208 VAC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource220Vac", "220 VAC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource230Vac", "230 VAC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource240Vac", "240 VAC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
			.Add(listDefinitions.AddPropertyDefinition("ActuatorPowerSource277Vac", "277 VAC", VeltaLiaNodePropertyFlags.InDatabase, "", "", ""))
		End With

		' This definition comes after the flag With block, so defPowerSourceFlags already holds
		' all twelve supplies when it is named as the source of FlagsDisplayText. Its label, Power
		' Source, is the same as the label of the flag set it points to.
		listDefinitions.AddPropertyDefinition("ActuatorPowerSourceDisplay", "Power Source", VeltaLiaNodePropertyFlags.InDatabase, "", "", "").PzInfo.SetValues(SwVariantType.t_bstr, _
			VeltaLiaNodePropertyPzCalcFunction.FlagsDisplayText, defPowerSourceFlags, Nothing, Nothing)

		' VA rating, air consumption and torque are held as VeltaLiaDxDouble, and the NEMA rating as
		' VeltaLiaDxInteger. Electrical and pneumatic ratings are separate fields, so one part can
		' carry both.
		listDefinitions.AddPropertyDefinition("ActuatorVaRating", "VA Rating", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		' Air consumption is registered next to VA rating, and neither one depends on the other.
		' No code here clears one rating when the other is set.
		listDefinitions.AddPropertyDefinition("ActuatorAirConsumption", "Air Consumption", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("ActuatorNemaRating", "NEMA Rating", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		' The 50 Hz and 60 Hz fields are two separate booleans rather than one value, so a part
		' can be marked for either, both or neither. Neither field belongs to the power-source
		' flag group.
		listDefinitions.AddPropertyDefinition("ActuatorAcFreq50", "A/C 50 Hz", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("ActuatorAcFreq60", "A/C 60 Hz", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		' The unit appears only in the label. The holder is a plain double, and nothing in this
		' class converts or checks units.
		listDefinitions.AddPropertyDefinition("ActuatorTorqueInLb", "Torque (in/Lb)", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		' Only a file name is stored, as a string. No code here opens, resolves or validates the
		' file.
		listDefinitions.AddPropertyDefinition("ActuatorImageFileName", "Image File Name", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")

		' Six section booleans, numbered 1 to 6, all with blank labels. The S and V groups below
		' also run from 1 to 6, but no code in this class links a section flag to the S or V field
		' with the same number.
		listDefinitions.AddPropertyDefinition("HasSection1", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("HasSection2", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("HasSection3", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("HasSection4", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("HasSection5", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("HasSection6", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")

		' C1 to C7 each pair a string value with a string text field, registered value first. Only
		' C3 and C7 add a boolean ground field after their text. PopulateAutoGenerateTab repeats
		' this exact order.
		listDefinitions.AddPropertyDefinition("C1", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C1Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C2", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C2Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C3", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C3Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		' C3Ground is one of only two ground fields. Giving another C number a ground field would
		' take a definition here, a holder property and a tab row, all spelled the same.
		listDefinitions.AddPropertyDefinition("C3Ground", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C4", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C4Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C5", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C5Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C6", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C6Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C7", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C7Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("C7Ground", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")

		' R1 and R2 each register a boolean show field first, then a string text field. There is
		' no R3 or higher.
		listDefinitions.AddPropertyDefinition("R1Show", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("R1Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("R2Show", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("R2Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		' Every S number from 1 to 6 has a string value and a boolean NoShow field. Only S1 and S4
		' also have a text field, and for those two the text is registered before the value.
		listDefinitions.AddPropertyDefinition("S1Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S1", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S1NoShow", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S2", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S2NoShow", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S3", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S3NoShow", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S4Text", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S4", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S4NoShow", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S5", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S5NoShow", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S6", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("S6NoShow", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		' SConnect is a single boolean with no number. It is registered between the last S field
		' and the V group.
		listDefinitions.AddPropertyDefinition("SConnect", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		' V1 to V6 are plain string definitions with blank labels. They have no paired text, show
		' or ground fields.
		listDefinitions.AddPropertyDefinition("V1", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("V2", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("V3", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("V4", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("V5", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
		listDefinitions.AddPropertyDefinition("V6", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")

	End Sub

	''' <summary>
	''' Adds all 88 properties registered by InitializePropertyDefinitions to the generated tab,
	''' every one in the single group Details. Each NodeProperties lookup uses the exact name string
	''' given at registration, so renaming a property means changing both methods and the holder
	''' property together. The rows follow the definition order. That order includes the four
	''' definitions with PzInfo settings, and it also gives every filter member and every supply its
	''' own row.
	''' </summary>
	Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
		' The base class populates the tab first, the same order InitializePropertyDefinitions
		' uses, so inherited properties are handled before this table's own.
		MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
		' The identity fields also go into Details, like every other property in this table.
		tabAutoGenerate.AddProperty(NodeProperties("PartUID"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ImportSourceID"), "Details")
		' The filter string gets its own row ahead of its fifteen members. Those members follow in
		' the same order as in its ContainedProperties, from ActuatorProductLine to
		' ActuatorHasFailSafe.
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorFilterString"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorProductLine"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorType"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorSubType"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorSignal"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorSignalSubType"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorAuxSwitches"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorStrokeMovement"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPositionFeedback"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorShapeClass"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorDeviceValve"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorDeviceDamper"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorHasFeedback"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorHasPositioner"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorIsDoubleActing"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorHasFailSafe"), "Details")
		' The signal range and its code list come as a pair, source first, as in the definitions.
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorSignalRange"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorSignalRangeCodes"), "Details")
		' The flag set and its display text come before the twelve supply rows. So each supply
		' appears as a row of its own in addition to these two.
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSourceFlags"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSourceDisplay"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSourcePneumatic"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource12Vac"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource12Vdc"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource24Vac"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource24Vdc"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource110Vac"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource120Vac"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource208Vac"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource220Vac"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource230Vac"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource240Vac"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorPowerSource277Vac"), "Details")
		' Ratings, frequencies, torque and the image name follow, in the same order as their
		' definitions.
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorVaRating"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorAirConsumption"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorNemaRating"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorAcFreq50"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorAcFreq60"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorTorqueInLb"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("ActuatorImageFileName"), "Details")
		' The section, C, R, S and V rows are added here even though all of those definitions have
		' blank labels.
		tabAutoGenerate.AddProperty(NodeProperties("HasSection1"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("HasSection2"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("HasSection3"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("HasSection4"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("HasSection5"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("HasSection6"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C1"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C1Text"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C2"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C2Text"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C3"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C3Text"), "Details")
		' The ground rows for C3 and C7 come right after each one's text row, matching where they
		' sit among the definitions.
		tabAutoGenerate.AddProperty(NodeProperties("C3Ground"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C4"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C4Text"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C5"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C5Text"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C6"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C6Text"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C7"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C7Text"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("C7Ground"), "Details")
		' Each R group is added as show then text, matching the registration order.
		tabAutoGenerate.AddProperty(NodeProperties("R1Show"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("R1Text"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("R2Show"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("R2Text"), "Details")
		' For S1 and S4, the text row comes before the value row. The other S numbers go straight
		' from value to NoShow.
		tabAutoGenerate.AddProperty(NodeProperties("S1Text"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S1"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S1NoShow"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S2"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S2NoShow"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S3"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S3NoShow"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S4Text"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S4"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S4NoShow"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S5"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S5NoShow"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S6"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("S6NoShow"), "Details")
		' SConnect gets its row between the S and V groups, as in the definitions.
		tabAutoGenerate.AddProperty(NodeProperties("SConnect"), "Details")
		' The last six rows are V1 to V6. Together with the rows above, this gives 88 AddProperty
		' calls, one for each registered name.
		tabAutoGenerate.AddProperty(NodeProperties("V1"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("V2"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("V3"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("V4"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("V5"), "Details")
		tabAutoGenerate.AddProperty(NodeProperties("V6"), "Details")

	End Sub

#End Region

#Region "PartUID Property"
	''' <summary>
	''' Each holder below follows one pattern. A private field starts as Nothing, and a read-only
	''' property creates the typed holder on first read and returns that same object afterwards. So
	''' the getter never returns Nothing, and since there is no setter, callers cannot swap the
	''' holder; they can only work with the one returned. These fields belong to each instance,
	''' unlike the Shared definition list.
	''' </summary>
	Private mvarPartUID As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property PartUID() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarPartUID Is Nothing Then mvarPartUID = New Qt.Dx.VeltaLiaDxInteger
			Return mvarPartUID
		End Get
	End Property
#End Region

#Region "ImportSourceID Property"
	''' <summary>
	''' This is an integer holder like PartUID. Neither identity field belongs to any contained
	''' group.
	''' </summary>
	Private mvarImportSourceID As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ImportSourceID() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarImportSourceID Is Nothing Then mvarImportSourceID = New Qt.Dx.VeltaLiaDxInteger
			Return mvarImportSourceID
		End Get
	End Property
#End Region

#Region "ActuatorFilterString Property"
	''' <summary>
	''' String holder for the definition set up with FilterString. Its fifteen inputs are the
	''' holders from ActuatorProductLine through ActuatorHasFailSafe.
	''' </summary>
	Private mvarActuatorFilterString As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property ActuatorFilterString() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarActuatorFilterString Is Nothing Then mvarActuatorFilterString = New Qt.Dx.VeltaLiaDxString
			Return mvarActuatorFilterString
		End Get
	End Property
#End Region

#Region "ActuatorProductLine Property"
	''' <summary>
	''' First of the nine integer filter members, which run through ActuatorShapeClass.
	''' </summary>
	Private mvarActuatorProductLine As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorProductLine() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorProductLine Is Nothing Then mvarActuatorProductLine = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorProductLine
		End Get
	End Property
#End Region

#Region "ActuatorType Property"
	Private mvarActuatorType As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorType() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorType Is Nothing Then mvarActuatorType = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorType
		End Get
	End Property
#End Region

#Region "ActuatorSubType Property"
	Private mvarActuatorSubType As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorSubType() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorSubType Is Nothing Then mvarActuatorSubType = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorSubType
		End Get
	End Property
#End Region

#Region "ActuatorSignal Property"
	''' <summary>
	''' ActuatorSignal and ActuatorSignalSubType are both integer filter members. They are separate
	''' from the string ActuatorSignalRange further down, which is not in the filter group.
	''' </summary>
	Private mvarActuatorSignal As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorSignal() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorSignal Is Nothing Then mvarActuatorSignal = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorSignal
		End Get
	End Property
#End Region

#Region "ActuatorSignalSubType Property"
	Private mvarActuatorSignalSubType As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorSignalSubType() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorSignalSubType Is Nothing Then mvarActuatorSignalSubType = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorSignalSubType
		End Get
	End Property
#End Region

#Region "ActuatorAuxSwitches Property"
	Private mvarActuatorAuxSwitches As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorAuxSwitches() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorAuxSwitches Is Nothing Then mvarActuatorAuxSwitches = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorAuxSwitches
		End Get
	End Property
#End Region

#Region "ActuatorStrokeMovement Property"
	Private mvarActuatorStrokeMovement As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorStrokeMovement() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorStrokeMovement Is Nothing Then mvarActuatorStrokeMovement = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorStrokeMovement
		End Get
	End Property
#End Region

#Region "ActuatorPositionFeedback Property"
	''' <summary>
	''' ActuatorPositionFeedback is an integer filter member. ActuatorHasFeedback below is a
	''' separate boolean filter member with its own definition and holder.
	''' </summary>
	Private mvarActuatorPositionFeedback As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorPositionFeedback() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorPositionFeedback Is Nothing Then mvarActuatorPositionFeedback = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorPositionFeedback
		End Get
	End Property
#End Region

#Region "ActuatorShapeClass Property"
	Private mvarActuatorShapeClass As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorShapeClass() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorShapeClass Is Nothing Then mvarActuatorShapeClass = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorShapeClass
		End Get
	End Property
#End Region

#Region "ActuatorDeviceValve Property"
	''' <summary>
	''' First of the six boolean filter members, which run through ActuatorHasFailSafe.
	''' </summary>
	Private mvarActuatorDeviceValve As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorDeviceValve() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorDeviceValve Is Nothing Then mvarActuatorDeviceValve = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorDeviceValve
		End Get
	End Property
#End Region

#Region "ActuatorDeviceDamper Property"
	Private mvarActuatorDeviceDamper As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorDeviceDamper() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorDeviceDamper Is Nothing Then mvarActuatorDeviceDamper = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorDeviceDamper
		End Get
	End Property
#End Region

#Region "ActuatorHasFeedback Property"
	Private mvarActuatorHasFeedback As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorHasFeedback() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorHasFeedback Is Nothing Then mvarActuatorHasFeedback = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorHasFeedback
		End Get
	End Property
#End Region

#Region "ActuatorHasPositioner Property"
	Private mvarActuatorHasPositioner As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorHasPositioner() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorHasPositioner Is Nothing Then mvarActuatorHasPositioner = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorHasPositioner
		End Get
	End Property
#End Region

#Region "ActuatorIsDoubleActing Property"
	Private mvarActuatorIsDoubleActing As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorIsDoubleActing() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorIsDoubleActing Is Nothing Then mvarActuatorIsDoubleActing = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorIsDoubleActing
		End Get
	End Property
#End Region

#Region "ActuatorHasFailSafe Property"
	Private mvarActuatorHasFailSafe As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorHasFailSafe() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorHasFailSafe Is Nothing Then mvarActuatorHasFailSafe = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorHasFailSafe
		End Get
	End Property
#End Region

#Region "ActuatorSignalRange Property"
	''' <summary>
	''' String holder for the definition that ActuatorSignalRangeCodes names as its source.
	''' </summary>
	Private mvarActuatorSignalRange As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property ActuatorSignalRange() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarActuatorSignalRange Is Nothing Then mvarActuatorSignalRange = New Qt.Dx.VeltaLiaDxString
			Return mvarActuatorSignalRange
		End Get
	End Property
#End Region

#Region "ActuatorSignalRangeCodes Property"
	''' <summary>
	''' String holder for the definition set to PropertyValueCodeList with ActuatorSignalRange as
	''' its source.
	''' </summary>
	Private mvarActuatorSignalRangeCodes As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property ActuatorSignalRangeCodes() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarActuatorSignalRangeCodes Is Nothing Then mvarActuatorSignalRangeCodes = New Qt.Dx.VeltaLiaDxString
			Return mvarActuatorSignalRangeCodes
		End Get
	End Property
#End Region

#Region "ActuatorPowerSourceFlags Property"
	''' <summary>
	''' Integer holder for the flag-set definition whose contained list is the twelve supply
	''' booleans.
	''' </summary>
	Private mvarActuatorPowerSourceFlags As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorPowerSourceFlags() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorPowerSourceFlags Is Nothing Then mvarActuatorPowerSourceFlags = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorPowerSourceFlags
		End Get
	End Property
#End Region

#Region "ActuatorPowerSourceDisplay Property"
	''' <summary>
	''' String holder for the definition that uses FlagsDisplayText with ActuatorPowerSourceFlags as
	''' its source.
	''' </summary>
	Private mvarActuatorPowerSourceDisplay As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property ActuatorPowerSourceDisplay() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarActuatorPowerSourceDisplay Is Nothing Then mvarActuatorPowerSourceDisplay = New Qt.Dx.VeltaLiaDxString
			Return mvarActuatorPowerSourceDisplay
		End Get
	End Property
#End Region

#Region "ActuatorPowerSourcePneumatic Property"
	''' <summary>
	''' This is one of twelve supply flags. All of them are VeltaLiaDxBoolean and all are contained in
	''' ActuatorPowerSourceFlags.
	''' </summary>
	Private mvarActuatorPowerSourcePneumatic As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSourcePneumatic() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSourcePneumatic Is Nothing Then mvarActuatorPowerSourcePneumatic = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSourcePneumatic
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource12Vac Property"
	''' <summary>
	''' The eleven voltage supplies follow the same pattern as the pneumatic one. At 12 and 24
	''' volts, AC and DC are separate holders, so a part can be marked for both.
	''' </summary>
	Private mvarActuatorPowerSource12Vac As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource12Vac() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource12Vac Is Nothing Then mvarActuatorPowerSource12Vac = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource12Vac
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource12Vdc Property"
	Private mvarActuatorPowerSource12Vdc As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource12Vdc() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource12Vdc Is Nothing Then mvarActuatorPowerSource12Vdc = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource12Vdc
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource24Vac Property"
	Private mvarActuatorPowerSource24Vac As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource24Vac() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource24Vac Is Nothing Then mvarActuatorPowerSource24Vac = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource24Vac
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource24Vdc Property"
	Private mvarActuatorPowerSource24Vdc As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource24Vdc() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource24Vdc Is Nothing Then mvarActuatorPowerSource24Vdc = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource24Vdc
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource110Vac Property"
	Private mvarActuatorPowerSource110Vac As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource110Vac() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource110Vac Is Nothing Then mvarActuatorPowerSource110Vac = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource110Vac
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource120Vac Property"
	Private mvarActuatorPowerSource120Vac As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource120Vac() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource120Vac Is Nothing Then mvarActuatorPowerSource120Vac = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource120Vac
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource208Vac Property"
	Private mvarActuatorPowerSource208Vac As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource208Vac() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource208Vac Is Nothing Then mvarActuatorPowerSource208Vac = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource208Vac
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource220Vac Property"
	Private mvarActuatorPowerSource220Vac As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource220Vac() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource220Vac Is Nothing Then mvarActuatorPowerSource220Vac = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource220Vac
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource230Vac Property"
	Private mvarActuatorPowerSource230Vac As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource230Vac() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource230Vac Is Nothing Then mvarActuatorPowerSource230Vac = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource230Vac
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource240Vac Property"
	Private mvarActuatorPowerSource240Vac As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource240Vac() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource240Vac Is Nothing Then mvarActuatorPowerSource240Vac = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource240Vac
		End Get
	End Property
#End Region

#Region "ActuatorPowerSource277Vac Property"
	Private mvarActuatorPowerSource277Vac As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorPowerSource277Vac() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorPowerSource277Vac Is Nothing Then mvarActuatorPowerSource277Vac = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorPowerSource277Vac
		End Get
	End Property
#End Region

#Region "ActuatorVaRating Property"
	''' <summary>
	''' Each rating has its own holder, so a part can carry an electrical rating, a pneumatic
	''' rating, or both.
	''' </summary>
	Private mvarActuatorVaRating As Qt.Dx.VeltaLiaDxDouble
	Public ReadOnly Property ActuatorVaRating() As Qt.Dx.VeltaLiaDxDouble
		Get
			If mvarActuatorVaRating Is Nothing Then mvarActuatorVaRating = New Qt.Dx.VeltaLiaDxDouble
			Return mvarActuatorVaRating
		End Get
	End Property
#End Region

#Region "ActuatorAirConsumption Property"
	Private mvarActuatorAirConsumption As Qt.Dx.VeltaLiaDxDouble
	Public ReadOnly Property ActuatorAirConsumption() As Qt.Dx.VeltaLiaDxDouble
		Get
			If mvarActuatorAirConsumption Is Nothing Then mvarActuatorAirConsumption = New Qt.Dx.VeltaLiaDxDouble
			Return mvarActuatorAirConsumption
		End Get
	End Property
#End Region

#Region "ActuatorNemaRating Property"
	Private mvarActuatorNemaRating As Qt.Dx.VeltaLiaDxInteger
	Public ReadOnly Property ActuatorNemaRating() As Qt.Dx.VeltaLiaDxInteger
		Get
			If mvarActuatorNemaRating Is Nothing Then mvarActuatorNemaRating = New Qt.Dx.VeltaLiaDxInteger
			Return mvarActuatorNemaRating
		End Get
	End Property
#End Region

#Region "ActuatorAcFreq50 Property"
	''' <summary>
	''' Boolean holders for the two mains frequencies. They are kept apart from each other and from
	''' the supply flags.
	''' </summary>
	Private mvarActuatorAcFreq50 As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorAcFreq50() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorAcFreq50 Is Nothing Then mvarActuatorAcFreq50 = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorAcFreq50
		End Get
	End Property
#End Region

#Region "ActuatorAcFreq60 Property"
	Private mvarActuatorAcFreq60 As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property ActuatorAcFreq60() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarActuatorAcFreq60 Is Nothing Then mvarActuatorAcFreq60 = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarActuatorAcFreq60
		End Get
	End Property
#End Region

#Region "ActuatorTorqueInLb Property"
	''' <summary>
	''' Double holder. The in/Lb text is only part of the label.
	''' </summary>
	Private mvarActuatorTorqueInLb As Qt.Dx.VeltaLiaDxDouble
	Public ReadOnly Property ActuatorTorqueInLb() As Qt.Dx.VeltaLiaDxDouble
		Get
			If mvarActuatorTorqueInLb Is Nothing Then mvarActuatorTorqueInLb = New Qt.Dx.VeltaLiaDxDouble
			Return mvarActuatorTorqueInLb
		End Get
	End Property
#End Region

#Region "ActuatorImageFileName Property"
	''' <summary>
	''' String holder that stores only the name of the image file.
	''' </summary>
	Private mvarActuatorImageFileName As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property ActuatorImageFileName() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarActuatorImageFileName Is Nothing Then mvarActuatorImageFileName = New Qt.Dx.VeltaLiaDxString
			Return mvarActuatorImageFileName
		End Get
	End Property
#End Region

#Region "HasSection1 Property"
	''' <summary>
	''' HasSection1 to HasSection6 are six booleans handled the same way. No code in this class ties
	''' a section flag to the C, S or V fields with the same number.
	''' </summary>
	Private mvarHasSection1 As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property HasSection1() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarHasSection1 Is Nothing Then mvarHasSection1 = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarHasSection1
		End Get
	End Property
#End Region

#Region "HasSection2 Property"
	Private mvarHasSection2 As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property HasSection2() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarHasSection2 Is Nothing Then mvarHasSection2 = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarHasSection2
		End Get
	End Property
#End Region

#Region "HasSection3 Property"
	Private mvarHasSection3 As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property HasSection3() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarHasSection3 Is Nothing Then mvarHasSection3 = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarHasSection3
		End Get
	End Property
#End Region

#Region "HasSection4 Property"
	Private mvarHasSection4 As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property HasSection4() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarHasSection4 Is Nothing Then mvarHasSection4 = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarHasSection4
		End Get
	End Property
#End Region

#Region "HasSection5 Property"
	Private mvarHasSection5 As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property HasSection5() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarHasSection5 Is Nothing Then mvarHasSection5 = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarHasSection5
		End Get
	End Property
#End Region

#Region "HasSection6 Property"
	Private mvarHasSection6 As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property HasSection6() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarHasSection6 Is Nothing Then mvarHasSection6 = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarHasSection6
		End Get
	End Property
#End Region

#Region "C1 Property"
	''' <summary>
	''' C1 and C1Text are both string holders, so this class puts no numeric limit on the value
	''' field.
	''' </summary>
	Private mvarC1 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C1() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC1 Is Nothing Then mvarC1 = New Qt.Dx.VeltaLiaDxString
			Return mvarC1
		End Get
	End Property
#End Region

#Region "C1Text Property"
	Private mvarC1Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C1Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC1Text Is Nothing Then mvarC1Text = New Qt.Dx.VeltaLiaDxString
			Return mvarC1Text
		End Get
	End Property
#End Region

#Region "C2 Property"
	Private mvarC2 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C2() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC2 Is Nothing Then mvarC2 = New Qt.Dx.VeltaLiaDxString
			Return mvarC2
		End Get
	End Property
#End Region

#Region "C2Text Property"
	Private mvarC2Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C2Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC2Text Is Nothing Then mvarC2Text = New Qt.Dx.VeltaLiaDxString
			Return mvarC2Text
		End Get
	End Property
#End Region

#Region "C3 Property"
	Private mvarC3 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C3() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC3 Is Nothing Then mvarC3 = New Qt.Dx.VeltaLiaDxString
			Return mvarC3
		End Get
	End Property
#End Region

#Region "C3Text Property"
	Private mvarC3Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C3Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC3Text Is Nothing Then mvarC3Text = New Qt.Dx.VeltaLiaDxString
			Return mvarC3Text
		End Get
	End Property
#End Region

#Region "C3Ground Property"
	''' <summary>
	''' Boolean holder. Only C3 and C7 have a ground field.
	''' </summary>
	Private mvarC3Ground As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property C3Ground() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarC3Ground Is Nothing Then mvarC3Ground = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarC3Ground
		End Get
	End Property
#End Region

#Region "C4 Property"
	Private mvarC4 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C4() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC4 Is Nothing Then mvarC4 = New Qt.Dx.VeltaLiaDxString
			Return mvarC4
		End Get
	End Property
#End Region

#Region "C4Text Property"
	Private mvarC4Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C4Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC4Text Is Nothing Then mvarC4Text = New Qt.Dx.VeltaLiaDxString
			Return mvarC4Text
		End Get
	End Property
#End Region

#Region "C5 Property"
	Private mvarC5 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C5() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC5 Is Nothing Then mvarC5 = New Qt.Dx.VeltaLiaDxString
			Return mvarC5
		End Get
	End Property
#End Region

#Region "C5Text Property"
	Private mvarC5Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C5Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC5Text Is Nothing Then mvarC5Text = New Qt.Dx.VeltaLiaDxString
			Return mvarC5Text
		End Get
	End Property
#End Region

#Region "C6 Property"
	Private mvarC6 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C6() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC6 Is Nothing Then mvarC6 = New Qt.Dx.VeltaLiaDxString
			Return mvarC6
		End Get
	End Property
#End Region

#Region "C6Text Property"
	Private mvarC6Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C6Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC6Text Is Nothing Then mvarC6Text = New Qt.Dx.VeltaLiaDxString
			Return mvarC6Text
		End Get
	End Property
#End Region

#Region "C7 Property"
	Private mvarC7 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C7() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC7 Is Nothing Then mvarC7 = New Qt.Dx.VeltaLiaDxString
			Return mvarC7
		End Get
	End Property
#End Region

#Region "C7Text Property"
	Private mvarC7Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property C7Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarC7Text Is Nothing Then mvarC7Text = New Qt.Dx.VeltaLiaDxString
			Return mvarC7Text
		End Get
	End Property
#End Region

#Region "C7Ground Property"
	''' <summary>
	''' Second and last ground boolean, paired with the C7 fields.
	''' </summary>
	Private mvarC7Ground As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property C7Ground() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarC7Ground Is Nothing Then mvarC7Ground = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarC7Ground
		End Get
	End Property
#End Region

#Region "R1Show Property"
	''' <summary>
	''' Boolean show field paired with the string holder R1Text.
	''' </summary>
	Private mvarR1Show As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property R1Show() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarR1Show Is Nothing Then mvarR1Show = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarR1Show
		End Get
	End Property
#End Region

#Region "R1Text Property"
	Private mvarR1Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property R1Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarR1Text Is Nothing Then mvarR1Text = New Qt.Dx.VeltaLiaDxString
			Return mvarR1Text
		End Get
	End Property
#End Region

#Region "R2Show Property"
	''' <summary>
	''' Boolean show field paired with the string holder R2Text.
	''' </summary>
	Private mvarR2Show As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property R2Show() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarR2Show Is Nothing Then mvarR2Show = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarR2Show
		End Get
	End Property
#End Region

#Region "R2Text Property"
	Private mvarR2Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property R2Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarR2Text Is Nothing Then mvarR2Text = New Qt.Dx.VeltaLiaDxString
			Return mvarR2Text
		End Get
	End Property
#End Region

#Region "S1Text Property"
	''' <summary>
	''' S1Text is declared before S1, matching the registration order.
	''' </summary>
	Private mvarS1Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property S1Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarS1Text Is Nothing Then mvarS1Text = New Qt.Dx.VeltaLiaDxString
			Return mvarS1Text
		End Get
	End Property
#End Region

#Region "S1 Property"
	Private mvarS1 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property S1() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarS1 Is Nothing Then mvarS1 = New Qt.Dx.VeltaLiaDxString
			Return mvarS1
		End Get
	End Property
#End Region

#Region "S1NoShow Property"
	''' <summary>
	''' Boolean NoShow field paired with S1. Each S number from 1 to 6 has one.
	''' </summary>
	Private mvarS1NoShow As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property S1NoShow() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarS1NoShow Is Nothing Then mvarS1NoShow = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarS1NoShow
		End Get
	End Property
#End Region

#Region "S2 Property"
	Private mvarS2 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property S2() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarS2 Is Nothing Then mvarS2 = New Qt.Dx.VeltaLiaDxString
			Return mvarS2
		End Get
	End Property
#End Region

#Region "S2NoShow Property"
	Private mvarS2NoShow As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property S2NoShow() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarS2NoShow Is Nothing Then mvarS2NoShow = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarS2NoShow
		End Get
	End Property
#End Region

#Region "S3 Property"
	Private mvarS3 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property S3() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarS3 Is Nothing Then mvarS3 = New Qt.Dx.VeltaLiaDxString
			Return mvarS3
		End Get
	End Property
#End Region

#Region "S3NoShow Property"
	Private mvarS3NoShow As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property S3NoShow() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarS3NoShow Is Nothing Then mvarS3NoShow = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarS3NoShow
		End Get
	End Property
#End Region

#Region "S4Text Property"
	''' <summary>
	''' S4Text is the only other S text field, and it comes before S4 just as S1Text comes before
	''' S1.
	''' </summary>
	Private mvarS4Text As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property S4Text() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarS4Text Is Nothing Then mvarS4Text = New Qt.Dx.VeltaLiaDxString
			Return mvarS4Text
		End Get
	End Property
#End Region

#Region "S4 Property"
	Private mvarS4 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property S4() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarS4 Is Nothing Then mvarS4 = New Qt.Dx.VeltaLiaDxString
			Return mvarS4
		End Get
	End Property
#End Region

#Region "S4NoShow Property"
	Private mvarS4NoShow As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property S4NoShow() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarS4NoShow Is Nothing Then mvarS4NoShow = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarS4NoShow
		End Get
	End Property
#End Region

#Region "S5 Property"
	Private mvarS5 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property S5() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarS5 Is Nothing Then mvarS5 = New Qt.Dx.VeltaLiaDxString
			Return mvarS5
		End Get
	End Property
#End Region

#Region "S5NoShow Property"
	Private mvarS5NoShow As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property S5NoShow() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarS5NoShow Is Nothing Then mvarS5NoShow = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarS5NoShow
		End Get
	End Property
#End Region

#Region "S6 Property"
	Private mvarS6 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property S6() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarS6 Is Nothing Then mvarS6 = New Qt.Dx.VeltaLiaDxString
			Return mvarS6
		End Get
	End Property
#End Region

#Region "S6NoShow Property"
	Private mvarS6NoShow As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property S6NoShow() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarS6NoShow Is Nothing Then mvarS6NoShow = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarS6NoShow
		End Get
	End Property
#End Region

#Region "SConnect Property"
	''' <summary>
	''' Boolean holder with no number, placed between the S and V groups.
	''' </summary>
	Private mvarSConnect As Qt.Dx.VeltaLiaDxBoolean
	Public ReadOnly Property SConnect() As Qt.Dx.VeltaLiaDxBoolean
		Get
			If mvarSConnect Is Nothing Then mvarSConnect = New Qt.Dx.VeltaLiaDxBoolean
			Return mvarSConnect
		End Get
	End Property
#End Region

#Region "V1 Property"
	''' <summary>
	''' V1 through V6 are string holders with no paired text or flag fields.
	''' </summary>
	Private mvarV1 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property V1() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarV1 Is Nothing Then mvarV1 = New Qt.Dx.VeltaLiaDxString
			Return mvarV1
		End Get
	End Property
#End Region

#Region "V2 Property"
	Private mvarV2 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property V2() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarV2 Is Nothing Then mvarV2 = New Qt.Dx.VeltaLiaDxString
			Return mvarV2
		End Get
	End Property
#End Region

#Region "V3 Property"
	Private mvarV3 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property V3() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarV3 Is Nothing Then mvarV3 = New Qt.Dx.VeltaLiaDxString
			Return mvarV3
		End Get
	End Property
#End Region

#Region "V4 Property"
	Private mvarV4 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property V4() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarV4 Is Nothing Then mvarV4 = New Qt.Dx.VeltaLiaDxString
			Return mvarV4
		End Get
	End Property
#End Region

#Region "V5 Property"
	Private mvarV5 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property V5() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarV5 Is Nothing Then mvarV5 = New Qt.Dx.VeltaLiaDxString
			Return mvarV5
		End Get
	End Property
#End Region

#Region "V6 Property"
	Private mvarV6 As Qt.Dx.VeltaLiaDxString
	Public ReadOnly Property V6() As Qt.Dx.VeltaLiaDxString
		Get
			If mvarV6 Is Nothing Then mvarV6 = New Qt.Dx.VeltaLiaDxString
			Return mvarV6
		End Get
	End Property
#End Region

	''' <summary>
	''' Fixed caption for this table, returned as a literal each time.
	''' </summary>
	Public Overrides ReadOnly Property PzTableDisplayName() As String
		Get
			Return "Actuators"
		End Get
	End Property

	''' <summary>
	''' Fixed dotted class name returned to the framework. Any lookup by this name must use exactly
	''' this text.
	''' </summary>
	Public Overrides ReadOnly Property PzTableQlibClassName() As String
		Get
			Return "Database.Part.Actuator"
		End Get
	End Property

	''' <summary>
	''' Fixed storage table name. None of the 88 definition names above are built from it, so
	''' changing it does not rename them.
	''' </summary>
	Public Overrides ReadOnly Property PzDatabaseTableName() As String
		Get
			Return "Pz_Parts_Actuators"
		End Get
	End Property

End Class
