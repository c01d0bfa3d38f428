' Lets the user bring the blocks listed in a GCM device's block table into the project graph as
' device nodes, and fill in FLO2 part numbers. The rows of DevicesDataView are ticked or unticked
' through their "Checked" column. SynchDeviceDataGridView then finds the ASD and LonWorks devices
' already under the GCM node and marks their rows as existing by writing the node name and QTNID.
' btnCreateDeviceNodes_Click builds nodes for the ticked rows and attaches them to the GCM's ASD,
' LonWorks or Generic child bus. It accepts the table changes, re-synchronises the grid and shows
' a message log. btnUpdateFLO2s_Click only sets part numbers on FLO2 nodes that already exist.
Imports Aldenor.Windows.Forms
Imports Aldenor.Messaging
Imports Aldenor.Windows.Forms.Security
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Data.Btr
Imports Aldenor.Types
Imports Aldenor.Qt.Forms.Base
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.ErrorLog
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.Objects
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.Flo2
Imports Aldenor.Qt.Node.Devices.Asd.Mn
Imports Aldenor.Qt.Node.Devices.Asd.Zone2
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Node.Devices.Gcm
Imports System.IO
Imports Microsoft.office.Interop.Outlook
Imports Aldenor.Qt.Node.Points
Imports Aldenor.Qt.Node.PointGroups
Imports Aldenor.ErrorLogging
Imports Aldenor.Qt.Node.Programs

