' Handles three areas of the GCM wizard form, all working from the shared GcmDeviceNode and its
' BlockManager: the device grid's check boxes, the SIM Blocks tab and the block report tab. On the
' SIM Blocks tab, the user first picks a station config file, which is stored in
' LonConfigFileName. Loading profile information then matches each Lon device on the node's Lon
' bus to a device element in that file's XML, by subnet and node id. Importing NV information
' hands each SIM-type device's Lon profile to its SIM block. On the report tab, the block list
' must be loaded first, because only that enables the select and report buttons; the checked
' blocks and option settings then drive GenerateBlockGraphReport.
Imports System.Xml
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Node.Devices.Lon.Snvt
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Excel = Microsoft.Office.Interop.Excel

Namespace Node.Devices.Gcm
Partial Public Class VeltaLiaFormGcmWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a type code to a generic label by value. The range 1 to 8, the single value -9 and the
    ''' single value 40 each have their own label. Everything else falls to the last label, so for
    ''' example 5 gives the first label and 0 gives the third-party label.
    ''' </summary>
    Public Function SimTypeToGenericPartNumber(ByVal intType As Integer) As String
        Select Case intType
            Case 1 To 8
                Return "York Device"
            Case -9
                Return "Carrier Device"
            Case 40
                Return "Trane Device"
            Case Else
                Return "Third Party Device"
        End Select
    End Function
    ''' <summary>
    ''' Scans every row of DevicesDataView and returns True at the first row whose "Checked" column
    ''' is true. An empty view returns False.
    ''' </summary>
    Private Function IsAnyChecked() As Boolean
        Dim drv As DataRowView
        For Each drv In DevicesDataView
            Dim blnChecked As Boolean = SwDataRow.GetBooleanValue(drv.Row, "Checked")
            If blnChecked = True Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub dgvDeviceBlocks_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDeviceBlocks.CellValueChanged
        ' Only a change in the Checked column recomputes the create button's state; edits to other
        ' columns leave it alone.
        If e.ColumnIndex = Me.dgvDeviceBlocks.Columns("Checked").Index Then
            btnCreateDeviceNodes.Enabled = IsAnyChecked()
        End If
    End Sub

    Private Sub dgvDeviceBlocks_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvDeviceBlocks.CurrentCellDirtyStateChanged
        ' A DataGridView check box value is not pushed to its data until the edit is committed.
        ' Committing as soon as the cell turns dirty makes CellValueChanged fire on each click, so
        ' the create button follows every toggle.
        If dgvDeviceBlocks.IsCurrentCellDirty = True Then
            dgvDeviceBlocks.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' For rows already linked to a device node, makes the Checked cell read-only and paints over
    ''' its check box so it cannot be seen or used. Rows whose QtDeviceQtnid is 0 are left as drawn.
    ''' </summary>
    Private Sub dgvDeviceBlocks_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles dgvDeviceBlocks.RowPostPaint
        Dim intColumn As Integer
        Dim intRow As Integer
        Dim drv As DataRowView
        Dim dr As DataRow
        Dim intDeviceNodeQtnid As Integer
        Dim chk As DataGridViewCheckBoxCell
        Dim rect As Rectangle
        Dim brush As Brush

        intRow = e.RowIndex
        drv = CType(dgvDeviceBlocks.Rows(intRow).DataBoundItem, DataRowView)
        dr = drv.Row
        intDeviceNodeQtnid = SwDataRow.GetIntegerValue(dr, "QtDeviceQtnid")
        intColumn = dgvDeviceBlocks.Columns("Checked").Index
        chk = CType(dgvDeviceBlocks.Rows(intRow).Cells(intColumn), DataGridViewCheckBoxCell)
        If intDeviceNodeQtnid <> 0 Then
            chk.ReadOnly = True
            rect = dgvDeviceBlocks.GetCellDisplayRectangle(intColumn, intRow, False)
            ' Shrinks the rectangle by one pixel on each side so the cell's grid lines stay
            ' visible around the filled area.
            rect.Offset(1, 1)
            rect.Width = rect.Width - 2
            rect.Height = rect.Height - 2
            ' Fills with the highlight colour when the row is selected, so the covered box blends
            ' with the selection, and with white otherwise.
            If (e.State And DataGridViewElementStates.Selected) > 0 Then
                brush = New SolidBrush(SystemColors.Highlight)
                e.Graphics.FillRectangle(brush, rect)
                ' The brush made here is disposed; the shared Brushes.White used in the other
                ' branch is not.
                brush.Dispose()
            Else
                e.Graphics.FillRectangle(Brushes.White, rect)
            End If
        End If
    End Sub

#Region "SimBlocks Tab"

    ''' <summary>
    ''' Reloads the config file list each time the SIM Blocks tab becomes the selected tab, so files
    ''' added since the last visit appear.
    ''' </summary>
    Private Sub TabControl1_TabIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab Is tbpSimBlocks Then
            PopulateLonStationFileNames()
        End If
    End Sub

    Private Sub tbpSimBlocks_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbpSimBlocks.GotFocus

        PopulateLonStationFileNames()

    End Sub

    ''' <summary>
    ''' Fills the combo box with the node's files matching "config*.xml". With no matches, it
    ''' disables the file and load controls and clears the stored LonConfigFileName. Otherwise it
    ''' reselects the stored name. A list with exactly one file is selected automatically, which
    ''' raises SelectedIndexChanged and so stores that name and enables the load button.
    ''' </summary>
    Private Sub PopulateLonStationFileNames()

        Dim objGcmDevice As VeltaLiaGcmDeviceNode
        Dim objFiles As VeltaLiaFileList
        Dim objFile As VeltaLiaFileNode

        objGcmDevice = GcmDeviceNode

        ' Clearing first keeps repeated calls from adding the same file names twice.
        cbxLonStationFileName.Items.Clear()
        objFiles = objGcmDevice.FileManager.FindFilesByName("config*.xml")
        If objFiles.Count = 0 Then
            cbxLonStationFileName.Enabled = False
            btnLoadLonProfileInformation.Enabled = False
            objGcmDevice.LonConfigFileName.Value = String.Empty
        Else
            For Each objFile In objFiles
                cbxLonStationFileName.Items.Add(objFile.Name.Value)
            Next
            SwComboBox.SetSelectedStringValue(cbxLonStationFileName, objGcmDevice.LonConfigFileName.Value)
            If cbxLonStationFileName.Items.Count = 1 Then
                'Default to only one element in ComboBox
                cbxLonStationFileName.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the chosen name into the node's LonConfigFileName, which is what the load button
    ''' reads and what repopulating reselects.
    ''' </summary>
    Private Sub cbxLonStationFileName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxLonStationFileName.SelectedIndexChanged

        If cbxLonStationFileName.SelectedItem Is Nothing = False Then
            GcmDeviceNode.LonConfigFileName.Value = cbxLonStationFileName.SelectedItem.ToString
        End If
        ' SelectedIndex is -1 when nothing is selected, which leaves the load button disabled.
        btnLoadLonProfileInformation.Enabled = cbxLonStationFileName.SelectedIndex >= 0

    End Sub

    ''' <summary>
    ''' Fills in Lon details for every Lon device on the node's Lon bus from the selected station
    ''' file. It collects the bus devices, loads the file as a station and takes the Lon device
    ''' elements under its first LonTrunk container. For each bus device it finds the element with
    ''' the same subnet and node id, copies its neuron id, channel, manufacturer and profile name,
    ''' and caches the element. A device with no profile name gets a generated profile saved as a
    ''' CSV file. Every outcome is collected into one message list, which is shown at the end on
    ''' both success and error paths.
    ''' </summary>
    Private Sub btnLoadLonProfileInformation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadLonProfileInformation.Click

        Dim strMessage As String = String.Empty
        Dim objMessageList As New SwMessageCollection
        Dim objGcmDevice As VeltaLiaGcmDeviceNode
        Dim objLonBus As VeltaLiaLonBusNode
        Dim objDevice As VeltaLiaDeviceNode
        Dim objLonDevice As VeltaLiaLonDeviceNode
        Dim objFile As VeltaLiaFileNode
        Dim intSubnetId As Integer
        Dim intNodeId As Integer
        Dim objLonDevices As VeltaLiaLonDeviceList
        Dim objXmlStation As VeltaLiaNiagaraStationManager
        Dim objLonTrunkList As List(Of System.Xml.XmlElement)
        Dim objLonTrunk As System.Xml.XmlElement
        Dim objLonDeviceList As List(Of System.Xml.XmlElement)
        Dim objLonDeviceElement As System.Xml.XmlElement
        Dim objNode As VeltaLiaNiagaraNodeWrapper
        Dim strProfileFileName As String
        Dim objProfile As VeltaLiaLonProfile
        Dim objProfileMessageList As SwMessageCollection
        Dim strFullPathFileName As String
        Dim objMessageViewer As VeltaLiaMessageCollectionViewer

        ' Every exit path goes through Error_Exit, which turns the hourglass off again.
        SwForm.HourglassOn(Me)

        objGcmDevice = GcmDeviceNode
        objLonBus = objGcmDevice.GetChildBuses.FindLonBus()
        If objLonBus Is Nothing = True Then
            strMessage = "Unable to find Lon Bus on LNC"
            GoTo Error_Exit
        End If
        ' Find all Lon Devices on the GCM's LonBus
        objLonDevices = New VeltaLiaLonDeviceList
        ' Each descendant device of the Lon bus is cast to a Lon device node.
        For Each objDevice In objLonBus.GetDescendentDevices
            objLonDevice = CType(objDevice, VeltaLiaLonDeviceNode)
            objLonDevices.Add(objLonDevice)
        Next
        If objLonDevices.Count = 0 Then
            ' Only a message is added here, not strMessage, so this case shows as a plain message
            ' rather than an error line.
            objMessageList.AddMessage("There are no Lon Devices on the GCM")
            GoTo Error_Exit
        End If
        ' Find devices matching Lon devices
        objFile = objGcmDevice.FileManager.FindFileByNameAndEnsureLatestVersion(objGcmDevice.LonConfigFileName.Value, strMessage)
        If objFile Is Nothing = True Then
            GoTo Error_Exit
        End If
        objXmlStation = New VeltaLiaNiagaraStationManager(Nothing)
        ' LoadStation returns an empty string on success and error text otherwise.
        strMessage = objXmlStation.LoadStation(objFile.FileFullPath)
        If strMessage <> String.Empty Then
            GoTo Error_Exit
        End If
        objLonTrunkList = VeltaLiaNiagaraXmlFile.Node.FindChildNodesByClass(objXmlStation.XmlStation, _
                            "tridiumx.lonworks.containers.LonTrunkNode")
        If objLonTrunkList.Count = 0 Then
            strMessage = "There is no LonTrunk container in the station"
            GoTo Error_Exit
        End If
        ' Get all Lon Devices under the LonTrunk, not just the KinetControls (so we
        ' capture Carrier Devices).  GCM may not be the only Kinet Control
        objLonTrunk = objLonTrunkList(0)
        ' Only the first LonTrunk in the list is searched, even if the station holds more than
        ' one.
        objLonDeviceList = VeltaLiaNiagaraXmlFile.Lon.FindLonDevices(objLonTrunk, _
                                VeltaLiaNiagaraXmlFile.Lon.FindLonDevicesFlags.IncludeLonDevices)
        ' Clearing the cache first means a device that matches nothing in this run ends with
        ' Nothing, which the check after the inner loop relies on.
        For Each objLonDevice In objLonDevices
            objLonDevice.PmGenLonShadowObjectTemplateXml = Nothing
            For Each objLonDeviceElement In objLonDeviceList
                ' "Niagara Lon Devices" contain many properties.
                '   - Config properties
                '   - KinetControl properties
                '   - Lon properties
                ' "Lon Devices" of this program only have the KinetControl properties and are used as the proxy object to 
                ' describe the Niagara Lon Devices in a more generic way.
                ' The following properties are stored in both the "Niagara Lon Devices" and the "Kinet Control"
                ' node in a delta AS-T station file
                '
                '   - subnetNodeId.subnetId
                '   - subnetNodeId.nodeId
                '   - neuronId.neuronId
                '   - master.neuronId.neuronId
                '   - master.subnetNodeId.subnetId
                '   - master.subnetNodeId.nodeId
                '
                ' The process of restoring a station from flash or reload from site only updates
                ' the "Kinet Control" properties and the "subnetNodeId.subnetId" properties.  The
                ' "neuronId.neuronId" is set to a value of 0.0.0.0.
                '
                ' Delta AS-T umpremo might update the neuron id ("122.147.54.171.25.51") but
                ' it will not update "neuronId.neuronId" incase the LNCs where mapped to an older
                ' 2.28 Lon Network Segment File.  In this case, if the device was changed, the "KinetControl"
                ' node is updated with the old neuron id while the "Lon Device" node will be updated
                ' with the new neuron id. In this case, there will be no match between the "Lon Device"
                ' node's neuronId.neuronId", resulting in the Lon Device node not having an associated LonProfile.
                '
                ' So we cannot use the neuronId property for matching devices until we v2.30.4 Network Segment File
                ' or newer are installed and all LNCs have been umpremoed after the upgrade.  Therefore we must rely
                ' on the two SubNetId's and the Node Id to find the associated Lon Device.  I have manually verified
                ' that these properties are always updated in the "Niagara Lon Device" and the "Kinet Control"
                ' nodes in all stations I surveyed.

                objNode = New VeltaLiaNiagaraNodeWrapper(objLonDeviceElement)
                intSubnetId = objNode.GetPropertyInteger("subnetNodeId.subnetId")
                intNodeId = objNode.GetPropertyInteger("subnetNodeId.nodeId")
                ' Both ids must match. For example, a device with subnet 1 and node 5 skips an
                ' element with subnet 1 and node 6.
                If intSubnetId <> objLonDevice.LonSubnetId.Value Or _
                   intNodeId <> objLonDevice.LonNodeId.Value Then
                    ' Different device
                    Continue For
                End If
                ' This is the matching device
                objLonDevice.LonNeuronId.Value = objNode.GetPropertyString("neuronId.neuronId")
                objLonDevice.LonChannelId.Value = objNode.GetPropertyInteger("channelId")
                ' Manufacturer name
                Dim strManufacturerName As String = String.Empty
                Dim strDeviceProfileName As String = String.Empty
                ' Splits the element's class into manufacturer and profile name through the two
                ' ByRef strings. An empty profile name selects the dynamic-profile branch below.
                VeltaLiaNiagaraXmlFile.Lon.ParseLonDeviceClassName(objNode.Class, strManufacturerName, strDeviceProfileName)
                objLonDevice.LonProfileManufacturerName.Value = strManufacturerName
                objLonDevice.LonProfileClassName.Value = strDeviceProfileName

                ' Cache the shadow object node so we don't have look up each time it is needed.
                objLonDevice.PmGenLonShadowObjectTemplateXml = objLonDeviceElement

                ' Create a Lon Profile object for the given Lon Device and place on Lon Device Node
                If strDeviceProfileName <> String.Empty Then
                    ' A predefined profile only needs reporting; no file is written for it.
                    objMessageList.AddMessage("Device '" & objLonDevice.DeviceName & "': " & _
                                           "Profile '" & strManufacturerName & "." & _
                                           strDeviceProfileName & "'")
                Else
                    objMessageList.AddMessage("Device '" & objLonDevice.DeviceName & "': " & _
                                           "No predefined profile found.  Generating dynamic Lon Nv list")
                    ' No pre-defined profile found.  Generate dynamic profile for device
                    objProfile = New VeltaLiaLonProfile
                    ' Builds the profile from the device element itself. Any error in the returned
                    ' list stops the profile from being saved.
                    objProfileMessageList = objProfile.LoadFromNiagaraDynamicDevice(objLonDeviceElement)
                    If objProfileMessageList.ErrorCount > 0 Then
                        objMessageList.AddMessage("There were errors generating the profile information:", SwMessageType.Error, 1)
                        objMessageList.AddList(objProfileMessageList, 2)
                        ' This Exit For, like the one after a failed save, leaves only the element
                        ' loop. The outer loop then goes on to the next device, and because the
                        ' element was already cached no unmatched warning follows.
                        Exit For
                    Else
                        ' For example, a device named "AHU1" gives "AHU1 Lon Profile.csv".
                        strProfileFileName = objLonDevice.Name.Value & " Lon Profile.csv"
                        ' Turns the bare file name into a full path among the device's managed
                        ' files.
                        strFullPathFileName = objLonDevice.FileManager.GetNodeManagedFile(strProfileFileName, True)
                        ' FileWriteAll returns an empty string on success.
                        strMessage = SwFile.FileWriteAll(strFullPathFileName, objProfile.ToCsvString)
                        If strMessage <> String.Empty Then
                            objMessageList.AddMessage("Unable to save Profile: " & strMessage, SwMessageType.Error, 1)
                            Exit For
                        Else
                            ' Stores only the bare file name. The refresh lets the device's file
                            ' list pick up the new CSV.
                            objLonDevice.LonProfileFileName.Value = strProfileFileName
                            objLonDevice.FileManager.RefreshList()
                            objMessageList.AddMessage("Profile saved to '" & strProfileFileName & "'", SwMessageType.Information, 1)
                        End If
                    End If
                End If
                ' Stops at the first matching element, so any later element with the same subnet
                ' and node id is ignored.
                Exit For
            Next
            ' Nothing here means no element under the trunk had this device's subnet and node id.
            If objLonDevice.PmGenLonShadowObjectTemplateXml Is Nothing Then
                objMessageList.AddMessage("Unable to find matching Lon Shadow Object for Lon Device '" & objLonDevice.DeviceName & "'", SwMessageType.Warning)
            End If
        Next
