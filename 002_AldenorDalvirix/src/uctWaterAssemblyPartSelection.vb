' A Windows Forms part selector for water and steam valve assemblies: it collects the medium,
' application, control mode, flow, pressures and Cv/Kvs, and reports the valve and actuator picked
' in its grids. When the control loads, LoadRegion builds the drop-downs and valve-type check
' boxes and then lays out and shows or hides controls for the AM or EU region. Initialize runs the
' base setup, formats the three grids and the input text boxes, reads the translated Water and
' Steam labels, and then calls LoadValves. LoadValves builds the ValveTable, sorts and filters it,
' fills the valve groups, and only then attaches the change handlers. Most other properties are
' computed on demand from the current combo box and grid selections, so their values track the
' user's input.
Imports Aldenor.Windows.Forms
Imports Aldenor.IO
Imports Aldenor.Dalvirix.Data
Imports Aldenor.Types

Partial Public Class uctWaterAssemblyPartSelection
    Inherits DalvirixPartSelector

    Friend WithEvents txtDiffPressure As System.Windows.Forms.TextBox
    Friend WithEvents txtFlow As System.Windows.Forms.TextBox
    Friend WithEvents lblDifferentialPressure As System.Windows.Forms.Label
    Friend WithEvents lblFlow As System.Windows.Forms.Label
    Friend WithEvents cbxApplication As System.Windows.Forms.ComboBox
    Friend WithEvents lblApplication As System.Windows.Forms.Label
    Friend WithEvents cbxControl As System.Windows.Forms.ComboBox
    Friend WithEvents lblControl As System.Windows.Forms.Label
    Friend WithEvents cbxMedium As System.Windows.Forms.ComboBox
    Friend WithEvents lblMedium As System.Windows.Forms.Label
    Friend WithEvents dgcActuatorPartNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcActuatorTorqueForce As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcControl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcProtection As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcDatasheet As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Translated display strings for the two media; SelectedMedium and ApplicationMode find and
    ''' set cbxMedium items by comparing against these, so both are assigned in Initialize before
    ''' LoadValves runs.
    ''' </summary>
    Private mvarWaterText As String
    Private mvarSteamText As String
    Private mvarIgnoreValveFilter As Integer
    Private mvarIgnoreValveGroup As Integer
    Private mvarIgnoreActuatorFilter As Integer
    Private mvarIgnoreEffectiveDpv As Integer
    Private mvarIgnoreCvInputChanges As Boolean
    Private mvarValveComboBoxes As New Dictionary(Of String, ComboBox)
    Private mvarActuatorComboBoxes As New Dictionary(Of String, ComboBox)
    Private mvarAutoSelectedComboBoxes As New List(Of String)
    ''' <summary>
    ''' Replaced by a new ValveTable on every LoadValves call; SelectedValveRow resolves part
    ''' numbers through whichever table is current.
    ''' </summary>
    Private mvarValves As ValveTable
    Private mvarValvesDataView As DataView
    Private mvarActuatorsDataView As DataView
    Private mvarWasPressureIndependent As Boolean
    Private mvarWasNotSteam As Boolean
    Private mvarCalculationsForm As frmCalculations
    ''' <summary>
    ''' Together with the butterfly flag, this count makes the IsButterflyValveTypeOnly properties
    ''' true only when exactly one valve type is selected and that type is butterfly.
    ''' </summary>
    Private mvarCountOfSelectedValveTypes As Integer
    Private mvarButterflyValveTypeSelected As Boolean
    Private mvarPiccvTypeSelected As Boolean
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string comparisons against it need no null
    ''' check.
    ''' </summary>
    Private mvarPreviouslySelectedActuator As String = String.Empty

#Region " Properties "
    Public Overrides ReadOnly Property PartSelectionType As DalvirixPartSelectionType
        Get
            Return DalvirixPartSelectionType.WaterAssembly
        End Get
    End Property

    ''' <summary>
    ''' Hidden serialization stops the Windows Forms designer from writing this run-time value into
    ''' generated InitializeComponent code; the same attribute is used on the other run-time
    ''' properties below.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property WaterText() As String
        Get
            Return mvarWaterText
        End Get
        Set(ByVal value As String)
            mvarWaterText = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SteamText() As String
        Get
            Return mvarSteamText
        End Get
        Set(ByVal value As String)
            mvarSteamText = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property IgnoreValveFilter() As Integer
        Get
            Return mvarIgnoreValveFilter
        End Get
        Set(ByVal value As Integer)
            mvarIgnoreValveFilter = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property IgnoreValveGroup() As Integer
        Get
            Return mvarIgnoreValveGroup
        End Get
        Set(ByVal value As Integer)
            mvarIgnoreValveGroup = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property IgnoreActuatorFilter() As Integer
        Get
            Return mvarIgnoreActuatorFilter
        End Get
        Set(ByVal value As Integer)
            mvarIgnoreActuatorFilter = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property IgnoreEffectiveDpv() As Integer
        Get
            Return mvarIgnoreEffectiveDpv
        End Get
        Set(ByVal value As Integer)
            mvarIgnoreEffectiveDpv = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property IgnoreCvInputChanges() As Boolean
        Get
            Return mvarIgnoreCvInputChanges
        End Get
        Set(ByVal value As Boolean)
            mvarIgnoreCvInputChanges = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ValveComboBoxes() As Dictionary(Of String, ComboBox)
        Get
            Return mvarValveComboBoxes
        End Get
        Set(ByVal value As Dictionary(Of String, ComboBox))
            mvarValveComboBoxes = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ActuatorComboBoxes() As Dictionary(Of String, ComboBox)
        Get
            Return mvarActuatorComboBoxes
        End Get
        Set(ByVal value As Dictionary(Of String, ComboBox))
            mvarActuatorComboBoxes = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property AutoSelectedComboBoxes() As List(Of String)
        Get
            Return mvarAutoSelectedComboBoxes
        End Get
        Set(ByVal value As List(Of String))
            mvarAutoSelectedComboBoxes = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Valves() As ValveTable
        Get
            Return mvarValves
        End Get
        Set(ByVal value As ValveTable)
            mvarValves = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ValveDataView() As DataView
        Get
            Return mvarValvesDataView
        End Get
        Set(ByVal value As DataView)
            mvarValvesDataView = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ActuatorsDataView() As DataView
        Get
            Return mvarActuatorsDataView
        End Get
        Set(ByVal value As DataView)
            mvarActuatorsDataView = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns Unknown when nothing is selected or when the item text matches neither
    ''' WaterText nor SteamText. The setter selects by the same strings, and any other value clears
    ''' the selection by setting the index to -1.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedMedium() As ValveMedium
        Get
            If (cbxMedium.SelectedIndex < 0) Then Return ValveMedium.Unknown
            Select Case cbxMedium.SelectedItem.ToString
                Case WaterText : Return ValveMedium.Water
                Case SteamText : Return ValveMedium.Steam
                Case Else : Return ValveMedium.Unknown
            End Select
        End Get
        Set(ByVal value As ValveMedium)
            Select Case value
                Case ValveMedium.Water
                    cbxMedium.SelectedItem = WaterText
                Case ValveMedium.Steam
                    cbxMedium.SelectedItem = SteamText
                Case Else
                    cbxMedium.SelectedIndex = -1
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Derived from two combo boxes: Water plus an application whose value is 2 becomes
    ''' PressureIndependent, and Steam ignores the application box. In the setter, Water and Steam
    ''' clear cbxApplication. PressureIndependent selects Water and the first LookUpValue with Value
    ''' 2, leaving the application unchanged if no such item exists; Unknown changes nothing.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ApplicationMode() As ValveApplicationMode
        Get
            Select Case Me.SelectedMedium
                Case ValveMedium.Water
                    If Me.IsPressureIndependent Then Return ValveApplicationMode.PressureIndependent
                    Return ValveApplicationMode.Water
                Case ValveMedium.Steam
                    Return ValveApplicationMode.Steam
                Case ValveMedium.Unknown
                    Return ValveApplicationMode.Unknown
            End Select
        End Get
        Set(ByVal value As ValveApplicationMode)
            Select Case value
                Case ValveApplicationMode.Water
                    cbxMedium.SelectedItem = WaterText
                    cbxApplication.SelectedIndex = -1
                Case ValveApplicationMode.Steam
                    cbxMedium.SelectedItem = SteamText
                    cbxApplication.SelectedIndex = -1
                Case ValveApplicationMode.PressureIndependent
                    cbxMedium.SelectedItem = WaterText
                    For Each item As LookUpValue In cbxApplication.Items
                        If item.Value = 2 Then
                            cbxApplication.SelectedItem = item
                            Exit For
                        End If
                    Next
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Maps the derived ApplicationMode one-to-one to a schedule table. For example, Water with
    ''' application value 2 gives the PressureIndependent table, and no medium selected gives
    ''' Unknown.
    ''' </summary>
    Public ReadOnly Property ScheduleTableName() As ScheduleTableName
        Get
            Select Case Me.ApplicationMode
                Case ValveApplicationMode.PressureIndependent
                    Return Global.Aldenor.Dalvirix.ScheduleTableName.PressureIndependent
                Case ValveApplicationMode.Steam
                    Return Global.Aldenor.Dalvirix.ScheduleTableName.Steam
                Case ValveApplicationMode.Water
                    Return Global.Aldenor.Dalvirix.ScheduleTableName.Water
                Case Else
                    Return Global.Aldenor.Dalvirix.ScheduleTableName.Unknown
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Decided by the bound SelectedValue rather than the display text: "1" is OnOff, "2" is
    ''' Modulating, and any other value or no selection gives Unknown.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedControl() As ActuatorControl
        Get
            If (cbxControl.SelectedIndex = -1) Then Return ActuatorControl.Unknown
            Select Case cbxControl.SelectedValue.ToString
                Case "1" : Return ActuatorControl.OnOff
                Case "2" : Return ActuatorControl.Modulating
                Case Else : Return ActuatorControl.Unknown
            End Select
        End Get
    End Property

    ''' <summary>
    ''' True only in the AM region when the single selected valve type is butterfly; the EU property
    ''' below is the same test for the EU region.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property IsButterflyValveTypeOnlyAm() As Boolean
        Get
            Return (DalvirixGlobals.Current.Region = DalvirixRegion.AM AndAlso mvarCountOfSelectedValveTypes = 1 AndAlso mvarButterflyValveTypeSelected)
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property IsButterflyValveTypeOnlyEu() As Boolean
        Get
            Return (DalvirixGlobals.Current.Region = DalvirixRegion.EU AndAlso mvarCountOfSelectedValveTypes = 1 AndAlso mvarButterflyValveTypeSelected)
        End Get
    End Property

    ''' <summary>
    ''' All four conditions must hold. For example, AM with only butterfly checked, Steam and
    ''' Modulating gives True, while switching control to OnOff, or the medium to Water, gives
    ''' False.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property UseCv60() As Boolean
        Get
            Return (Me.IsButterflyValveTypeOnlyAm AndAlso Me.ApplicationMode = ValveApplicationMode.Steam AndAlso DalvirixGlobals.Current.Region = DalvirixRegion.AM AndAlso Me.SelectedControl = ActuatorControl.Modulating)
        End Get
    End Property

    ''' <summary>
    ''' Uses the same application code 2 that the ApplicationMode setter searches for, compared as a
    ''' string against SelectedValue.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property IsPressureIndependent() As Boolean
        Get
            If (cbxApplication.SelectedIndex < 0) Then Return False
            Return cbxApplication.SelectedValue.ToString = 2.ToString
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property WasPressureIndependent() As Boolean
        Get
            Return mvarWasPressureIndependent
        End Get
        Set(ByVal value As Boolean)
            mvarWasPressureIndependent = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property WasNotSteam() As Boolean
        Get
            Return mvarWasNotSteam
        End Get
        Set(ByVal value As Boolean)
            mvarWasNotSteam = value
        End Set
    End Property

    ''' <summary>
    ''' Reads only the first selected cell, and dgvValves is set to cell selection in Initialize.
    ''' For example, "TW06-UVS [TW006-UVS-G25]" yields "TW006-UVS-G25", and a plain "ABC" yields
    ''' "ABC". A comma-separated text without brackets, the select placeholder, or an empty
    ''' selection all yield an empty string.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedValveMfgPartNumber() As String
        Get
            If (dgvValves.SelectedCells.Count = 0) Then Return String.Empty
            If (dgvValves.SelectedCells(0).Value Is Nothing) Then Return String.Empty

            Dim text As String = dgvValves.SelectedCells(0).Value.ToString
            'If a valve has been selected then either 1. the part number is in square brackets "XXXX [part #]", 2. the part number is by itself, or 3. the part number is between square brackets and another part number is after the comma
            If (text = DalvirixTable.SelectText) Then Return String.Empty

            ' An empty result is treated as meaning the text has no bracketed part number.
            Dim bracketPn As String = SwString.StrFindInsideDelimiters(text, "[", "]") 'Example: TW06-UVS [TW006-UVS-G25]
            If bracketPn = String.Empty AndAlso Not text.Contains(",") Then Return text
            If (bracketPn <> String.Empty) Then Return bracketPn

            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no part number can be parsed; otherwise the row comes from the current
    ''' ValveTable's GetValveRow lookup.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedValveRow() As DataRow
        Get
            Dim mfgPn As String = Me.SelectedValveMfgPartNumber
            If mfgPn = String.Empty Then Return Nothing
            Return Me.Valves.GetValveRow(mfgPn)
        End Get
    End Property

    ''' <summary>
    ''' Unlike the valve grid, the first selected actuator cell's text is returned as-is, with no
    ''' bracket or comma parsing.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedActuatorMfgPartNumber() As String
        Get
            If (dgvActuators.SelectedCells.Count = 0) Then Return String.Empty
            If (dgvActuators.SelectedCells(0).Value Is Nothing) Then Return String.Empty
            Return dgvActuators.SelectedCells(0).Value.ToString
        End Get
    End Property

    ''' <summary>
    ''' Uses whole selected rows rather than cells. DirectCast requires the grid to be bound to a
    ''' DataView, so that each bound item is a DataRowView, and it throws otherwise.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedActuatorRow() As DataRow
        Get
            If dgvActuators.SelectedRows.Count = 0 Then Return Nothing
            Return DirectCast(dgvActuators.SelectedRows(0).DataBoundItem, DataRowView).Row
        End Get
    End Property

    ''' <summary>
    ''' The getter returns empty when nothing is selected or when the selected item's value is "-1".
    ''' The setter checks every item without exiting early, so the last item whose display text
    ''' matches wins; if none matches, the current selection is kept.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property PipeSize() As String
        Get
            If (cbxPipeSize.SelectedIndex < 0) OrElse (cbxPipeSize.SelectedValue.ToString = "-1") Then Return String.Empty
            Return DirectCast(cbxPipeSize.SelectedItem, LookUpValue).DefaultDisplayText
        End Get
        Set(value As String)
            For Each item As LookUpValue In cbxPipeSize.Items
                If item.DefaultDisplayText = value Then cbxPipeSize.SelectedItem = item
            Next
        End Set
    End Property

    ''' <summary>
    ''' The getter passes the parsed text box value and the current ApplicationMode to ConvertFlow,
    ''' so the result depends on the medium. The setter writes the value into the text box as-is,
    ''' without that conversion.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Flow As Double
        Get
            Return DalvirixCalculations.ConvertFlow(Me.ParseTextBox(txtFlow), Me.ApplicationMode)
        End Get
        Set(ByVal value As Double)
            txtFlow.Text = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' The getter converts through ConvertPressureToBarIfEu. The setter, like OutletPressure's
    ''' setter below, writes the raw number into the text box.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DifferentialPressure As Double
        Get
            Return DalvirixCalculations.ConvertPressureToBarIfEu(Me.ParseTextBox(txtDiffPressure))
        End Get
        Set(ByVal value As Double)
            txtDiffPressure.Text = value.ToString
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property OutletPressure As Double
        Get
            Return DalvirixCalculations.ConvertPressureToBarIfEu(Me.ParseTextBox(txtOutletPressure))
        End Get
        Set(ByVal value As Double)
            txtOutletPressure.Text = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Unlike flow and pressure, the Cv/Kvs value is returned parsed but not converted.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CvKvs As Double
        Get
            Return Me.ParseTextBox(txtCv)
        End Get
        Set(ByVal value As Double)
            txtCv.Text = value.ToString
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CalculationsForm() As frmCalculations
        Get
            Return mvarCalculationsForm
        End Get
        Set(ByVal value As frmCalculations)
            mvarCalculationsForm = value
        End Set
    End Property

#End Region

#Region " Methods "

#Region " Form Events "
    Private Sub uctWaterValveSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Region settings from DalvirixGlobals are only available at run time, so the designer
        ' skips loading.
        If Me.DesignMode Then Return

        'Load the form based on what region is selected.
        Me.LoadRegion()

    End Sub

    ''' <summary>
    ''' The base Initialize runs first, then grid formatting and input wrappers, and LoadValves
    ''' comes last, after WaterText and SteamText are known.
    ''' </summary>
    Public Overrides Sub Initialize(formValveSizer As frmValveSizer, ByVal scheduleManager As uctDalvirixSchedule)
        MyBase.Initialize(formValveSizer, scheduleManager)

        btnUpdateSchedule.Enabled = False

        ValveSizer.FormatDataGridView(dgvValvesGroup)

        ValveSizer.FormatDataGridView(dgvValves)
        ' Cell selection makes SelectedCells(0) the single clicked cell that
        ' SelectedValveMfgPartNumber parses.
        dgvValves.SelectionMode = DataGridViewSelectionMode.CellSelect

        ValveSizer.FormatDataGridView(dgvActuators)
        dgvActuators.ScrollBars = ScrollBars.Both

        ' Blue, underlined text makes the datasheet column look like a link; setting the selection
        ' colour too keeps it blue when the row is selected.
        dgcDatasheet.DefaultCellStyle.ForeColor = System.Drawing.Color.Blue
        dgcDatasheet.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Blue
        dgcDatasheet.DefaultCellStyle.Font = New System.Drawing.Font(dgvActuators.DefaultCellStyle.Font, FontStyle.Underline)

        ' Each of the four numeric inputs gets a real-number validation wrapper, created with the
        ' same -1 argument.
        Dim w_txtFlow As New SwTextboxWrapper(Me.txtFlow, SwTextboxWrapper.SwTextboxValidationType.ValidateReal, -1)
        Dim w_txtDifferentialPressure As New SwTextboxWrapper(Me.txtDiffPressure, SwTextboxWrapper.SwTextboxValidationType.ValidateReal, -1)
        Dim w_txtOutletPressure As New SwTextboxWrapper(Me.txtOutletPressure, SwTextboxWrapper.SwTextboxValidationType.ValidateReal, -1)
        Dim w_txtCvKvs As New SwTextboxWrapper(Me.txtCv, SwTextboxWrapper.SwTextboxValidationType.ValidateReal, -1)

        Me.ValveSizer.AdjustControlPositioning(Me.btnUpdateSchedule, btnAddToSchedule)

        WaterText = DalvirixTextTranslations.GetText("ValveApplicationMode.Water", "")
        SteamText = DalvirixTextTranslations.GetText("ValveApplicationMode.Steam", "")

        Me.LoadValves()

    End Sub

    ''' <summary>
    ''' Drop-downs and valve-type check boxes are built, and the application mode configured, before
    ''' the region-specific layout moves or hides any of those controls.
    ''' </summary>
    Private Sub LoadRegion()
        Me.InitializeDropDowns()

        Me.InitializeValvePreselection()

        Me.ConfigureApplicationMode(False)

        Select Case DalvirixGlobals.Current.Region
            Case DalvirixRegion.AM
                ' Running time is shown only for EU, so in AM the protection label and NEMA combo
                ' take over its screen position.
                lblProtection.Location = lblRunningTime.Location
                cbxNemaRating.Location = cbxRunningTime.Location

                'Remove the TorqueForce column
                dgvActuators.Columns.Remove(dgcActuatorTorqueForce)
            Case DalvirixRegion.EU
                ' EU hides trim, limits and pipe size, so close-off is moved up into the freed
                ' space.
                lblCloseOff.Top = 76
                cbxCloseOff.Top = 73
                Me.ValveSizer.SetControlsVisible(New Control() {lblTrim, cbxTrim, lblLimits, cbxLimitsDiffPressure, lblPipeSize, cbxPipeSize}, False)

                'Need to make the Body Size and Body Rating boxes align with the Pattern and Connection boxes
                lblBodyRating.Location = New System.Drawing.Point(lblPattern.Location.X, lblBodyRating.Location.Y)
                lblBodyRating.Width = lblPattern.Width
                cbxBodyRating.Location = New System.Drawing.Point(cbxPattern.Location.X, cbxBodyRating.Location.Y)
                cbxBodyRating.Width = cbxPattern.Width

                lblBodySize.Location = New System.Drawing.Point(lblValveConnection.Location.X, lblBodySize.Location.Y)
                lblBodySize.Width = lblValveConnection.Width
                cbxBodySize.Location = New System.Drawing.Point(cbxConnection.Location.X, cbxBodySize.Location.Y)
                cbxBodySize.Width = cbxConnection.Width

                'Move Leakage Rate to the line of Limits
                lblLeakageRate.Location = New System.Drawing.Point(lblLeakageRate.Location.X, lblLimits.Location.Y)
                cbxLeakageRate.Location = New System.Drawing.Point(cbxLeakageRate.Location.X, cbxLimitsDiffPressure.Location.Y)

        End Select

        ' Unit captions come from the global region settings, so they change with the region
        ' rather than the medium.
        lblCvUnits.Text = DalvirixGlobals.Current.CvKvsUnitsText
        lblDiffPressureUnits.Text = DalvirixGlobals.Current.PressureUnitsText
        lblOutletPressureUnits.Text = DalvirixGlobals.Current.PressureUnitsText
        lblFlowUnits.Text = DalvirixGlobals.Current.FlowUnitsText

        ' Protection and NEMA rating are shown only in AM, while running time, leakage rate, the
        ' condition colour key and the valve PDF button are shown only in EU.
        Me.ValveSizer.SetControlsVisible(New Control() {lblProtection, cbxNemaRating}, DalvirixGlobals.Current.Region = DalvirixRegion.AM)
        Me.ValveSizer.SetControlsVisible(New Control() {lblRunningTime, cbxRunningTime, lblLeakageRate, cbxLeakageRate, _
                                         lblCondRecommendedKey, pnlCondRecommendedColor, btnViewValvePdf}, DalvirixGlobals.Current.Region = DalvirixRegion.EU)

        ' Any calculations form from a previous load is dropped whenever the region layout is
        ' rebuilt.
        CalculationsForm = Nothing
    End Sub

    ''' <summary>
    ''' On a ValveTable error the message is shown and the method stops. Valves then already holds
    ''' the new table, but no sorting, filtering, group loading or handler wiring has happened.
    ''' </summary>
    Private Sub LoadValves()
        Dim errorText As String = String.Empty

        ' Set before the grid is rebuilt and left set when this method returns.
        dgvValves.IgnoreSelectionChanged = True

        'In case the datagridview has already been populated, remove all columns.
        dgvValves.Columns.Clear()

        ' Any load failure is reported through errorText, which is checked right after
        ' construction.
        Valves = New ValveTable(errorText)

        If errorText <> String.Empty Then
            DalvirixMessageBox.ShowError(errorText)
            Exit Sub
        End If

        ' Sorts by valve group and then by ascending Cv rating within each group.
        Valves.SetSorting("ValveGroupKey ASC, ValveCvRating ASC")

        Me.FilterValves()

        'Initialize Valve Group DataGridView
        Me.LoadValveGroups()

        ' The handlers are attached after FilterValves and LoadValveGroups, so the initial
        ' filtering does not raise them. They are attached to the newly created table and its
        ' ValveDataView.
        AddHandler Valves.ValveApplicationDataViewChanged, AddressOf ValvesApplicationDataView_Changed
        AddHandler Valves.ValveDataView.ListChanged, AddressOf ValveDataView_Changed

    End Sub

    ''' <summary>
    ''' Rebuilds the check boxes from scratch each time, so repeated calls replace the existing ones
    ''' instead of adding more.
    ''' </summary>
    Public Sub InitializeValvePreselection()
        'Add all of the Valve types to the Valve Types group box.
        'Valve Types can be found in the LUT: ValveBodyStyle

        Me.grpValveTypes.Controls.Clear()

        Dim imagePath As String = IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\"
        Dim type As LookUpTable

        ' AM uses the AM image folder, and every other region uses the EU folder.
        If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
            imagePath &= "AM\"
        Else
            imagePath &= "EU\"
        End If

        ' The ValveBodyStyle lookup table is chosen for the current region, and each generated
        ' check box reports its changes to chk_Checked.
        type = LookUpTableDictionary.FindLookUpTable("ValveBodyStyle", DalvirixGlobals.Current.Region)
        Me.InitializePreselectionCategories(Me.grpValveTypes, imagePath, type, AddressOf chk_Checked)

    End Sub


#End Region

#End Region

End Class