Namespace Node.Devices.Gcm
Partial Public Class VeltaLiaFormGcmWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets "Checked" to boolState on every row that has no linked project node yet, so rows
    ''' already imported can never be re-ticked by Select All.
    ''' </summary>
    Private Sub DevicesSelectDeselectAll(ByVal boolState As Boolean)
        Dim blockDataTable As System.Data.DataTable
        Dim strError As String = ""

        Call SwForm.HourglassOn(Me)
        ' The grid's rows belong to this table, so AcceptChanges is called on it after editing the
        ' rows through the view.
        blockDataTable = Me.BlockManager(strError).BlockDataTable

        ' Update the datasource instead of the datagridview, because
        ' the datagridview won't allow updates while mid-sort
        Dim drv As DataRowView
        Dim dr As DataRow
        Dim intStatus As Integer

        For Each drv In Me.DevicesDataView
            dr = drv.Row
            ' A non-zero QtDeviceQtnid is written by UpdateDeviceRowAsExisting, so zero means no
            ' device node has been created for this block yet.
            intStatus = dr.GetIntegerValue("QtDeviceQtnid")
            If intStatus = 0 Then
                ' The edit opened here stays open until blockDataTable.AcceptChanges below, which
                ' ends pending edits as it commits them.
                dr.BeginEdit()
                dr.Item("Checked") = boolState
            End If
        Next
        blockDataTable.AcceptChanges()
        ' Re-synchronising also re-evaluates whether the create button should be enabled.
        Call Me.SynchDeviceDataGridView()
        Call SwForm.HourglassOff(Me)

    End Sub

    Private Sub btnDevicesSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDevicesSelectAll.Click
        Call Me.DevicesSelectDeselectAll(True)
    End Sub

    Private Sub btnDevicesUnselectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDevicesUnselectAll.Click
        Call Me.DevicesSelectDeselectAll(False)
    End Sub

    Private Sub btnDevicesRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDevicesRefresh.Click
        Call Me.SynchDeviceDataGridView()
    End Sub

    ''' <summary>
    ''' Marks the grid rows whose blocks already have a device node under this GCM, looking on both
    ''' the ASD and the LonWorks child bus, then commits the row edits and enables the create button
    ''' only if some row is still ticked.
    ''' </summary>
    Private Sub SynchDeviceDataGridView()
        Dim childBusAsd As VeltaLiaBusNode
        Dim childBusLon As VeltaLiaBusNode
        Dim gcmDevNode As VeltaLiaGcmDeviceNode

        gcmDevNode = Me.QtNode
        childBusAsd = Nothing
        childBusLon = Nothing

        ' A GCM may lack either bus, so each bus is searched only when FindByBusType returns one.
        childBusAsd = gcmDevNode.GetChildBuses().FindByBusType(VeltaLiaBusType.Asd)
        If Not childBusAsd Is Nothing Then
            Me.SynchAsdBusWithDeviceDataGridView(childBusAsd)
        End If


        childBusLon = gcmDevNode.GetChildBuses().FindByBusType(VeltaLiaBusType.LonWorks)
        If Not childBusLon Is Nothing Then
            Me.SynchLonBusWithDeviceDataGridView(childBusLon)
        End If

        Dim strError As String = ""
        ' Commits the BeginEdit calls made by UpdateDeviceRowAsExisting so the rows no longer show
        ' as modified.
        Me.BlockManager(strError).BlockDataTable.AcceptChanges()
        btnCreateDeviceNodes.Enabled = Me.IsAnyChecked()
    End Sub

    ''' <summary>
    ''' An ASD device matches a row when its GCM block type, GCM block name and ASD address all
    ''' equal the row's BlockType, BlockName and DeviceAddress; only the first matching row in grid
    ''' order is marked.
    ''' </summary>
    Private Sub SynchAsdBusWithDeviceDataGridView(ByVal bus As VeltaLiaBusNode)

        For Each node As Aldenor.Qt.Node.Devices.Asd.VeltaLiaAsdDeviceNode In bus.GetChildDevices()

            ' Compare the Gcm Block in the node to the block in the rows.
            ' Timeout when the end of the table is reached, or when we find a matching record
            Dim loopdr As DataRow
            Dim currentBlockType As String
            Dim currentBlockName As String
            Dim address As Integer

            For i = 0 To dgvDeviceBlocks.Rows.Count - 1
                ' Rows are read through the grid's bound DataRowView, so they are visited in the
                ' grid's current sort order rather than table order.
                loopdr = CType(dgvDeviceBlocks.Rows(i).DataBoundItem, DataRowView).Row
                currentBlockType = loopdr.GetStringValue("BlockType")
                currentBlockName = loopdr.GetStringValue("BlockName")
                address = loopdr.GetIntegerValue("DeviceAddress")

                ' If we find a matching row, mark that row as existing.
                If node.GcmBlockType.Value = currentBlockType AndAlso _
                   node.GcmBlockName.Value = currentBlockName AndAlso _
                   node.AsdAddress.Value = address Then

                    ' The first match wins, so if two rows carried identical type, name and
                    ' address only the earlier one would be marked.
                    UpdateDeviceRowAsExisting(loopdr, node)
                    Exit For
                End If


            Next


            ' If node is a MicroNet integrator, recurse into its children
            If node.AsdDeviceType.Value = VeltaLiaAsdDeviceType.Mn Then
                ' Devices hanging under a MicroNet integrator sit on its first child bus and are
                ' matched by the same rules, one level deeper per recursion.
                Call SynchAsdBusWithDeviceDataGridView(node.GetChildBuses()(0))
            End If

        Next

    End Sub

    ''' <summary>
    ''' LON devices are matched on block type and name plus both address parts: the node id against
    ''' DeviceAddress and the subnet id against ParentAddress.
    ''' </summary>
    Private Sub SynchLonBusWithDeviceDataGridView(ByVal bus As VeltaLiaBusNode)

        For Each node As VeltaLiaLonDeviceNode In bus.GetChildDevices()

            ' Compare the Gcm Block in the node to the block in the rows.
            ' Timeout when the end of the table is reached, or when we find a matching record
            Dim loopdr As DataRow
            Dim currentBlockType As String
            Dim currentBlockName As String
            Dim address As Integer
            Dim parentAddress As Integer

            For i = 0 To dgvDeviceBlocks.Rows.Count - 1
                loopdr = CType(dgvDeviceBlocks.Rows(i).DataBoundItem, DataRowView).Row
                currentBlockType = loopdr.GetStringValue("BlockType")
                currentBlockName = loopdr.GetStringValue("BlockName")
                address = loopdr.GetIntegerValue("DeviceAddress")
                parentAddress = loopdr.GetIntegerValue("ParentAddress")

                ' If we find a matching row, mark that row as existing.
                If node.GcmBlockType.Value = currentBlockType AndAlso _
                   node.GcmBlockName.Value = currentBlockName AndAlso _
                   node.LonNodeId.Value = address AndAlso _
                   node.LonSubnetId.Value = parentAddress Then

                    ' Both conditions on the address are needed, because the same node id can
                    ' appear on different subnets.
                    UpdateDeviceRowAsExisting(loopdr, node)
                    Exit For
                End If


            Next

        Next

    End Sub

    ''' <summary>
    ''' Unticks the row and links it to the created or found node by name and QTNID; the non-zero
    ''' QTNID then keeps the row out of Select All and out of later imports.
    ''' </summary>
    Private Sub UpdateDeviceRowAsExisting(ByVal drDevice As DataRow, ByVal dev As VeltaLiaDeviceNode)

        ' The edit is left open for the caller's later AcceptChanges on the block table.
        drDevice.BeginEdit()
        drDevice.Item("Checked") = False
        drDevice.Item("QtDeviceName") = dev.Name.Value
        drDevice.Item("QtDeviceQtnid") = dev.QTNID.Value
    End Sub

    ' The block name for a generic device created from a SIM includes the model number,
    ' so it can be changed by the user.
    Private Sub btnCreateDeviceNodes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCreateDeviceNodes.Click

        ' A read-only project cannot take new nodes, so the import stops before any change or
        ' hourglass.
        If VeltaLiaGlobals.Current.CurrentProject.IsReadOnly() Then
            VeltaLiaMessageBox.ShowMessage("In order to import Devices, the project must be Checked Out." & vbNewLine & vbNewLine & _
                "To check out the Project, choose 'Check Out Project' from the File menu.")
            Exit Sub
        End If

        Dim strError As String = String.Empty
        ' Collects the whole import log; it is shown in a viewer at the end whether the import
        ' succeeded or jumped to ErrorHandler.
        Dim msgs As New SwMessageCollection
        ' Counts only nodes actually attached to a bus, including deferred MicroNet satellites,
        ' and feeds the summary line.
        Dim intCreatedCount As Integer = 0

        Call SwForm.HourglassOn(Me)

        ' Add the messages and then run the tests.			

        msgs.AddMessage("Importing Devices from " & Me.GcmDeviceNode.Name.value & ":", SwMessageType.Information)
        msgs.AddBlankMessage()

        ' The whole block database must be loaded before the attribute lookups for SIM and FLO2
        ' blocks below.
        strError = Me.BlockManager("").EnsureAllIsLoaded()
        If strError <> String.Empty Then
            msgs.AddMessage("Unable to Load Asd Block Database: " & strError, SwMessageType.Critical)
            GoTo ErrorHandler
        End If

        ' Get the relevant project,nodes, and buses
        Dim gPrj As VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph
        Dim gcmDevNode As VeltaLiaGcmDeviceNode = Me.QtNode
        ' Any of these three buses may be Nothing if the GCM node does not have it.
        Dim childBusAsd As VeltaLiaBusNode = gcmDevNode.GetChildBuses().FindByBusType(VeltaLiaBusType.Asd)
        Dim childBusLon As VeltaLiaBusNode = gcmDevNode.GetChildBuses().FindByBusType(VeltaLiaBusType.LonWorks)
        Dim childBusGen As VeltaLiaBusNode = gcmDevNode.GetChildBuses().FindByBusType(VeltaLiaBusType.Generic)

        Dim intDevAddress As Integer
        Dim intParentAddress As Integer
        Dim strBlockName As String
        Dim strBlockType As String
        Dim strDevType As String
        ' Rows that must sit under a MicroNet integrator are collected here and created after the
        ' main loop, once the integrators they need exist.
        Dim drLonSatellites As New List(Of DataRow)


        ' Timeout when the end of the table is reached.
        Dim dr As DataRow
        Dim drv As DataRowView
        Dim strControlStrategy As String = String.Empty
        Dim strSimCardType As String = String.Empty
        ' Reset for each row, these two flags choose which of the three creation branches runs.
        Dim blnIsGenericFlo2 As Boolean = False
        Dim blnIsDirectLonNode As Boolean = False

        Dim bIsSelected As Boolean
        ' A single pass over the view handles every ticked row; an unticked row jumps straight to
        ' NEXT_DEVICE.
        For Each drv In Me.DevicesDataView
            ' Compare the Gcm Block in the node to the block in the rows.
            ' Timeout when the end of the table is reached, or when we find a matching record
            dr = drv.Row

            ' Determine whether to import this device
            bIsSelected = dr.GetBooleanValue("Checked")
            If Not bIsSelected Then
                GoTo NEXT_DEVICE
            End If

            ' Device is selected.  Parse its data.
            strBlockType = dr.GetStringValue("BlockType")
            strBlockName = dr.GetStringValue("BlockName")
            intDevAddress = dr.GetIntegerValue("DeviceAddress")
            intParentAddress = dr.GetIntegerValue("ParentAddress")
            ' Same value as intDevAddress; it becomes the LON node id when the row is imported as
            ' a LON device.
            Dim intNodeId As Integer = dr.GetIntegerValue("DeviceAddress")

            strDevType = String.Empty
            ' Starts as the row address but is replaced for an ASD MicroNet integrator by its DIP
            ' switch setting.
            Dim deviceAddress As Integer = intDevAddress
            blnIsGenericFlo2 = False
            blnIsDirectLonNode = False
            ' Maps the block type to the graph node type name passed to CreateGraphNode; an empty
            ' name means no node is created in this pass.
            Select Case strBlockType
                Case "ZONE2"
                    strDevType = "Device.Asd.Zone2"
                Case "PEM1"
                    strDevType = "Device.Asd.Pem1"
                Case "FLO2"
                    strDevType = "Device.Asd.Flo2"

                Case "LIM"
                    strDevType = "Device.Asd.Lim"
                Case "MN"
                    'If the Micronet block (MN) has an integrator number (not a sensor DIP switch setting),
                    'Then it is an Asd Micronet.  Otherwise, it is part of a Cet Micronet, so add it to the list
                    'of cet sensors to satify later.
                    If VeltaLiaAsdDeviceNode.AsdAddressIsIntegrator(intDevAddress) Then
                        strDevType = "Device.Asd.Mn"
                        ' For an integrator address, the node stores the DIP switch value derived
                        ' from the address rather than the raw block address.
                        deviceAddress = VeltaLiaAsdDeviceNode.AsdAddressIntegratorDipSwitch(intDevAddress)
                    Else
                        ' A non-integrator MN address is deferred to the satellite phase below.
                        drLonSatellites.Add(dr)
                        strDevType = String.Empty
                    End If
                ' MNFLO blocks always sit under an integrator, so they are always deferred.
                Case "MNFLO"
                    drLonSatellites.Add(dr)
                    strDevType = String.Empty
                Case "SIM"
                    'Test if the block TYPE attribute indicates a LON node.
                    'If so, import it as a Lon Generic device, otherwise import it as a Generic device
                    Dim asdAtbTYPE As VeltaLiaAsdBlockAttributeNode = Me.BlockManager("").GetAsdBlockAttribute(strBlockType, strBlockName, "TYPE", strError)
                    ' Without the TYPE attribute the SIM block cannot be classified, so it is
                    ' logged as critical and skipped.
                    If asdAtbTYPE Is Nothing Then
                        msgs.AddMessage("Unable to find TYPE attribute on block SIM:" & strBlockName, SwMessageType.Critical, 1)
                        GoTo NEXT_DEVICE
                    End If
                    ' A TYPE value that does not parse becomes 0, which falls into the non-LON
                    ' branch.
                    Dim deviceType As Integer = SwInteger.Parse(asdAtbTYPE.AttributeValue.Value, 0)
                    If deviceType = 42 Then
                        ' A TYPE of 42, which the code's warning calls a LON device, is imported
                        ' only when this GCM is an LNC; on any other GCM type it is only warned
                        ' about.
                        If Me.GcmDeviceNode.GcmDeviceType.Value = VeltaLiaGcmDeviceType.LNC Then
                            ' Create an Lon Generic
                            strDevType = "Device.Lon.Generic"
                            blnIsDirectLonNode = True
                        Else
                            msgs.AddMessage("Block SIM:" & strBlockName & " has TYPE = 42 indicating a LON device.  You may need to convert this " & Me.GcmDeviceNode.GcmDeviceType.Value.ToString & " to an LNC-100", SwMessageType.Warning, 1)
                            GoTo NEXT_DEVICE
                        End If

                    Else
                        ' Other TYPE values become a Generic device only when this GCM is itself a
                        ' SIM; otherwise the block is logged as third party and skipped.
                        If Me.GcmDeviceNode.GcmDeviceType.Value = VeltaLiaGcmDeviceType.SIM Then
                            ' Create a Generic Device instead
                            strDevType = "Device.Generic"
                            blnIsGenericFlo2 = True
                            ' The device name is "SIM-" followed by the block name passed through
                            ' FileSpecCleanFileName with "_" as replacement, which the user may
                            ' later rename.
                            strControlStrategy = "SIM-" & SwFile.FileSpecCleanFileName(strBlockName, "_")
                            ' The numeric TYPE value is turned into the generic device's part
                            ' number.
                            strSimCardType = SimTypeToGenericPartNumber(deviceType)

                        Else
                            msgs.AddMessage("Block SIM:" & strBlockName & " indicates a Third Party device.  You may need to convert this " & Me.GcmDeviceNode.GcmDeviceType.Value.ToString & " to a SIM device.", SwMessageType.Warning, 1)
                            GoTo NEXT_DEVICE
                        End If
                    End If
                Case Else
                    strDevType = String.Empty
            End Select
            If strDevType <> String.Empty Then
                Dim nodeQTN As VeltaLiaGenericDeviceNode
                Dim nodeLon As VeltaLiaLonDeviceNode
                Dim node As VeltaLiaAsdDeviceNode

                ' Exactly one of the three branches runs for each row that got a device type:
                ' Generic, direct LON, or ASD.
                If blnIsGenericFlo2 Then
                    nodeQTN = gPrj.CreateGraphNode(Of VeltaLiaGenericDeviceNode)(strDevType, strError)
                    ' strError is checked straight after each CreateGraphNode call, and any text
                    ' in it ends the whole import at ErrorHandler.
                    If strError <> String.Empty Then GoTo ErrorHandler
                    ' The name of a generic device created from a SIM includes the name of the block
                    nodeQTN.Name.Value = strControlStrategy
                    nodeQTN.PartNumber.Value = strSimCardType


                    childBusGen.AddChildNode(nodeQTN, VeltaLiaNodeMovePosition.None)
                    ' Marking the row here means the grid reflects the new node even before the
                    ' final re-synchronisation.
                    Me.UpdateDeviceRowAsExisting(dr, nodeQTN)
                    msgs.AddMessage(strBlockType & ":" & strBlockName & " imported as " & strControlStrategy, SwMessageType.Information, 1)
                ElseIf blnIsDirectLonNode Then
                    nodeLon = gPrj.CreateGraphNode(Of VeltaLiaLonDeviceNode)(strDevType, strError)
                    If strError <> String.Empty Then GoTo ErrorHandler

                    ' CleanNodeName uses "_" as its replacement character when deriving the node
                    ' name from the block name.
                    nodeLon.Name.Value = nodeLon.CleanNodeName(strBlockName, "_")


                    ' The LON address pair stored here is what SynchLonBusWithDeviceDataGridView
                    ' later compares with DeviceAddress and ParentAddress.
                    nodeLon.LonNodeId.Value = intNodeId
                    nodeLon.LonSubnetId.Value = intParentAddress

                    ' Storing the GCM block type and name lets later grid synchronisation find
                    ' this node again.
                    nodeLon.GcmBlockType.Value = strBlockType
                    nodeLon.GcmBlockName.Value = strBlockName

                    childBusLon.AddChildNode(nodeLon, VeltaLiaNodeMovePosition.None)
                    Call Me.UpdateDeviceRowAsExisting(dr, nodeLon)
                    msgs.AddMessage(strBlockType & ":" & strBlockName & " imported as a LON Device.", SwMessageType.Information, 1)

                Else

                    node = gPrj.CreateGraphNode(Of VeltaLiaAsdDeviceNode)(strDevType, strError)
                    If strError <> String.Empty Then GoTo ErrorHandler

                    node.Name.Value = node.CleanNodeName(strBlockName, "_")

                    ' For most ASD blocks this is the raw row address; for an ASD MicroNet
                    ' integrator it is the DIP switch value computed above.
                    node.AsdDipSwitchAddress.Value = deviceAddress

                    node.GcmBlockType.Value = strBlockType
                    node.GcmBlockName.Value = strBlockName
                    Dim msg As SwMessage = Nothing
                    ' FLO2 blocks also get a specific part number, taken from their OTYPE
                    ' attribute through OtypeToPartNumber.
                    If strBlockType = "FLO2" Then

                        Dim attOTYPE As VeltaLiaAsdBlockAttributeNode = Me.BlockManager("").GetAsdBlockAttribute(strBlockType, strBlockName, _
                                                                            "OTYPE", strError)
                        If attOTYPE Is Nothing Then
                            msg = New SwMessage("Unable to determine specific part number for block FLO2:" & _
                                                strBlockName & ": Unable to find OTYPE attribute", SwMessageType.Warning)
                        Else
                            Dim partno As String = VeltaLiaAsdFlo2DeviceNode.OtypeToPartNumber(attOTYPE.AttributeValue.Value)
                            ' An empty result means the OTYPE value is not recognised; the node is
                            ' still created but keeps no part number from here.
                            If partno = String.Empty Then
                                msg = New SwMessage("Unable to determine specific part number for block FLO2:" & _
                                     strBlockName & ": Unrecognized OTYPE value of '" & attOTYPE.AttributeValue.Value & "'", SwMessageType.Warning)
                            Else
                                node.PartNumber.Value = partno
                                msg = New SwMessage("Part Number set to " & partno, SwMessageType.Information)
                            End If

                        End If

                    End If
                    ' The node is attached to the ASD bus before the row is marked, and before the
                    ' follow-up part-number message is logged.
                    childBusAsd.AddChildNode(node, VeltaLiaNodeMovePosition.None)

                    Call Me.UpdateDeviceRowAsExisting(dr, node)
                    msgs.AddMessage(strBlockType & ":" & strBlockName & " imported as an ASD Device.", SwMessageType.Information, 1)
                    If Not msg Is Nothing Then
                        ' The part-number message is added after the import line so it reads as a
                        ' detail of that device.
                        msgs.Add(msg, SwMessageType.Warning)
                    End If
                End If

                ' Reached only when a node was created; skipped rows jump past it to NEXT_DEVICE.
                intCreatedCount += 1
            End If
