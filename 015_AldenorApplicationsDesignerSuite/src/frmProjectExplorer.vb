Imports Aldenor.IO
Imports Aldenor.Office

''' <summary>
''' The Project Explorer: the project's folder tree from the launcher file, the drawings and
''' schedules of the selected folder; a double-clicked file opens in Visio or its schedule manager.
''' </summary>
Public Class frmProjectExplorer
    Implements IProjectExplorerForm

    Private mvarDsGlobals As DsGlobals

    ''' <summary>The last bill of materials report shown in Excel.</summary>
    Public Property BillOfMaterialsReport As Microsoft.Office.Interop.Excel.Workbook

    Public ReadOnly Property ProjectTreeView() As TreeView Implements IProjectExplorerForm.ProjectTreeView
        Get
            Return tvProject
        End Get
    End Property

    ''' <summary>
    ''' Loads the folder types from the .ds2 file and builds the tree from the launcher's folders.
    ''' Returns "" on success, otherwise the error.
    ''' </summary>
    Public Function OpenProject(ByVal dsGlobals As DsGlobals) As String
        Dim strError As String = String.Empty
        mvarDsGlobals = dsGlobals

        dsGlobals.tblFolderTypeTable = DsProject.LoadFolderTypeTable(dsGlobals.GetDs2Connection(), strError, imlFolders)
        If dsGlobals.tblFolderTypeTable Is Nothing Then Return "Unable to load the folder types of " & dsGlobals.Project.Ds2FileFullPath & ": " & strError

        dsGlobals.Project.RootTreeNode = AddFolderNode(Nothing, dsGlobals.Project.DsLauncher.RootFolder())
        tvProject.Nodes.Add(dsGlobals.Project.RootTreeNode)
        dsGlobals.Project.RootTreeNode.ExpandAll()
        dsGlobals.Project.IsProjectOpen = True
        Me.Text = dsGlobals.Application.ApplicationTitle & " - " & System.IO.Path.GetFileName(dsGlobals.Project.Ds2FileFullPath)
        Return String.Empty
    End Function

    ''' <summary>
    ''' Folder names carry their two-digit type in front ("03Drawings"); the project root has none.
    ''' </summary>
    Private Function AddFolderNode(ByVal tnParent As ProjectTreeNode, ByVal dslFolder As DsLauncherFolder) As ProjectTreeNode
        Dim tn As New ProjectTreeNode(tnParent, dslFolder.Name, tnParent IsNot Nothing)
        tn.HardcodedActualPath = dslFolder.FullPath
        For Each dslChild As DsLauncherFolder In dslFolder.ChildFolders
            AddFolderNode(tn, dslChild)
        Next
        Return tn
    End Function

    Private Sub tvProject_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvProject.AfterSelect
        Dim strFolder As String = CType(e.Node, ProjectTreeNode).FolderActualFullPath()
        lvFiles.Items.Clear()
        For Each strPattern As String In New String() {"*.vsd", "*.xls"}
            Dim astrFiles As String() = SwDirectory.DirectoryGetFiles(strFolder, strPattern)
            If astrFiles Is Nothing Then Continue For
            For Each strFile As String In astrFiles
                lvFiles.Items.Add(System.IO.Path.GetFileName(strFile)).Tag = strFile
            Next
        Next
    End Sub

    Private Sub lvFiles_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvFiles.DoubleClick
        If lvFiles.SelectedItems.Count = 0 Then Exit Sub
        Dim strFileName As String = CStr(lvFiles.SelectedItems(0).Tag)
        Dim strError As String = String.Empty

        If strFileName.ToLower.EndsWith(".vsd") Then
            DsVisioDrawing.OpenDrawing(strFileName, DsVisioDrawing.DsVisioOpenFlags.ForProjectExplorer, mvarDsGlobals)
        Else
            strError = DsSchedule.OpenSchedule(mvarDsGlobals, strFileName, SwOleFileProperties.GetCustomPropertyValueString(strFileName, "DsScheduleClassName"))
        End If
        If strError <> "" Then MessageBox.Show(strError, mvarDsGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Brings the project database up to date and scans the drawings and schedules of the folders
    ''' marked for scanning, with the scan's status dialog.
    ''' </summary>
    Private Sub mnuProjectScan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuProjectScan.Click
        Dim pdb As New ProjectDb(mvarDsGlobals)
        Dim boolCanceled As Boolean
        Dim strError As String = pdb.EnsureDatabaseIsCurrent(ProjectDb.CurrentDatabaseVersion)
        If strError = "" Then strError = pdb.ScanVsdFiles(mvarDsGlobals.tblFolderTypeTable, False, boolCanceled, Me)
        If strError <> "" Then MessageBox.Show(strError, mvarDsGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' The bill of materials dialog in report mode; its Run Report reads the project's parts (every
    ''' drawing and system is marked for the report while it runs), and the report is written from the
    ''' BOM template (its detail section by the dialog) and shown in Excel.
    ''' </summary>
    Private Sub mnuProjectBillOfMaterials_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuProjectBillOfMaterials.Click
        Dim strError As String = RunProjectDbCommands(ProjectDb.qryVsdFiles_SetIsDsreInReport, ProjectDb.qryVsdSystems_SetIsDsreInReport)
        If strError <> "" Then MessageBox.Show(strError, mvarDsGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error) : Exit Sub
        Using frm As New frmBillOfMaterials
            frm.Initialize(mvarDsGlobals)
            ' Run Report has read the parts when the dialog closes; the marks go again.
            Dim dlgResult As DialogResult = frm.ShowDialog(Me)
            RunProjectDbCommands(ProjectDb.qryVsdFiles_ResetIsDsreInReport, ProjectDb.qryVsdSystems_ResetIsDsreInReport)
            If dlgResult <> DialogResult.OK Then Exit Sub
            Dim dse As New Aldenor.Office.DseReports.DseReport(mvarDsGlobals.Application.GetTemplateFileName("ExcelBom"), New DataTable)
            AddHandler dse.OnDetailSectionGenerate, Sub(objSender As Object, ev As Aldenor.Office.DseReports.DseReportRunReportEventArgs)
                                                        frm.GenerateBomReportLines(dse)
                                                        ev.WasHandled = True
                                                    End Sub
            BillOfMaterialsReport = dse.RunReport(Aldenor.Office.DseReports.DseReportFlags.StandAloneReport)
        End Using
    End Sub

    ''' <summary>Runs the commands on the project database in turn; "" or the first error.</summary>
    Private Function RunProjectDbCommands(ByVal ParamArray astrSql As String()) As String
        Dim pdb As New ProjectDb(mvarDsGlobals)
        Dim boolWasAlreadyOpen As Boolean
        Dim strError As String = String.Empty
        Dim cmd As Aldenor.Data.SwDbCommand = pdb.DbOpen(boolWasAlreadyOpen, strError)
        If cmd Is Nothing Then Return "Unable to open Project Database: " & strError
        For Each strSql As String In astrSql
            If strError = "" Then cmd.ExecuteNonQuery(strSql, strError)
        Next
        pdb.DbClose(boolWasAlreadyOpen)
        Return strError
    End Function

    Private Sub mnuToolsImportScripts_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsImportScripts.Click
        Using frm As New Aldenor.DbManager.frmImportScripts
            frm.SetDefaultPath(mvarDsGlobals.Application.DbManagerPath)
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' The import wizard on the parts database, with its import sets in the DbManager folder.
    ''' </summary>
    Private Sub mnuToolsImportWizard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsImportWizard.Click
        Dim iwz As New Aldenor.DbManager.ImportWizard(mvarDsGlobals.Application.ApplicationTitle, Me.Icon, mvarDsGlobals.Application.PartsDatabasePath, _
                                                      mvarDsGlobals.Application.IniFile, "ImportWizard", mvarDsGlobals.Application.DbManagerPath)
        iwz.ShowImportWizardDialog()
    End Sub

    Private Sub mnuHelpLicense_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpLicense.Click
        Using frm As New frmLicense
            frm.ShowDialog(Me)
        End Using
    End Sub

End Class
