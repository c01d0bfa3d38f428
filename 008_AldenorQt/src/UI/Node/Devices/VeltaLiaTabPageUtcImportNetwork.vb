' Imports a device network from an Excel workbook into the project graph, and draws automation
' overview diagrams in Visio from an existing device tree. The import button reads a Devices sheet
' and a Buses sheet into two shared DataTables and then calls LoadNetworkFromTables. That method
' first creates every device and its buses, then attaches each device under its parent's bus in a
' second pass. The overview button walks the container's devices depth-first. Each device that has
' children gets a page section, each bus section is drawn on it, and every layout step moves a
' cursor held in one GenerateAutoOverviewParameters instance.
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Office

Namespace UI.Node.Devices
Partial Public Class VeltaLiaTabPageUtcImportNetwork
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    ''' <summary>
    ''' The page holds no editable node state, so it never reports changes.
    ''' </summary>
    Public Overrides Function IsPageDirty() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Nothing is loaded from the node; the empty string signals no error.
    ''' </summary>
    Public Overrides Function LoadPageFromNode() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Nothing is written back to the node; the empty string signals no error.
    ''' </summary>
    Public Overrides Function SavePageToNode() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' No fields need checking, so validation always passes.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ' Collects the error from the table reads or the load; a non-empty value at TheEnd is
        ' shown to the user.
        Dim strMessage As String = String.Empty

        ' Get file and grab tables
        Dim strImportFileName As String = Me.fileBrowserImport.FileName

        ' Make sure that it is an Excel file
        If SwFile.FileSpecFileExt(strImportFileName).ToLower() = "xls" Then

            ' The workbook is opened as a database, so each sheet can be queried with SQL.
            Dim excel As New SwDbConnection(strImportFileName)
            Dim strSQL As String

            ' Bracketed names ending in $ address worksheets; sorting by ParentDevice groups
            ' siblings before the second pass links them.
            strSQL = "SELECT * FROM [Devices$] ORDER BY ParentDevice, ParentBusNumber, DisplayOrderTree"
            dtDevices = excel.ExecuteDataTable(strSQL, "Devices", strMessage)
            ' A null table means the query failed; strMessage already holds the reason from
            ' ExecuteDataTable.
            If dtDevices Is Nothing Then
                GoTo TheEnd
            End If

            ' Sorting by Device then DisplayOrderTree decides the order in which each device's
            ' buses are added as children.
            strSQL = "SELECT * FROM [Buses$] ORDER BY Device, DisplayOrderTree"
            dtBuses = excel.ExecuteDataTable(strSQL, "Buses", strMessage)
            If dtBuses Is Nothing Then
                GoTo TheEnd
            End If

            ' Runs only after both tables are filled, because LoadNetworkFromTables reads
            ' dtDevices and dtBuses directly.
            strMessage = LoadNetworkFromTables()

            If strMessage <> String.Empty Then
                GoTo TheEnd
            End If
        Else
            ' The extension test is case-insensitive but matches only "xls", so a workbook with
            ' any other extension is rejected here.
            strMessage = "That is not a valid file to import from"
        End If

TheEnd:
        If strMessage <> String.Empty Then
            MessageBox.Show(strMessage)
        End If
    End Sub

    ''' <summary>
    ''' Filled by btnImport_Click and read by LoadNetworkFromTables; calling the load with these
    ''' unset fails.
    ''' </summary>
    Private dtDevices As DataTable
    Private dtBuses As DataTable

    ''' <summary>
    ''' Returns an empty string on success, or the first linking error, which stops the second pass
    ''' early.
    ''' </summary>
    Public Function LoadNetworkFromTables() As String
        Dim strMessage As String = String.Empty

        Dim oStencilMasterList As VeltaLiaStencilMasterList = VeltaLiaStencilMasterList.GetStencilMasterList()
        ' Every bus node is created from this one stencil master; bus rows are skipped when it is
        ' null.
        Dim sMasterBus As VeltaLiaStencilMaster = oStencilMasterList.StencilMasterDictionary.Item("Bus")
        Dim dvBuses As New DataView(Me.dtBuses)
        ' The key pairs a device node with that device's LocalBusNumber, so a child's
        ' ParentBusNumber is resolved only among its own parent's buses.
        Dim dictBuses As New Dictionary(Of KeyValuePair(Of VeltaLiaDeviceNode, Integer), VeltaLiaBusNode)()

        Dim oDeviceList As New VeltaLiaDeviceList()
        Dim strNodeMessage As String

        Me.pbStatus.Value = 0
        ' Twice the row count, because each device can advance the bar once while it is created
        ' and once more while it is linked.
        Me.pbStatus.Maximum = Me.dtDevices.Rows.Count * 2
        Global.System.Windows.Forms.Application.DoEvents()

        ' Devices ----------------
        For Each oRowDevice As DataRow In Me.dtDevices.Rows
            Dim strDeviceName As String = SwDataRow.GetStringValue(oRowDevice, "DeviceName", "", "").Trim
            ' Rows with a blank name produce no node and are never linked; devices that name them
            ' as a parent fail to link.
            If strDeviceName = String.Empty Then
                Continue For
            End If

            Dim strPartNumber As String = SwDataRow.GetStringValue(oRowDevice, "PartNumber", "", "").Trim
            ' The part number picks the stencil master, which decides the concrete node type
            ' tested below.
            Dim sDeviceStencilMaster As VeltaLiaStencilMaster = oStencilMasterList.FindMasterByPartNumber(strPartNumber)
            ' Read here but not assigned to the node.
            Dim iLocalDeviceNumber As Integer = SwDataRow.GetIntegerValue(oRowDevice, "LocalDeviceNumber", 0, 0)

            ' Create node and set default properties
            strNodeMessage = ""
            ' strNodeMessage is cleared before each call so that one device's message does not
            ' carry over to the next.
            Dim qtDeviceNode As VeltaLiaDeviceNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.CreateNode(sDeviceStencilMaster, strNodeMessage)

            ' Set extended properties
            If TypeOf qtDeviceNode Is Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode Then
                Dim niagara As Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode = CType(qtDeviceNode, Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode)

                ' The station name is read but not stored on the node.
                Dim strNiagaraStationName As String = SwDataRow.GetStringValue(oRowDevice, "NiagaraStationName", "", "")

            ElseIf TypeOf qtDeviceNode Is Aldenor.Qt.Node.Devices.Asd.VeltaLiaAsdDeviceNode Then
                Dim gcm As Aldenor.Qt.Node.Devices.Asd.VeltaLiaAsdDeviceNode = CType(qtDeviceNode, Aldenor.Qt.Node.Devices.Asd.VeltaLiaAsdDeviceNode)

                ' Columns missing from the row fall back to 0 or an empty string.
                gcm.AsdAddress.Value = SwDataRow.GetIntegerValue(oRowDevice, "AsdAddress", 0, 0)
                gcm.GcmBlockType.Value = SwDataRow.GetStringValue(oRowDevice, "GcmBlockType", "", "")
                gcm.GcmBlockName.Value = SwDataRow.GetStringValue(oRowDevice, "GcmBlockName", "", "")

            ElseIf TypeOf qtDeviceNode Is Aldenor.Qt.Node.Devices.Bacnet.VeltaLiaBacnetDeviceNode Then
                Dim bacnet As Aldenor.Qt.Node.Devices.Bacnet.VeltaLiaBacnetDeviceNode = CType(qtDeviceNode, Aldenor.Qt.Node.Devices.Bacnet.VeltaLiaBacnetDeviceNode)

                bacnet.BacnetInstanceNumber.Value = SwDataRow.GetIntegerValue(oRowDevice, "BacnetInstanceNumber", 0, 0)
                bacnet.BacnetNetworkNumber.Value = SwDataRow.GetIntegerValue(oRowDevice, "BacnetNetworkNumber", 0, 0)

            End If

            ' Set global properties
            qtDeviceNode.Name.Value = strDeviceName
            qtDeviceNode.PartNumber.Value = strPartNumber
            qtDeviceNode.Description.Value = SwDataRow.GetStringValue(oRowDevice, "Description", "", "")
            qtDeviceNode.PhysicalOrder.Value = SwDataRow.GetIntegerValue(oRowDevice, "PhysicalOrder", 0, 0)
            qtDeviceNode.LocationServed.Value = SwDataRow.GetStringValue(oRowDevice, "LocationServed", "", "")
            qtDeviceNode.LocationInstalled.Value = SwDataRow.GetStringValue(oRowDevice, "Location", "", "")
            ' Keeps the source row on the node so the linking pass can read ParentDevice and
            ' ParentBusNumber later.
            qtDeviceNode.DataRow = oRowDevice

            ' Find all buses associated with this parent device
            dvBuses.RowFilter = "Device = '" + strDeviceName.Replace("'", "''") + "'"
            ' Clearing first means the device gets only the buses listed in the sheet.
            qtDeviceNode.GetChildBuses().Clear()
            For Each rowBusX As DataRowView In dvBuses
                Dim iLocalBusNumber As Integer = SwDataRow.GetIntegerValue(rowBusX.Row, "LocalBusNumber", 0, 0)
                Dim strBusName As String = SwDataRow.GetStringValue(rowBusX.Row, "BusName", "", "")
                Dim strBusType As String = SwDataRow.GetStringValue(rowBusX.Row, "BusType", "", "")
                ' A BusType text that does not match an enum name becomes None, and that row is
                ' skipped.
                Dim eBusType As VeltaLiaBusType = SwEnum(Of VeltaLiaBusType).Parse(strBusType, VeltaLiaBusType.None)
                If eBusType = VeltaLiaBusType.None Then
                    Continue For   ' <====
                End If

                Dim iBacnetNetworkNumber As Integer = SwDataRow.GetIntegerValue(rowBusX.Row, "BacnetNetworkNumber", 0, 0)
                Dim strNiagaraUncSwid As String = SwDataRow.GetStringValue(rowBusX.Row, "NiagaraUncSwid", "", "")

                ' The null check guards against a master that is present in the dictionary but has
                ' a null value.
                If Not sMasterBus Is Nothing Then
                    ' Create node and set default property values
                    strNodeMessage = ""
                    Dim qtBusNode As VeltaLiaBusNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.CreateNode(sMasterBus, strNodeMessage)

                    ' Set properties
                    qtBusNode.Name.Value = strBusName
                    qtBusNode.BusType.Value = eBusType
                    qtBusNode.NiagaraUncSwid.Value = strNiagaraUncSwid
                    ' The network number is stored only on BACnet buses; other bus types ignore
                    ' the column.
                    If qtBusNode.IsBacnetBus Then
                        qtBusNode.CastToBacnetBus().BacnetNetworkNumber.Value = iBacnetNetworkNumber
                    End If

                    ' Add it to its logical parent
                    qtDeviceNode.AddChildNode(qtBusNode, VeltaLiaNodeMovePosition.None, Nothing)
                    ' Assigning by indexer lets a repeated LocalBusNumber on the same device
                    ' overwrite the earlier entry without throwing.
                    dictBuses(New KeyValuePair(Of VeltaLiaDeviceNode, Integer)(qtDeviceNode, iLocalBusNumber)) = qtBusNode
                End If
            Next

            ' Add the created device to the list
            oDeviceList.Add(qtDeviceNode)
            Me.pbStatus.Value += 1
            Global.System.Windows.Forms.Application.DoEvents()
        Next

        ' Create logical structure
        For Each qtDeviceNode As VeltaLiaDeviceNode In oDeviceList
            ' The second pass runs only after every device and bus exists, so a parent listed
            ' later in the sheet is still found.
            Dim strParentDeviceName As String = SwDataRow.GetStringValue(qtDeviceNode.DataRow, "ParentDevice", "", "")

            ' Find the parent device
            If strParentDeviceName.ToUpper() = "ROOT" Then
                Continue For   ' <====   
            End If

            ' The lookup searches only devices created in this import, not nodes already in the
            ' project.
            Dim qtParentDeviceNode As VeltaLiaDeviceNode = oDeviceList.FindDeviceByName(strParentDeviceName, False, False)
            If qtParentDeviceNode Is Nothing Then
                strMessage = "Cannot find parent device '" + strParentDeviceName + "' for device '" + qtDeviceNode.Name.Value + "'"
                ' The first failure ends linking; devices already attached keep their parents, and
                ' the rest stay unlinked.
                Exit For
            End If

            ' Find the parent bus
            Dim iBusLocalDeviceNumber As Integer = SwDataRow.GetIntegerValue(qtDeviceNode.DataRow, "ParentBusNumber", 0, 0)
            Dim qtBusNode As VeltaLiaBusNode = Nothing
            dictBuses.TryGetValue(New KeyValuePair(Of VeltaLiaDeviceNode, Integer)(qtParentDeviceNode, iBusLocalDeviceNumber), qtBusNode)

            If qtBusNode Is Nothing Then
                ' Reports the bus number the child asked for; the parent exists but has no bus
                ' with that LocalBusNumber.
                strMessage = "Cannot find referenced bus # " + CStr(iBusLocalDeviceNumber) + " for device '" + qtDeviceNode.Name.Value + "'"
                Exit For
            End If

            ' Add device to parent bus
            qtBusNode.AddChildNode(qtDeviceNode, VeltaLiaNodeMovePosition.None, Nothing)

            Me.pbStatus.Value += 1
            Global.System.Windows.Forms.Application.DoEvents()
        Next

        If strMessage <> String.Empty Then
            GoTo TheEnd
        End If

TheEnd:
        Return strMessage

    End Function

    ''' <summary>
    ''' The template is resolved relative to the application folder and checked first, so a missing
    ''' file fails before Visio is started.
    ''' </summary>
    Private Sub btnAutomationOverview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutomationOverview.Click
        Dim strMessage As String = String.Empty

        Dim strVisioTemplateFileName As String = SwFile.ApplicationPathWithTrailingSlash() + "Resources\Templates\AutomationOverview\Auto Overview Template.vsd"
        If Not SwFile.FileExists(strVisioTemplateFileName) Then
            strMessage = "Cannot find template: " + strVisioTemplateFileName
            GoTo TheEnd
        End If

        ' Passing Nothing for the document makes GenerateAutoOverviewForTree start Visio and open
        ' the template.
        strMessage = Me.GenerateAutoOverviewForTree(CType(QtNode, VeltaLiaDeviceContainerNode), strVisioTemplateFileName, Nothing, VeltaLiaGlobals.Current.CurrentProject.ProjectName)

TheEnd:
        If strMessage <> String.Empty Then
            MessageBox.Show(strMessage)
        Else
            ' A confirmation is shown only when no section returned an error.
            MessageBox.Show("Done")


        End If
    End Sub

    ''' <summary>
    ''' Fills one Visio document for the whole container. visDoc is ByRef, so a document it opens is
    ''' handed back to the caller.
    ''' </summary>
    Private Function GenerateAutoOverviewForTree(ByVal qtNode As VeltaLiaDeviceContainerNode, _
                                                 ByVal strVisioTemplateFileName As String, _
                                                 ByRef visDoc As Microsoft.Office.Interop.Visio.Document, _
                                                 ByVal strProjectName As String) As String
        Dim strMessage As String = String.Empty
        Dim oAOP As New GenerateAutoOverviewParameters()

        ' The constructor has already run NewPage with the class default of 8. This 13 takes
        ' effect at the next NewPage, NewBusRow or NewBusSection, or when a bus drawing resets the
        ' count.
        oAOP.HDeviceCountDefault = 13

        oAOP.TitleBlockProjectName = strProjectName


        ' Open visio if necessary
        Dim visPage As Microsoft.Office.Interop.Visio.Page

        ' Visio is started only when the caller supplies no document; a supplied document is
        ' reused as it is.
        If visDoc Is Nothing Then
            Dim visApp As New SwVisioApplication(False, Nothing)

            ' Open the template
            visDoc = visApp.OpenDrawing(strVisioTemplateFileName, 2)
            If visDoc Is Nothing Then
                ' A failed open returns the Visio wrapper's error, and nothing is drawn.
                strMessage = visApp.ErrorMessage
                GoTo TheEnd
            End If

            visApp.Minimize()
        End If

        ' Captures the template's active page before any pages are added, so that page can be
        ' deleted once the overview pages exist.
        visPage = visDoc.Application.ActivePage

        Me.pbStatus.Value = 0
        ' Every child node counts toward the maximum, but the bar moves only for devices that have
        ' children, so it may not reach the end.
        Me.pbStatus.Maximum = qtNode.GetChildNodeCount()
        Global.System.Windows.Forms.Application.DoEvents()

        ' Generate overview for each child device
        Dim bFirstTime As Boolean = True
        For Each qtDeviceNode As VeltaLiaDeviceNode In qtNode.GetChildDevices()
            ' Only devices with child devices get a section; leaf devices appear only inside their
            ' parent's bus drawing.
            If qtDeviceNode.HasChildDevices Then
                Me.pbStatus.Value += 1
                Global.System.Windows.Forms.Application.DoEvents()
                ' Errors from each subtree are concatenated, so one failing section does not stop
                ' the others.
                strMessage += Me.GenerateAutoOverviewForMasterDevice(qtDeviceNode, visDoc, oAOP)
            End If
        Next

        ' Delete the master/template pages
        visPage.Delete(0)

        ' Runs after all pages exist, because only then is TotalPageCount final.
        oAOP.UpdateTotalPageCount(visDoc)
        SwVisioApplication.Maximize(visDoc.Application)

TheEnd:
        Return strMessage
    End Function

    ''' <summary>
    ''' Draws one section for a device that has children, then recurses depth-first into each child
    ''' device that has its own children. Each of those starts its own section after this one's
    ''' pages.
    ''' </summary>
    Public Function GenerateAutoOverviewForMasterDevice(ByVal master As VeltaLiaDeviceNode, _
                                                         ByRef visDoc As Microsoft.Office.Interop.Visio.Document, _
                                                        ByVal params As GenerateAutoOverviewParameters) As String
        Dim strMessage As String = String.Empty
        Dim strSectionTitle As String = master.Name.Value

        Dim visPage As Microsoft.Office.Interop.Visio.Page
        ' A device with a name starts a fresh section page and restarts the page count, so its
        ' pages are named "Name (Pg 1)", "(Pg 2)" and so on. An unnamed device keeps drawing on
        ' the current page.
        If strSectionTitle <> String.Empty Then
            params.SectionTitle = strSectionTitle
            params.SectionPageCount = 0
            params.TitleBlockPageSystem = params.SectionTitle

            visPage = params.NewPage(visDoc)
        End If

        ' Go through each bus section
        For Each qtBusNode As VeltaLiaBusNode In master.GetChildBuses()
            ' Buses with no child devices get no heading and take no vertical space.
            If qtBusNode.GetChildDevices.Count > 0 Then
                Dim dHeight As Double = Me.GenerateAutoOverviewForBusSectionHeight(qtBusNode, params)
                ' Starts another page in the same section when the cursor is less than the bus
                ' height plus a 0.25 margin above the bottom. For example, Y=3.0 and height 4.0
                ' gives a new page.
                If params.Y < dHeight + 0.25 Then
                    params.NewPage(visDoc)

                End If
                strMessage = Me.GenerateAutoOverviewForBus(qtBusNode, visDoc, params)
                If strMessage <> String.Empty Then
                    ' A bus error skips this device's remaining buses and its whole subtree.
                    GoTo TheEnd    ' <===
                End If

                ' Moves the cursor down by the bottom heading margin and back to the left edge
                ' before the next bus.
                params.NewBusSection()
            End If
        Next

        ' Runs only after all of this device's buses are drawn, so child sections never interleave
        ' with the parent's buses.
        For Each qtBusNode As VeltaLiaBusNode In master.GetChildBuses()
            For Each qtDeviceNode As VeltaLiaDeviceNode In qtBusNode.GetChildDevices()
                If qtDeviceNode.HasChildDevices Then
                    strMessage += Me.GenerateAutoOverviewForMasterDevice(qtDeviceNode, visDoc, params)
                End If
            Next
        Next

