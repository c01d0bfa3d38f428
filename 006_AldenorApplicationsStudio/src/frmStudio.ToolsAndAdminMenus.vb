' Runs the studio form's header toolbar, File, Tools and Admin menus. The Tools and Admin
' DropDownOpening handlers recompute each item's Visible and Enabled state every time the menu
' opens. They use licensed modules, the open project, INI settings, developer mode and the current
' user's roles. Most click handlers collect errors in a local strMsg string, where an empty value
' means success, and pass it to VeltaLiaMessageBox.ShowError at the end. Add-on (Tz) menus are
' inserted into the main menu strip by CreateTzMenus and tracked in TzMenus so a later rebuild can
' remove them. Their clicks go through TzMenuHandler to RunTzForm.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Office.DseReports
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Pz
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Clapton
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmStudio
	Inherits System.Windows.Forms.Form
	Implements Aldenor.Qt.UI.Application.IVeltaLiaStudioForm

	Private n As Process

#Region "Form Control"

#Region "Header Toolbar"


	''' <summary>
	''' Recomputes the display text of each project node's data node under the root and then
	''' repaints the tree. With no tree or no root node there is nothing to update, so it returns
	''' before the hourglass is turned on.
	''' </summary>
	Public Sub RefereshNetworkTree() Implements IVeltaLiaStudioForm.RefereshNetworkTree
		If (NetworkTreeView Is Nothing) OrElse (NetworkTreeView.RootNode Is Nothing) Then Return

		SwForm.HourglassOn(Me)
		NetworkTreeView.BeginUpdate()

		Dim rootNode As VeltaLiaTreeNode = NetworkTreeView.RootNode

		' The Projects set name limits the search to project nodes. Only those nodes get their
		' display text refreshed; other nodes are left as they are.
		Dim projectNodes As VeltaLiaTreeNodeList = rootNode.GetDescendentNodes(False, VeltaLiaGraphNodeSetName.Projects)

		For Each projectNode As VeltaLiaTreeNode In projectNodes
			projectNode.DataNode.UpdateDisplayText()
		Next

		' Closes the BeginUpdate above, reaching the tree through the global studio form rather
		' than Me, then forces a repaint.
		VeltaLiaGlobals.Current.IStudioForm.NetworkTreeView.EndUpdate()
		VeltaLiaGlobals.Current.IStudioForm.NetworkTreeView.Refresh()

		SwForm.HourglassOff(Me)
	End Sub

	Private Sub tsbRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRefresh.Click

		' The toolbar refresh is ignored when no project is open.
		If VeltaLiaGlobals.Current.CurrentProject Is Nothing Then Return

		Me.RefereshNetworkTree()

	End Sub

#End Region

#Region "File Menu"

	''' <summary>
	''' Initialize reports failure through strMsg. On failure the Return skips the dialog, but the
	''' Finally block still passes strMsg to ShowError on both paths. The Using block disposes the
	''' form once the dialog closes.
	''' </summary>
	Private Sub FileSubscriptionsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuViewFileSubscriptions.Click
		Dim strMsg As String = String.Empty

		Try
			Using Form As New VeltaLiaFormFileSubscriptionManger()
				Form.Initialize(strMsg)

				If strMsg <> String.Empty Then Return
				Form.ShowDialog()
			End Using
		Finally
			VeltaLiaMessageBox.ShowError(strMsg)
		End Try
	End Sub


#End Region