' Jumping to this label moves on to the next row of the view.
NEXT_DEVICE:
        Next

        ' Create Mn Integrators and add Connectors under then as needed
        If drLonSatellites.Count > 0 Then
            ' Indexed by integrator number 0 to 7; a True slot means that integrator must exist
            ' before its satellites are added.
            Dim arrIntegratorNumbersToCreate(7) As Boolean
            Dim drMn As DataRow
            Dim deviceNumber As Integer
            Dim integratorNumber As Integer
            Dim integrators() As VeltaLiaAsdMnDeviceNode

            ' Get a list of integrator numbers we need to create
            For Each drMn In drLonSatellites
                deviceNumber = drMn.GetIntegerValue("DeviceAddress")
                ' For example, two satellite rows whose addresses both yield integrator number 3
                ' set only slot 3, so a single integrator is fetched or created for both.
                integratorNumber = VeltaLiaAsdDeviceNode.AsdAddressMicronetIntegratorNumber(deviceNumber)
                arrIntegratorNumbersToCreate(integratorNumber) = True
            Next
            ' Returns integrator nodes on the ASD bus indexed by the same integrator numbers,
            ' reusing existing ones where present.
            integrators = childBusAsd.GetOrCreateMnIntegrators(arrIntegratorNumbersToCreate)


            ' Now create the child devices and add them beneath the integrators
            For Each drMn In drLonSatellites
                strBlockType = drMn.GetStringValue("BlockType")
                strBlockName = drMn.GetStringValue("BlockName")
                ' The satellite's address supplies both its integrator number and its own DIP
                ' switch setting.
                Dim deviceAddress As Integer = drMn.GetIntegerValue("DeviceAddress")

                strDevType = String.Empty
                Select Case strBlockType
                    Case "MN"
                        strDevType = "Device.Asd.Micronet"
                    Case "MNFLO"
                        strDevType = "Device.Asd.MnFlo"
                    Case Else
                        strDevType = String.Empty
                End Select
                If strDevType <> String.Empty Then
                    Dim node As VeltaLiaAsdDeviceNode
                    node = gPrj.CreateGraphNode(Of VeltaLiaAsdDeviceNode)(strDevType, strError)
                    If strError <> String.Empty Then GoTo ErrorHandler

                    ' Picks which integrator's first child bus receives this satellite.
                    Dim integratorNumber2 As Integer = VeltaLiaAsdDeviceNode.AsdAddressMicronetIntegratorNumber(deviceAddress)
                    Dim dipswitchNumber As Integer = VeltaLiaAsdDeviceNode.AsdAddressMicronetDipSwitch(deviceAddress)
                    ' Unlike the main loop, the satellite name is the raw block name without
                    ' CleanNodeName.
                    node.Name.Value = strBlockName
                    node.AsdDipSwitchAddress.Value = dipswitchNumber
                    node.GcmBlockType.Value = strBlockType
                    node.GcmBlockName.Value = strBlockName

                    integrators(integratorNumber2).GetChildBuses()(0).AddChildNode(node, VeltaLiaNodeMovePosition.None)

                    ' Marks the satellite row the same way as the main import so later syncs and
                    ' Select All treat it as existing.
                    Call Me.UpdateDeviceRowAsExisting(drMn, node)
                    msgs.AddMessage(strBlockType & ":" & strBlockName & " imported as a Micronet Device.", SwMessageType.Information, 1)
                    intCreatedCount += 1
                    ' Reuses integratorNumber2 as the loop counter and refreshes and expands every
                    ' flagged integrator's bus after each satellite is added.
                    For integratorNumber2 = 1 To 7
                        If arrIntegratorNumbersToCreate(integratorNumber2) Then
                            integrators(integratorNumber2).GetChildBuses()(0).Refresh()
                            integrators(integratorNumber2).GetChildBuses()(0).Expand(False)
                        End If
                    Next
                End If
            Next
        End If

        ' After we make all of our changes, accept the table changes.  This way they won't be
        ' committed to the database until the user chooses to save the project
        Dim strError2 As String = ""
        ' AcceptChanges commits the row edits in memory only; per the existing comment, nothing
        ' reaches the database until the project is saved.
        BlockManager(strError2).BlockDataTable.AcceptChanges()
        ' Each bus that exists is refreshed and expanded so the new child nodes show in the tree.
        If Not childBusAsd Is Nothing Then
            childBusAsd.Refresh()
            childBusAsd.Expand(False)
        End If

        If Not childBusLon Is Nothing Then
            childBusLon.Refresh()
            childBusLon.Expand(False)
        End If

        If Not childBusGen Is Nothing Then
            childBusGen.Refresh()
            childBusGen.Expand(False)
        End If

        ' Only the ASD bus children are re-sorted, using the name-and-number comparer.
        Dim comparer As VeltaLiaNodeNameAndNumberComparer(Of VeltaLiaGraphNode) = New VeltaLiaNodeNameAndNumberComparer(Of VeltaLiaGraphNode)

        If Not childBusAsd Is Nothing Then
            childBusAsd.ReorderChildNodes(comparer)
        End If
        ' Re-synchronising marks every row now backed by a node and recomputes whether the create
        ' button stays enabled.
        Call Me.SynchDeviceDataGridView()

