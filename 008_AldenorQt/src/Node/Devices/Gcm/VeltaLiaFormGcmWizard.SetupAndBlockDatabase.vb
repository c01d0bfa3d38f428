' A wizard form lets a user import a block database for a GCM device node from one of the node's
' BLK or LOG files, and then browse its blocks, attributes and device blocks in grids. Initialize
' must run before the form loads, because every member reaches the device through QtNode.
' Initialize sets captions and subscribes to project events. Load then shows only the Block
' Database tab. The import button parses the chosen file into the node's database file, fills
' device address fields, stores the GCM and network numbers and refreshes the tab. Load Blocks
' then loads the tables, binds the three grids and adds the data tabs.
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks

Namespace Node.Devices.Gcm
Partial Public Class VeltaLiaFormGcmWizard
	Inherits System.Windows.Forms.Form

#Region " Properties "

	''' <summary>
	''' Holds the node passed to Initialize; GcmDeviceNode and BlockManager are both read through
	''' it, so it must be set before either is used.
	''' </summary>
	Public Property QtNode() As VeltaLiaGraphNode
		Get
			Return mvarQtNode
		End Get
		Set(ByVal value As VeltaLiaGraphNode)
			mvarQtNode = value
		End Set
	End Property

	''' <summary>
	''' QtNode must be a VeltaLiaGcmDeviceNode; the implicit narrowing conversion throws
	''' InvalidCastException for any other node type.
	''' </summary>
	Public ReadOnly Property GcmDeviceNode() As VeltaLiaGcmDeviceNode
		Get
			Return QtNode
		End Get
	End Property

	''' <summary>
	''' Asks the device node for its block manager on each call; callers test for Nothing and take
	''' the reason from strError.
	''' </summary>
	Public Function BlockManager(Optional ByRef strError As String = "") As VeltaLiaAsdBlockManager
		Return GcmDeviceNode.BlockManager(strError)
	End Function

#End Region

#Region " Initialization "

	''' <summary>
	''' Clears the node's reference to this form and detaches the project handlers added in
	''' Initialize, so the studio stops calling into a closed form.
	''' </summary>
	Private Sub VeltaLiaFormGcmWizard_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		GcmDeviceNode.FormGcmWizard = Nothing
		RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
		RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
	End Sub

	''' <summary>
	''' The status tab is refreshed before the four data tabs are removed; LoadBlocksAndAttributes
	''' puts them back once the tables have loaded.
	''' </summary>
	Private Sub frmVeltaLiaFormGcmBlocks_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		UpdateBlockDatabaseTab()

		TabControl1.TabPages.Remove(tbpAllBlocks)
		TabControl1.TabPages.Remove(tbpDeviceBlocks)
		TabControl1.TabPages.Remove(tbpSimBlocks)
		TabControl1.TabPages.Remove(tbpBlockReports)

	End Sub

	''' <summary>
	''' QtNode is assigned first because GcmDeviceNode and PopulateImportFileList both depend on it.
	''' </summary>
	Public Sub Initialize(ByVal qtn As VeltaLiaGraphNode)

		QtNode = qtn
		Text = qtn.Name.Value & " - Aldenor Studio"

		PopulateImportFileList()

		Icon = VeltaLiaGlobals.Current.StudioForm.Icon

		Dim strDeviceTypeName As String = GcmDeviceNode.GcmDeviceType.ToString
		' Each caption's literal "GCM" becomes the device type name, so a node named "GCM1" with
		' an LNC type gives a title of "LNC1 - Aldenor Studio".
		Text = Replace(Text, "GCM", strDeviceTypeName)
		lblBlockDatabaseMessage.Text = Replace(lblBlockDatabaseMessage.Text, "GCM", strDeviceTypeName)
		lblImportBlockDatabase.Text = Replace(lblImportBlockDatabase.Text, "GCM", strDeviceTypeName)
		' LNC and SIM get fixed button wording that still contains "GCM", which the replacement on
		' the next statement rewrites; other types keep the designer text, which is replaced the
		' same way.
		If GcmDeviceNode.GcmDeviceType.Value = VeltaLiaGcmDeviceType.LNC Then
			btnCreateDeviceNodes.Text = "Create Selected Devices on GCM's Asd and Lon Buses"
		ElseIf GcmDeviceNode.GcmDeviceType.Value = VeltaLiaGcmDeviceType.SIM Then
			btnCreateDeviceNodes.Text = "Create Selected Devices on GCM's Asd and Ext Buses"
		End If

		btnCreateDeviceNodes.Text = Replace(btnCreateDeviceNodes.Text, "GCM", strDeviceTypeName)

		AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
		AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed

	End Sub

	''' <summary>
	''' Closing the project closes the wizard, which in turn runs the FormClosed cleanup.
	''' </summary>
	Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
		Close()
	End Sub

	Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
	End Sub

