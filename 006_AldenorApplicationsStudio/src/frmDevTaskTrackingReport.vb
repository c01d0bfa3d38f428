''' <summary>
''' The tasks of all projects (VeltaLiaTasks on the company server) with their project and the user
''' each is assigned to; open tasks only unless completed ones are asked for.
''' </summary>
Public Class frmDevTaskTrackingReport
    Inherits frmDeveloperTestForm

    Private WithEvents chkShowCompleted As New CheckBox
    Private WithEvents btnRefresh As New Button
    Private WithEvents lblCount As New Label
    Private WithEvents dgvTasks As New DataGridView

    Public Sub New()
        MyBase.New("Task Tracking Report")
        chkShowCompleted.Text = "Show completed tasks"
        chkShowCompleted.SetBounds(12, 12, 180, 20)
        btnRefresh.Text = "Refresh"
        btnRefresh.SetBounds(200, 10, 75, 23)
        lblCount.SetBounds(290, 14, 320, 16)
        dgvTasks.SetBounds(12, 40, 600, 390)
        dgvTasks.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgvTasks.ReadOnly = True
        dgvTasks.AllowUserToAddRows = False
        Me.Controls.AddRange(New Control() {chkShowCompleted, btnRefresh, lblCount, dgvTasks})
    End Sub

    ''' <summary>
    ''' The DataTable from the last successful load, or Nothing before any load or when the grid
    ''' holds something else.
    ''' </summary>
    Public ReadOnly Property Tasks As DataTable
        Get
            Return TryCast(dgvTasks.DataSource, DataTable)
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides the base class's parameterless Initialize, so a call through a
    ''' frmDeveloperTestForm reference runs the empty base version instead.
    ''' </summary>
    Public Shadows Function Initialize() As String
        Dim strError As String = String.Empty
        ' The last argument fills the single ? placeholder: 1 makes the OR true for every row, and
        ' 0 keeps only rows with IsComplete = 0. A user row joins only when AssignedTo holds the
        ' '_~UserId:' prefix followed by that user's id.
        Dim dt As DataTable = Aldenor.Qt.VeltaLiaStudioSql.ExecuteDataTable(Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection(),
            "SELECT p.ProjectName, t.Description, t.Status, t.Priority, t.DueDate, t.IsComplete, t.CompletionDate, " &
            "COALESCE(CONCAT(u.FirstName, ' ', u.LastName), t.AssignedTo) AS AssignedTo, t.CreatedBy, t.CreationDate, t.TaskId " &
            "FROM VeltaLiaTasks t LEFT JOIN VeltaLiaProjects p ON t.ProjectId = p.ProjectId " &
            "LEFT JOIN VeltaLiaUsers u ON t.AssignedTo = CONCAT('_~UserId:', u.UserId) " &
            "WHERE t.IsTask = 1 AND (t.IsComplete = 0 OR ? = 1) ORDER BY t.DueDate, p.ProjectName",
            strError, If(chkShowCompleted.Checked, 1, 0))
        ' Nothing signals failure; the grid keeps its previous rows and the label shows the error.
        If dt Is Nothing Then
            lblCount.Text = strError
            Return strError
        End If
        dgvTasks.DataSource = dt
        lblCount.Text = dt.Rows.Count.ToString & " tasks"
        Return strError
    End Function

    ''' <summary>
    ''' This also handles CheckedChanged, so toggling the box reloads the list at once.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click, chkShowCompleted.CheckedChanged
        Initialize()
    End Sub
End Class
