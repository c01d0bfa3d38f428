' Asks for a new project name and two copy options, then creates a local copy of the project given
' to Initialize and saves it to its local folder. Initialize must be called first, since it stores
' the source project and proposes the name Copy of followed by the source's name. The Duplicate
' click fills a New Project form, which is never shown, with the source's type and details. It
' wraps that form in create properties and hands everything to the duplication call. The resulting
' project is left in NewProject when the dialog closes with OK.
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Projects

''' <summary>
''' Duplicates a project as a new local project: the new name, and whether the files and their server ids come along.
''' The copy is made by VeltaLiaProject.DuplicateServerProjectAsNewLocalProject and saved in its own folder.
''' </summary>
Public Class VeltaLiaFormDuplicateProject
    Inherits VeltaLiaFormStudioTool

    Private mvarSourceProject As VeltaLiaProject

    Friend WithEvents txtProjectName As New TextBox
    Friend WithEvents chkCopyFiles As New CheckBox
    Friend WithEvents chkKeepIds As New CheckBox
    Friend WithEvents btnDuplicate As New Button

    Public Property RefreshLocal As Boolean = True
    ''' <summary>
    ''' Set by the Duplicate click; it is the saved copy when the dialog returns OK.
    ''' </summary>
    Public Property NewProject As VeltaLiaProject

    Public Sub New()
        Me.Size = New Size(420, 200)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Dim lblName As New Label With {.Text = "New Project Name:", .AutoSize = True, .Location = New Point(12, 18)}
        txtProjectName.SetBounds(124, 15, 268, 20)
        chkCopyFiles.Text = "Copy the project's files"
        chkCopyFiles.Checked = True
        chkCopyFiles.SetBounds(124, 45, 268, 20)
        chkKeepIds.Text = "Keep the files' server ID numbers"
        chkKeepIds.SetBounds(124, 70, 268, 20)
        btnDuplicate.Text = "Duplicate"
        btnDuplicate.SetBounds(236, 125, 75, 23)
        ' The inherited close button serves as Cancel here.
        btnClose.Text = "Cancel"
        btnClose.SetBounds(317, 125, 75, 23)
        Me.Controls.AddRange(New Control() {lblName, txtProjectName, chkCopyFiles, chkKeepIds, btnDuplicate})
        Me.AcceptButton = btnDuplicate
    End Sub

    Public Overloads Function Initialize(qtProject As VeltaLiaProject) As String
        If qtProject Is Nothing Then Return "No project is selected."
        mvarSourceProject = qtProject
        Me.Text = "Duplicate Project - " & qtProject.ProjectName
        txtProjectName.Text = "Copy of " & qtProject.ProjectName
        Return String.Empty
    End Function

    Private Sub btnDuplicate_Click(sender As Object, e As EventArgs) Handles btnDuplicate.Click
        Dim strError As String = String.Empty
        ' A name of only spaces counts as empty; the trimmed name is what the copy gets.
        If txtProjectName.Text.Trim = String.Empty Then
            MessageBox.Show("Please Enter a Project Name")
            Exit Sub
        End If

        ' The new project gets the source's type and details through the New Project dialog's own fields.
        Dim frmNewProject As New VeltaLiaFormNewProject
        frmNewProject.Initialize(VeltaLiaGlobals.Current.IStudioForm.Images)
        frmNewProject.SelectedProjectType = mvarSourceProject.ProjectType
        frmNewProject.txtProjectName.Text = txtProjectName.Text.Trim
        frmNewProject.txtProjectManager.Text = mvarSourceProject.ProjectManager
        ' The primary field holds the customer name, job number or quote number by project type;
        ' other types leave it blank.
        Select Case mvarSourceProject.ProjectType
            Case VeltaLiaProjectType.CustomerSite
                frmNewProject.txtPrimaryField.Text = mvarSourceProject.CustomerName
            Case VeltaLiaProjectType.Job
                frmNewProject.txtPrimaryField.Text = mvarSourceProject.JobNumber
            Case VeltaLiaProjectType.Estimate
                frmNewProject.txtPrimaryField.Text = mvarSourceProject.QuoteNumber
        End Select
        Dim props As New VeltaLiaProject.VeltaLiaProjectCreateNewProjectProperties(frmNewProject, VeltaLiaProject.VeltaLiaProjectCreateNewLocalProjectAction.DuplicateAsNew)

        NewProject = VeltaLiaProject.DuplicateServerProjectAsNewLocalProject(mvarSourceProject, txtProjectName.Text.Trim, props, chkCopyFiles.Checked, chkKeepIds.Checked, strError)
        ' The save's result replaces strError only when a project was created, so either step's
        ' error reaches the message below.
        If NewProject IsNot Nothing Then strError = NewProject.SaveProjectToLocalFolder()
        If strError <> String.Empty Then
            UI.Application.VeltaLiaMessageBox.ShowError("Unable to duplicate the project: " & strError, "", False, "")
            ' On error the dialog stays open, so the name or options can be changed and tried
            ' again.
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
