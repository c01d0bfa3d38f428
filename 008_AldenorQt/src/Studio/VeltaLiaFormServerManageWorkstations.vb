' Lists and edits the contents of the server folders named by DistributionFolders. Choosing a
' folder in the combo reloads the file list, Add copies chosen files into that folder and Remove
' deletes the selected ones, and each ends with a reload. FolderPath looks the selected name up
' again in a freshly built dictionary, so the combo items and the dictionary keys must be the same
' strings. Initialize must run first, since it fills the combo and selects the first folder.
Imports Aldenor.IO
Imports Aldenor.Qt.UI.Application

''' <summary>
''' The server's Distribution folders, which every workstation copies from at start (reports,
''' estimate models, custom templates, system library, stencils, Project Builder, Prometheus):
''' lists the files of one and adds or removes files.
''' </summary>
Public Class VeltaLiaFormServerManageWorkstations
    Inherits VeltaLiaFormStudioTool

#Region "Member Variables"
    Private WithEvents cmbFolder As New ComboBox
    Private WithEvents lvFiles As New ListView
    Private WithEvents btnAdd As New Button
    Private WithEvents btnRemove As New Button
    Private WithEvents lblPath As New Label
#End Region

    Public Sub New()
        Me.Text = "Libraries"
        Dim lblFolder As New Label With {.Text = "Library:"}
        lblFolder.SetBounds(12, 15, 60, 16)
        cmbFolder.DropDownStyle = ComboBoxStyle.DropDownList
        cmbFolder.SetBounds(75, 12, 250, 21)
        lblPath.SetBounds(335, 15, 280, 16)
        lblPath.AutoEllipsis = True
        lvFiles.View = View.Details
        lvFiles.FullRowSelect = True
        lvFiles.Columns.Add("File", 330)
        lvFiles.Columns.Add("Size", 80, HorizontalAlignment.Right)
        lvFiles.Columns.Add("Modified", 150)
        lvFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lvFiles.SetBounds(12, 40, 600, 357)
        btnAdd.Text = "Add Files..."
        btnAdd.SetBounds(12, 410, 90, 23)
        btnRemove.Text = "Remove"
        btnRemove.SetBounds(108, 410, 90, 23)
        btnAdd.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnRemove.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.Controls.AddRange(New Control() {lblFolder, cmbFolder, lblPath, lvFiles, btnAdd, btnRemove})
    End Sub

    ''' <summary>The Distribution folders by the name shown, with the server path of each.</summary>
    Public Shared Function DistributionFolders() As Dictionary(Of String, String)
        ' A new dictionary is built on each call from the current globals, asking for each path
        ' with True.
        Dim g As VeltaLiaGlobals = VeltaLiaGlobals.Current
        Return New Dictionary(Of String, String) From {
            {"Reports", g.ReportsServerPath(True)},
            {"Estimate Models", g.EstimateModelServerPath(True)},
            {"Custom Templates", g.CustomTemplatesServerPath(True)},
            {"System Library", g.SystemLibraryServerPath(True)},
            {g.DsModuleTitle & " Stencils", g.DsStencilsServerPath(True)},
            {"Project Builder", g.ProjectBuiderServerPath(True)},
            {"Prometheus", g.PrometheusServerPath(True)}}
    End Function

    Public Overrides Function Initialize() As String
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        cmbFolder.Items.Clear()
        ' The combo holds the dictionary keys, which are the display names, not the paths.
        For Each strName As String In DistributionFolders().Keys
            cmbFolder.Items.Add(strName)
        Next
        ' Setting index 0 raises SelectedIndexChanged, which loads that folder's files.
        cmbFolder.SelectedIndex = 0
        Return String.Empty
    End Function

    Public ReadOnly Property FolderPath As String
        Get
            ' The path is looked up by the selected name on each read; with nothing selected, CStr
            ' gives Nothing and the dictionary lookup throws.
            Return DistributionFolders()(CStr(cmbFolder.SelectedItem))
        End Get
    End Property

    ''' <summary>Lists the files of the chosen folder and its subfolders, by path below it.</summary>
    Private Sub LoadFiles()
        Dim strFolder As String = FolderPath
        lblPath.Text = strFolder
        lvFiles.Items.Clear()
        ' A folder that does not exist yet shows as an empty list.
        If Not Global.System.IO.Directory.Exists(strFolder) Then Exit Sub
        ' Searches every subfolder and sorts by full path.
        For Each strFile As String In Global.System.IO.Directory.GetFiles(strFolder, "*", Global.System.IO.SearchOption.AllDirectories).OrderBy(Function(f) f)
            Dim fi As New Global.System.IO.FileInfo(strFile)
            ' Shown by path below the folder: for folder C:\Dist\Reports\ the file
            ' C:\Dist\Reports\Sub\a.rpt appears as Sub\a.rpt.
            Dim lvi As New ListViewItem(strFile.Substring(strFolder.Length).TrimStart("\"c, "/"c))
            ' Rounded up to whole kilobytes: 1,500 bytes shows as 2 KB, and an empty file as 0 KB.
            lvi.SubItems.Add(Math.Ceiling(fi.Length / 1024).ToString("#,0") & " KB")
            lvi.SubItems.Add(fi.LastWriteTime.ToString("g"))
            ' The full path is kept here for Remove.
            lvi.Tag = strFile
            lvFiles.Items.Add(lvi)
        Next
        ' The reload drops the selection, so Remove stays disabled until a new selection is made.
        btnRemove.Enabled = False
    End Sub

    ''' <summary>Copies the files into the chosen folder (replacing files of the same name).</summary>
    Public Function AddFiles(astrFiles As String()) As String
        Try
            ' The folder is created if it is missing, before any copy.
            SwDirectory.DirectoryEnsureExists(FolderPath)
            For Each strFile As String In astrFiles
                ' Only the file name is kept, so every file lands directly in the chosen folder
                ' rather than in a subfolder, and an existing file of the same name is
                ' overwritten; the join needs FolderPath to end with a separator.
                Global.System.IO.File.Copy(strFile, FolderPath & Global.System.IO.Path.GetFileName(strFile), True)
            Next
        Catch ex As Exception
            ' The first failing copy ends the loop; files copied before it stay in the folder.
            Return "Unable to add the files: " & ex.Message
        Finally
            ' Runs on success and on failure alike, so the list always shows what reached the
            ' folder.
            LoadFiles()
        End Try
        Return String.Empty
    End Function

    Private Sub cmbFolder_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFolder.SelectedIndexChanged
        LoadFiles()
    End Sub

    Private Sub lvFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvFiles.SelectedIndexChanged
        btnRemove.Enabled = lvFiles.SelectedItems.Count > 0
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Using dlg As New OpenFileDialog With {.Multiselect = True, .Title = "Add Files to " & CStr(cmbFolder.SelectedItem)}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            VeltaLiaMessageBox.ShowError(AddFiles(dlg.FileNames))
        End Using
    End Sub

    ''' <summary>Deletes the selected files from the server folder; workstations keep their copies.</summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        ' Nothing is deleted unless the user answers Yes.
        If VeltaLiaMessageBox.ShowConfirmMessage("Remove the " & lvFiles.SelectedItems.Count.ToString & " selected file(s) from the server?") <> DialogResult.Yes Then Exit Sub
        Dim strError As String = String.Empty
        For Each lvi As ListViewItem In lvFiles.SelectedItems
            ' Each file has its own Try, so one failure does not stop the rest; only the last
            ' failure's message is kept and shown.
            Try
                Global.System.IO.File.Delete(CStr(lvi.Tag))
            Catch ex As Exception
                strError = "Unable to remove " & lvi.Text & ": " & ex.Message
            End Try
        Next
        LoadFiles()
        VeltaLiaMessageBox.ShowError(strError)
    End Sub
End Class