#End Region

#Region " Block Database Tab "

	''' <summary>
	''' The static keeps the designer text of the message label from the first call. That text
	''' carries both the Imported and NotImported sections, and later calls overwrite the label, so
	''' each refresh picks its section from the saved original.
	''' </summary>
	Public Sub UpdateBlockDatabaseTab()
		Static strOriginalBlockDatabaseMessage As String = String.Empty

		If strOriginalBlockDatabaseMessage = String.Empty Then strOriginalBlockDatabaseMessage = lblBlockDatabaseMessage.Text

		' Not imported enables the import group and hides Load and Reimport. Imported does the
		' reverse, so a new import requires the Reimport button first.
		If Not GcmDeviceNode.IsBlockDatabaseImported Then
			lblBlockDatabaseImportStatus.Text = "The GCM Block Database HAS NOT BEEN imported"
			lblBlockDatabaseImportStatus.BackColor = Color.Gold
			lblBlockDatabaseMessage.Text = SwString.StrFindInsideDelimiters(strOriginalBlockDatabaseMessage, "<NotImported>", "</NotImported>")
			btnLoadBlocks.Visible = False
			btnReimportBlockDatabase.Visible = False
			grpImportBlockDatabase.Enabled = True
		Else
			lblBlockDatabaseImportStatus.Text = "The GCM Block Database HAS BEEN imported"
			lblBlockDatabaseImportStatus.BackColor = Color.LightGreen
			lblBlockDatabaseMessage.Text = SwString.StrFindInsideDelimiters(strOriginalBlockDatabaseMessage, "<Imported>", "</Imported>")
			btnLoadBlocks.Visible = True
			btnReimportBlockDatabase.Visible = True
			grpImportBlockDatabase.Enabled = False
		End If

		lblBlockDatabaseImportStatus.Text = Replace(lblBlockDatabaseImportStatus.Text, "GCM", GcmDeviceNode.GcmDeviceType.ToString)

		' Clears the progress bar that the parser drives during an import.
		pbImportStatus.Value = 0

	End Sub

	Private Sub btnLoadBlocks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadBlocks.Click
		Dim strError As String = String.Empty

		' On success the Load button is hidden, since the data tabs are now present.
		strError = LoadBlocksAndAttributes()
		If strError <> String.Empty Then
		Else
			btnLoadBlocks.Visible = False
			lblBlockDatabaseMessage.Text = String.Empty
			SynchDeviceDataGridView()
		End If

		If strError <> String.Empty Then
			MessageBox.Show(strError, "GCM Block Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If
	End Sub

	''' <summary>
	''' Returns an empty string on success or the error text. Every exit goes through EndOfFunction
	''' so the hourglass is turned off.
	''' </summary>
	Private Function LoadBlocksAndAttributes() As String
		Dim strError As String = String.Empty
		Dim colMsgs As New SwMessageCollection

		If BlockManager(strError) Is Nothing Then GoTo EndOfFunction

		SwForm.HourglassOn(Me)

		strError = BlockManager.EnsureDataTablesAreLoaded
		If strError <> String.Empty Then GoTo EndOfFunction

		FormatAndBindDataGridViews()

		SynchDeviceDataGridView()

		' The Contains check adds the tabs only on the first successful load. Developer mode also
		' adds the reports tab, and the Sim tab only for LNC devices.
		If Not TabControl1.TabPages.Contains(tbpAllBlocks) Then
			TabControl1.TabPages.Add(tbpAllBlocks)
			TabControl1.TabPages.Add(tbpDeviceBlocks)
			If VeltaLiaGlobals.Current.DeveloperMode Then
				If GcmDeviceNode.GcmDeviceType.Value = VeltaLiaGcmDeviceType.LNC Then
					TabControl1.TabPages.Add(tbpSimBlocks)
				End If
				TabControl1.TabPages.Add(tbpBlockReports)
			End If
		End If

		TabControl1.SelectedTab = tbpAllBlocks

EndOfFunction:

		SwForm.HourglassOff(Me)

		Return strError
	End Function

	''' <summary>
	''' Each grid clears and rebuilds its columns, so calling this again on a later load does not
	''' duplicate them.
	''' </summary>
	Private Sub FormatAndBindDataGridViews()
		FormatAndBindBlocksDataGridView()
		FormatAndBindAttributesDataGridView()
		FormatAndBindDevicesDataGridView()
	End Sub

	''' <summary>
	''' Shows every block, sorted by type then name; selecting a row here drives the attribute
	''' filter.
	''' </summary>
	Private Sub FormatAndBindBlocksDataGridView()
		Dim dgc As DataGridViewColumn

		PreFormatQtDataGridView(dgvBlocks)

		dgvBlocks.RowTemplate.Height = 17

		dgc = New DataGridViewTextBoxColumn
		dgc.DataPropertyName = "BlockType"
		dgc.HeaderText = "Block Type"
		dgc.ReadOnly = True
		dgvBlocks.Columns.Add(dgc)

		dgc = New DataGridViewTextBoxColumn
		dgc.DataPropertyName = "BlockName"
		dgc.HeaderText = "Block Name"
		dgc.ReadOnly = True
		dgvBlocks.Columns.Add(dgc)

		Dim dv As DataView

		' A separate DataView per grid lets each grid keep its own sort and filter over the same
		' block table.
		dv = New DataView(BlockManager.BlockDataTable)
		dv.Sort = "BlockType, BlockName"
		dgvBlocks.DataSource = dv

		PostFormatQtDataGridView(dgvBlocks)
	End Sub

	Private Sub FormatAndBindAttributesDataGridView()
		Dim dgc As DataGridViewTextBoxColumn

		PreFormatQtDataGridView(dgvAttributes)

		dgvAttributes.RowTemplate.Height = 17

		dgc = New DataGridViewTextBoxColumn
		dgc.DataPropertyName = "AttributeName"
		dgc.HeaderText = "Name"
		dgc.ReadOnly = True
		dgvAttributes.Columns.Add(dgc)

		dgc = New DataGridViewTextBoxColumn
		dgc.DataPropertyName = "AttributeType"
		dgc.HeaderText = "Type"
		dgc.ReadOnly = True
		dgc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		dgvAttributes.Columns.Add(dgc)

		dgc = New DataGridViewTextBoxColumn
		' Named so ShowHideLonNvAttributeColumn can look it up; it stays hidden until a SIM block
		' is selected.
		dgc.Name = "LonNvDisplayText"
		dgc.DataPropertyName = "LonNvDisplayText"
		dgc.ReadOnly = True
		dgc.HeaderText = "Lon Nv"
		dgc.Visible = False
		dgvAttributes.Columns.Add(dgc)

		dgc = New DataGridViewTextBoxColumn
		dgc.Name = "AttributeValue"
		dgc.DataPropertyName = "AttributeValue"
		dgc.ReadOnly = True
		dgc.HeaderText = "Value"
		dgvAttributes.Columns.Add(dgc)

		' The attribute view starts filtered to block ID 0 until a block row is selected.
		BlockManager.SetAttributeDataViewRowFilter(0)

		dgvAttributes.DataSource = BlockManager.AttributeDataView

		PostFormatQtDataGridView(dgvAttributes)
	End Sub

	''' <summary>
	''' Shows only rows with IsDeviceBlock true. LNC devices add a subnet column and label the
	''' address "Address/Node Id"; other types label it "ASD Address".
	''' </summary>
	Private Sub FormatAndBindDevicesDataGridView()
		Dim dgc As DataGridViewColumn

		PreFormatQtDataGridView(dgvDeviceBlocks)

		dgc = New DataGridViewTextBoxColumn
		dgc.DataPropertyName = "BlockType"
		dgc.HeaderText = "Block Type"
		dgc.ReadOnly = True
		dgvDeviceBlocks.Columns.Add(dgc)

		dgc = New DataGridViewTextBoxColumn
		dgc.DataPropertyName = "BlockName"
		dgc.HeaderText = "Block Name"
		dgc.ReadOnly = True
		dgvDeviceBlocks.Columns.Add(dgc)

		If GcmDeviceNode.GcmDeviceType.Value = VeltaLiaGcmDeviceType.LNC Then
			dgc = New DataGridViewTextBoxColumn
			dgc.Name = "ParentAddress"
			dgc.DataPropertyName = "ParentAddress"
			dgc.HeaderText = "Lon Subnet ID"
			dgc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
			dgc.ReadOnly = True
			dgvDeviceBlocks.Columns.Add(dgc)
		End If

		dgc = New DataGridViewTextBoxColumn
		dgc.Name = "DeviceAddress"
		dgc.DataPropertyName = "DeviceAddress"
		If GcmDeviceNode.GcmDeviceType.Value = VeltaLiaGcmDeviceType.LNC Then
			dgc.HeaderText = "Address/Node Id"
		Else
			dgc.HeaderText = "ASD Address"
		End If
		dgc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		dgc.ReadOnly = True
		dgvDeviceBlocks.Columns.Add(dgc)

		' The checkbox is the only column not marked ReadOnly, so it is the one cell the user can
		' change in these grids.
		Dim dgccb As New DataGridViewCheckBoxColumn
		dgccb.CellTemplate = New DataGridViewCheckBoxCell
		dgccb.Name = "Checked"
		dgccb.DataPropertyName = "Checked"
		dgccb.HeaderText = "Create?"
		dgvDeviceBlocks.Columns.Add(dgccb)

		dgc = New DataGridViewTextBoxColumn
		dgc.DataPropertyName = "QtDeviceName"
		dgc.HeaderText = "Device Name"
		dgc.ReadOnly = True
		dgvDeviceBlocks.Columns.Add(dgc)

		Dim dv As DataView

		dv = New DataView(BlockManager.BlockDataTable)
		dv.RowFilter = "IsDeviceBlock = True"
		dv.Sort = "BlockType, BlockName"
		dgvDeviceBlocks.DataSource = dv

		' DevicesDataView refers to the same view bound to the grid, so ticks made in the Checked
		' column are visible through it.
		DevicesDataView = dv

		PostFormatQtDataGridView(dgvDeviceBlocks)
	End Sub

	''' <summary>
	''' Turning off auto-generation limits the grid to the columns added explicitly, and clearing
	''' first removes those of an earlier bind.
	''' </summary>
	Private Sub PreFormatQtDataGridView(ByVal dgv As DataGridView)
		dgv.AutoGenerateColumns = False
		dgv.Columns.Clear()
	End Sub

	Private Sub PostFormatQtDataGridView(ByVal dgv As DataGridView)

		' Applies the shared read-only baseline first, then relaxes it below.
		FormatForReadOnlyTable(dgv, True)

		dgv.AllowUserToResizeColumns = False
		dgv.RowHeadersWidth = 20
		dgv.RowHeadersVisible = True
		dgv.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

		SwDataGridView.MakeLastColumnFill(dgv)

		Dim dgc As DataGridViewColumn
		' The last column is set to fill, and its header is left-aligned while the baseline
		' centres the others.
		dgc = dgv.Columns(dgv.ColumnCount - 1)
		dgc.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

		' Grid-level ReadOnly is switched back off after the baseline set it on, leaving
		' per-column ReadOnly in control so the Checked column stays editable.
		dgv.ReadOnly = False

	End Sub

	''' <summary>
	''' Puts a grid into a non-editable, single full-row selection state, regardless of what earlier
	''' code changed.
	''' </summary>
	Public Shared Sub FormatForReadOnlyTable(ByVal dgv As DataGridView, ByVal boolAutoSizeColumns As Boolean)
		' reset to defaults in case I got modified by previous code

		dgv.AllowUserToAddRows = False
		dgv.AllowUserToDeleteRows = False
		dgv.AllowUserToOrderColumns = False
		dgv.AllowUserToResizeRows = False
		dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
		dgv.MultiSelect = False
		dgv.ReadOnly = True
		dgv.RowHeadersVisible = False
		dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect

		dgv.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
		dgv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

		If boolAutoSizeColumns Then
			dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
		Else
			dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
		End If

	End Sub

#End Region

#Region " Blocks and Attributes Data Tab "

	''' <summary>
	''' A missing BlockID maps to 0. The Lon Nv column is shown only when the selected block's type
	''' is exactly "SIM", and hidden when nothing is selected.
	''' </summary>
	Private Sub dgvBlocks_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvBlocks.SelectionChanged

		Dim dr As DataRow = SwDataGridView.SelectedDataRow(dgvBlocks)
		If dr IsNot Nothing Then
			BlockManager.SetAttributeDataViewRowFilter(SwDataRow.GetIntegerValue(dr, "BlockID", 0, 0))
			ShowHideLonNvAttributeColumn(SwDataRow.GetStringValue(dr, "BlockType", "", "") = "SIM")
		Else
			ShowHideLonNvAttributeColumn(False)
		End If

	End Sub

	Private Sub ShowHideLonNvAttributeColumn(ByVal boolVisible As Boolean)
		Dim dgc As DataGridViewColumn = dgvAttributes.Columns("LonNvDisplayText")
		dgc.Visible = boolVisible
	End Sub

#End Region

#Region " Import File "

	''' <summary>
	''' Lists the node's files whose extension, upper-cased, is BLK or LOG, so "site.blk" appears
	''' and "site.txt" does not. The import button is enabled here only when at least one file was
	''' found.
	''' </summary>
	Private Sub PopulateImportFileList()

		Dim fl As VeltaLiaFileList = QtNode.GetFileList(True, "", "")
		cbxImportFileName.Items.Clear()
		For Each fn As VeltaLiaFileNode In fl
			Dim strExt As String = SwFile.FileSpecFileExt(fn.Name.Value)
			strExt = strExt.ToUpper
			Dim boolInclude As Boolean
			If strExt = "BLK" OrElse strExt = "LOG" Then
				boolInclude = True
			Else
				boolInclude = False
			End If
			If boolInclude Then
				cbxImportFileName.Items.Add(fn.Name.Value)
			End If
		Next fn

		If cbxImportFileName.Items.Count > 0 Then
			cbxImportFileName.SelectedIndex = 0
			btnImportFile.Enabled = True
		End If

	End Sub

	Private Sub cbxImportFileName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxImportFileName.SelectedIndexChanged
		btnImportFile.Enabled = cbxImportFileName.SelectedIndex >= 0
	End Sub

	''' <summary>
	''' After confirmation this only re-enables the import group; the existing database is deleted
	''' later, in the import handler, after a second confirmation.
	''' </summary>
	Private Sub btnReimportBlockDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReimportBlockDatabase.Click
		Dim strMessage As String = "If you reimport the Block Database, you may lose changes that you made to the Block Database.  Refer to the Aldenor Studio User's Guide for more information."
		Dim result As DialogResult = MessageBox.Show(strMessage, "Aldenor Studio", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
		If result = DialogResult.Cancel Then Return

		grpImportBlockDatabase.Enabled = True
		btnReimportBlockDatabase.Visible = False
	End Sub

	''' <summary>
	''' Cancelling the overwrite prompt returns before the wait cursor is set, so there is nothing
	''' to restore on that path.
	''' </summary>
	Private Sub btnImportFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportFile.Click

		Dim strError As String = String.Empty
		Dim strFileNameToImport As String
		Dim strFullFileName As String, strDatabaseFullFileName As String

		strFileNameToImport = CStr(cbxImportFileName.SelectedItem)
		Dim fnFileToImport As VeltaLiaFileNode = GcmDeviceNode.FileManager.FindFileByName(strFileNameToImport)
		If fnFileToImport Is Nothing Then
			strError = "Unable to import '" & strFileNameToImport & "': Unable to find file with node."
			GoTo EndOfFunction
		End If

		' The file node is brought to its latest version before parsing, and any failure stops the
		' import with the file name prefixed to the error.
		fnFileToImport.EnsureLatestVersion(strError)
		If strError <> String.Empty Then
			strError = "Unable to import '" & strFileNameToImport & "': " & strError
			GoTo EndOfFunction
		End If

		If GcmDeviceNode.IsBlockDatabaseImported Then
			Dim strMessage As String = "If you reimport the Block Database, you may lose changes that you made to the Block Database.  Refer to the Aldenor Studio User's Guide for more information." & vbCrLf & vbCrLf & "Continue and Import the Block Database?"
			Dim result As DialogResult = MessageBox.Show(strMessage, "Overwrite the Block Database", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
			If result = DialogResult.Cancel Then Return

			' The existing database file is deleted before the parser writes a new one at the same
			' path.
			SwFile.FileDelete(GcmDeviceNode.BlockDatabaseFullPath)
		End If

		Cursor = Cursors.WaitCursor

		' The parser reads the selected name from the node's current file-system folder.
		strFullFileName = SwFile.FileSpecWithTrailingSlash(QtNode.GetFileSystemCurrentFolder)
		strFullFileName &= CStr(cbxImportFileName.SelectedItem)

		strDatabaseFullFileName = GcmDeviceNode.BlockDatabaseFullPath()

		Dim bpp As New PmAsdBlockParser.BlockParserParameters
		bpp.SourceFileName = strFullFileName
		bpp.DatabaseFileName = strDatabaseFullFileName
		bpp.OriginalFileName = strFullFileName
		bpp.PbStatus = pbImportStatus

		Dim boolSuccess As Boolean = PmAsdBlockParser.AnalyzeFile(bpp)
		' The outcome is judged by the parser's error strings, and a system error takes precedence
		' over a file-format error.
		If bpp.SystemError <> String.Empty Then
			strError = bpp.SystemError
		ElseIf bpp.FileFormatError <> String.Empty Then
			strError = bpp.FileFormatError
		Else
			' After a clean parse, the steps run in this order: device address fields, then the
			' GCM and network numbers read from the new database, then the table flush and the
			' status refresh.
			strError = UpdateDeviceAddressFields()
			If strError <> String.Empty Then GoTo EndOfFunction

			GcmDeviceNode.GcmNumber.Value = GetGcmNumber()
			GcmDeviceNode.NetworkNumber.Value = GetNetNumber()
			BlockManager.FlushDataTables()
			UpdateBlockDatabaseTab()
		End If

EndOfFunction:

		Cursor = Cursors.Arrow

		If strError <> String.Empty Then
			MessageBox.Show(strError, "GCM Block Database Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If

	End Sub

	''' <summary>
	''' Returns an empty string on success, or the block manager's error text.
	''' </summary>
	Private Function UpdateDeviceAddressFields() As String
		Dim strError As String = String.Empty

		' can't proceed if we can't get the block manager

		If BlockManager(strError) Is Nothing Then Return strError

		strError = BlockManager.UpdateDeviceFieldsInBlocksTable
		If strError <> String.Empty Then GoTo EndOfFunction

EndOfFunction:

		Return strError
	End Function

	''' <summary>
	''' Reads DeviceNumber from the Parameters table, giving 0 when the block manager is unavailable
	''' or the query fails.
	''' </summary>
	Private Function GetGcmNumber() As Integer
		Dim strSql As String
		Dim strError As String = String.Empty

		If BlockManager(strError) Is Nothing Then Return 0

		strSql = "SELECT DeviceNumber FROM [Parameters]"
		Return BlockManager.DatabaseConnection.ExecuteScalarInteger(strSql, strError, 0)
	End Function

	''' <summary>
	''' Takes the digits after a prefix of the NetworkName value. NETO is tested before NET, and NET
	''' before N, because "NETO7" also starts with "NET" and "N", and a shorter prefix would leave
	''' unparseable text.
	''' </summary>
	Private Function GetNetNumber() As Integer
		Dim strSql As String
		Dim strError As String = String.Empty
		Dim intNetNumber As Integer = -1

		If BlockManager(strError) Is Nothing Then Return 0

		strSql = "SELECT NetworkName FROM [Parameters]"
		Dim strNetworkName As String = BlockManager.DatabaseConnection.ExecuteScalarString(strSql, strError, "")
		If strNetworkName.StartsWith("NETO") Then
			intNetNumber = SwInteger.Parse(SwString.StrRightAfterString(strNetworkName, "NETO"), -1, "")
		ElseIf strNetworkName.StartsWith("NET") Then
			intNetNumber = SwInteger.Parse(SwString.StrRightAfterString(strNetworkName, "NET"), -1, "")
		ElseIf strNetworkName.StartsWith("NW") Then
			intNetNumber = SwInteger.Parse(SwString.StrRightAfterString(strNetworkName, "NW"), -1, "")
		ElseIf strNetworkName.StartsWith("N") Then
			intNetNumber = SwInteger.Parse(SwString.StrRightAfterString(strNetworkName, "N"), -1, "")
		Else
			'Unrecognized name, not conventional, probably error
		End If

		' Any name that leaves -1, including an unrecognised prefix, becomes network 1, so "NET12"
		' gives 12 while "LAN4" gives 1; only a missing block manager returns 0.
		If intNetNumber = -1 Then intNetNumber = 1
		Return intNetNumber
	End Function

#End Region

End Class
End Namespace
