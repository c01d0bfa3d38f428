' Shows a project's saved backup archives in a modal dialog. A local-project menu click passes the
' selected project to mnuViewPreviousProjectVersions. That method checks Project1.zip to
' Project5.zip in the project folder, lists the ones that exist with their last-write times, and
' passes a double-clicked file's path to Process.Start.
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Projects

Partial Public Class frmOpenProjectList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While this is Nothing, CreateNewEstimateTemplateName returns an empty string instead of
    ''' throwing.
    ''' </summary>
    Private mvarNewProjectForm As Aldenor.Qt.Projects.VeltaLiaFormNewProject

    ''' <summary>The template the last New Project dialog started the new project from; empty when none.</summary>
    Private ReadOnly Property CreateNewEstimateTemplateName As String
        Get
            Return If(mvarNewProjectForm Is Nothing, String.Empty, mvarNewProjectForm.TemplateName)
        End Get
    End Property

    Private Sub mnuLocalProjectContextVerMgmt_Click(sender As Object, e As EventArgs)
        mnuViewPreviousProjectVersions(SelectedLocalProject)
    End Sub

    ''' <summary>Lists the saved backups of the project file (Project1.zip, the newest, to Project5.zip); double-click opens one.</summary>
    Private Sub mnuViewPreviousProjectVersions(qtProject As VeltaLiaProject)
        If qtProject Is Nothing Then Exit Sub
        Dim strFolder As String = qtProject.GetProjectFolderName(True)
        Dim lv As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
        lv.Columns.Add("Backup", 200)
        lv.Columns.Add("Saved", 200)
        For intI As Integer = 1 To 5
            ' The folder name is concatenated directly, so it must already end in a separator, as
            ' in "C:\P\" giving "C:\P\Project3.zip".
            Dim strFile As String = strFolder & "Project" & intI & ".zip"
            ' Missing numbers are skipped, so the list can have gaps or be empty. An empty list
            ' still opens the dialog.
            If Not SwFile.FileExists(strFile) Then Continue For
            Dim lvi As New ListViewItem(System.IO.Path.GetFileName(strFile))
            lvi.SubItems.Add(System.IO.File.GetLastWriteTime(strFile).ToString)
            ' The Tag keeps the full path, because the item text holds only the file name.
            lvi.Tag = strFile
            lv.Items.Add(lvi)
        Next
        AddHandler lv.DoubleClick, Sub()
                                       If lv.SelectedItems.Count > 0 Then Process.Start(CStr(lv.SelectedItems(0).Tag))
                                   End Sub
        Dim frm As New Form With {.Text = "Previous Versions - " & qtProject.ProjectName, .Size = New Size(440, 240), .StartPosition = FormStartPosition.CenterParent, .Icon = Me.Icon}
        frm.Controls.Add(lv)
        frm.ShowDialog(Me)
    End Sub

End Class