' Both early failures and normal completion arrive here. Only a non-empty strMessage adds an error
' line.
Error_Exit:
        SwForm.HourglassOff(Me)
        If strMessage <> String.Empty Then
            objMessageList.AddMessage(strMessage, SwMessageType.Error)
        End If
        ' The viewer is shown with Show, so it does not block the form, and it is widened by 300
        ' pixels for the long messages.
        objMessageViewer = New VeltaLiaMessageCollectionViewer
        objMessageViewer.Initialize(objMessageList, "Lon Profile Import")
        objMessageViewer.ShowDisplayButtons = True
        objMessageViewer.Width = objMessageViewer.Width + 300
        objMessageViewer.Show()
    End Sub

    ''' <summary>
    ''' For each device under the node's LonWorks bus, adds a header message and then, only for
    ''' devices whose GcmBlockType is exactly "SIM", gets the device's Lon profile and passes it to
    ''' the matching SIM block's SimFindLonNvs. Afterwards it updates the SIM I/O attributes table
    ''' and shows all messages in a viewer.
    ''' </summary>
    Private Sub btnSimBlockImportNvInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSimBlockImportNvInfo.Click

        Dim strMessage As String = String.Empty
        Dim objMessageList As New SwMessageCollection
        Dim objMessage As SwMessage
        Dim objLonBus As VeltaLiaBusNode
        Dim objLonProfileDatabase As VeltaLiaLonProfileDatabase
        Dim objDeviceGcmSimBlock As VeltaLiaAsdBlockNode
        Dim objDevices As VeltaLiaDeviceList
        Dim objDevice As VeltaLiaDeviceNode
        Dim objLonDevice As VeltaLiaLonDeviceNode
        Dim objMessageListSimUpdatesBlock As SwMessageCollection
        Dim objMessageViewer As VeltaLiaMessageCollectionViewer
        Dim objProfile As VeltaLiaLonProfile

        SwForm.HourglassOn(Me)

        ' The block data must be fully loaded before blocks can be looked up. An error text here
        ' skips straight to the report.
        strMessage = BlockManager.EnsureAllIsLoaded()
        If strMessage <> String.Empty Then
            GoTo Error_Exit
        End If
        objLonProfileDatabase = VeltaLiaLonProfileDatabase.GlobalDatabase

        ' Get All Lon Wiresheet Devices on the GCM's LonBus
        objLonBus = GcmDeviceNode.GetChildBuses.FindByBusType(VeltaLiaBusType.LonWorks)
        ' No LonWorks bus ends the run with an error, before any device messages are added.
        If objLonBus Is Nothing Then
            strMessage = "There is no Lon Bus on the LNC"
            GoTo Error_Exit
        End If
        objDevices = objLonBus.GetDescendentDevices
        For Each objDevice In objDevices
            objLonDevice = objDevice.CastToLonDevice
            ' Each device gets a top-level header line, and its detail messages are added at
            ' indent level 1 under it.
            objMessage = New SwMessage("Device '" & objLonDevice.Name.Value & "':")
            objMessageList.Add(objMessage)
            If objLonDevice.GcmBlockType.Value <> "SIM" Then
                objMessageList.AddMessage("No SIM Block associated with the Device", SwMessageType.Information, 1)
            Else
                ' Get LonDevice's  LonProfile information for the CSV file existing in the DDF file
                ' Based on the manufacture name and device class name.
                objProfile = objLonDevice.GetLonProfile(strMessage)
                ' GetLonProfile returns Nothing and explains why in strMessage; that text is shown
                ' as a warning for this device only.
                If objProfile Is Nothing Then
                    objMessageList.AddMessage(strMessage, SwMessageType.Warning, 1)
                Else
                    ' Find the SIM block again because If we found a block in the Block Database that
                    ' matches the device's manufactuere and device class, then the block name would have
                    ' caused the block to be read from the Network Block Database and added to the 
                    ' Gcm Devices Database, and any SIM Block found in the page of this Lon Device
                    ' is a not longer valid.
                    objDeviceGcmSimBlock = BlockManager.BlockList.FindByBlockTypeAndName(objLonDevice.GcmBlockType.Value, objLonDevice.GcmBlockName.Value)
                    If objDeviceGcmSimBlock Is Nothing Then
                        objMessageList.AddMessage("Unable to find block " & objLonDevice.GcmBlockType.Value & ":" & objLonDevice.GcmBlockName.Value, SwMessageType.Warning, 1)
                    Else
                        ' The block's own message list is nested one level under the device
                        ' header.
                        objMessageListSimUpdatesBlock = objDeviceGcmSimBlock.SimFindLonNvs(objProfile)
                        objMessageList.AddList(objMessageListSimUpdatesBlock, 1)
                    End If
                End If
            End If
        Next
        ' Reassigning strMessage here drops any warning text left by GetLonProfile. Only a failed
        ' table update can reach the error line, and "Block Database Updated" appears only on
        ' success.
        strMessage = BlockManager.UpdateSimIoAttributesInAttributesTable()
        If strMessage = String.Empty Then
            objMessageList.AddBlankMessage()
            objMessageList.AddMessage("Block Database Updated")
        End If