#Region "Tools Menu"

	Private Sub CreateTzMenus(tzConnections As VeltaLiaTzConnections, ca As VeltaLiaClaptonAccount)
		' Insertion index for add-on menus: the first four items of the main menu strip stay ahead
		' of them. Each inserted menu moves the index up by one, so three add-on menus land at
		' indexes 4, 5 and 6 in the order GetVisibleTzMenus returns them.
		Dim intNonTzMenuCount As Integer = 4

		' Without a licensed add-on component the method leaves before the old menus are removed,
		' so any menus added earlier stay on the strip.
		If Not VeltaLiaTz.LicenseHasComponentForAnyApp Then Exit Sub

		' Removes the menus from the previous build so a rebuild does not add duplicates.
		For Each mnu As ToolStripMenuItem In TzMenus
			MainMenuStrip.Items.Remove(mnu)
		Next
		TzMenus.Clear()

		For Each tzMenu As VeltaLiaTzMenuItem In VeltaLiaTzAppList.GetVisibleTzMenus(tzConnections, ca)
			Dim dotNetMenu As ToolStripMenuItem

			' TzMenuHandler is wired in here as the click handler. Items that do not come back as
			' a ToolStripMenuItem are skipped and neither move the index nor enter TzMenus.
			dotNetMenu = TryCast(tzMenu.GetDotNetToolStripItem(ca, AddressOf TzMenuHandler), ToolStripMenuItem)
			If dotNetMenu Is Nothing Then Continue For

			MainMenuStrip.Items.Insert(intNonTzMenuCount, dotNetMenu)
			intNonTzMenuCount = intNonTzMenuCount + 1
			TzMenus.Add(dotNetMenu)
		Next
	End Sub

	''' <summary>
	''' Needs the clicked item's Tag to hold its VeltaLiaTzMenuItem. Menus with an empty FormName do
	''' nothing.
	''' </summary>
	Private Sub TzMenuHandler(ByVal sender As Object, ByVal e As EventArgs)
		' A sender that is not a menu item, or a menu whose Tag is not a VeltaLiaTzMenuItem, is
		' ignored without any message.
		Dim mnu As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
		If mnu Is Nothing Then Exit Sub

		Dim tzMenu As VeltaLiaTzMenuItem = TryCast(mnu.Tag, VeltaLiaTzMenuItem)
		If tzMenu Is Nothing Then Exit Sub

		If tzMenu.FormName <> String.Empty Then Me.RunTzForm(tzMenu.FormName, tzMenu.TzAppSpecifier)
	End Sub

	''' <summary>
	''' Runs the add-on form with two connections from VeltaLiaDatabase.GetConnection, one for errors
	''' and one for data. A context and permissions are built only when the menu names an add-on
	''' app.
	''' </summary>
	Private Sub RunTzForm(strFormName As String, intTzAppSpecifier As VeltaLiaTzAppSpecifier)
		Dim strMsg As String = String.Empty
		Dim dbConnection As SwDbConnection = VeltaLiaDatabase.GetConnection
		Dim errorDbConnection As SwDbConnection = VeltaLiaDatabase.GetConnection
		Dim tzContext As VeltaLiaTzContext = Nothing

		If intTzAppSpecifier <> VeltaLiaTzAppSpecifier.None Then
			tzContext = New VeltaLiaTzContext
			tzContext.SetTzAppPermissions(VeltaLiaTzAppPermissions.GetAllowedActions(VeltaLiaGlobals.Current.CurrentUser, intTzAppSpecifier))
		End If

		' Read-only applies when the management module is missing. It also applies when an add-on
		' context exists and lacks the UpdateRecords permission.
		Dim readOnlyFlag As Boolean = False
		If Not VeltaLiaGlobals.Current.HasModuleSsManagement OrElse (tzContext IsNot Nothing AndAlso Not tzContext.HasTzAppPermission(VeltaLiaTzAppPermissionAction.UpdateRecords, True)) Then
			readOnlyFlag = True
		End If

		' A bare context is created only to carry the read-only flag. With no app named and the
		' module present, tzContext stays Nothing and OpenForm receives Nothing. With no app named
		' and the module missing, it receives a new read-only context.
		If tzContext Is Nothing AndAlso readOnlyFlag Then tzContext = New VeltaLiaTzContext
		If tzContext IsNot Nothing Then tzContext.SetRunAsReadOnly(readOnlyFlag)

		' The error connection comes first in the VeltaLiaTzConnections constructor. OpenForm
		' fills strMsg, which is shown right after.
		VeltaLiaTzForm.OpenForm(New VeltaLiaTzConnections(errorDbConnection, dbConnection), strFormName, tzContext, Nothing, False, Nothing, strMsg, 0)
		VeltaLiaMessageBox.ShowError(strMsg)
	End Sub


	''' <summary>
	''' Runs on every opening, so a change of license, project or INI setting shows up the next time
	''' the menu drops down.
	''' </summary>
	Private Sub mnuTools_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTools.DropDownOpening
		mnuToolsBrowseAllParts.Enabled = VeltaLiaGlobals.Current.HasModuleSsCore1
		mnuToolsBrowseValves.Enabled = VeltaLiaGlobals.Current.HasModuleSsCore1
		mnuToolsBrowseSensors.Enabled = VeltaLiaGlobals.Current.HasModuleSsCore1
		mnuToolsUserParts.Enabled = VeltaLiaGlobals.Current.HasModuleSsCore1

		mnuToolsUserPackages.Enabled = VeltaLiaGlobals.Current.HasModuleSsCore1
		' Packages are enabled by the Core1 module but shown only by the UsePackages2 setting. The
		' two flags are independent, so the item can be visible yet disabled.
		mnuToolsUserPackages.Visible = VeltaLiaGlobals.Current.UsePackages2

		mnuToolsUserPartImages.Enabled = VeltaLiaGlobals.Current.HasModuleSsCore1
		' The signatures report needs an open project, and its click handler checks the same thing
		' again.
		mnuToolsReportsSignatures.Enabled = (VeltaLiaGlobals.Current.CurrentProject IsNot Nothing)

		mnuToolsPrometheus.Visible = VeltaLiaGlobals.Current.HasModuleSsPrometheus
		mnuToolsPrometheusSeparator.Visible = VeltaLiaGlobals.Current.HasModuleSsPrometheus

		' Either the INI switch or developer mode shows the diagnostic item. The beta item below
		' follows the same rule with its own INI key.
		Dim bolShowDiagnosticMenuItem As Boolean = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Settings", "ShowDiagnosticMenu") OrElse VeltaLiaGlobals.Current.DeveloperMode
		mnuToolsDiagnostic.Visible = bolShowDiagnosticMenuItem

		Dim bolShowDiagnosticMenuBetaItem As Boolean = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Settings", "ShowManagementBetaMenu") OrElse VeltaLiaGlobals.Current.DeveloperMode
		mnuToolsManagementBeta.Visible = bolShowDiagnosticMenuBetaItem

		' The shared separator is shown when at least one of the two items above it is visible.
		mnuToolsDiagnosticSeparator.Visible = bolShowDiagnosticMenuItem OrElse bolShowDiagnosticMenuBetaItem

		' Search Files depends only on the INI setting; developer mode does not override it.
		Dim bolAllowSearchFiles As Boolean = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Settings", "AllowUsersToSearchAllFiles")
		mnuToolsSearchFiles.Visible = bolAllowSearchFiles
		mnuToolsSearchFilesSeparator.Visible = bolAllowSearchFiles

		mnuToolsCheckForUpdates.Enabled = VeltaLiaGlobals.Current.HasModuleSsCore1
	End Sub

	Private Sub mnuToolsBrowseAllParts_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsBrowseAllParts.Click
		Dim partsForm As VeltaLiaFormPzPartsBrowser
		Dim strMsg As String = String.Empty

		' The browser needs the local parts cache file; without it the user gets a warning and no
		' form is created.
		If Not SwFile.FileExists(VeltaLiaPz.PzCache.PzCacheLocalFullPath) Then
			VeltaLiaMessageBox.ShowWarning("The Parts Database has not yet been fully set up on your server.  Please contact your local Administrator or Aldenor Technologies.")
			Exit Sub
		End If

		SwForm.HourglassOn(Me)

		' GetPartsForm reports failure through strMsg. The form is shown non-modally only when
		' that message is empty, and an exception from Show becomes the message instead.
		partsForm = VeltaLiaFormPzPartsBrowser.GetPartsForm(False, strMsg)

		SwForm.HourglassOff(Me)

		If strMsg = String.Empty Then
			Try
				partsForm.Show()
			Catch ex As Exception
				strMsg = ex.Message
			End Try
		End If

		VeltaLiaMessageBox.ShowError(strMsg)
	End Sub

	Private Sub mnuToolsBrowseValves_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsBrowseValves.Click
		Dim Valve As VeltaLiaFormDsPartFindValve2
		Dim splash As VeltaLiaFormDsPartFindValveSplashScreen
		Dim dsContext As VeltaLiaDsContext
		Dim strMsg As String = String.Empty

		If Not SwFile.FileExists(VeltaLiaPz.PzCache.PzCacheLocalFullPath) Then
			VeltaLiaMessageBox.ShowWarning("The Parts Database has not yet been fully set up on your server.  Please contact your local Administrator or Aldenor Technologies.")
			Exit Sub
		End If

		' A splash screen is shown and DoEvents lets it paint before the slow Initialize call.
		' AllowClose is set to True before each Close of the splash.
		Me.Cursor = Cursors.WaitCursor
		Valve = New VeltaLiaFormDsPartFindValve2
		splash = New VeltaLiaFormDsPartFindValveSplashScreen
		splash.Icon = Me.Icon
		splash.Show()
		Application.DoEvents()

		dsContext = New VeltaLiaDsContext(String.Empty, 0)

		' Initialize returns its error text, and an empty string means success. On failure only
		' the splash is closed and the message is shown. On success the form is configured for
		' browsing with images from the part images path and shown non-modally.
		strMsg = Valve.Initialize(dsContext, False)
		If strMsg <> "" Then
			splash.AllowClose = True
			splash.Close()
		Else
			Valve.Text = "Browse Valves and Assemblies"
			Valve.BrowsePartsOnly = True
			Valve.ShowImages = True
			Valve.ImagePath = VeltaLiaGlobals.Current.PartImagesPath(True)

			splash.AllowClose = True
			splash.Close()
			Me.Cursor = Cursors.Default
			Valve.Show()
		End If
		SwForm.HourglassOff(Me)
		VeltaLiaMessageBox.ShowError(strMsg)
	End Sub

	Private Sub mnuToolsBrowseSensors_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsBrowseSensors.Click
		Dim Sensor As VeltaLiaFormDsPartFindExtProps
		Dim context As VeltaLiaDsContext
		Dim strMsg As String = String.Empty

		If Not SwFile.FileExists(VeltaLiaPz.PzCache.PzCacheLocalFullPath) Then
			VeltaLiaMessageBox.ShowWarning("The Parts Database has not yet been fully set up on your server.  Please contact your local Administrator or Aldenor Technologies.")
			Exit Sub
		End If

		Me.Cursor = Cursors.WaitCursor
		Sensor = New VeltaLiaFormDsPartFindExtProps()

		' The category name is assigned before Initialize, while the title and browse-only flag
		' are assigned after it. The form is shown only when Initialize returned an empty message.
		Sensor.ExtPropsCategoryName = "Sensor"

		context = New VeltaLiaDsContext(String.Empty, 0)
		strMsg = Sensor.Initialize(context)
		Sensor.Text = "Browse Sensors"
		Sensor.BrowsePartsOnly = True

		Me.Cursor = Cursors.Default
		If strMsg = String.Empty Then Sensor.Show()
		SwForm.HourglassOff(Me)
		VeltaLiaMessageBox.ShowError(strMsg)
	End Sub

	Private Sub mnuToolsUserParts_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsUserParts.Click
		Dim form As VeltaLiaFormPzMgrUserParts

		Dim strMsg As String = String.Empty
		Dim PartApprovedFlag As Boolean

		SwForm.HourglassOn(Me)

		form = New VeltaLiaFormPzMgrUserParts()
		' Initialize returns its error text, and PartApprovedFlag is read after the call to tell
		' the user about approvals or rejections. The dialog is modal, so the hourglass is turned
		' off before it opens.
		strMsg = form.Initialize(PartApprovedFlag)
		If (strMsg = String.Empty) Then
			SwForm.HourglassOff(Me)

			If PartApprovedFlag Then
				VeltaLiaMessageBox.ShowMessage("One or more User Parts have been Approved or Rejected by the Database Administrator for inclusion in the Company's Parts Database.")
			End If

			form.ShowDialog()
			Application.DoEvents()
		End If

		SwForm.HourglassOff(Me)
		VeltaLiaMessageBox.ShowError(strMsg)
	End Sub

	Private Sub mnuToolsUserPackages_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsUserPackages.Click
		Dim form As VeltaLiaFormPzMgrPackageList2

		form = New VeltaLiaFormPzMgrPackageList2
		' No error text is collected here; the list is initialized and shown modally.
		form.Initialize(True)
		form.ShowDialog()
	End Sub

	Private Sub mnuToolsUserPartImages_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsUserPartImages.Click
		Dim form As VeltaLiaFormPzPartImageList

		Dim strMsg As String = String.Empty
		' The local parts connection is taken before the version check. The image list opens only
		' if EnsureLatestDatabaseVersion and the form's Initialize both leave the message empty.
		Dim partsConnection As SwDbConnection = VeltaLiaPz.PzConnection(PzLocale.Local)

		strMsg = VeltaLiaPzUser.EnsureLatestDatabaseVersion()
		If strMsg = String.Empty Then
			form = New VeltaLiaFormPzPartImageList
			form.Initialize(PzLocale.Local, partsConnection, strMsg)
			If strMsg = String.Empty Then form.ShowDialog()
		End If
		VeltaLiaMessageBox.ShowError(strMsg)
	End Sub

	Private Sub mnuToolsReportsSignatures_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsReportsSignatures.Click
		Dim projectConn As SwDbConnection
		Dim strProjectId As String
		Dim strSQL As String
		Dim dt As DataTable
		Dim strTemplateName As String
		Dim strPathName As String
		Dim wb As Excel.Workbook
		Dim strMsg As String = String.Empty

		If VeltaLiaGlobals.Current.CurrentProject Is Nothing Then Return

		strProjectId = CStr(VeltaLiaGlobals.Current.CurrentProject.ProjectID)

		' Selects signatures that belong to the project or that point at a file of the project.
		' LEFT JOINs keep a signature even when its file, folder node or user rows are missing.
		' Rows sort by folder name, then file name, then newest SignatureID first, so a file
		' signed twice lists its later signature first.
		strSQL = "SELECT VeltaLiaFiles.FileName AS SignedFileName" & vbNewLine &
				",VeltaLiaGraphNodes1.Name AS SignedFileFolderName" & vbNewLine &
				",VeltaLiaGraphNodes2.Name AS SignedFolderName" & vbNewLine &
				",Users1.FirstName + ' ' + Users1.LastName AS SignUser" & vbNewLine &
				",SignDate" & vbNewLine &
				",SignComment" & vbNewLine &
				",Users2.FirstName + ' ' + Users2.LastName AS UnsignUser" & vbNewLine &
				",UnsignDate" & vbNewLine &
				",UnsignComment" & vbNewLine &
				"FROM VeltaLiaSignatures" & vbNewLine &
				"LEFT JOIN VeltaLiaFiles ON VeltaLiaSignatures.FileID=VeltaLiaFiles.FileID" & vbNewLine &
				"LEFT JOIN VeltaLiaGraphNodes AS VeltaLiaGraphNodes1 ON VeltaLiaFiles.NodeId = VeltaLiaGraphNodes1.QTNID AND VeltaLiaFiles.ProjectId = VeltaLiaGraphNodes1.ProjectID" & vbNewLine &
				"LEFT JOIN VeltaLiaGraphNodes AS VeltaLiaGraphNodes2 ON VeltaLiaSignatures.NodeID = VeltaLiaGraphNodes2.QTNID AND VeltaLiaSignatures.ProjectId = VeltaLiaGraphNodes2.ProjectID" & vbNewLine &
				"LEFT JOIN VeltaLiaUsers AS Users1 ON VeltaLiaSignatures.SignUserID = Users1.UserId" & vbNewLine &
				"LEFT JOIN VeltaLiaUsers AS Users2 ON VeltaLiaSignatures.UnsignUserID = Users2.UserId" & vbNewLine &
				"WHERE VeltaLiaSignatures.ProjectID = " & strProjectId & vbNewLine &
				"OR VeltaLiaSignatures.FileID IN (SELECT FileID FROM VeltaLiaFiles WHERE ProjectID = " & strProjectId & ")" & vbNewLine &
				"ORDER BY VeltaLiaGraphNodes2.Name, VeltaLiaFiles.FileName, SignatureID DESC"

		projectConn = VeltaLiaDatabase.GetConnection()
		dt = projectConn.ExecuteDataTable(strSQL, strMsg)
		If strMsg = String.Empty Then
			' The report fills the Admin Signatures.xls template under the reports path with the
			' query table. When a workbook comes back, its Excel application is made visible to
			' the user.
			strTemplateName = VeltaLiaGlobals.Current.ReportsPath(True) & "Admin\" & "Signatures.xls"
			strPathName = VeltaLiaGlobals.Current.TempFilePath(True) & "Signature.xls"

			wb = SwDseReport.RunReport(strTemplateName, dt, strMsg, True, , True, VeltaLiaGlobals.GetStudioIcon())
			If wb IsNot Nothing Then
				wb.Application.Visible = True
			End If
		End If
		VeltaLiaMessageBox.ShowError(strMsg)
	End Sub

	Private Sub mnuToolsLibrariesMfSystemLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsLibrariesMfSystemLibrary.Click
		' Opens the system library manager non-modally after initializing it.
		Dim form As New VeltaLiaFormSystemLibraryManager()
		form.Initialize()

		form.Show()
	End Sub

	Private Sub mnuToolsPrometheusSystemEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsPrometheusSystemEditor.Click
		' Reuses the developer menu's Prometheus tester handler with the same sender and
		' arguments.
		Me.mnuDeveloperPrometheusTester_Click(sender, e)
	End Sub

#Region "Tools Menu Diagnostic Submenu"

	Private Sub mnuToolsDiagnosticConstellationUtilities_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsDiagnosticConstellationShapeUtilities.Click
		' Each diagnostic utility form below is created, initialized and shown non-modally in the
		' same way.
		Dim objForm As New VeltaLiaDsConstellationShapeUtilities()

		objForm.Initialize()
		objForm.Show()
	End Sub

	Private Sub mnuToolsDiagnosticExtPropShapeUtilities_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsDiagnosticExtPropShapeUtilities.Click
		Dim objForm As New VeltaLiaDsExtPropShapeUtilities()

		objForm.Initialize()
		objForm.Show()
	End Sub

	Private Sub mnuToolsDiagnosticActuatorShapeUtilities_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsDiagnosticActuatorShapeUtilities.Click
		Dim objForm As New VeltaLiaDsActuatorShapeUtilities()

		objForm.Initialize()
		objForm.Show()
	End Sub


	Private Sub mnuToolsDiagnosticMfPropertiesExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsDiagnosticMfPropertiesExport.Click
		Dim strMsg As String = String.Empty
		' Reads the Categories, Properties and PropertyValues tables from the MF Library
		' Properties database in the database files folder. Each query runs only if the one before
		' it returned a table, so the first failure stops the chain and leaves its text in strMsg.
		Dim strDbFileName As String = VeltaLiaGlobals.Current.DatabaseFilesPath(True) & "MF Library Properties.mdb"
		Dim dbConnection As SwDbConnection = New SwDbConnection(strDbFileName)
		Dim dbCommand As SwDbCommand = dbConnection.Open(strMsg)
		Dim dtCategories As DataTable
		Dim dtProperties As DataTable
		Dim dtPropertyValues As DataTable
		Dim wb As Excel.Workbook
		Dim strSql As String
		Dim strPath As String

		If dbCommand IsNot Nothing Then
			strSql = "SELECT * FROM Categories ORDER BY CategoryGroup, CategoryName"
			dtCategories = dbCommand.ExecuteDataTable(strSql, "Categories", strMsg)
			If dtCategories IsNot Nothing Then
				strSql = "SELECT * FROM Properties ORDER BY CategoryID, PropertyID"
				dtProperties = dbCommand.ExecuteDataTable(strSql, "Properties", strMsg)
				If dtProperties IsNot Nothing Then
					strSql = "SELECT * FROM PropertyValues ORDER BY CategoryID, PropertyID, PropertyValueCode"
					dtPropertyValues = dbCommand.ExecuteDataTable(strSql, "PropertyValues", strMsg)
					If dtPropertyValues IsNot Nothing Then
						strPath = VeltaLiaGlobals.Current.TempFilePath(True) & "MfPropertiesExport"
						' The table list and the sheet name list follow the same order, so each
						' table lands on the sheet of the same name.
						wb = SwExcel.Application.OpenWorkbookFromDataTables(New List(Of DataTable)({dtCategories, dtProperties, dtPropertyValues}), strPath, String.Empty, New List(Of String)({"Categories", "Properties", "PropertyValues"}), True, strMsg, 150)

						' Worksheets in Excel are numbered from 1, so this selects the Categories
						' sheet.
						If wb IsNot Nothing Then CType(wb.Worksheets(1), Excel._Worksheet).Select()
					End If
				End If
			End If
		End If

		VeltaLiaMessageBox.ShowError(strMsg)
	End Sub

#End Region

#Region "Check for Updates"

	Private Sub mnuToolsCheckForUpdates_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsCheckForUpdates.Click
		Dim form As VeltaLiaFormBackgroundUpdater = New VeltaLiaFormBackgroundUpdater
		Dim strMsg As String = String.Empty

		form.Initialize(strMsg)
		If strMsg = String.Empty Then
			' Hooking Shown makes the updates start only once the dialog is on screen. The global
			' IsUpdater flag is True only while the modal dialog is open.
			AddHandler form.Shown, AddressOf form.DoUpdatesOnShown

			VeltaLiaGlobals.Current.IsUpdater = True
			form.ShowDialog()
			VeltaLiaGlobals.Current.IsUpdater = False
		End If

		VeltaLiaMessageBox.ShowError(strMsg)
	End Sub

#End Region

#Region "Options"

	Private Sub mnuToolsOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsOptions.Click
		' Options cannot be edited while remotely logged into another server; the user gets a
		' warning instead.
		If VeltaLiaGlobals.Current.IsRemotelyLogin Then
			VeltaLiaMessageBox.ShowWarning("You are remotely logged into another server.  Editing the Options is not available from this instance of " & VeltaLiaGlobals.Current.ApplicationTitle & ".")
			Exit Sub
		End If

		Dim frm As frmStudioOptions
		frm = New frmStudioOptions
		frm.Initialize()
		frm.ShowDialog()
	End Sub

#End Region

	Private Sub mnuToolsSearchFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsSearchFiles.Click
		' Search is handed to the server configuration form's shared dialog.
		Aldenor.Qt.UI.Configuration.VeltaLiaFormServerConfiguration.ShowSearchFilesDialog()
	End Sub


	''' <summary>
	''' Gives code outside the form access to the special-case menu item.
	''' </summary>
	Public ReadOnly Property SpecialCaseMenu As ToolStripMenuItem
		Get
			Return mnuSpecialCase
		End Get
	End Property

