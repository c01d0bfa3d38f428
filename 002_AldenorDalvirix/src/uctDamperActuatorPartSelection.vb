''' <summary>
''' Damper actuator part selector: lists the damper actuators and adds the selected one to the
''' damper actuator schedule.
''' </summary>
Public Class uctDamperActuatorPartSelection
    Inherits DalvirixPartSelector

    Friend WithEvents dgvDamperActuators As New DalvirixDataGridView
    Friend WithEvents btnAddToSchedule As New Button

    Public Overrides ReadOnly Property PartSelectionType() As DalvirixPartSelectionType
        Get
            Return DalvirixPartSelectionType.DamperActuator
        End Get
    End Property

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
        Me.Controls.Add(dgvDamperActuators)
        Me.Controls.Add(btnAddToSchedule)
        MyBase.Initialize(formValveSizer, scheduleManager)
        dgvDamperActuators.DataSource = ActuatorTable.LoadDamperActuators()
    End Sub

    Private Sub btnAddToSchedule_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddToSchedule.Click
        If dgvDamperActuators.SelectedRows.Count = 0 Then Exit Sub
        ScheduleManager.AddDamperActuatorToSchedule(DirectCast(dgvDamperActuators.SelectedRows(0).DataBoundItem, DataRowView).Row, New DamperActuatorParameters)
    End Sub
End Class