TheEnd:
        Return strMessage
    End Function


    ''' <summary>
    ''' Holds the layout constants in inches and the moving cursor state shared across all sections
    ''' and pages. Y starts near the top of the page and decreases as content is placed.
    ''' </summary>
    Public Class GenerateAutoOverviewParameters
        Public XStart As Double = 1.25
        Public YStart As Double = 10.0
        Public XInterDevice As Double = 1.0
        Public YInterDevice As Double = 1.5
        Public YHeadingTopMargin As Double = 1.0
        Public YHeadingBottomMargin As Double = 1.0
        Public HDeviceCountDefault As Integer = 8
        Public XDeltaSensor As Double = 0.2
        Public YDeltaSensor As Double = 0.28
        Public TitleBlockProjectName As String = String.Empty
        Public TitleBlockPageSystem As String = String.Empty

        ''' <summary>
        ''' X and Y are the position where the next device shape is dropped.
        ''' </summary>
        Public X As Double
        Public Y As Double
        ''' <summary>
        ''' The maximum number of devices in one horizontal row before the layout wraps to the next
        ''' row.
        ''' </summary>
        Public HDeviceCount As Integer = 8
        Public BusLabel As String = String.Empty
        Public SectionTitle As String = String.Empty
        ''' <summary>
        ''' Page number within the current section; the caller resets it when a section begins.
        ''' </summary>
        Public SectionPageCount As Integer = 0
        ''' <summary>
        ''' Running page count across the whole document, used both for the per-page number and for
        ''' the final total.
        ''' </summary>
        Public TotalPageCount As Integer = 0

        Public Sub New()
            Me.NewPage()
        End Sub

        ''' <summary>
        ''' Resets only the cursor and row width; no Visio page is created.
        ''' </summary>
        Public Sub NewPage()
            Me.X = Me.XStart
            Me.Y = Me.YStart
            Me.HDeviceCount = Me.HDeviceCountDefault

        End Sub

        ''' <summary>
        ''' Resets the cursor, then adds a page, names it after the section, and stamps a title
        ''' block. The "Page_Add_Ins.vss" stencil must already be open in the same Visio instance,
        ''' because it is found through Application.Documents.
        ''' </summary>
        Public Function NewPage(ByVal visDoc As Microsoft.Office.Interop.Visio.Document) As Microsoft.Office.Interop.Visio.Page

            Me.NewPage()

            ' Add the page
            Dim visPage As Microsoft.Office.Interop.Visio.Page = visDoc.Pages.Add
            ' Incremented before naming, so the first page of a section is "(Pg 1)".
            Me.SectionPageCount += 1
            SwVisioPage.SetPageName(visPage, Me.SectionTitle + " (Pg " + CStr(Me.SectionPageCount) + ")")

            ' Add title block
            Dim visTitleBlock As Microsoft.Office.Interop.Visio.Shape = _
                visPage.Drop(visDoc.Application.Documents("Page_Add_Ins.vss").Masters.ItemU("Title Block"), _
                       1.0, 1.0)

            ' Incremented before writing Prop.B1, so that cell holds this page's sequence number
            ' in the document.
            Me.TotalPageCount += 1
            SwVisioShape.SetCellStringValue(visTitleBlock, "Prop.B9", Me.TitleBlockProjectName)
            SwVisioShape.SetCellStringValue(visTitleBlock, "Prop.B22", Me.TitleBlockPageSystem)
            SwVisioShape.SetCellStringValue(visTitleBlock, "Prop.B6", SwDate.Format(Now, "mm/dd/yy"))
            SwVisioShape.SetCellStringValue(visTitleBlock, "Prop.B1", Me.TotalPageCount.ToString())

            Return visPage
        End Function

        ''' <summary>
        ''' Moves down one device row and back to the left edge.
        ''' </summary>
        Public Sub NewBusRow()
            Me.X = Me.XStart
            Me.Y -= Me.YInterDevice
            Me.HDeviceCount = Me.HDeviceCountDefault
        End Sub

        ''' <summary>
        ''' Moves down only the heading bottom margin, which is smaller than a device row with the
        ''' defaults (1.0 versus 1.5).
        ''' </summary>
        Public Sub NewBusSection()
            Me.X = Me.XStart
            Me.Y -= Me.YHeadingBottomMargin
            Me.HDeviceCount = Me.HDeviceCountDefault
        End Sub

        ''' <summary>
        ''' Writes the final total into Prop.B2 of every page's title block; pages without a title
        ''' block are left unchanged.
        ''' </summary>
        Public Sub UpdateTotalPageCount(ByVal visDoc As Microsoft.Office.Interop.Visio.Document)
            For Each visPage As Microsoft.Office.Interop.Visio.Page In visDoc.Pages
                Dim dsShapeTitleBlock As Applications.DesignerSuite.DsShape = Applications.DesignerSuite.DsVisioPage.FindTitleBlock(visPage, -1)
                If Not dsShapeTitleBlock Is Nothing Then
                    SwVisioShape.SetCellStringValue(dsShapeTitleBlock.Shape, "Prop.B2", Me.TotalPageCount.ToString())
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Returns the height (in inches) of an item in a bus section. If height is greater than the minimum amount for the current
    ''' page layout, a new page should be generated with the same layout information.
    ''' </summary>
    ''' <param name="bus"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GenerateAutoOverviewForBusSectionHeight(ByVal bus As VeltaLiaBusNode, ByVal params As GenerateAutoOverviewParameters) As Double
        ' Starts with the heading margin, then adds one row spacing each time a row fills,
        ' mirroring the wrap logic in GenerateAutoOverviewForBus.
        Dim dblHeight As Double = 0.0

        ' Add the vertical margin heading area
        dblHeight += params.YHeadingTopMargin

        ' Sort devices - device with the highest count determines the height of that row
        Dim iDeviceHCount As Integer = params.HDeviceCount
        ' Sorted the same way as the drawing loop, so both count the devices in the same order.
        Dim listDevices As List(Of VeltaLiaDeviceNode) = bus.GetChildDevices.SortByProperty("PhysicalOrder")

        Dim iCount As Integer = 0
        For iDevice As Integer = 0 To listDevices.Count - 1
            Dim device As VeltaLiaDeviceNode = listDevices(iDevice)

            iCount += 1
            If iDevice + 1 = listDevices.Count Then
                If iDevice <> listDevices.Count - 1 Then
                    ' Last one - add extra for terminator
                    dblHeight += params.YInterDevice
                    iCount = 0
                End If
            ElseIf iCount >= iDeviceHCount Then
                dblHeight += params.YInterDevice
                iCount = 0
            End If
        Next

        Return dblHeight

    End Function

    ''' <summary>
    ''' Draws one bus section at the cursor: a heading, then the bus's devices in PhysicalOrder,
    ''' laid out in rows that reverse direction at each wrap. Each device is joined to the one
    ''' before it by a bus connector, and a terminator follows the last one. Per-device drop
    ''' failures are collected in the returned message, and drawing continues.
    ''' </summary>
    Public Function GenerateAutoOverviewForBus(ByVal bus As VeltaLiaBusNode, _
                                               ByRef visDoc As Microsoft.Office.Interop.Visio.Document, _
                                                ByVal params As GenerateAutoOverviewParameters) As String
        Dim strMessage As String = String.Empty
        Dim xInterSensor As Double = params.XDeltaSensor
        Dim yInterSensor As Double = params.YDeltaSensor

        ' Add section title
        params.BusLabel = bus.BusType.Description
        ' Every bus begins with a full-width row, whatever row state an earlier bus left behind.
        params.HDeviceCount = params.HDeviceCountDefault

        ' Draw section header
        Dim visPage As Microsoft.Office.Interop.Visio.Page = visDoc.Application.ActivePage
        ' The heading box spans from 0.3 left of the cursor to 8 inches right of it, and one inch
        ' downward from Y.
        Dim visHeading As Microsoft.Office.Interop.Visio.Shape = _
            visPage.DrawRectangle(params.X - 0.3, params.Y, params.X + 2.0 * 4, params.Y - 1.0)

        ' Moves the cursor below the heading so the first device row does not overlap it.
        params.Y -= params.YHeadingTopMargin

        SwVisioShape.SetTextOnlyShape(visHeading)
        Dim strTitle As String = bus.ParentDevice.Name.Value + " - " + bus.Name.Value
        If bus.IsBacnetBus Then

        End If

        If bus.IsBacnetBus Then
            ' The network number is added to the title only when it is positive, so 0 means no
            ' bracketed suffix.
            If bus.CastToBacnetBus().BacnetNetworkNumber.Value > 0 Then
                strTitle += "   [BACnet Network # " + CStr(bus.CastToBacnetBus().BacnetNetworkNumber.Value) + "]"
            End If
        End If

        SwVisioShape.SetText(visHeading, strTitle)
        SwVisioShape.SetFontSize(visHeading, 18)
        SwVisioShape.SetTextHorizontalAlignment(visHeading, HorizontalAlignment.Left)
        SwVisioShape.SetTextVerticalAlignment(visHeading, System.Windows.Forms.VisualStyles.VerticalAlignment.Top)

        ' Draw the shapes
        Dim iCol As Integer = 0
        Dim iColDelta As Integer = 1
        Dim iVPattern As Integer = 0
        Dim shapeHead As Microsoft.Office.Interop.Visio.Shape = Nothing

        ' Get all devices, adding the terminator at the end...
        Dim colDevice As List(Of VeltaLiaDeviceNode) = bus.GetChildDevices.SortByProperty("PhysicalOrder")


        Dim iCount As Integer = 0
        For iDevice As Integer = 0 To colDevice.Count - 1
            Dim device As VeltaLiaDeviceNode = colDevice(iDevice)

            Dim bFound As Boolean = False
            ' An empty shape name means there is no specific master, so the generic shape is used
            ' directly.
            Dim strShape As String = Me.PartNumberToShapeName(device.PartNumber.Value)
            If strShape = String.Empty Then
                bFound = True
            End If

            ' First create and position the bus device
            Dim shape As Microsoft.Office.Interop.Visio.Shape = Nothing
            Dim swShape As SwVisioShape = Nothing

            If Not bFound Then
                Try
                    ' If the named master is missing from the stencil, the exception routes this
                    ' device to the generic shape.
                    shape = visPage.Drop(visDoc.Application.Documents("Automation Overview_Ixvoto.vss").Masters.ItemU(strShape), params.X, params.Y)
                    swShape = New SwVisioShape(shape)
                    swShape.SetCellStringValue("Prop.P15", device.Name.Value)
                Catch excp As Exception
                    bFound = True
                End Try
            End If

            If bFound Then
                Try

                    ' Can't find specific shape.
                    shape = visPage.Drop(visDoc.Application.Documents("PM DS Shapes.vss").Masters.ItemU("Auto Overview Generic"), params.X, params.Y)
                    swShape = New SwVisioShape(shape)
                    swShape.SetCellStringValue("Prop.P15", device.Name.Value)
                    swShape.SetCellStringValue("Prop.PartNumberDisplay", device.PartNumber.Value)
                Catch excp As Exception
                    ' Both drops failed. The error is recorded, and the jump skips the description
                    ' and connectors for this device while still advancing the cursor.
                    strMessage += "Unable to drop generic Auto Overview shape (was looking for '" + strShape + "'): " + excp.Message + SwString.crlf
                    GoTo NextDevice
                End Try
            End If

            ' Create the description area first
            Dim shapeDesc As Microsoft.Office.Interop.Visio.Shape = visPage.DrawRectangle(swShape.Left - 0.075, swShape.Bottom - 0.075, swShape.Right + 0.075, swShape.Bottom - 0.35)
            Dim swShapeDesc As New SwVisioShape(shapeDesc)
            SwVisioShape.SetTextOnlyShape(shapeDesc)
            ' Each ASCII hyphen becomes a non-breaking hyphen, so text wrapping in the narrow box
            ' does not split at a hyphen.
            Dim strDescription As String = device.Description.Value.Replace("-", "‑")
            SwVisioShape.SetText(shapeDesc, strDescription)
            swShapeDesc.SetFontSize(6)
            SwVisioShape.SetTextVerticalAlignment(shapeDesc, System.Windows.Forms.VisualStyles.VerticalAlignment.Top)
            SwVisioShape.SetTextLineSpacing(shapeDesc, 100)
            swShapeDesc.SetTextMargins(0)

            ' The first device of a bus has no predecessor, so it gets no incoming connector.
            If Not shapeHead Is Nothing Then
                Dim shapeBusConnector As Microsoft.Office.Interop.Visio.Shape = _
                    visPage.Drop(visDoc.Application.Documents("Automation Overview_Ixvoto.vss").Masters.ItemU("Bus Connector"), _
                                 params.X, params.Y)

                ' Section 7 holds connection points; rows 0 and 1 are the shape's two points.
                ' Patterns 0 and 1 leave from the previous shape's point 1, and patterns 2 and 3
                ' leave from point 0.
                Dim iHead As Short = CType(SwInteger.IIf(iVPattern = 0 Or iVPattern = 1, 1, 0), Short)
                ' Patterns 1 and 2 arrive at the current shape's point 1, and patterns 0 and 3
                ' arrive at point 0. The row after a wrap (pattern 1 or 3) therefore gets a
                ' same-side join down from the row above.
                Dim iTail As Short = CType(SwInteger.IIf(iVPattern = 1 Or iVPattern = 2, 1, 0), Short)

                shapeBusConnector.CellsU("BeginX").GlueTo(shapeHead.CellsSRC(7, iHead, 0))
                shapeBusConnector.CellsU("EndX").GlueTo(shape.CellsSRC(7, iTail, 0))
                SwVisioShape.SetCellStringValue(shapeBusConnector, "User.BusName", params.BusLabel)
            End If

            Dim bLast As Boolean = iDevice + 1 = colDevice.Count
            Dim strTerminatorText As String = "Terminator"
            ' The terminator is placed half a column beyond the last device in the current
            ' direction of travel and 0.425 above the cursor.
            If bLast Then
                ' Add the terminator
                Dim shapeTerminator As Microsoft.Office.Interop.Visio.Shape = _
                    visPage.Drop(visDoc.Application.Documents("PM DS Shapes.vss").Masters.ItemU("Terminator"), _
                                 params.X + params.XInterDevice / 2 * iColDelta, params.Y + 0.425)
                SwVisioShape.SetCellStringValue(shapeTerminator, "Prop.TerminatorText", strTerminatorText)

                Dim shapeTerminatorWire As Microsoft.Office.Interop.Visio.Shape = _
                    visPage.DrawLine(1.0, 1.0, 2.0, 2.0)
                ' Sets the wire's line weight cell to a thin 0.24 pt.
                shapeTerminatorWire.CellsSRC(1, 2, 0).FormulaU = "0.24 pt"


                ' A left-to-right row leaves from the last shape's point 1 into the terminator's
                ' point 0; a right-to-left row does the reverse.
                Dim iShapeHead As Short = CType(SwInteger.IIf(iColDelta = 1, 1, 0), Short)
                Dim iShapeTail As Short = CType(1 - iShapeHead, Short)

                shapeTerminatorWire.CellsU("BeginX").GlueTo(shape.CellsSRC(7, iShapeHead, 0))
                shapeTerminatorWire.CellsU("EndX").GlueTo(shapeTerminator.CellsSRC(7, iShapeTail, 0))
            End If