Error_Exit:
        SwForm.HourglassOff(Me)
        If strMessage <> String.Empty Then
            objMessageList.AddMessage(strMessage, SwMessageType.Error)
        End If
        objMessageViewer = New VeltaLiaMessageCollectionViewer
        objMessageViewer.Initialize(objMessageList, "Lon Network Variable Import")
        objMessageViewer.ShowDisplayButtons = True
        objMessageViewer.Width = objMessageViewer.Width + 300
        objMessageViewer.Show()
    End Sub

#End Region

#Region "Asd Report Tab"

    ''' <summary>
    ''' Loads the blocks, restores the block graph if it has not been built yet, and lists the page
    ''' root blocks for selection. The select and report buttons are enabled only when loading
    ''' succeeds; an error skips to the message box and leaves them as they were.
    ''' </summary>
    Private Sub btnLoadBlockList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadBlockList.Click

        Dim objBlockList As VeltaLiaAsdBlockList
        Dim strMessage As String = String.Empty
        Dim objBlock As VeltaLiaAsdBlockNode

        SwForm.HourglassOn(Me)

        strMessage = BlockManager.EnsureAllIsLoaded()
        If strMessage <> String.Empty Then
            GoTo Error_Exit
        End If

        ' Ensure all the Block Attribute, Connections, and Devices have been restored
        If BlockManager.BlockList.BlockGraphCreated = False Then
            ' The BlockGraphCreated test keeps the restore from running again once the graph
            ' exists.
            BlockManager.BlockList.RestoreBlockGraphFromDataRow()
        End If

        objBlockList = GcmDeviceNode.BlockManager.BlockList.GetPageRootBlocks()

        lbxBlocks.Items.Clear()
        For Each objBlock In objBlockList
            ' The block objects themselves are stored as items, so btnRunReport can read
            ' CheckedItems back as blocks.
            lbxBlocks.Items.Add(objBlock)
        Next

        btnSelectAll.Enabled = True
        btnUnselectAll.Enabled = True
        btnRunReport.Enabled = True

Error_Exit:
        SwForm.HourglassOff(Me)
        If strMessage <> String.Empty Then
            MessageBox.Show(strMessage)
        End If

    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim intItem As Integer
        For intItem = 0 To lbxBlocks.Items.Count - 1
            lbxBlocks.SetItemChecked(intItem, True)
        Next
    End Sub

    Private Sub btnUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnselectAll.Click
        Dim intItem As Integer
        For intItem = 0 To lbxBlocks.Items.Count - 1
            lbxBlocks.SetItemChecked(intItem, False)
        Next
    End Sub

    ''' <summary>
    ''' True when every item is checked. An empty list also gives True, since both counts are 0.
    ''' </summary>
    Private Function AllReportBlocksChecked() As Boolean
        Return (lbxBlocks.Items.Count = lbxBlocks.CheckedIndices.Count)
    End Function

    ''' <summary>
    ''' Builds the report from the checked blocks, turns the option buttons into report flags and,
    ''' when saving is on, chooses a managed file name. It then calls GenerateBlockGraphReport and
    ''' shows its block and attribute error counts, in red when above 0.
    ''' </summary>
    Private Sub btnRunReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunReport.Click


        Dim strMessage As String = String.Empty
        Dim objBlocks As VeltaLiaAsdBlockList
        ' flags starts at 0, and each chosen option ORs its bits in.
        Dim flags As VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags
        Dim intReportCodeMinimum As Integer = 0
        Dim strFullPathFileName As String
        Dim objFile As VeltaLiaFileNode
        Dim objBlock As VeltaLiaAsdBlockNode
        Dim objWorkSheet As Excel.Worksheet
        Dim intBlockCountUsed As Integer
        Dim intErrorCount As Integer = 0
        Dim intAttributeErrorCount As Integer = 0

        objBlocks = New VeltaLiaAsdBlockList(VeltaLiaAsdBlockFormat.Gcm)
        ' With nothing checked, an empty list is passed on to the report.
        For Each objBlock In lbxBlocks.CheckedItems
            objBlocks.Add(objBlock)
        Next

        SwForm.HourglassOn(Me)

        intReportCodeMinimum = 0

        ' Only the first checked option in this chain counts. The minimum-code and specific-code
        ' options both pass their number in intReportCodeMinimum; for example, a specific code of
        ' 3 sets ShowAttributeReportCodeSpecific with 3. The "show all" option adds no attribute
        ' flag.
        If optReportShowAttributesWithMinimumReportCode.Checked = True Then
            flags = flags Or VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags.ShowAttributeReportCodeGreaterOrEqualTo
            intReportCodeMinimum = Convert.ToInt32(nudReportCodeMinimum.Value)

        ElseIf optReportShowAttributesWithSpecificCode.Checked = True Then
            flags = flags Or VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags.ShowAttributeReportCodeSpecific
            intReportCodeMinimum = Convert.ToInt32(nudReportCodeSpecific.Value)

        ElseIf optReportShowAttributesWithException.Checked = True Then
            flags = flags Or VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags.ShowAttributeReportCodeErrors

        ElseIf optReportShowAttributesWithExceptionBrief.Checked = True Then
            ' The brief form uses the same error flag as the full exceptions report and adds the
            ' flag that keeps only blocks with attribute exceptions.
            flags = flags Or VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags.ShowAttributeReportCodeErrors
            flags = flags Or VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags.OnlyShowBlocksWithAttributeExceptions
        End If

        If chkFillDownPageAndBlockNames.Checked = True Then
            flags = flags Or VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags.FillPageAndBlockNamesDownColumns
        End If

        ' Check the checkbox state
        strFullPathFileName = String.Empty
        ' strFullPathFileName stays empty when saving is off.
        If chkReportSave.Checked = True Then
            ' The suffix follows the option only when every listed block is checked; a partial
            ' selection always gets "(Selected)". For example, node "GCM1" with all blocks checked
            ' and an exceptions option gives "GCM1 Block Report (Exceptions).xls".
            If AllReportBlocksChecked() = True Then
                If optReportShowAttributesWithException.Checked = True OrElse _
                        optReportShowAttributesWithExceptionBrief.Checked = True Then
                    strFullPathFileName = GcmDeviceNode.Name.Value & " " & _
                                          "Block Report (Exceptions).xls"
                ElseIf optReportShowAttributesAll.Checked = True Then
                    strFullPathFileName = GcmDeviceNode.Name.Value & " " & _
                                          "Block Report (Full).xls"
                Else
                    strFullPathFileName = GcmDeviceNode.Name.Value & " " & _
                                           "Block Report (Selected).xls"
                End If

            Else
                strFullPathFileName = GcmDeviceNode.Name.Value & " " & _
                                       "Block Report (Selected).xls"
            End If
            objFile = GcmDeviceNode.FileManager.FindFileByName(strFullPathFileName)
            ' When a managed file of that name already exists, EnsureLatestVersion is called on it
            ' before the path is reused.
            If objFile Is Nothing = False Then
                objFile.EnsureLatestVersion(String.Empty, True, Nothing)
            End If
            ' Replaces the bare file name with its full managed path.
            strFullPathFileName = GcmDeviceNode.FileManager.GetNodeManagedFile(strFullPathFileName, True)
        End If

        intBlockCountUsed = 0

        ' The error counts shown afterwards come from the variables passed in this call.
        strMessage = GcmDeviceNode.GenerateBlockGraphReport(objBlocks, True, _
                strFullPathFileName, flags, intReportCodeMinimum, Me.pbStatus, _
                intErrorCount, intAttributeErrorCount, objWorkSheet, intBlockCountUsed)

        If strMessage <> String.Empty Then
            GoTo Error_Exit
        End If

        ' Refreshing lets a newly saved report appear in the node's file list.
        GcmDeviceNode.FileManager.RefreshList()

        lblBlockErrorCount.Text = "Block Errors: " & intErrorCount
        ' Red marks a non-zero count; 0 shows in black.
        lblBlockErrorCount.ForeColor = SwColor.IIf(intErrorCount > 0, Color.Red, Color.Black)

        lblAttributeErrorCount.Text = "Attribute Errors: " & intAttributeErrorCount
        lblAttributeErrorCount.ForeColor = SwColor.IIf(intAttributeErrorCount > 0, Color.Red, Color.Black)
Error_Exit:
        ' Error_Exit refreshes the file list on every path, including after a failed report.
        GcmDeviceNode.FileManager.RefreshList()
        SwForm.HourglassOff(Me)
        If strMessage <> String.Empty Then
            MessageBox.Show(strMessage)
        End If

    End Sub


#End Region


End Class

End Namespace
