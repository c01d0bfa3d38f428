''' <summary>
''' Damper actuator part selector: collects the damper's size (width x height, or diameter for a round
''' damper), blade type, air flow and the damper maker's torque rating, works out the area, face velocity and
''' required torque, lists the damper actuators whose torque meets it and adds the selected one to the damper
''' actuator schedule with these parameters.
''' </summary>
Public Class uctDamperActuatorPartSelection
    Inherits DalvirixPartSelector

    Friend WithEvents dgvDamperActuators As New DalvirixDataGridView
    Friend WithEvents btnAddToSchedule As New Button
    Friend WithEvents pnlParameters As New FlowLayoutPanel
    Friend WithEvents txtWidth As New TextBox
    Friend WithEvents txtHeight As New TextBox
    Friend WithEvents txtDiameter As New TextBox
    Friend WithEvents cbxBladeType As New ComboBox
    Friend WithEvents txtAirFlowCFM As New TextBox
    Friend WithEvents txtMfrTorqueRating As New TextBox
    Friend WithEvents lblResult As New Label

    ''' <summary>
    ''' Stays Nothing until Initialize loads the actuators. Parameters_Changed checks for that and
    ''' rewrites this view's RowFilter.
    ''' </summary>
    Private mvarActuatorsDataView As DataView

    Public Overrides ReadOnly Property PartSelectionType() As DalvirixPartSelectionType
        Get
            Return DalvirixPartSelectionType.DamperActuator
        End Get
    End Property

    ''' <summary>
    ''' The grid docked Fill is added before the Top panel and the Bottom button. WinForms docks
    ''' later-added controls first, so the grid fills whatever space those two leave.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal formValveSizer As frmValveSizer, ByVal scheduleManager As uctDalvirixSchedule)
        dgvDamperActuators.Name = "dgvDamperActuators"
        dgvDamperActuators.Dock = DockStyle.Fill
        dgvDamperActuators.ReadOnly = True
        dgvDamperActuators.AllowUserToAddRows = False
        dgvDamperActuators.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvDamperActuators.MultiSelect = False
        btnAddToSchedule.Name = "btnAddToSchedule"
        btnAddToSchedule.Text = "Add to Schedule"
        btnAddToSchedule.Dock = DockStyle.Bottom
        pnlParameters.Dock = DockStyle.Top
        pnlParameters.Height = 60
        cbxBladeType.DropDownStyle = ComboBoxStyle.DropDownList
        cbxBladeType.Items.AddRange(New Object() {"Parallel", "Opposed", "Round"})
        ' The Handles clause is already wired at this point, so this raises Parameters_Changed.
        ' That handler exits because no actuator view has been loaded yet.
        cbxBladeType.SelectedIndex = 0
        lblResult.AutoSize = True
        AddParameter("Width (in):", txtWidth, "txtWidth")
        AddParameter("Height (in):", txtHeight, "txtHeight")
        AddParameter("Diameter (in):", txtDiameter, "txtDiameter")
        AddParameter("Blade type:", cbxBladeType, "cbxBladeType")
        AddParameter("Air flow (CFM):", txtAirFlowCFM, "txtAirFlowCFM")
        AddParameter("Torque rating (in-lb/sq ft):", txtMfrTorqueRating, "txtMfrTorqueRating")
        pnlParameters.Controls.Add(lblResult)
        Me.Controls.Add(dgvDamperActuators)
        Me.Controls.Add(pnlParameters)
        Me.Controls.Add(btnAddToSchedule)
        MyBase.Initialize(formValveSizer, scheduleManager)
        ValveSizer.FormatDataGridView(dgvDamperActuators)
        ' Each pair gives the column name, also used as DataPropertyName so it binds to that
        ' DataView field, and then the header text.
        For Each astrColumn As String() In New String()() {New String() {"MfgPartNumber", "Part Number"}, New String() {"ActuatorDescription", "Description"},
                                                           New String() {"ActuatorTorque", "Torque"}, New String() {"ActuatorSignalRangeText", "Control"},
                                                           New String() {"ActuatorRunningTimeText", "Running Time"}, New String() {"ActuatorDatasheet", "Datasheet"},
                                                           New String() {"ActuatorPrice", "List Price"}}
            dgvDamperActuators.Columns.Add(New DataGridViewTextBoxColumn With {.Name = astrColumn(0), .DataPropertyName = astrColumn(0), .HeaderText = astrColumn(1)})
        Next
        ' No RowFilter is set here, so the grid lists every actuator until the first input
        ' changes.
        mvarActuatorsDataView = ActuatorTable.LoadDamperActuators()
        dgvDamperActuators.DataSource = mvarActuatorsDataView
    End Sub

    ''' <summary>
    ''' The label's top margin of 6 lines its text up with the 70-wide input that follows it in the
    ''' flow panel.
    ''' </summary>
    Private Sub AddParameter(ByVal strLabel As String, ByVal ctl As Control, ByVal strName As String)
        ctl.Name = strName
        ctl.Width = 70
        pnlParameters.Controls.Add(New Label With {.Text = strLabel, .AutoSize = True, .Margin = New Padding(3, 6, 0, 0)})
        pnlParameters.Controls.Add(ctl)
    End Sub

    ''' <summary>
    ''' The damper's parameters from the inputs: area in sq ft from width x height (or the diameter of a round
    ''' damper) in inches, face velocity = CFM / area, required torque = area x the maker's rating.
    ''' </summary>
    Public ReadOnly Property Parameters() As DamperActuatorParameters
        Get
            Dim params As New DamperActuatorParameters
            params.DamperWidth = Types.SwDouble.Parse(txtWidth.Text)
            params.DamperHeight = Types.SwDouble.Parse(txtHeight.Text)
            params.DamperDiameter = Types.SwDouble.Parse(txtDiameter.Text)
            params.DamperBladeType = Convert.ToString(cbxBladeType.SelectedItem)
            If params.DamperBladeType = "Round" Then
                ' A round damper uses only the diameter; width and height are ignored. For
                ' example, 12 in gives pi x 36 / 144 = 0.785, rounded to 0.79 sq ft.
                params.DamperArea = Math.Round(Math.PI * (params.DamperDiameter / 2) ^ 2 / 144, 2)
            Else
                ' For example, 24 x 12 in gives 288 / 144 = 2.00 sq ft.
                params.DamperArea = Math.Round(params.DamperWidth * params.DamperHeight / 144, 2)
            End If
            params.AirFlowCFM = Types.SwDouble.Parse(txtAirFlowCFM.Text)
            ' When the area is 0, for example with blank inputs, the division is skipped and
            ' AirFlowFPM keeps the new object's initial value. With 1000 CFM over 2.00 sq ft it is
            ' 500.
            If params.DamperArea > 0 Then params.AirFlowFPM = Math.Round(params.AirFlowCFM / params.DamperArea, 0)
            params.ManufacturersTorqueRating = Types.SwDouble.Parse(txtMfrTorqueRating.Text)
            ' Uses the already rounded area, so 2.00 sq ft at a rating of 5 gives 10.0 in-lb.
            params.CalculatedRequiredTorque = Math.Round(params.DamperArea * params.ManufacturersTorqueRating, 1)
            Return params
        End Get
    End Property

    ' Lists only the actuators whose torque ("35 in-lb") meets the required torque.
    Private Sub Parameters_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles txtWidth.TextChanged, txtHeight.TextChanged, txtDiameter.TextChanged, cbxBladeType.SelectedIndexChanged, txtAirFlowCFM.TextChanged, txtMfrTorqueRating.TextChanged
        If mvarActuatorsDataView Is Nothing Then Exit Sub
        Dim params As DamperActuatorParameters = Me.Parameters
        lblResult.Text = String.Format("Area {0} sq ft, {1} FPM, torque {2} in-lb", params.DamperArea, params.AirFlowFPM, params.CalculatedRequiredTorque)
        Dim listKeep As New List(Of String)
        For Each drv As DataRowView In mvarActuatorsDataView.Table.DefaultView
            ' Val turns "35 in-lb" into 35, and a torque text with no leading number counts as 0.
            ' Single quotes in part numbers are doubled so each one stays a valid RowFilter string
            ' literal.
            If Val(Convert.ToString(drv("ActuatorTorque"))) >= params.CalculatedRequiredTorque Then listKeep.Add("'" & Convert.ToString(drv("MfgPartNumber")).Replace("'", "''") & "'")
        Next
        ' The torque comparison happens in code, and its result is passed to the filter as a list
        ' of part numbers. When no part qualifies, "1 = 0" is used, which no row satisfies.
        mvarActuatorsDataView.RowFilter = If(listKeep.Count = 0, "1 = 0", "MfgPartNumber IN (" & String.Join(",", listKeep) & ")")
    End Sub

    Private Sub btnAddToSchedule_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddToSchedule.Click
        ' With MultiSelect off there is at most one selected row, and nothing is added without
        ' one.
        If dgvDamperActuators.SelectedRows.Count = 0 Then Exit Sub
        ' The parameters are recomputed from the current inputs at the moment of adding, and the
        ' grid row's underlying DataRow is passed along with them.
        ScheduleManager.AddDamperActuatorToSchedule(DirectCast(dgvDamperActuators.SelectedRows(0).DataBoundItem, DataRowView).Row, Me.Parameters)
    End Sub
End Class
