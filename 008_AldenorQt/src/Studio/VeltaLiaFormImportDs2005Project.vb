' Builds a new local Designer Suite project from a folder on disk through a small dialog. Browse
' fills the folder box, and every change of that box overwrites the project name with the folder's
' last path segment. Import checks the folder, then creates the project folder and the default
' graph. It copies the top-level files onto the root node and each subfolder's files onto a new
' Folder node, then saves the project. Only when no step failed does it set Project and close with
' OK.
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Graph

''' <summary>
''' Imports a Designer Suite 2005 project folder into a new local project of the Designer Suite type: the folder's
''' project file (.ds2) and its other files go to the project's root node, and each subfolder (the drawings) becomes a
''' Folder node that holds that subfolder's files.
''' </summary>
Public Class VeltaLiaFormImportDs2005Project
    Inherits VeltaLiaFormStudioTool

    Friend WithEvents txtFolder As New TextBox
    Friend WithEvents btnBrowse As New Button
    Friend WithEvents txtProjectName As New TextBox
    Friend WithEvents btnImport As New Button

    Public Property Project As VeltaLiaProject

    Public Sub New()
        Me.Text = "Import Designer Suite 2005 Project"
        Me.Size = New Size(520, 170)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Dim lblFolder As New Label With {.Text = "Project Folder:", .AutoSize = True, .Location = New Point(12, 18)}
        Dim lblName As New Label With {.Text = "New Project Name:", .AutoSize = True, .Location = New Point(12, 48)}
        txtFolder.SetBounds(124, 15, 290, 20)
        btnBrowse.Text = "Browse..."
        btnBrowse.SetBounds(420, 13, 75, 23)
        txtProjectName.SetBounds(124, 45, 290, 20)
        btnImport.Text = "Import"
        btnImport.SetBounds(339, 95, 75, 23)
        ' btnClose is not declared in this class, so it comes from the inherited form; here only
        ' its caption and position are set.
        btnClose.Text = "Cancel"
        btnClose.SetBounds(420, 95, 75, 23)
        Me.Controls.AddRange(New Control() {lblFolder, lblName, txtFolder, btnBrowse, txtProjectName, btnImport})
        Me.AcceptButton = btnImport
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using dlg As New FolderBrowserDialog
            dlg.SelectedPath = txtFolder.Text
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtFolder.Text = dlg.SelectedPath
        End Using
    End Sub

    ''' <summary>The project name follows the chosen folder's name.</summary>
    Private Sub txtFolder_TextChanged(sender As Object, e As EventArgs) Handles txtFolder.TextChanged
        ' Trailing slashes are removed first, because GetFileName of a path ending in a separator
        ' returns an empty string; e.g. "C:\Jobs\Plant A\" gives "Plant A". Any edit of the folder
        ' box, typed or browsed, replaces a name the user entered.
        txtProjectName.Text = System.IO.Path.GetFileName(txtFolder.Text.TrimEnd("\"c, "/"c))
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim strError As String = String.Empty
        Dim strFolder As String = txtFolder.Text.Trim
        ' The folder must exist and hold at least one .ds2 file at its top level; subfolders are
        ' not searched for it.
        If Not System.IO.Directory.Exists(strFolder) OrElse System.IO.Directory.GetFiles(strFolder, "*.ds2").Length = 0 Then
            strError = "There is no Designer Suite 2005 project file (.ds2) in '" & strFolder & "'."
        ElseIf txtProjectName.Text.Trim = String.Empty Then
            strError = "Please Enter a Project Name"
        Else
            Dim qtProject As New VeltaLiaProject
            qtProject.ProjectLocale = VeltaLiaProjectLocale.LocalOnly
            qtProject.ProjectName = txtProjectName.Text.Trim
            qtProject.ProjectType = VeltaLiaProjectType.DesignerSuite
            qtProject.FileManager.CreateLocalProjectFolder(qtProject.GetProjectFolderName(True), True)
            qtProject.ProjectGraph.CreateDefaultGraph(qtProject.ProjectName, qtProject.ProjectType)

            ' The root node comes from the default graph just built. Every top-level file of the
            ' folder, the .ds2 included, is added to it.
            Dim qtRoot As VeltaLiaGraphNode = qtProject.ProjectGraph.RootProject
            For Each strFile As String In System.IO.Directory.GetFiles(strFolder)
                ' Once one add fails, strError stays set and the remaining files are skipped,
                ' though the loop still walks them. The same guard in the subfolder loop and
                ' before the save carries that first error through to the end.
                If strError = String.Empty Then strError = qtRoot.FileManager.AddFileToNode(strFile, Nothing, True)
            Next
            For Each strSubFolder As String In System.IO.Directory.GetDirectories(strFolder)
                ' CreateGraphNode reports through strError. A Nothing node ends the subfolder
                ' loop, and the error it set prevents the save.
                Dim qtFolder As VeltaLiaGraphNode = qtProject.ProjectGraph.CreateGraphNode(Of VeltaLiaGraphNode)("Folder", strError)
                If qtFolder Is Nothing Then Exit For
                qtFolder.Name.Value = System.IO.Path.GetFileName(strSubFolder)
                qtRoot.AddChildNode(qtFolder)
                ' AllDirectories flattens nested folders, so files at any depth below a subfolder
                ' all land on that one Folder node.
                For Each strFile As String In System.IO.Directory.GetFiles(strSubFolder, "*", System.IO.SearchOption.AllDirectories)
                    If strError = String.Empty Then strError = qtFolder.FileManager.AddFileToNode(strFile, Nothing, True)
                Next
            Next
            If strError = String.Empty Then strError = qtProject.SaveProjectToLocalFolder()
            ' Project changes only after a successful save, so it is left unchanged on any
            ' failure.
            If strError = String.Empty Then Project = qtProject
        End If

        ' On error the dialog stays open, so the user can correct the folder or the name and
        ' import again.
        If strError <> String.Empty Then
            UI.Application.VeltaLiaMessageBox.ShowError("Unable to import the project: " & strError, "", False, "")
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