#End Region

#Region "Admin"

	''' <summary>
	''' Recomputed on every opening from the current user's role flags. Role decides visibility, and
	''' network availability decides Enabled for the network-backed items.
	''' </summary>
	Private Sub mnuAdmin_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdmin.DropDownOpening
		Dim user As VeltaLiaUserNode = VeltaLiaGlobals.Current.CurrentUser

		mnuAdminUserManagement.Visible = user.IsAccountManager.Value
		mnuAdminPermissionsManagement.Visible = user.IsAccountManager.Value
		mnuAdminPermissionsManagement.Enabled = VeltaLiaGlobals.Current.NetworkAvailable(False)

		' Parts Database is shown to parts database admins or when the INI enables the manager.
		' Libraries are shown to parts database admins only.
		Dim bolIsVisible As Boolean = user.PartsDbAdmin.Value OrElse VeltaLiaGlobals.Current.IniFile.ReadBoolean("Parts Database Manager", "Enabled")
		mnuAdminPartsDatabase.Visible = bolIsVisible
		mnuAdminPartsDatabase.Enabled = VeltaLiaGlobals.Current.NetworkAvailable(False)

		Dim bolIsLibrariesVisible As Boolean = user.PartsDbAdmin.Value
		mnuAdminLibraries.Visible = bolIsLibrariesVisible
		mnuAdminLibraries.Enabled = VeltaLiaGlobals.Current.NetworkAvailable(False)

		mnuAdminServerConfiguration.Visible = user.IsITAdmin.Value
		' Enterprise server management and cloud accounts are shown to IT admins and account
		' managers alike. Server configuration and the Windows service are shown to IT admins
		' only.
		mnuAdminEnterpriseServerManagement.Visible = user.IsITAdmin.Value OrElse user.IsAccountManager.Value
		mnuAdminManagementModule.Visible = user.IsAccountManager.Value
		mnuAdminCloudAccounts.Visible = user.IsITAdmin.Value OrElse user.IsAccountManager.Value

		mnuAdminWindowsService.Visible = user.IsITAdmin.Value
		mnuAdminWindowsService.Enabled = VeltaLiaGlobals.Current.NetworkAvailable(False)

		mnuAdminTaskScheduler.Visible = user.IsAccountManager.Value
		mnuAdminTaskScheduler.Enabled = VeltaLiaGlobals.Current.NetworkAvailable(False)

		' Emergency recovery and its separator appear only in developer mode or when the INI
		' setting is on.
		Dim bolIsEmergencyRecoveryVisible As Boolean = VeltaLiaGlobals.Current.DeveloperMode OrElse VeltaLiaGlobals.Current.IniFile.ReadBoolean("Settings", "EmergencyRecovery")
		mnuAdminSeparator4.Visible = bolIsEmergencyRecoveryVisible
		mnuAdminEmergencyRecover.Visible = bolIsEmergencyRecoveryVisible

		' Called after every visibility assignment above; new items should have their Visible set
		' before this call so it works on the menu as it will be shown.
		SwToolStrip.ShowHideSeparators(mnuAdmin)

	End Sub

#End Region

#End Region

End Class
