' Shows a grid of node properties in a form. The form works in one of three modes, and each mode
' is chosen by one of the Initialize overloads: a tree node's descendants, a graph node's
' children, or a graph container with a sample node and a caller-supplied list of columns.
' Initialize must run first, because it creates the DataGridViewManager and sets IsInitialized.
' PopulatePropertySheet then collects the nodes, builds the column list (from the selected report
' or from GetColumnList), and hands both to the manager. The Refresh button, the report combo and
' the child checkbox each clear the grid and repopulate it, and the menus pass edit and export
' commands on to the manager.
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Interface
Imports Aldenor.Qt.Node.Screens
Imports Aldenor.Qt.Node.Schedules
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Bacnet
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Interfaces
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Node.Reports


Namespace UI.Node
Partial Public Class VeltaLiaFormPropertySheet
    ''' <summary>
    ''' Each Initialize overload sets its own mode. Unknown is the enum's zero value, so the field
    ''' holds it until Initialize runs, and the Unknown branch of PopulatePropertySheet builds no
    ''' grid.
    ''' </summary>
    Public Enum VeltaLiaPropertySheetMode
        Unknown
        TreeNode
        GraphContainer
        CxContainer
    End Enum

    ''' <summary>
    ''' The form never deletes or inserts rows itself. It only raises these events, after checking
    ''' AllowDeleteRows or AllowInsertRows, and subscribers do the actual work.
    ''' </summary>
    Public Event DeleteRows(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event InsertRow(ByVal sender As Object, ByVal e As System.EventArgs)

    Private mvarPropertySheetMode As VeltaLiaPropertySheetMode
    Private mvarHideOnUserClose As Boolean
    Private mvarAllowDeleteRows As Boolean
    Private mvarAllowInsertRows As Boolean
    Private mvarIsInitialized As Boolean = False
    Private mvarSelectedItemType As VeltaLiaGraphNodeSetName = VeltaLiaGraphNodeSetName.Unknown
    ''' <summary>
    ''' Used only in CxContainer mode, where it is passed to the manager in place of a computed
    ''' column list.
    ''' </summary>
    Private mvarCustomColumnNames As List(Of String)
    Private mvarRootTreeNode As VeltaLiaTreeNode
    Private mvarRootGraphNode As VeltaLiaGraphNode
    ''' <summary>
    ''' In CxContainer mode PopulatePropertySheet builds no grid while this is Nothing.
    ''' </summary>
    Private mvarSampleNode As VeltaLiaGraphNode
    Private mvarTreeNodes As VeltaLiaTreeNodeList
    Private mvarGraphNodes As VeltaLiaGraphNodeList
    Private mvarDataGridViewManager As VeltaLiaDataGridViewManager
    Private mvarReport As VeltaLiaReport
    Private mvarReportList As VeltaLiaReportList
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Tree mode. Setting RootTreeNode also sets the window title from the node's name. The manager
    ''' is tied to the project of the root's data node. The grid is not filled here; the caller must
    ''' follow with PopulatePropertySheet.
    ''' </summary>
    Public Sub Initialize(ByVal tnRoot As VeltaLiaTreeNode)
        Me.RootTreeNode = tnRoot
        Me.PropertySheetMode = VeltaLiaPropertySheetMode.TreeNode
        Me.mvarDataGridViewManager = New VeltaLiaDataGridViewManager(tnRoot.DataNode.ParentProject)
        Me.PopulateReportList()
        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        ' These subscriptions to the global studio form are removed again in the FormClosed
        ' handler, so a closed sheet is not left attached to the studio form.
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf Me.StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf Me.StudioForm_ProjectClosed

        ' Set last so that CheckedChanged or SelectedIndexChanged events raised while the controls
        ' are being set up are ignored by RefreshDataGridView.
        Me.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Graph-container mode. The report is looked up by name rather than picked by the user. When
    ''' boolFreezeShowChildren is set, the child checkbox is locked on.
    ''' </summary>
    Public Sub Initialize(ByVal qnRoot As VeltaLiaGraphNode, ByVal strReportName As String, ByVal boolFreezeShowChildren As Boolean)
        Me.RootGraphNode = qnRoot
        Me.PropertySheetMode = VeltaLiaPropertySheetMode.GraphContainer
        Me.mvarDataGridViewManager = New VeltaLiaDataGridViewManager(qnRoot.ParentProject)

        ' The report combo is always disabled in this mode. This leaves the layout test below
        ' depending only on whether the child checkbox was frozen.
        Me.cbxReport.Enabled = False
        Me.PopulateReportList()
        If Not Me.ReportList Is Nothing Then
            ' Assigned to the property directly, not through cbxReport. SelectedReport therefore
            ' comes from strReportName and not from the combo's selection.
            Me.SelectedReport = Me.ReportList.FindByName(strReportName)
        End If

        If boolFreezeShowChildren Then
            Me.chkShowChildDevices.Checked = True
            Me.chkShowChildDevices.Enabled = False
        End If

        ' Both selectors are inert, so they are hidden and the grid grows upward to take their
        ' space. For example, with the checkbox at top 30 and the grid at top 60 with height 200,
        ' the grid becomes top 30, height 230, and its bottom edge stays at 260.
        If Not Me.cbxReport.Enabled AndAlso Not Me.chkShowChildDevices.Enabled Then
            Me.dgvProperties.Height += Me.dgvProperties.Top - Me.chkShowChildDevices.Top
            Me.dgvProperties.Top = Me.chkShowChildDevices.Top
            Me.chkShowChildDevices.Visible = False
            Me.cbxReport.Visible = False
            Me.lblReport.Visible = False
        End If

        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf Me.StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf Me.StudioForm_ProjectClosed

        Me.IsInitialized = True
    End Sub

    ''' <summary>
    ''' CxContainer mode. The caller supplies the sample node and the column names. The checkbox is
    ''' forced on and hidden, and the report selector is hidden, so neither can change what is
    ''' shown.
    ''' </summary>
    Public Sub Initialize(ByVal qnRoot As VeltaLiaGraphNode, ByVal qtSample As VeltaLiaGraphNode, ByVal listColumnNames As List(Of String))
        Me.RootGraphNode = qnRoot
        Me.PropertySheetMode = VeltaLiaPropertySheetMode.CxContainer
        Me.SampleNode = qtSample
        Me.CustomColumnNames = listColumnNames
        Me.mvarDataGridViewManager = New VeltaLiaDataGridViewManager(qnRoot.ParentProject)

        ' Same resize as the graph-container overload: the grid's top moves up to the checkbox's
        ' top, and its height grows by the same amount so the bottom edge stays put.
        Me.dgvProperties.Height += Me.dgvProperties.Top - Me.chkShowChildDevices.Top
        Me.dgvProperties.Top = Me.chkShowChildDevices.Top
        Me.chkShowChildDevices.Checked = True
        Me.chkShowChildDevices.Visible = False

        Me.cbxReport.Visible = False
        Me.lblReport.Visible = False
        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf Me.StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf Me.StudioForm_ProjectClosed

        Me.IsInitialized = True
    End Sub

    ''' <summary>
    ''' When HideOnUserClose is set, a user close is cancelled and the form is hidden instead. The
    ''' instance, its grid and its studio-form subscriptions then stay alive for reuse.
    ''' </summary>
    Private Sub VeltaLiaFormPropertySheet_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            If Me.HideOnUserClose Then
                e.Cancel = True
                Me.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closing the project closes this sheet as well. This passes through the FormClosing handler
    ''' above.
    ''' </summary>
    Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Close()
    End Sub

    Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
    End Sub

    Private Sub VeltaLiaFormPropertySheet_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf Me.StudioForm_ProjectClosing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf Me.StudioForm_ProjectClosed
    End Sub

    Public Property PropertySheetMode() As VeltaLiaPropertySheetMode
        Get
            Return mvarPropertySheetMode
        End Get
        Set(ByVal value As VeltaLiaPropertySheetMode)
            mvarPropertySheetMode = value
        End Set
    End Property

    Public Property IsInitialized() As Boolean
        Get
            Return mvarIsInitialized
        End Get
        Set(ByVal value As Boolean)
            mvarIsInitialized = value
        End Set
    End Property

    Public Property HideOnUserClose() As Boolean
        Get
            Return mvarHideOnUserClose
        End Get
        Set(ByVal value As Boolean)
            mvarHideOnUserClose = value
        End Set
    End Property

    Public Property AllowDeleteRows() As Boolean
        Get
            Return mvarAllowDeleteRows
        End Get
        Set(ByVal value As Boolean)
            mvarAllowDeleteRows = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike AllowDeleteRows, this setter also shows or hides the Insert menu.
    ''' mnuInsertObject_Click still checks the flag before raising InsertRow.
    ''' </summary>
    Public Property AllowInsertRows() As Boolean
        Get
            Return mvarAllowInsertRows
        End Get
        Set(ByVal value As Boolean)
            mvarAllowInsertRows = value
            Me.mnuInsert.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Setting Nothing throws, because value.DataNode is read to build the window title.
    ''' </summary>
    Public Property RootTreeNode() As VeltaLiaTreeNode
        Get
            Return mvarRootTreeNode
        End Get
        Set(ByVal value As VeltaLiaTreeNode)
            mvarRootTreeNode = value
            Me.Text = value.DataNode.Name.Value & " - Property Sheet"
        End Set
    End Property

    ''' <summary>
    ''' Setting Nothing throws, because value.Name is read for the window title.
    ''' </summary>
    Public Property RootGraphNode() As VeltaLiaGraphNode
        Get
            Return mvarRootGraphNode
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            mvarRootGraphNode = value
            Me.Text = value.Name.Value & " - Property Sheet"
        End Set
    End Property

    Public Property SampleNode() As VeltaLiaGraphNode
        Get
            Return mvarSampleNode
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            mvarSampleNode = value
        End Set
    End Property

    Public Property CustomColumnNames() As List(Of String)
        Get
            Return mvarCustomColumnNames
        End Get
        Set(ByVal value As List(Of String))
            mvarCustomColumnNames = value
        End Set
    End Property

    Public Property DataGridViewManager() As VeltaLiaDataGridViewManager
        Get
            Return mvarDataGridViewManager
        End Get
        Set(ByVal value As VeltaLiaDataGridViewManager)
            mvarDataGridViewManager = value
        End Set
    End Property

    Public Property TreeNodes() As VeltaLiaTreeNodeList
        Get
            Return mvarTreeNodes
        End Get
        Set(ByVal value As VeltaLiaTreeNodeList)
            mvarTreeNodes = value
        End Set
    End Property

    Public Property GraphNodes() As VeltaLiaGraphNodeList
        Get
            Return mvarGraphNodes
        End Get
        Set(ByVal value As VeltaLiaGraphNodeList)
            mvarGraphNodes = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing means no report is in use. PopulatePropertySheet then uses all item types and the
    ''' default columns from GetColumnList, and export applies no page setup.
    ''' </summary>
    Private Property SelectedReport() As VeltaLiaReport
        Get
            Return mvarReport
        End Get
        Set(ByVal value As VeltaLiaReport)
            mvarReport = value
        End Set
    End Property

    Private Property ReportList() As VeltaLiaReportList
        Get
            Return mvarReportList
        End Get
        Set(ByVal value As VeltaLiaReportList)
            mvarReportList = value
        End Set
    End Property

    ''' <summary>
    ''' The combo gets one blank entry first, then only the reports marked UseAsPropertySheet, so
    ''' choosing the blank entry clears the report. If LoadReports returns Nothing, the combo keeps
    ''' its earlier items. Any message LoadReports fills into errMessage is passed to ShowError.
    ''' </summary>
    Private Sub PopulateReportList()
        Dim errMessage As String = String.Empty

        Me.ReportList = VeltaLiaReportList.LoadReports(errMessage)
        If Not Me.ReportList Is Nothing Then
            Me.cbxReport.Items.Clear()
            Me.cbxReport.Items.Add(String.Empty)

            For Each report As VeltaLiaReport In Me.ReportList
                If report.UseAsPropertySheet Then
                    Me.cbxReport.Items.Add(report)
                End If
            Next report
        End If

        VeltaLiaMessageBox.ShowError(errMessage)
    End Sub

    Public Sub PopulatePropertySheet()
        ' HourglassOn is paired with the HourglassOff call at the end of this method.
        SwForm.HourglassOn(Me)

        ' With no report, the item type is All. In tree mode that falls to the Case Else branch
        ' (generic graph nodes), and GetColumnList adds only the base columns.
        Dim intSelectedReportItemType As VeltaLiaGraphNodeSetName = VeltaLiaGraphNodeSetName.All
        If Not SelectedReport Is Nothing Then
            intSelectedReportItemType = SelectedReport.ItemType
        End If

        Select Case Me.PropertySheetMode
            Case VeltaLiaPropertySheetMode.Unknown

            Case VeltaLiaPropertySheetMode.TreeNode
                If Me.RootTreeNode Is Nothing Then
                    Return
                End If

                ' The checkbox state is passed negated. The report's item type also limits which
                ' descendants are collected.
                Me.TreeNodes = Me.RootTreeNode.GetDescendentNodes(Not Me.chkShowChildDevices.Checked, intSelectedReportItemType)

                Dim listColumnNames As List(Of String)
                If Not SelectedReport Is Nothing Then
                    ' The inserts below go into the list returned by Clone, not directly into the
                    ' report's ColumnNames. Since each insert goes to index 0, "Name" ends up
                    ' first and "*RelativePath" second, ahead of the report's own columns.
                    listColumnNames = Global.Aldenor.Types.SwList.Clone(SelectedReport.ColumnNames)

                    If Me.chkShowChildDevices.Checked Then
                        listColumnNames.Insert(0, "*RelativePath")
                    End If

                    listColumnNames.Insert(0, "Name")
                Else
                    ' Here GetColumnList also gets the collected tree nodes, so it can scan them
                    ' and decide whether to add the previous/next device columns.
                    listColumnNames = Me.GetColumnList(intSelectedReportItemType, Me.TreeNodes)
                End If

                ' The current project's read-only flag goes to the manager in each tree-mode
                ' branch below.
                Dim boolIsReadOnly As Boolean = VeltaLiaGlobals.Current.CurrentProject.IsReadOnly

                ' The report's item type selects the node type the manager is built for. Folders,
                ' devices, buses, screens and the device families each get their own type, and any
                ' other value, All included, uses the generic VeltaLiaGraphNode.
                Select Case intSelectedReportItemType
                    Case VeltaLiaGraphNodeSetName.Folders
                        Me.DataGridViewManager.Initialize(Of VeltaLiaFolderNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)
                    Case VeltaLiaGraphNodeSetName.Devices
                        Me.DataGridViewManager.Initialize(Of VeltaLiaDeviceNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)
                    Case VeltaLiaGraphNodeSetName.AsdDevices
                        Me.DataGridViewManager.Initialize(Of VeltaLiaAsdDeviceNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)
                    Case VeltaLiaGraphNodeSetName.GcmDevices
                        Me.DataGridViewManager.Initialize(Of VeltaLiaGcmDeviceNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)
                    Case VeltaLiaGraphNodeSetName.BacnetDevices
                        Me.DataGridViewManager.Initialize(Of VeltaLiaBacnetDeviceNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)
                    Case VeltaLiaGraphNodeSetName.LonNodes
                        Me.DataGridViewManager.Initialize(Of VeltaLiaLonNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)
                    Case VeltaLiaGraphNodeSetName.LonDevices
                        Me.DataGridViewManager.Initialize(Of VeltaLiaLonDeviceNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)
                    Case VeltaLiaGraphNodeSetName.Buses
                        Me.DataGridViewManager.Initialize(Of VeltaLiaBusNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)
                    Case VeltaLiaGraphNodeSetName.Screens
                        Me.DataGridViewManager.Initialize(Of VeltaLiaScreenNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)
                    Case VeltaLiaGraphNodeSetName.Programs
                        Me.DataGridViewManager.Initialize(Of VeltaLiaDeviceNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)
                    Case VeltaLiaGraphNodeSetName.Networks
                        ' The Networks branch alone passes an interface filter list to the
                        ' manager. The list holds one private and one public ethernet interface
                        ' object, with the filter type set to Unknown.
                        Dim listTypeFilters As VeltaLiaNodeInterfaceList
                        listTypeFilters = New VeltaLiaNodeInterfaceList
                        listTypeFilters.Add(New VeltaLiaDevicePrivateEthernetInterface)
                        listTypeFilters.Add(New VeltaLiaDevicePublicEthernetInterface)
                        listTypeFilters.PropertySheetFilterType = VeltaLiaNodeInterfaceList.PropertySheetFilterTypes.Unknown
                        Me.DataGridViewManager.Initialize(Of VeltaLiaDeviceNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode, listTypeFilters)
                    Case Else
                        Me.DataGridViewManager.Initialize(Of VeltaLiaGraphNode)(Me.dgvProperties, Me.TreeNodes, listColumnNames, boolIsReadOnly, Me.RootTreeNode)

                End Select

            Case VeltaLiaPropertySheetMode.GraphContainer
                If Me.RootGraphNode Is Nothing Then
                    Return
                End If

                ' Graph mode fetches children of the root graph node, with no item-type filter;
                ' the item type only steers the columns and the node type below.
                Me.GraphNodes = Me.RootGraphNode.GetDescendentChildren(Not Me.chkShowChildDevices.Checked)

                ' No tree nodes are passed, so GetColumnList's previous/next flags stay False and
                ' those columns never appear in this mode.
                Dim listColumnNames As List(Of String) = Me.GetColumnList(intSelectedReportItemType)

                Select Case intSelectedReportItemType
                    Case VeltaLiaGraphNodeSetName.Schedules
                        ' For schedules the node list is converted to schedule nodes, so the
                        ' manager is built for VeltaLiaScheduleNode. The graph-mode calls omit the
                        ' read-only flag and the root node that the tree-mode calls pass.
                        Me.DataGridViewManager.Initialize(Of VeltaLiaScheduleNode)(Me.dgvProperties, VeltaLiaNodeList.ConvertList(Of VeltaLiaGraphNode, VeltaLiaScheduleNode)(Me.GraphNodes), listColumnNames)
                    Case Else
                        Me.DataGridViewManager.Initialize(Of VeltaLiaGraphNode)(Me.dgvProperties, Me.GraphNodes, listColumnNames)

                End Select

            Case VeltaLiaPropertySheetMode.CxContainer
                If Me.RootGraphNode Is Nothing Then
                    Return
                End If

                If Me.SampleNode Is Nothing Then
                    ' Exit Select ends only this Case. The column freeze and HourglassOff after
                    ' the Select still run.
                    Exit Select
                End If

                Me.GraphNodes = Me.RootGraphNode.GetDescendentChildren(Not Me.chkShowChildDevices.Checked)

                ' The manager takes a plain VeltaLiaNode list here, plus the sample node and
                ' CustomColumnNames, instead of a typed node list.
                Dim listNodes As List(Of VeltaLiaNode) = VeltaLiaNodeList.ConvertList(Of VeltaLiaGraphNode, VeltaLiaNode)(Me.GraphNodes)
                Me.DataGridViewManager.Initialize(Me.dgvProperties, listNodes, Me.SampleNode, Me.CustomColumnNames)

        End Select

        ' The first column is frozen so it stays in view while the grid scrolls sideways. Both
        ' GetColumnList and the report path put "Name" first.
        If Me.DataGridViewManager.DataGridView.Columns.Count > 0 Then
            Me.DataGridViewManager.DataGridView.Columns(0).Frozen = True
        End If

        SwForm.HourglassOff(Me)
    End Sub

    ''' <summary>
    ''' Builds columns as Name, then *RelativePath when child devices are shown, then *ItemType and
    ''' Description, then the type-specific extras. For example, Devices with the checkbox off and
    ''' no linked devices gives 3 base columns, 5 device columns and 5 software-file columns, 13 in
    ''' all. Add 2 more if any node has a previous device.
    ''' </summary>
    Public Function GetColumnList(ByVal intGraphNodeSetName As VeltaLiaGraphNodeSetName, Optional ByVal listTreeNodes As VeltaLiaTreeNodeList = Nothing) As List(Of String)
        Dim listColumnNames As New List(Of String)
        listColumnNames.Add("Name")
        If Me.chkShowChildDevices.Checked Then
            listColumnNames.Add("*RelativePath")
        End If
        listColumnNames.AddRange({"*ItemType", "Description"})

        Dim boolAnyPrevious As Boolean = False
        Dim boolAnyNext As Boolean = False
        If Not listTreeNodes Is Nothing Then
            ' Scans the tree nodes to see whether any has a previous or next link, counting a
            ' Qtnid value above zero as a link. The loop stops as soon as both flags are True,
            ' since more nodes could not change either.
            For Each tn As VeltaLiaTreeNode In listTreeNodes
                boolAnyPrevious = boolAnyPrevious Or tn.DataNode.PreviousQtnid.Value > 0
                boolAnyNext = boolAnyNext Or tn.DataNode.NextQtnid.Value > 0
                If boolAnyPrevious AndAlso boolAnyNext Then
                    Exit For
                End If
            Next
        End If

        Select Case intGraphNodeSetName
            Case VeltaLiaGraphNodeSetName.Folders
            Case VeltaLiaGraphNodeSetName.Devices
                listColumnNames.AddRange({"PartNumber", "LocationInstalled", "LocationServed", "PhysicalOrder", "HasTerminator"})
                Me.AddSoftwareFileColumns(listColumnNames)
                Me.AddPreviousNextColumns(listColumnNames, boolAnyPrevious, boolAnyNext)
            Case VeltaLiaGraphNodeSetName.AsdDevices
                listColumnNames.AddRange({"PartNumber", "AsdDipSwitchAddress", "AsdAddress", "LocationInstalled", "LocationServed", "PhysicalOrder", "HasTerminator", "GcmBlockType", "GcmBlockName"})
                Me.AddSoftwareFileColumns(listColumnNames)
                Me.AddPreviousNextColumns(listColumnNames, boolAnyPrevious, boolAnyNext)
                ' The extra columns for AsdDevices and GcmDevices are added only when the global
                ' DeveloperMode flag is on.
                If VeltaLiaGlobals.Current.DeveloperMode Then
                    listColumnNames.AddRange({"PmGenEsParentSwid", "PmGenEsLogicContainerName", "PmGenUncDeviceParentSwid"})
                End If
            Case VeltaLiaGraphNodeSetName.GcmDevices
                listColumnNames.AddRange({"PartNumber", "GcmNumber", "LocationInstalled", "LocationServed"})
                Me.AddSoftwareFileColumns(listColumnNames)
                Me.AddPreviousNextColumns(listColumnNames, boolAnyPrevious, boolAnyNext)
                If VeltaLiaGlobals.Current.DeveloperMode Then
                    listColumnNames.AddRange({"PmGenEsParentSwid", "PmGenEsLogicContainerName", "PmGenUncDeviceParentSwid"})
                End If
            Case VeltaLiaGraphNodeSetName.BacnetDevices
                listColumnNames.AddRange({"PartNumber", "BacnetInstanceNumber", "BacnetNetworkNumber", "LocationInstalled", "LocationServed", "PhysicalOrder", "HasTerminator"})
                Me.AddSoftwareFileColumns(listColumnNames)
                Me.AddPreviousNextColumns(listColumnNames, boolAnyPrevious, boolAnyNext)
            Case VeltaLiaGraphNodeSetName.LonNodes
                listColumnNames.AddRange({"PartNumber", "LonSubnetId", "LonNodeId", "LonSubnetNodeId", "LonChannelId", "LocationInstalled", "LocationServed", "PhysicalOrder", "HasTerminator", "LonNeuronId"})
                Me.AddPreviousNextColumns(listColumnNames, boolAnyPrevious, boolAnyNext)
            Case VeltaLiaGraphNodeSetName.LonDevices
                listColumnNames.AddRange({"PartNumber", "LonSubnetId", "LonNodeId", "LonSubnetNodeId", "LonChannelId", "LocationInstalled", "LocationServed", "PhysicalOrder", "HasTerminator", "LonNeuronId", "LonProfileManufacturerName", "LonProfileClassName", "GcmBlockType", "GcmBlockName"})
                Me.AddSoftwareFileColumns(listColumnNames)
                Me.AddPreviousNextColumns(listColumnNames, boolAnyPrevious, boolAnyNext)
            Case VeltaLiaGraphNodeSetName.Buses
            Case VeltaLiaGraphNodeSetName.Screens
                listColumnNames.AddRange({"Selected", "NiagaraSwid"})
            Case VeltaLiaGraphNodeSetName.Schedules
                ' Schedules drop the common base columns, *RelativePath included, and use a fixed
                ' list of their own.
                listColumnNames.Clear()
                listColumnNames.AddRange({"Name", "Description", "ScheduleType", "DisplayName", "GcmName", "GcmBlockType", "GcmBlockName", "ScheduledTimes"})
            Case VeltaLiaGraphNodeSetName.Programs
                listColumnNames.AddRange({"PartNumber", "NiagaraSwid"})
                Me.AddPreviousNextColumns(listColumnNames, boolAnyPrevious, boolAnyNext)
            Case Else
        End Select

        Return listColumnNames
    End Function

    ''' <summary>
    ''' Each flag adds a name column and a short-path column. Columns are added only for directions
    ''' in which at least one listed node has a link.
    ''' </summary>
    Private Sub AddPreviousNextColumns(ByVal listColumnNames As List(Of String), ByVal boolAnyPrevious As Boolean, ByVal boolAnyNext As Boolean)

        If boolAnyPrevious Then
            listColumnNames.Add("PreviousDeviceName")
            listColumnNames.Add("PreviousDeviceShortPath")
        End If

        If boolAnyNext Then
            listColumnNames.Add("NextDeviceName")
            listColumnNames.Add("NextDeviceShortPath")
        End If

    End Sub

    ''' <summary>
    ''' Appends the five software-file columns. Devices, AsdDevices, GcmDevices, BacnetDevices and
    ''' LonDevices call this; LonNodes and Programs do not.
    ''' </summary>
    Private Sub AddSoftwareFileColumns(ByVal listColumnNames As List(Of String))
        listColumnNames.Add("SoftwareFileName")
        listColumnNames.Add("SoftwareFileDate")
        listColumnNames.Add("SoftwareFileAppVersion")
        listColumnNames.Add("SoftwareFileNote")
        listColumnNames.Add("SoftwareFileNotRequired")
    End Sub

    ''' <summary>
    ''' Skipped before Initialize finishes, when the manager may not exist and the mode is not yet
    ''' set. Otherwise the grid is cleared and rebuilt from scratch.
    ''' </summary>
    Private Sub RefreshDataGridView()
        If Not Me.IsInitialized Then
            Exit Sub
        End If

        Me.DataGridViewManager.ClearDataGrid()
        Me.PopulatePropertySheet()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Me.RefreshDataGridView()
    End Sub

    Private Sub cbxItemType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.RefreshDataGridView()
    End Sub

    Private Sub chkShowChildDevices_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowChildDevices.CheckedChanged
        Me.RefreshDataGridView()
    End Sub

    Private Sub btnExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportToExcel.Click
        Me.ExportToExcel()
    End Sub

    Private Sub cbxReport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxReport.SelectedIndexChanged
        ' This tests whether the selection is the very String.Empty object added first by
        ' PopulateReportList. Any other item is treated as a report.
        If Me.cbxReport.SelectedItem Is String.Empty Then
            Me.SelectedReport = Nothing
        Else
            Me.SelectedReport = Me.cbxReport.SelectedItem
        End If
        Me.RefreshDataGridView()
    End Sub

    Private Sub ExportToExcel()
        Dim strErrorMessage As String = String.Empty
        SwForm.HourglassOn(Me)

        ' Errors come back through strErrorMessage, and Nothing means no worksheet was produced.
        ' The message is shown only after the hourglass is turned off.
        Dim worksheet As Microsoft.Office.Interop.Excel.Worksheet = Me.DataGridViewManager.ExportToExcel(strErrorMessage)
        If Not worksheet Is Nothing Then
            If Not Me.SelectedReport Is Nothing Then
                ' The selected report's page setup is applied to the exported sheet; exports with
                ' no report keep the worksheet's own setup.
                Me.SelectedReport.PageSetup.ApplyToWorksheet(worksheet)
            End If

            ' Makes the Excel application holding the worksheet visible, so the user sees the
            ' export.
            worksheet.Application.Visible = True
        End If

        SwForm.HourglassOff(Me)
        VeltaLiaMessageBox.ShowError(strErrorMessage)
    End Sub

    Private Sub mnuFileExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExportToExcel.Click
        Me.ExportToExcel()
    End Sub

    Private Sub mnuEditCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCut.Click
        Me.DataGridViewManager.EditCut()
    End Sub

    Private Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        Me.DataGridViewManager.EditCopy()
    End Sub

    Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        Me.DataGridViewManager.EditPaste()
    End Sub

    Private Sub mnuEditDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDelete.Click
        ' Deletion also needs at least one whole row selected in the manager's grid. Cell-only
        ' selections do not raise DeleteRows.
        If Me.AllowDeleteRows AndAlso Me.DataGridViewManager.DataGridView.SelectedRows.Count > 0 Then
            RaiseEvent DeleteRows(Me, New EventArgs())
        End If
    End Sub

    Private Sub mnuEditFillDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditFillDown.Click
        Me.DataGridViewManager.EditFillDown()
    End Sub

    Private Sub mnuInsertObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsertObject.Click
        If Me.AllowInsertRows Then
            RaiseEvent InsertRow(Me, New EventArgs())
        End If
    End Sub

    Private Sub mnuDataCopyFromLinked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDataCopyFromLinked.Click
        ' Opens a modal dialog initialized with this sheet, so it has access to this form's
        ' members.
        Dim frmCopyFromLinkedDevice As New VeltaLiaFormPropertySheetCopyFromLinked
        frmCopyFromLinkedDevice.Initialize(Me)
        frmCopyFromLinkedDevice.ShowDialog()
    End Sub
End Class
End Namespace
