' Provides a property page for a schedule container node that stores nothing on the node itself;
' its work happens in a separate property sheet window and in importing schedules from GCM
' devices. The Edit button builds one property sheet bound to the container the first time, hooks
' its delete and insert events, and reuses that sheet on later clicks; the Disposed handler
' unhooks and disposes it. The insert and delete handlers change the container's child nodes
' directly and then repopulate the sheet so the grid matches. Loading the page fills the device
' combo from the network tree, and choosing a device enables importing its WEEK and OSS blocks as
' GCM schedules.
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Schedules

Namespace UI.Node.Schedules
Public Class VeltaLiaTabPageUctSchedules
    Inherits VeltaLiaPropertyPageUserControl

    ''' <summary>
    ''' Always False, because edits go straight into the container's child nodes through the
    ''' property sheet handlers, so the page never holds pending changes.
    ''' </summary>
    Public Overrides Function IsPageDirty() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The only load step is rebuilding the device combo, so each load reflects the network tree's
    ''' current GCM devices; the result is always String.Empty.
    ''' </summary>
    Public Overrides Function LoadPageFromNode() As String
        'Nothing loaded from Node, everything is in the Schedules Container
        PopulateImportFromDeviceList()
        Return String.Empty
    End Function

    Public Overrides Function SavePageToNode() As String
        'Nothing saved to Node
        Return String.Empty
    End Function

    ''' <summary>
    ''' Always True, since the page has no input fields of its own to check.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' QtNode must be a VeltaLiaScheduleContainerNode, or CType throws InvalidCastException.
    ''' </summary>
    Public Function ScheduleContainer() As VeltaLiaScheduleContainerNode
        ' Every handler that edits schedules reaches the container through this cast.
        Return CType(QtNode, VeltaLiaScheduleContainerNode)
    End Function

    ''' <summary>
    ''' Stays Nothing until ShowPropertySheet first runs, and is set back to Nothing when the page
    ''' is disposed.
    ''' </summary>
    Private mvarPropertySheet As VeltaLiaFormPropertySheet
    Public Property PropertySheet() As VeltaLiaFormPropertySheet
        Get
            Return mvarPropertySheet
        End Get
        Set(ByVal value As VeltaLiaFormPropertySheet)
            mvarPropertySheet = value
        End Set
    End Property

    ''' <summary>
    ''' The sheet only hides itself when closed, so it lives on after use; the page unhooks its two
    ''' handlers before disposing it so the sheet no longer calls back into this page.
    ''' </summary>
    Private Sub Page_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        If PropertySheet IsNot Nothing Then
            RemoveHandler Me.PropertySheet.DeleteRows, AddressOf PropertySheet_DeleteRows
            RemoveHandler Me.PropertySheet.InsertRow, AddressOf PropertySheet_InsertRow
            PropertySheet.Dispose()
            PropertySheet = Nothing
        End If
    End Sub

    Private Sub btnEditSchedules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditSchedules.Click
        ShowPropertySheet()
    End Sub

    ''' <summary>
    ''' Builds and wires the sheet only on the first call; later calls show the same hidden instance
    ''' with its edits intact.
    ''' </summary>
    Private Sub ShowPropertySheet()
        'Create a VeltaLiaFormPropertySheet and populate it with the Schedules
        If PropertySheet Is Nothing Then
            PropertySheet = New VeltaLiaFormPropertySheet()
            ' Binding to the container comes before the other settings and before
            ' PopulatePropertySheet, which fills the grid from that container.
            PropertySheet.Initialize(ScheduleContainer(), "Schedules", True)
            'setting HideOnUserClose tells the PropertySheet to just hide it's self instead of disposing itself when user closes the form.
            'This then allows us to Show it again with all changes intact.
            PropertySheet.HideOnUserClose = True
            PropertySheet.AllowDeleteRows = True
            PropertySheet.AllowInsertRows = True
            PropertySheet.mnuInsertObject.Text = "&Insert Schedule"
            AddHandler Me.PropertySheet.DeleteRows, AddressOf PropertySheet_DeleteRows
            AddHandler Me.PropertySheet.InsertRow, AddressOf PropertySheet_InsertRow
            ' Handlers are attached before the first populate, so the insert and delete menu items
            ' already work once the grid is filled.
            PropertySheet.PopulatePropertySheet()
        End If

        'Show and bring to front
        PropertySheet.Show()
        ' Setting Normal restores the window if the user had minimized it.
        PropertySheet.WindowState = FormWindowState.Normal

    End Sub

    ''' <summary>
    ''' Deletes the grid's selected schedules after the user confirms, then repopulates the grid so
    ''' it no longer shows rows whose nodes are gone.
    ''' </summary>
    Public Sub PropertySheet_DeleteRows(ByVal sender As Object, ByVal e As EventArgs)
        'This code is similar to code in the PropertySheet_DeleteRows in VeltaLiaRbFormManagerNode.vb
        Dim dgvManager As VeltaLiaDataGridViewManager = PropertySheet.DataGridViewManager
        Dim rowsToDelete As DataGridViewSelectedRowCollection = dgvManager.DataGridView.SelectedRows
        ' For example, three selected rows give "3 selected Schedules" and one row gives "selected
        ' Schedule".
        Dim msg As String = SwString.IIf(rowsToDelete.Count = 1, "selected Schedule", rowsToDelete.Count.ToString() & " selected Schedules")
        If VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to delete the " & msg, MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then Exit Sub

        For Each row As DataGridViewRow In rowsToDelete
            ' Rows with no node behind them are skipped.
            Dim rowNode As VeltaLiaNode = dgvManager.GetQtNode(row.Index)
            If rowNode IsNot Nothing Then
                ' The node is detached from the container's child list before it is deleted.
                ScheduleContainer.RemoveChildNode(rowNode.CastToGraphNode())
                rowNode.DeleteNode()
            End If
        Next

        'Refresh data in PropertySheet
        PropertySheet.PopulatePropertySheet()
    End Sub

    ''' <summary>
    ''' Adds one new Custom schedule with the next free "Schedule n" name, placed below the last
    ''' selected row when there is one.
    ''' </summary>
    Public Sub PropertySheet_InsertRow(ByVal sender As Object, ByVal e As EventArgs)
        'This code is similar to code in PropertySheet_InsertRow in VeltaLiaRbFormManagerNode.vb
        Dim errorMsg As String = String.Empty

        Dim newSchedule As VeltaLiaScheduleNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.CreateGraphNode(Of VeltaLiaScheduleNode)("Schedule", errorMsg)
        ' When the graph cannot create the node, the handler returns without showing errorMsg.
        If newSchedule Is Nothing Then Exit Sub

        ' The new number is one past the highest index parsed from names with the "Schedule "
        ' prefix; for example, if the names give 2 and 7 the new name is "Schedule 8", gaps are
        ' not reused, and an empty container gives "Schedule 1".
        Dim maxIndex As Integer = 0
        Dim reserveIndexText As String
        For Each schedule As VeltaLiaScheduleNode In ScheduleContainer.GetChildSchedules
            'Parse any index values from Name that follow the ReserveName
            Dim index As Integer = 0
            reserveIndexText = "Schedule "
            If SwString.StrParsePrefixAndIndex(schedule.Name.Value, reserveIndexText, index) Then
                maxIndex = Math.Max(maxIndex, index)
            End If
        Next
        newSchedule.Name.Value = "Schedule " & (maxIndex + 1).ToString()
        newSchedule.ScheduleType.Value = VeltaLiaScheduleType.Custom 'Only allow creation of Custom Schedules
        ' -1 means no row is selected, and the schedule is then added with position None.
        Dim selectedRowIndex As Integer = PropertySheet.DataGridViewManager.GetLastSelectedRowIndex
        If selectedRowIndex <> -1 Then
            Dim selectedQtNode As VeltaLiaNode = PropertySheet.DataGridViewManager.GetQtNode(selectedRowIndex)
            ScheduleContainer.AddChildNode(newSchedule, VeltaLiaNodeMovePosition.Below, selectedQtNode.CastToGraphNode)
        Else
            ScheduleContainer.AddChildNode(newSchedule, VeltaLiaNodeMovePosition.None, Nothing)
        End If

        'Refresh data in PropertySheet
        PropertySheet.PopulatePropertySheet()
    End Sub

    Private Sub PopulateImportFromDeviceList()
        'Populates the cbxImportFromDevice combo with all of the GCM Devices
        cbxImportFromDevice.Items.Clear()

        ' Takes every node under the network root's Devices set; the cast expects the result to be
        ' a VeltaLiaTreeNodeList.
        Dim nodeList As VeltaLiaTreeNodeList = CType(VeltaLiaGlobals.Current.IStudioForm.NetworkTreeView.RootNode.GetDescendentNodes(False, VeltaLiaGraphNodeSetName.Devices), VeltaLiaTreeNodeList)
        For Each treeNode As VeltaLiaTreeNode In nodeList
            'Get the DeviceNode
            Dim device As VeltaLiaDeviceNode = treeNode.DataNode.CastToDeviceNode
            'If it's a GCM Device then add it to the combo
            If SwType.IsSameClassOrSubclass(device, GetType(VeltaLiaGcmDeviceNode)) Then
                cbxImportFromDevice.Items.Add(device)
            End If
        Next
    End Sub

    Private Sub cbxImportFromDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxImportFromDevice.SelectedIndexChanged
        ' The import button stays disabled until a device is chosen.
        btnImportSchedules.Enabled = (cbxImportFromDevice.SelectedIndex <> -1)
    End Sub

    ''' <summary>
    ''' Turns each WEEK or OSS block in the chosen GCM device's block manager into a GCM schedule in
    ''' the container, then shows the property sheet with the results.
    ''' </summary>
    Private Sub btnImportSchedules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportSchedules.Click
        Dim errorMsg As String = String.Empty
        SwForm.HourglassOn(VeltaLiaGlobals.Current.StudioForm)

        Dim gcmDevice As VeltaLiaGcmDeviceNode = CType(cbxImportFromDevice.SelectedItem, VeltaLiaGcmDeviceNode)
        ' With no device selected, the hourglass is turned off before leaving.
        If gcmDevice Is Nothing Then
            SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
            Exit Sub
        End If
        ' The first call receives errorMsg so a failure to get the block manager carries its
        ' message to the error display; later calls pass String.Empty.
        If gcmDevice.BlockManager(errorMsg) Is Nothing Then GoTo ImportError
        ' Every block is loaded before BlockList is enumerated.
        gcmDevice.BlockManager(String.Empty).EnsureAllIsLoaded()

        Dim importedScheduleCount As Integer = 0

        For Each block As VeltaLiaAsdBlockNode In gcmDevice.BlockManager(String.Empty).BlockList
            ' Only WEEK and OSS blocks become schedules; every other block type is passed over.
            Select Case block.BlockType.Value
                Case "WEEK", "OSS"

                    Dim newSchedule As VeltaLiaScheduleNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.CreateGraphNode(Of VeltaLiaScheduleNode)("Schedule", errorMsg)
                    If newSchedule Is Nothing Then GoTo ImportError

                    Dim gcmOssParameters As New VeltaLiaScheduleOssParameters(block)

                    ' The name joins type and block name, for example "WEEK" and "B1" give
                    ' "WEEK_B1", then runs through CleanNodeName with "X_".
                    newSchedule.Name.Value = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(block.BlockType.Value & "_" & block.BlockName.Value, "X_")
                    newSchedule.ScheduleType.Value = VeltaLiaScheduleType.Gcm
                    ' Block name, block type and device name are stored so the schedule refers
                    ' back to its GCM block.
                    newSchedule.GcmBlockName.Value = block.BlockName.Value
                    newSchedule.GcmBlockType.Value = block.BlockType.Value
                    newSchedule.GcmName.Value = gcmDevice.Name.Value
                    ScheduleContainer.AddChildNode(newSchedule, VeltaLiaNodeMovePosition.None, Nothing)
                    importedScheduleCount += 1
            End Select
        Next

        ' An existing sheet is repopulated so it lists the imported schedules; a new one is filled
        ' by ShowPropertySheet itself.
        If PropertySheet IsNot Nothing Then PropertySheet.PopulatePropertySheet()

        ShowPropertySheet()

        SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
        VeltaLiaMessageBox.ShowMessage("Imported " & SwString.StrPlural("Schedule", importedScheduleCount, "s"))
ImportError:
        SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
        VeltaLiaMessageBox.ShowError(errorMsg)
    End Sub

    ''' <summary>
    ''' Loads fixed-name devices in order (Niagara station, GCM, then the Cx GCM container) and
    ''' stops at the first failure with its error text.
    ''' </summary>
    Private Sub btnConversionTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConversionTest.Click
        Dim errorMsg As String = String.Empty
        Dim networkRoot As VeltaLiaNetworkRootNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootNetwork
        Dim unc As VeltaLiaNiagaraDeviceNode = LoadUnc("UNC06", "config-Template.xml", errorMsg)
        If unc Is Nothing OrElse errorMsg <> String.Empty Then GoTo ConvertError

        Dim gcm As VeltaLiaGcmDeviceNode = LoadGcm("LNC06", errorMsg)
        If gcm Is Nothing OrElse errorMsg <> String.Empty Then GoTo ConvertError

        Dim cxGcm As VeltaLiaCxGcmDeviceContainerNode = LoadCxGcmDeviceContainer("Devices Cx LNC06", errorMsg)
        ' Only Nothing is checked here, since LoadCxGcmDeviceContainer sets strError only when the
        ' container is not found.
        If cxGcm Is Nothing Then GoTo ConvertError

        VeltaLiaMessageBox.ShowMessage("Done")
        Exit Sub

ConvertError:
        VeltaLiaMessageBox.ShowError(errorMsg)

    End Sub

    ''' <summary>
    ''' Returns the found device even when LoadStation reports an error, so callers must check both
    ''' the result and strError.
    ''' </summary>
    Private Function LoadUnc(ByVal strUncName As String, ByVal strTemplateXmlFileName As String, ByRef strError As String) As VeltaLiaNiagaraDeviceNode
        Dim networkRoot As VeltaLiaNetworkRootNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootNetwork

        Dim unc As VeltaLiaNiagaraDeviceNode = networkRoot.FindNodeByNameAndType(Of VeltaLiaNiagaraDeviceNode)(strUncName, False)
        If unc Is Nothing Then
            strError = "Unable to find '" & strUncName & "' in the Network Tree."
        Else
            ' strError takes LoadStation's return value, which callers treat as a failure when it
            ' is not empty.
            strError = unc.StationManager.LoadStation(strTemplateXmlFileName)
            If strError <> String.Empty Then Return unc
        End If

        Return unc
    End Function

    ''' <summary>
    ''' Returns the GCM node even when its block database has not been imported; in that case only
    ''' strError signals the problem.
    ''' </summary>
    Private Function LoadGcm(ByVal strGcmName As String, ByRef strError As String) As VeltaLiaGcmDeviceNode
        Dim networkRoot As VeltaLiaNetworkRootNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootNetwork

        Dim gcm As VeltaLiaGcmDeviceNode = networkRoot.FindNodeByNameAndType(Of VeltaLiaGcmDeviceNode)(strGcmName, False)
        If gcm Is Nothing Then
            strError = "Unable to find '" & strGcmName & "' in the Network Tree."
        Else
            If gcm.IsBlockDatabaseImported = False Then
                strError = "The block database for '" & strGcmName & "' has not been imported."
            Else
                ' Block data is loaded only for devices whose block database has been imported.
                gcm.BlockManager(String.Empty).EnsureAllIsLoaded()
            End If
        End If

        Return gcm
    End Function


    ''' <summary>
    ''' Returns Nothing and sets strError when no container has that name; otherwise SynchRecords
    ''' runs on the found container before it is returned.
    ''' </summary>
    Private Function LoadCxGcmDeviceContainer(ByVal strContainerName As String, ByRef strError As String) As VeltaLiaCxGcmDeviceContainerNode
        Dim networkRoot As VeltaLiaNetworkRootNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootNetwork

        Dim cs As VeltaLiaCxGcmDeviceContainerNode = networkRoot.FindNodeByNameAndType(Of VeltaLiaCxGcmDeviceContainerNode)(strContainerName, False)
        If cs Is Nothing Then
            strError = "Unable to table '" & strContainerName & "' in the Network Tree."
        Else
            cs.SynchRecords()
        End If

        Return cs
    End Function

End Class
End Namespace
