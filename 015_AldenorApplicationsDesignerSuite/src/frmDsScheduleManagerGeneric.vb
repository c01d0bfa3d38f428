Public Class frmDsScheduleManagerGeneric
    Inherits frmDsScheduleManager

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' There is no part selector for generic schedules.
    ''' </summary>
    Public Overrides Function GetPartFindForm() As frmDsPartFind
        Return Nothing
    End Function

    Public Overrides Sub SetupToolsMenu()
        If DsGlobals.Project.IsProjectOpen Then AddToolsMenuItem("&Insert Project Properties", "InsertProjectProperties", "Insert Project Properties into Schedule", False)
        MyBase.SetupToolsMenu()
    End Sub

    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
    End Sub

    ''' <summary>
    ''' Like the valve schedule's, this window is shown once the schedule is open.
    ''' </summary>
    Private Sub frmDsScheduleManagerValves_InitializationComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.InitializationComplete
        HelpFileResourceName = "HelpSchedule.rtf"
        ShowScheduleManagerForm = True
    End Sub

    ''' <summary>
    ''' No valve selector command is handled here, and any other event name is ignored.
    ''' </summary>
    Public Overrides Sub OnScheduleMenuEvent(ByVal strEventName As String)
        Select Case strEventName
            Case "InsertProjectProperties"
                InsertProjectProperties()
            Case "ShowOptions"
                Me.Show()
                Me.Activate()
            Case "ShowHelp"
                ShowHelp()
        End Select
    End Sub
End Class
