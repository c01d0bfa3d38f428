' Drives the signal database form's screen list, project browser, Btrieve import and the batch
' jobs that turn shadowed monitor screens into proof images, database block rows, reports and
' exception sheets. The screen grid is rebuilt by LoadScreenListDataGridView, and the Excel export
' reads from the grid manager that the last load created. The project browser is a chain of list
' boxes (project, site, gateway, panel, point), where binding one level's table drives the next
' level's handler. Every generator starts from GetShadowedSignalScreens, which sets each screen's
' back-references before the screen's SSF file is loaded. Long jobs turn the hourglass on, report
' progress through pbGenerateScreensStatus and txtGenerateScreenStatus, stop at the first error,
' and then show either that error or "Done".
Imports System.Collections.Generic
Imports Microsoft.Office.Interop

Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Compiler
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Screens

Imports Aldenor.Data
Imports Aldenor.Drawing
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Office
Imports Aldenor.Reflection

Namespace Node.Devices.Signal
Partial Public Class VeltaLiaFormSignalDatabase
    Inherits System.Windows.Forms.Form

#Region " Monitor Screens "

    ''' <summary>
    ''' Rebuilds the monitor screen grid from the signal system's screen container. A new grid
    ''' manager is created on every call and replaces the previous one, and btnExportToExcel_Click
    ''' exports through whichever manager the latest call created.
    ''' </summary>
    Private Sub LoadScreenListDataGridView()
        ' Called with False here, and when no container comes back the method returns early,
        ' leaving the grid and the existing manager untouched.
        Dim screenContainer As VeltaLiaScreenContainerNode = Me.SignalSystemNode.GetScreenContainerNode(False)

        If screenContainer Is Nothing Then Return

        ' The manager is bound to the parent project of QtNode.
        Me.DataGridViewManager = New VeltaLiaDataGridViewManager(Me.QtNode.ParentProject)
        ' Only these ten screen node properties are shown as grid columns, in this order.
        Dim columnMaskList As New List(Of String)
        columnMaskList.AddRange(New String() {"Name", _
                                              "Description", _
                                              "SignalMonitorFileName", _
                                              "GxIncludeScreen", _
                                              "GxNiagaraDeviceName", _
                                              "GxParentSwid", _
                                              "GxPageName", _
                                              "GxLogicContainerName", _
                                              "GxTreeDescription", _
                                              "GxTreeNodePath"})
        ' The grid is typed to VeltaLiaScreenNode and filled from the container's child screens.
        Me.DataGridViewManager.Initialize(Of VeltaLiaScreenNode)(Me.dgvMonitorScreens, screenContainer.GetChildScreens, columnMaskList)

    End Sub

    ''' <summary>
    ''' Reloads the grid so that it matches the current screen container.
    ''' </summary>
    Private Sub btnMonitorScreensRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMonitorScreensRefresh.Click
        LoadScreenListDataGridView()
    End Sub

    ''' <summary>
    ''' Removes every child screen from the container once the user confirms. Afterwards it
    ''' refreshes the container, the grid and the import monitor file list so that all three agree.
    ''' </summary>
    Private Sub btnMonitorScreensDeleteAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMonitorScreensDeleteAll.Click
        ' Only the Cancel result aborts, so OK continues with the deletion.
        If System.Windows.Forms.MessageBox.Show("Are you sure you want to delete all the screens?", "Delete All Screens?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.Cancel Then Return

        ' Unlike the load routine, this call passes True and does not check the result for
        ' Nothing.
        Dim screenContainer As VeltaLiaScreenContainerNode = Me.SignalSystemNode.GetScreenContainerNode(True)

        ' The loop enumerates the list returned by Clone rather than the container's own child
        ' list, because RemoveChildNode changes that child list during the loop.
        Dim screenList As List(Of VeltaLiaScreenNode) = VeltaLiaNodeList.Clone(screenContainer.GetChildScreens)

        For Each screenNode As VeltaLiaScreenNode In screenList
            screenContainer.RemoveChildNode(screenNode)
        Next

        ' The container is refreshed first, and the grid and import list are reloaded after it so
        ' that they show the emptied container.
        screenContainer.Refresh()

        LoadScreenListDataGridView()
        Me.UpdateImportMonitorFileList()
    End Sub

    ''' <summary>
    ''' Exports the current grid through the grid manager. Excel is made visible only when a
    ''' worksheet comes back, and the collected error text is then passed to the error box.
    ''' </summary>
    Private Sub btnExportToExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExportToExcel.Click
        Dim errorMessage As String = String.Empty
        Dim workSheet As Excel.Worksheet = Me.DataGridViewManager.ExportToExcel(errorMessage)

        If Not (workSheet Is Nothing) Then workSheet.Application.Visible = True

        VeltaLiaMessageBox.ShowError(errorMessage)
    End Sub

#End Region
#Region " Project Tree "

    ''' <summary>
    ''' Binds the project list to the project table and then fills the record panel for the current
    ''' selection. On a load failure it returns the loader's error text and changes nothing.
    ''' </summary>
    Private Function LoadProjectTreeDataGridViews() As String
        Dim errorMessage As String = String.Empty
        Dim projectTable As System.Data.DataTable = Me.SignalProjectTree.LoadProjectTable(errorMessage)

        If projectTable Is Nothing Then Return errorMessage

        ' DisplayMember is set before DataSource so that the list shows project names as soon as
        ' it is bound.
        Me.lbxProjectList.DisplayMember = "ProjectName"
        Me.lbxProjectList.DataSource = projectTable

        ' Calls the shared click handler with a synthetic left click so that the record panel
        ' shows the fields of the project that binding selected. No real click is needed.
        lbxProjectTree_MouseClick(Me.lbxProjectList, New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
        Return errorMessage
    End Function

    ''' <summary>
    ''' First level of the cascade. The selected project's ProjectID loads its sites, and binding
    ''' that site table lets the site handler fill the levels below.
    ''' </summary>
    Private Sub lbxProjectList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxProjectList.SelectedIndexChanged
        Dim errorMessage As String = String.Empty
        Dim projectRow As System.Data.DataRow = Nothing
        ' Items of a list bound to a DataTable are DataRowView objects, so the underlying DataRow
        ' is taken from the view.
        If Not (Me.lbxProjectList.SelectedItem Is Nothing) Then projectRow = CType(Me.lbxProjectList.SelectedItem, System.Data.DataRowView).Row

        ' With no project selected, every list below it is unbound so that none keeps showing data
        ' from an earlier project.
        If projectRow Is Nothing Then
            Me.lbxSiteList.DataSource = Nothing
            Me.lbxGatewayList.DataSource = Nothing
            Me.lbxPanelList.DataSource = Nothing
            Me.lbxPointList.DataSource = Nothing
            Return
        End If

        Dim projectIdentifier As String = SwDataRow.GetStringValue(projectRow, "ProjectID", "", "")
        Dim siteTable As System.Data.DataTable = Me.SignalProjectTree.LoadSiteTable(projectIdentifier, errorMessage)
        If Not (siteTable Is Nothing) Then
            Me.lbxSiteList.DisplayMember = "SiteName"
            Me.lbxSiteList.DataSource = siteTable
        End If

        ' An empty or failed site table gives no selection to drive the site handler, so the
        ' gateway, panel and point lists are cleared here instead.
        If siteTable Is Nothing OrElse siteTable.Rows.Count = 0 Then
            Me.lbxGatewayList.DataSource = Nothing
            Me.lbxPanelList.DataSource = Nothing
            Me.lbxPointList.DataSource = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Second level of the cascade. The selected site's SiteID loads its gateways, and lists
    ''' further down are cleared when there is no site or no gateway.
    ''' </summary>
    Private Sub lbxSiteList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxSiteList.SelectedIndexChanged
        Dim errorMessage As String = String.Empty
        Dim siteRow As System.Data.DataRow = Nothing
        If Not (Me.lbxSiteList.SelectedItem Is Nothing) Then siteRow = CType(Me.lbxSiteList.SelectedItem, System.Data.DataRowView).Row

        If siteRow Is Nothing Then
            Me.lbxGatewayList.DataSource = Nothing
            Me.lbxPanelList.DataSource = Nothing
            Me.lbxPointList.DataSource = Nothing
            Return
        End If

        Dim siteIdentifier As String = SwDataRow.GetStringValue(siteRow, "SiteID", "", "")
        Dim gatewayTable As System.Data.DataTable = Me.SignalProjectTree.LoadGatewayTable(siteIdentifier, errorMessage)
        If Not (gatewayTable Is Nothing) Then
            Me.lbxGatewayList.DisplayMember = "GatewayName"
            Me.lbxGatewayList.DataSource = gatewayTable
        End If

        ' With no gateway rows, the panel and point lists would otherwise keep the previous site's
        ' data, so they are cleared explicitly.
        If gatewayTable Is Nothing OrElse gatewayTable.Rows.Count = 0 Then
            Me.lbxPanelList.DataSource = Nothing
            Me.lbxPointList.DataSource = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Third level of the cascade. Panels are looked up by both SiteID and GatewayID, and both
    ''' values are read from the gateway row itself.
    ''' </summary>
    Private Sub lbxGatewayList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxGatewayList.SelectedIndexChanged
        Dim errorMessage As String = String.Empty
        Dim gatewayRow As System.Data.DataRow = Nothing
        If Not (Me.lbxGatewayList.SelectedItem Is Nothing) Then gatewayRow = CType(Me.lbxGatewayList.SelectedItem, System.Data.DataRowView).Row

        If gatewayRow Is Nothing Then
            Me.lbxPanelList.DataSource = Nothing
            Me.lbxPointList.DataSource = Nothing
            Return
        End If

        Dim siteIdentifier As String = SwDataRow.GetStringValue(gatewayRow, "SiteID", "", "")
        Dim gatewayIdentifier As String = SwDataRow.GetStringValue(gatewayRow, "GatewayID", "", "")
        Dim panelTable As System.Data.DataTable = Me.SignalProjectTree.LoadPanelTable(siteIdentifier, gatewayIdentifier, errorMessage)
        If Not (panelTable Is Nothing) Then
            Me.lbxPanelList.DisplayMember = "PanelVerboseName"
            Me.lbxPanelList.DataSource = panelTable
        End If

        ' With no panels, nothing selects a panel, so the point list is cleared here.
        If panelTable Is Nothing OrElse panelTable.Rows.Count = 0 Then
            Me.lbxPointList.DataSource = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Last level of the cascade. Points are keyed by the three identifiers SiteID, GatewayID and
    ''' PanelID, all of them read from the selected panel row.
    ''' </summary>
    Private Sub lbxPanelList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxPanelList.SelectedIndexChanged
        Dim errorMessage As String = String.Empty
        Dim panelRow As System.Data.DataRow = Nothing
        If Not (Me.lbxPanelList.SelectedItem Is Nothing) Then panelRow = CType(Me.lbxPanelList.SelectedItem, System.Data.DataRowView).Row

        If panelRow Is Nothing Then
            Me.lbxPointList.DataSource = Nothing
            Return
        End If

        Dim siteIdentifier As String = SwDataRow.GetStringValue(panelRow, "SiteID", "", "")
        Dim gatewayIdentifier As String = SwDataRow.GetStringValue(panelRow, "GatewayID", "", "")
        Dim panelIdentidier As String = SwDataRow.GetStringValue(panelRow, "PanelID", "", "")
        Dim pointTable As System.Data.DataTable = Me.SignalProjectTree.LoadPointTable(siteIdentifier, gatewayIdentifier, panelIdentidier, errorMessage)
        If Not (pointTable Is Nothing) Then
            Me.lbxPointList.DisplayMember = "PointVerboseName"
            Me.lbxPointList.DataSource = pointTable
        End If

    End Sub

    ''' <summary>
    ''' Shared by all five lists. It rebuilds tpanProjectTreeRecord as a two-column name/value sheet
    ''' for the clicked list's selected row. For example, a row from a four-column table gives four
    ''' rows of 20 pixels each, with the column name in cell 0 and the value in cell 1.
    ''' </summary>
    Private Sub lbxProjectTree_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbxProjectList.MouseClick, lbxSiteList.MouseClick, lbxGatewayList.MouseClick, lbxPanelList.MouseClick, lbxPointList.MouseClick
        Dim senderListBox As ListBox = CType(sender, ListBox)
        ' Returns quietly when no item is selected, such as a click on an empty list, so the panel
        ' keeps the last record shown.
        If (senderListBox Is Nothing) OrElse (senderListBox.SelectedItem Is Nothing) Then Return

        Dim view As DataRowView = CType(senderListBox.SelectedItem, DataRowView)
        If view Is Nothing Then Return

        Dim recordRow As DataRow = view.Row
        If recordRow Is Nothing Then Return

        ' Layout is suspended while the controls are replaced so that the panel recalculates only
        ' once, at ResumeLayout.
        Me.tpanProjectTreeRecord.SuspendLayout()
        Me.tpanProjectTreeRecord.Controls.Clear()
        ' There is one panel row per column of the source table, whatever list the row came from.
        Me.tpanProjectTreeRecord.RowCount = recordRow.Table.Columns.Count
        Me.tpanProjectTreeRecord.ColumnCount = 2
        ' Old row styles are removed before new ones are added, because otherwise styles from a
        ' previous, longer record would stay behind.
        Me.tpanProjectTreeRecord.RowStyles.Clear()

        For i As Integer = 0 To Me.tpanProjectTreeRecord.RowCount - 1
            Me.tpanProjectTreeRecord.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next

        For i As Integer = 0 To recordRow.Table.Columns.Count - 1
            Dim recordColumn As DataColumn = recordRow.Table.Columns(i)
            Dim nameLabel As New Label()
            nameLabel.AutoSize = True
            nameLabel.TextAlign = ContentAlignment.MiddleLeft
            ' Column names are passed through SwString.StrUncram before they are shown.
            nameLabel.Text = SwString.StrUncram(recordColumn.ColumnName)
            Me.tpanProjectTreeRecord.Controls.Add(nameLabel, 0, i)

            Dim valueBox As New Label()
            valueBox.AutoSize = False
            valueBox.TextAlign = ContentAlignment.MiddleLeft
            ' Value labels fill their cell without auto-sizing so that long values stay inside the
            ' second column.
            valueBox.Dock = DockStyle.Fill
            valueBox.Text = recordRow.Item(i).ToString()
            Me.tpanProjectTreeRecord.Controls.Add(valueBox, 1, i)
        Next

        Me.tpanProjectTreeRecord.ResumeLayout()
    End Sub

#End Region
#Region " Connection Load "
    ''' <summary>
    ''' Re-imports the project database from the Btrieve PROJECT folder under the signal folder into
    ''' the signal database file. It then reopens the connection, reloads the project lists and
    ''' shows the importer's message log.
    ''' </summary>
    Private Sub btnImportProjectDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportProjectDatabase.Click
        SwForm.HourglassOn(Me)
        ' The form's connection is closed before the importer writes to the database file, and it
        ' is reopened only after the import has finished.
        Me.SignalDatabaseConnection.Close()

        ' The import resources are read from the application folder, under
        ' Resources\Databases\Signal Project Import.
        Dim importPath As String = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\Signal Project Import"
        Dim messageCollection As SwMessageCollection = New SwMessageCollection

        messageCollection.AddMessage("Starting Import from Btreive", SwMessageType.eTrace, 0, 0)
        VeltaLiaSignalProjectImporter.ImportProjectFromBtrieve(SignalSystemNode.SignalFolderFullPath(False, "") & "\PROJECT", _
                                                           importPath, _
                                                           SignalSystemNode.SignalDatabaseFullPath(), _
                                                           messageCollection)
        messageCollection.AddMessage("Completed Import from Btreive", SwMessageType.eTrace, 0, 0)

        SwForm.HourglassOff(Me)
        ' After reopening, the project lists are reloaded so that they show the newly imported
        ' data.
        Me.SignalDatabaseConnection.Open("")
        LoadProjectTreeDataGridViews()

        If Not (messageCollection Is Nothing) Then
            ' The collected messages are joined with CRLF into one log and shown in a single box.
            Dim messageLog As String = messageCollection.GetMessageLog(False, vbCrLf)
            VeltaLiaMessageBox.ShowMessage(messageLog)
        End If
    End Sub
#End Region
#Region " Generate Signal File(s) "

    ''' <summary>
    ''' Collects the screens of type SignalMonitorFileShadow from every screen container of the
    ''' signal system. It also sets each screen's SignalSystemNode and ParentScreenContainer, which
    ''' the later load and export calls depend on.
    ''' </summary>
    Private Function GetShadowedSignalScreens() As VeltaLiaScreenList
        Dim screenList As New VeltaLiaScreenList

        For Each screenContainer As VeltaLiaScreenContainerNode In Me.SignalSystemNode.GetChildScreenContainers

            For Each screenNode As VeltaLiaScreenNode In screenContainer.GetChildScreens

                If (screenNode.ScreenType.Value = VeltaLiaScreenType.SignalMonitorFileShadow) Then
                    screenList.Add(screenNode)
                    screenNode.SignalSystemNode = Me.SignalSystemNode
                    screenNode.ParentScreenContainer = screenContainer
                End If

            Next

        Next

        Return screenList
    End Function

    ''' <summary>
    ''' Writes a GIF proof image for each shadowed screen. The progress bar is scaled to the screen
    ''' count and advanced once per screen, and the first failure stops the batch.
    ''' </summary>
    Private Sub btnGenerateProofSheets_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGenerateProofSheets.Click
        Dim errorMessage As String = String.Empty

        SwForm.HourglassOn(Me)

        Dim signalScreenList As VeltaLiaScreenList = Me.GetShadowedSignalScreens

        Me.pbGenerateScreensStatus.Value = 0
        Me.pbGenerateScreensStatus.Maximum = signalScreenList.Count

        ' Colour, greyscale, vector and micro-point output are all switched on, and the signal
        ' system is attached, before any screen is generated.
        Dim signalCompilerParameters As New VeltaLiaCompilerParameters()
        signalCompilerParameters.ScreenGenerator = New VeltaLiaScreenGeneratorParameters()
        signalCompilerParameters.ScreenGenerator.GenerateMicroPointImage = True
        signalCompilerParameters.ScreenGenerator.IsVectorImage = True
        signalCompilerParameters.ScreenGenerator.SignalColorScreen = True
        signalCompilerParameters.ScreenGenerator.SignalGreyScaleScreen = True
        signalCompilerParameters.Signal = SignalSystemNode

        For Each screenNode As VeltaLiaScreenNode In signalScreenList
            Me.txtGenerateScreenStatus.Text = "Generating Proof Sheet for " & screenNode.Name.Value & "..."
            SwProgressBar.IncrementValue(Me.pbGenerateScreensStatus)

            screenNode.SignalSystemNode = Me.SignalSystemNode
            ' The SSF file is loaded using the system's source screen width and the generator's
            ' output width.
            errorMessage = screenNode.LoadSignalSsfFile(SignalSystemNode.SourceScreenWidth.Value, _
                                                        signalCompilerParameters.ScreenGenerator.GeneratedScreenWidth)
            If errorMessage <> String.Empty Then Exit For

            ' Shadow elements are built from the SSF file only when the screen has no child
            ' elements yet, so screens that already have elements keep them.
            If screenNode.ChildElements.Count = 0 Then
                errorMessage = screenNode.CreateShadowElementsFromSignalSsfFile()
                If errorMessage <> String.Empty Then Exit For
            End If

            Dim proofImage As System.Drawing.Bitmap = screenNode.GenerateImage(signalCompilerParameters, errorMessage)
            ' When no image comes back, the loop stops, and any text that GenerateImage put into
            ' errorMessage is shown after it.
            If proofImage Is Nothing Then Exit For

            ' The proof is saved next to the screen's managed file, with the suffix "_~Proof
            ' Sheet.gif".
            Dim fileNameAndPath As String = screenNode.GetManagedFileFullPath("_~Proof Sheet.gif", True)
            errorMessage = SwDrawingCs.SaveBitmapToGif(proofImage, fileNameAndPath)
            ' The bitmap is disposed before the save result is checked, so it is released whether
            ' or not the save worked.
            proofImage.Dispose()
            If errorMessage <> String.Empty Then
                errorMessage = "Unable to save to '" & fileNameAndPath & "': " & errorMessage
                Exit For
            End If
        Next

        ' Cleanup runs after both normal completion and an early Exit For, so the hourglass and
        ' status text are always reset.
        SwForm.HourglassOff(Me)
        Me.txtGenerateScreenStatus.Text = String.Empty

        If errorMessage <> String.Empty Then
            MessageBox.Show(errorMessage)
        Else
            MessageBox.Show("Done")
        End If

    End Sub

#End Region

#Region " Update Shadow Link Commands Based on PM_GEN_nn Fields "

    ''' <summary>
    ''' Rebuilds the MonitorFileBlocks table. All existing rows are deleted, and then each shadowed
    ''' screen's SSF blocks are written through one shared command.
    ''' </summary>
    Private Sub btnGenerateSignalBlocksToDatabase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenerateSignalBlocksToDatabase.Click
        Dim errorMessage As String = String.Empty

        SwForm.HourglassOn(Me)

        Dim signalScreenList As VeltaLiaScreenList = Me.GetShadowedSignalScreens
        Me.pbGenerateScreensStatus.Value = 0
        Me.pbGenerateScreensStatus.Maximum = signalScreenList.Count

        Dim compilerParameters As New VeltaLiaScreenGeneratorParameters()
        compilerParameters.GenerateMicroPointImage = True
        compilerParameters.IsVectorImage = True
        compilerParameters.SignalColorScreen = True
        compilerParameters.SignalGreyScaleScreen = True

        ' Opens a separate connection for this run. Every exit goes through lblDone, so the
        ' hourglass is turned off and the connection is closed.
        Dim signalConnection As New SwDbConnection(SignalSystemManager.SignalDatabaseFullPath)
        Dim signalCommand As SwDbCommand = signalConnection.Open(errorMessage)
        If signalCommand Is Nothing Then GoTo lblDone

        ' The delete runs before any export, so if a later screen fails, the table holds only the
        ' blocks of the screens processed before it.
        Dim sqlStatement As String = "DELETE * FROM MonitorFileBlocks"
        signalCommand.ExecuteNonQuery(sqlStatement, errorMessage)
        If errorMessage <> String.Empty Then GoTo lblDone

        For Each screenNode As VeltaLiaScreenNode In signalScreenList
            Me.txtGenerateScreenStatus.Text = "Updating Monitor File Block table in database for " & screenNode.SignalMonitorFileName.Value & "..."
            SwProgressBar.IncrementValue(Me.pbGenerateScreensStatus)

            screenNode.SignalSystemNode = Me.SignalSystemNode
            ' The width arguments here come from the standalone generator parameters rather than
            ' from a full compiler parameter set.
            errorMessage = screenNode.LoadSignalSsfFile(SignalSystemNode.SourceScreenWidth.Value, compilerParameters.GeneratedScreenWidth)
            If errorMessage <> String.Empty Then Exit For

            ' Each screen appends its blocks through the command that was opened above.
            errorMessage = screenNode.ExportSsfBlocksToSignalDatabase(signalCommand)
            If errorMessage <> String.Empty Then Exit For
        Next


lblDone:
        SwForm.HourglassOff(Me)
        Me.txtGenerateScreenStatus.Text = String.Empty

        If Not (signalConnection Is Nothing) Then signalConnection.Close()

        If errorMessage <> String.Empty Then
            MessageBox.Show(errorMessage)
        Else
            MessageBox.Show("Done")
        End If

    End Sub

    ''' <summary>
    ''' Passes the shadowed screens and the progress bar to the signal system manager, which updates
    ''' the PM_GEN fields of the block table, and then reports the result.
    ''' </summary>
    Private Sub btnGenerateSignalUpdateBlockDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateSignalUpdateBlockDatabase.Click
        Dim errorMessage As String = String.Empty

        SwForm.HourglassOn(Me)
        Dim screenNodes As VeltaLiaScreenList = Me.GetShadowedSignalScreens()
        errorMessage = Me.SignalSystemManager.UpdateMonitorFileBlockDatabasePmGenFields(screenNodes, Me.pbGenerateScreensStatus)

        SwForm.HourglassOff(Me)

        If errorMessage <> String.Empty Then
            MessageBox.Show(errorMessage)
        Else
            MessageBox.Show("Done")
        End If

    End Sub

    ''' <summary>
    ''' Reads every MonitorFileBlocks row, ordered by file and block number, and writes an Excel
    ''' report whose name reflects the chosen filters.
    ''' </summary>
    Private Sub btnGenerateSignalBlockReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGenerateSignalBlockReport.Click
        Dim errorMessage As String = String.Empty

        SwForm.HourglassOn(Me)

        Dim signalConnection As New SwDbConnection(SignalSystemManager.SignalDatabaseFullPath)
        Dim signalCommand As SwDbCommand = signalConnection.Open(errorMessage)
        If signalCommand Is Nothing Then GoTo lblDone


        Dim sqlSelect As String = "SELECT * FROM MonitorFileBlocks ORDER BY SsfFileName, SsfBlockNumber"
        Dim blocks As System.Data.DataTable = signalConnection.ExecuteDataTable(sqlSelect, "Blocks", errorMessage)
        If blocks Is Nothing Then GoTo lblDone

        ' The numeric up-down's decimal value is converted to Integer. A value above zero marks
        ' the report as "Selected" unless exceptions-only is ticked.
        Dim exceptionMinumumReportCode As Integer = CInt(Me.nudMinimumReportCode.Value)
        Dim reportExtension As String = String.Empty

        If chkBlockReportOnlyPoints.Checked Then
            reportExtension = "Signal Point Report "
        Else
            reportExtension = "Signal Block Report "
        End If

        ' The exceptions-only option takes precedence over the minimum code. For example, with
        ' points-only ticked, exceptions-only unticked and a minimum code of 3, the name is
        ' "Signal Point Report (Selected).xls".
        If chkBlockReportOnlyExceptions.Checked Then
            reportExtension += "(Exceptions).xls"
        ElseIf exceptionMinumumReportCode > 0 Then
            reportExtension += "(Selected).xls"
        Else
            reportExtension += "(Full).xls"
        End If

        Dim reportFullPath As String = Me.QtNode.GetManagedFileFullPath(reportExtension, True)
        errorMessage = VeltaLiaSignalSystemManager.GenerateMonitorBlockReport(blocks, _
                                                                            True, _
                                                                            reportFullPath, _
                                                                            exceptionMinumumReportCode, _
                                                                            chkBlockReportOnlyExceptions.Checked, _
                                                                            chkBlockReportOnlyPoints.Checked, _
                                                                            Me.pbGenerateScreensStatus)
        If errorMessage <> String.Empty Then GoTo lblDone

lblDone:
        SwForm.HourglassOff(Me)

        If Not (signalConnection Is Nothing) Then signalConnection.Close()

        ' The file list is refreshed even after an error, so any partly written report file shows
        ' up. This handler shows a message only on error and never shows "Done".
        Me.SignalSystemNode.FileManager.RefreshList()

        If errorMessage <> String.Empty Then
            MessageBox.Show(errorMessage)
        End If
    End Sub

    ''' <summary>
    ''' Builds the point exception summary workbook from the point rows of MonitorFileBlocks, and
    ''' shows a message only on failure.
    ''' </summary>
    Private Sub btnGeneratePointExceptionSummary_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGeneratePointExceptionSummary.Click
        Dim errorMessage As String = String.Empty

        SwForm.HourglassOn(Me)

        Dim signalConnection As New SwDbConnection(SignalSystemManager.SignalDatabaseFullPath)
        Dim signalCommand As SwDbCommand = signalConnection.Open(errorMessage)
        If signalCommand Is Nothing Then GoTo lblDone

        ' Only rows flagged IsPoint = True are read, in file and block-number order.
        Dim sqlMnemonicSelect As String = "SELECT * FROM MonitorFileBlocks WHERE IsPoint = True ORDER BY SsfFileName, SsfBlockNumber"
        Dim points As System.Data.DataTable = signalConnection.ExecuteDataTable(sqlMnemonicSelect, "Points", errorMessage)
        If points Is Nothing Then GoTo lblDone

        Dim reportExtension As String = String.Empty
        reportExtension = "Signal Point Exception Summary Report.xls"

        Dim reportFullPath As String = Me.QtNode.GetManagedFileFullPath(reportExtension, True)
        errorMessage = VeltaLiaSignalSystemManager.GeneratePointExceptionSummaryReport(points, True, reportFullPath, Me.pbGenerateScreensStatus)
        If errorMessage <> String.Empty Then GoTo lblDone

lblDone:
        SwForm.HourglassOff(Me)

        If Not (signalConnection Is Nothing) Then signalConnection.Close()

        Me.SignalSystemNode.FileManager.RefreshList()

        If errorMessage <> String.Empty Then
            MessageBox.Show(errorMessage)
        End If
    End Sub

    ''' <summary>
    ''' Checks every block of every shadowed screen's SSF file and collects two kinds of problem as
    ''' CSV lines: blocks of unknown type, and valid screen links whose target monitor file is not
    ''' among the shadowed screens. The lines are shown as a formatted Excel sheet, and that sheet
    ''' is also saved as "Signal Block Exceptions.xls" in the node's current folder.
    ''' </summary>
    Private Sub btnGenerateSignalValidateBlocks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGenerateSignalValidateBlocks.Click
        Dim errorMessage As String = String.Empty
        Dim exceptionCount As Integer
        Dim exceptionData As New System.Text.StringBuilder
        Dim exceptionFile As String = String.Empty

        ' The header names eight columns, and the AutoFitColumns call below covers columns 1 to 8
        ' to match.
        exceptionData.Append("MonitorFileName,BlockNumber,ErrorMessage,BlockType,X,Y,XScaled,YScaled" + vbCrLf)
        SwForm.HourglassOn(Me)

        Dim signalScreenList As VeltaLiaScreenList = Me.GetShadowedSignalScreens
        Me.pbGenerateScreensStatus.Value = 0
        Me.pbGenerateScreensStatus.Maximum = signalScreenList.Count

        For Each screenNode As VeltaLiaScreenNode In signalScreenList
            Me.txtGenerateScreenStatus.Text = "Verifying " & screenNode.SignalMonitorFileName.Value & "..."
            SwProgressBar.IncrementValue(Me.pbGenerateScreensStatus)

            screenNode.SignalSystemNode = Me.SignalSystemNode
            ' Unlike the other generators, this loads with a fixed 800 for both widths instead of
            ' the system and generator widths. A load error jumps straight to cleanup, so no sheet
            ' is produced.
            errorMessage = screenNode.LoadSignalSsfFile(800, 800)
            If errorMessage <> String.Empty Then GoTo lblDone

            Dim ssfFile As VeltaLiaSignalSsfFile = screenNode.SignalSsfFile
            Dim ssfBlockType As String = String.Empty

            For Each ssfBlock As VeltaLiaSignalSsfBlock In ssfFile.Blocks
                ' The error text is reset for each block so that only a problem found in this
                ' block adds a CSV line.
                errorMessage = String.Empty

                Select Case ssfBlock.BlockType
                    Case VeltaLiaSignalSsfBlock.SsfBlockType.Unknown
                        errorMessage = "Unknown Block Type"
                        ' For unknown blocks, the type column holds the raw block type as four hex
                        ' digits with an "&H" prefix.
                        ssfBlockType = "&H" & SwString.StrHex(ssfBlock.BlockType, 4)

                    Case VeltaLiaSignalSsfBlock.SsfBlockType.MonitorScreenLink
                        ' Inside the Select, this Continue For moves on to the next block, so link
                        ' blocks marked invalid are never checked.
                        If ssfBlock.BlockIsValid = False Then Continue For
                        ' A link counts as resolved when its LinkCommand matches the monitor file
                        ' name of any screen in the shadowed list.
                        Dim linkedScreen As VeltaLiaScreenNode = signalScreenList.FindBySignalMonitorFileName(ssfBlock.LinkCommand)
                        If linkedScreen Is Nothing Then
                            errorMessage = "Linked to unavailable Monitor File '" & ssfBlock.LinkCommand & "'"
                            ssfBlockType = ssfBlock.BlockType.ToString
                        End If

                    ' All other block types add no exception.
                    Case Else

                End Select

                If errorMessage <> String.Empty Then
                    exceptionCount += 1
                    ' Fields are joined with commas but are not quoted, so a comma inside an error
                    ' message or file name would split that field in Excel.
                    exceptionData.Append(SwFile.FileSpecFileName(SwFile.FileSpecFileName(ssfFile.FileNameFullPath)) + "," + _
                                         CStr(ssfBlock.BlockNumber) + ", " + _
                                         errorMessage + ", " + _
                                         ssfBlockType + "," + _
                                         CStr(ssfBlock.X) + "," + _
                                         CStr(ssfBlock.Y) + "," + _
                                         CStr(ssfBlock.XScaled) + "," + _
                                         CStr(ssfBlock.YScaled) + vbCrLf)
                End If

            Next

        Next

        If exceptionCount > 0 Then
            ' The CSV is written to a temporary file under the application's Temp folder and
            ' opened in Excel from there.
            exceptionFile = SwFile.TempFileGetName(SwFile.ApplicationPathWithTrailingSlash() + "Temp", "MonitorFileExceptions") & ".csv"
            Dim excelApplication As Excel.Workbook = SwExcel.Application.OpenCsvFromString(exceptionData.ToString(), exceptionFile, errorMessage)
            If errorMessage <> String.Empty Then GoTo lblDone

            Dim activeSheet As Excel.Worksheet = SwExcel.Workbook.GetActiveWorksheet(excelApplication)
            SwExcel.ManualReports.CsvBoldHeadingRow(activeSheet, 1, True)
            SwExcel.Range.AutoFitColumns(activeSheet, 1, 8, -1)
            ' Column 2 holds the block number.
            SwExcel.Range.CenterColumn(activeSheet, 2)
            SwExcel.ManualReports.SetPageSetup(activeSheet, Excel.XlPageOrientation.xlPortrait)
            SwExcel.Worksheet.SetWorksheetName(activeSheet, "Monitor Link Exceptions")

            ' The workbook is saved in the older xlWorkbookNormal format, with an .xls name, in
            ' the QtNode's current file system folder.
            Dim exceptionReportFullPath As String = SwFile.FileSpecWithTrailingSlash(Me.QtNode.GetFileSystemCurrentFolder()) & "Signal Block Exceptions.xls"
            If exceptionReportFullPath <> String.Empty Then
                If exceptionCount > 0 Then
                    errorMessage = SwExcel.Workbook.SaveAs(excelApplication, _
                                                           exceptionReportFullPath, _
                                                           True, _
                                                           Excel.XlFileFormat.xlWorkbookNormal)
                    If errorMessage <> String.Empty Then GoTo lblDone
                End If
            End If

            ' Excel is shown only after a successful save. Any save error jumps past this to
            ' cleanup.
            excelApplication.Application.Visible = True

        Else
            MessageBox.Show("There are no exceptions in the Signal Monitor File Blocks")

        End If
' Cleanup deletes the temporary CSV after success and after every jump here, and refreshes the
' file list so that the saved workbook appears.
lblDone:
        If exceptionFile <> String.Empty Then SwFile.FileDelete(exceptionFile, False)

        SwForm.HourglassOff(Me)
        Me.txtGenerateScreenStatus.Text = String.Empty
        Me.SignalSystemNode.FileManager.RefreshList()

        If errorMessage <> String.Empty Then
            MessageBox.Show(errorMessage)
        End If

    End Sub

    ''' <summary>
    ''' Asks the signal system manager to clear the PM_GEN fields in the block database, then shows
    ''' either its error text or "Done".
    ''' </summary>
    Private Sub btnGenerateSignalClearPmGenFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateSignalClearPmGenFields.Click
        Dim errorMessage As String = String.Empty
        SwForm.HourglassOn(Me)
        errorMessage = Me.SignalSystemManager.ClearMonitorFileBlockDatabasePmGenFields()
        SwForm.HourglassOff(Me)

        If errorMessage <> String.Empty Then
            MessageBox.Show(errorMessage)
        Else
            MessageBox.Show("Done")
        End If

    End Sub


#End Region

End Class
End Namespace