' Reached both after normal completion and after any GoTo on failure, so the hourglass is always
' cleared and the log is always shown.
ErrorHandler:
        Call SwForm.HourglassOff(Me)
        msgs.AddBlankMessage()
        ' For example, two created devices produce a plural summary of "device" with the count 2.
        msgs.AddMessage(SwString.StrPlural("device", intCreatedCount, "s") & " created.", SwMessageType.Information)
        ' On the normal path strError can still hold text left by an attribute lookup, and that
        ' text is logged as critical too.
        If strError <> String.Empty Then
            msgs.AddMessage(strError, SwMessageType.Critical)
        End If

        ' The viewer title names the GCM device type taken from the enum wrapper.
        Dim strDeviceType As String = CType(Me.GcmDeviceNode.GcmDeviceType, VeltaLiaDxEnum(Of VeltaLiaGcmDeviceType)).ToString
        Dim win As New VeltaLiaMessageCollectionViewer
        win.Initialize(msgs, "Devices Imported from " & strDeviceType)
        win.Width = 800
        win.Height = 600
        win.Show()

    End Sub

    ''' <summary>
    ''' Only sets part numbers on FLO2 device nodes that already exist; it creates no nodes and
    ''' ignores the "Checked" column.
    ''' </summary>
    Private Sub btnUpdateFLO2s_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdateFLO2s.Click

        ' Uses the same checked-out project requirement as the import before changing any node.
        If VeltaLiaGlobals.Current.CurrentProject.IsReadOnly() Then
            VeltaLiaMessageBox.ShowMessage("In order to import Devices, the project must be Checked Out." & vbNewLine & vbNewLine & _
                "To check out the Project, choose 'Check Out Project' from the File menu.")
            Exit Sub
        End If

        Dim strError As String = String.Empty
        Dim msgs As New SwMessageCollection
        Dim intCreatedCount As Integer = 0

        Call SwForm.HourglassOn(Me)

        ' Add the messages and then run the tests.			
        msgs.AddMessage("Updating FLO2 Devices from " & Me.GcmDeviceNode.Name.value & ":", SwMessageType.Information)
        msgs.AddBlankMessage()

        ' The OTYPE lookups below need the whole block database loaded.
        strError = Me.BlockManager("").EnsureAllIsLoaded()
        If strError <> String.Empty Then
            msgs.AddMessage("Unable to Load Asd Block Database: " & strError, SwMessageType.Critical)
            GoTo ErrorHandler
        End If

        ' Get the relevant project,nodes, and buses
        Dim gPrj As VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph
        Dim gcmDevNode As VeltaLiaGcmDeviceNode = Me.QtNode
        Dim childBusAsd As VeltaLiaBusNode = gcmDevNode.GetChildBuses().FindByBusType(VeltaLiaBusType.Asd)
        Dim childBusLon As VeltaLiaBusNode = gcmDevNode.GetChildBuses().FindByBusType(VeltaLiaBusType.LonWorks)
        Dim childBusGen As VeltaLiaBusNode = gcmDevNode.GetChildBuses().FindByBusType(VeltaLiaBusType.Generic)

        Dim strBlockName As String
        Dim strBlockType As String


        ' Timeout when the end of the table is reached.
        Dim dr As DataRow
        Dim drv As DataRowView

        ' Rows are skipped unless they are FLO2 blocks with an existing ASD device found by block
        ' type and name.
        For Each drv In Me.DevicesDataView
            ' Compare the Gcm Block in the node to the block in the rows.
            ' Timeout when the end of the table is reached, or when we find a matching record
            dr = drv.Row

            ' Determine whether to update this device
            strBlockType = dr.GetStringValue("BlockType")
            strBlockName = dr.GetStringValue("BlockName")

            ' Exclude non-FLO2s
            If strBlockType <> "FLO2" Then
                GoTo NEXT_DEVICE
            End If

            ' FindAsdDeviceByBlock looks the device up by GCM block type and name only, not by
            ' address.
            Dim device As VeltaLiaAsdDeviceNode = gcmDevNode.FindAsdDeviceByBlock(strBlockType, strBlockName)
            If device Is Nothing Then
                GoTo NEXT_DEVICE
            End If

            ' Device exists.  Parse its data.
            Dim msg As SwMessage = Nothing
            Dim strPartno As String
            Dim attOTYPE As VeltaLiaAsdBlockAttributeNode = Me.BlockManager("").GetAsdBlockAttribute(strBlockType, strBlockName, _
                                                                            "OTYPE", strError)
            ' Every FLO2 device reaching this point gets exactly one result message: missing
            ' OTYPE, unrecognised OTYPE, or the part number set.
            If attOTYPE Is Nothing Then
                msg = New SwMessage("Unable to determine specific part number for block FLO2:" & _
                                    strBlockName & ": Unable to find OTYPE attribute", SwMessageType.Warning)
            Else
                strPartno = VeltaLiaAsdFlo2DeviceNode.OtypeToPartNumber(attOTYPE.AttributeValue.Value)
                If strPartno = String.Empty Then
                    msg = New SwMessage("Unable to determine specific part number for block FLO2:" & _
                         strBlockName & ": Unrecognized OTYPE value of '" & attOTYPE.AttributeValue.Value & "'", SwMessageType.Warning)
                Else
                    ' Overwrites any part number the device already had.
                    device.PartNumber.Value = strPartno
                    msg = New SwMessage("Part Number set to " & strPartno, SwMessageType.Information)
                End If

            End If
            ' The device line is logged first so the following result message reads as its detail.
            msgs.AddMessage("Device " & device.Name.Value & " for block " & strBlockType & ":" & strBlockName, SwMessageType.Information, 1)


            msgs.Add(msg, SwMessageType.Warning)

NEXT_DEVICE:
        Next


        ' After we make all of our changes, accept the table changes.  This way they won't be
        ' committed to the database until the user chooses to save the project
        Dim strError2 As String = ""
        ' Commits any pending row edits on the block table; this handler itself edits no rows.
        BlockManager(strError2).BlockDataTable.AcceptChanges()

' Reached on success or after a failed database load, so the hourglass is cleared and the log is
' shown in either case.
ErrorHandler:
        Call SwForm.HourglassOff(Me)


        ' Uses the GcmDeviceType property's own ToString for the window title.
        Dim strDeviceType As String = Me.GcmDeviceNode.GcmDeviceType.ToString
        Dim win As New VeltaLiaMessageCollectionViewer
        win.Initialize(msgs, "Devices Updated from " & strDeviceType)
        win.Width = 800
        win.Height = 600
        win.Show()

    End Sub

End Class
End Namespace