NextDevice:
            iCount += 1

            ' The cursor moves one column in the current direction. After a wrap, the next row's
            ' first device is therefore one column past the last device of the row above.
            params.X += params.XInterDevice * iColDelta

            ' Make adjustments
            If bLast Then
                ' Put the last device on a row by itself
                If iDevice <> colDevice.Count - 1 Then
                    ' Not only one device - reset for next bus
                    params.NewBusRow()

                    iColDelta = 1
                    iVPattern = 0
                    iCount = 0
                End If
            ElseIf iCount >= params.HDeviceCount Then
                ' Waterfall
                params.Y -= params.YInterDevice
                iColDelta = 0 - iColDelta
                iVPattern = (iVPattern + 1) Mod 4
                iCount = 0
            Else
                ' Pattern 1 or 3 applies only to the first device after a wrap. Stepping to 2 or 0
                ' makes the following connectors run horizontally in the new direction.
                If iVPattern = 1 Or iVPattern = 3 Then
                    iVPattern = (iVPattern + 1) Mod 4
                End If
            End If

            ' Clearing the head after the last device means a later pass never connects back to
            ' this bus.
            If bLast Then
                shapeHead = Nothing
            Else
                shapeHead = shape
            End If

        Next
        Return strMessage
    End Function

    ''' <summary>
    ''' Maps a part number to a master name in the automation overview stencil. An empty result
    ''' means the generic shape is used.
    ''' </summary>
    Public Function PartNumberToShapeName(ByVal strPartNumber As String) As String
        ' The test is case-sensitive. For example, "MN-1234" becomes "MN1234" by dropping every
        ' hyphen.
        If strPartNumber.StartsWith("MN") Then
            Return strPartNumber.Replace("-", "")
        End If

        Select Case strPartNumber
            Case "MZ2A-101"
                Return "MZII"
            Case Else
        End Select

        ' Any other part number has no specific shape.
        Return String.Empty
    End Function

End Class
End Namespace
