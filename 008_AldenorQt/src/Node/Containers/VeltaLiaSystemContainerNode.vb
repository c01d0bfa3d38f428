' Models a system container in the project tree. It holds only other system containers as children
' and owns a part manager whose parts it totals, scaling them by its "typical of" count.
' GetContextMenuItems builds a Tools menu and tags each item with the same parameter object; each
' click handler reads that tag back to reach the tree node's data node and act on it. The SOCC and
' Designer Suite imports create nested containers through the project graph, attach them with
' AddNode and fill each part manager. Helpers report failure as a returned string, where an empty
' string means success, and jump to a Cleanup label that restores the cursor and shows the
' message.
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Parts
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Prometheus
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Node.Files
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Windows.Forms

Namespace Node.Containers
    Public Class VeltaLiaSystemContainerNode
        Inherits VeltaLiaContainerNode

        ' **********************************************************************
        '  Protected Variables
        ' **********************************************************************
        Protected mvarIsSystem As VeltaLiaDxBoolean
        ''' <summary>
        ''' Number of identical copies this system stands for. GetPartTotals multiplies parts by it,
        ''' and its ValueChanged event switches the display text format.
        ''' </summary>
        Protected mvarTypicalOf As VeltaLiaDxInteger
        ''' <summary>
        ''' Stored and exposed through the InXml property definitions. Within this class, part
        ''' totals consult each part's own IsNotTypical flag instead of this one.
        ''' </summary>
        Protected mvarIsNotTypical As VeltaLiaDxBoolean
        ''' <summary>
        ''' Holds the only children this node accepts. AddNode, RemoveChildNode, ChildNodes and
        ''' GetPartTotals all read or change this list.
        ''' </summary>
        Protected mvarChildContainers As VeltaLiaSystemContainerList
        ''' <summary>
        ''' Created in the constructor with this node as its owner. GetPartTotals returns empty
        ''' totals if the manager has been set to Nothing.
        ''' </summary>
        Private mvarPartManager As VeltaLiaPartManager

        ' **********************************************************************
        '  Constructor
        ' **********************************************************************
        Public Sub New(ByVal qtProject As VeltaLiaProject)
            ' The base constructor runs first, so NodeType and the other inherited members exist
            ' before this constructor assigns them.
            MyBase.New(qtProject)
            NodeType.Value = VeltaLiaGraphNodeType.SystemContainer
            PartManager = New VeltaLiaPartManager(Me)
            mvarChildContainers = New VeltaLiaSystemContainerList()
            ' Reading TypicalOf here creates the lazy instance, and the handler is bound to that
            ' object. If the field is later replaced, changes to the new object will not update
            ' DisplayTextFormat.
            AddHandler TypicalOf.ValueChanged, AddressOf TypicalOf_ValueChanged
        End Sub

        Public Sub New()
            ' Parameterless form, which passes Nothing as the project to the main constructor.
            Me.New(Nothing)
        End Sub

        ' **********************************************************************
        '  Public Properties
        ' **********************************************************************
        Public Overridable ReadOnly Property IsSystem() As VeltaLiaDxBoolean
            Get
                ' Created on first read, so callers never receive Nothing even before the value is
                ' loaded from XML.
                If mvarIsSystem Is Nothing Then mvarIsSystem = New VeltaLiaDxBoolean()
                Return mvarIsSystem
            End Get
        End Property

        Public Overridable ReadOnly Property TypicalOf() As VeltaLiaDxInteger
            Get
                If mvarTypicalOf Is Nothing Then mvarTypicalOf = New VeltaLiaDxInteger()
                Return mvarTypicalOf
            End Get
        End Property

        Public Overridable ReadOnly Property IsNotTypical() As VeltaLiaDxBoolean
            Get
                If mvarIsNotTypical Is Nothing Then mvarIsNotTypical = New VeltaLiaDxBoolean()
                Return mvarIsNotTypical
            End Get
        End Property

        ''' <summary>
        ''' The setter replaces the whole list. Nodes in the old list are not told that their parent
        ''' changed.
        ''' </summary>
        Public Overridable Property ChildContainers() As VeltaLiaSystemContainerList
            Get
                Return mvarChildContainers
            End Get
            Set(ByVal Value As VeltaLiaSystemContainerList)
                mvarChildContainers = Value
            End Set
        End Property

        Public Overrides ReadOnly Property ChildNodes() As VeltaLiaGraphNodeList
            Get
                Dim listNodes As VeltaLiaGraphNodeList

                ' Starts from the base class's children and appends every system container, so
                ' callers see both kinds in one list.
                listNodes = MyBase.ChildNodes
                For Each qtnChild As VeltaLiaGraphNode In mvarChildContainers
                    listNodes.Add(qtnChild)
                Next qtnChild
                Return listNodes
            End Get
        End Property

        Public Property PartManager() As VeltaLiaPartManager
            Get
                Return mvarPartManager
            End Get
            Set(ByVal Value As VeltaLiaPartManager)
                mvarPartManager = Value
            End Set
        End Property

        ' **********************************************************************
        '  NodePropertyDefinitions Property and InitializePropertyDefinitions()
        ' **********************************************************************
        Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

        ''' <summary>
        ''' The definition list is Shared, so it is built once for all instances of this class on
        ''' first access and reused afterwards.
        ''' </summary>
        Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
            Get
                If mvarNodePropertyDefinitions Is Nothing Then
                    mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList()
                    InitializePropertyDefinitions(mvarNodePropertyDefinitions)
                End If
                Return mvarNodePropertyDefinitions
            End Get
        End Property

        Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
            ' Base definitions are added first, so the three definitions added here follow them in
            ' the list.
            MyBase.InitializePropertyDefinitions(listDefinitions)
            listDefinitions.AddPropertyDefinition("TypicalOf", "Typical Of", VeltaLiaNodePropertyFlags.InXml)
            listDefinitions.AddPropertyDefinition("IsNotTypical", "Is Not Typical", VeltaLiaNodePropertyFlags.InXml)
            listDefinitions.AddPropertyDefinition("IsSystem", "Is System", VeltaLiaNodePropertyFlags.InXml)
        End Sub

        ' **********************************************************************
        '  PopulateAutoGenerateTab()
        ' **********************************************************************
        Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
            ' The base properties are placed first; TypicalOf and IsNotTypical go to the "Details"
            ' group and IsSystem to the "System" group.
            MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
            tabAutoGenerate.AddProperty(NodeProperties("TypicalOf"), "Details")
            tabAutoGenerate.AddProperty(NodeProperties("IsNotTypical"), "Details")
            tabAutoGenerate.AddProperty(NodeProperties("IsSystem"), "System")
        End Sub

        ' **********************************************************************
        '  GetPropertyTabPages()
        ' **********************************************************************
        Public Overrides Function GetPropertyTabPages(ByVal mgr As VeltaLiaPropertyTabManager) As VeltaLiaPropertyTabPageList
            Dim listPages As VeltaLiaPropertyTabPageList
            Dim userControl As VeltaLiaPropertyTabPageUserControl
            Dim tabPage As VeltaLiaPropertyTabPage
            Dim tabKey As String

            ' The tabs supplied by the base class come first; this method then adds the Parts tab
            ' and reorders.
            listPages = MyBase.GetPropertyTabPages(mgr)

            ' This default instance is replaced in the branch that builds a new Parts tab.
            userControl = New VeltaLiaPropertyTabPageUserControl()

            ' Only add the Parts tab once
            tabKey = "Parts"
            ' The cache is keyed by tab name and belongs to the tab manager. A Parts control built
            ' once is reused each time any system container is selected, instead of being created
            ' again.
            If mgr.TabPageCache.ContainsKey(tabKey) Then
                listPages.Add(mgr.TabPageCache(tabKey))
            Else
                Dim tabPartsList As VeltaLiaTabPageUctParts

                tabPartsList = New VeltaLiaTabPageUctParts()
                userControl = New VeltaLiaPropertyTabPageUserControl(tabPartsList)
                userControl.TabName = "Parts"
                ' A new Parts tab is inserted at index 0 so that it shows first. A cached tab
                ' found above is appended instead.
                listPages.Insert(0, userControl)
                mgr.TabPageCache.Add(tabKey, userControl)
            End If

            ' Move the "Properties" tab to be the last one in the list
            tabPage = listPages.FindByTabName("Properties")
            ' The Properties tab is removed and appended again so that it always ends up last,
            ' after the Parts tab and any base tabs.
            If tabPage IsNot Nothing Then
                listPages.Remove(tabPage)
            End If
            listPages.Add(tabPage)

            Return listPages
        End Function

        ' **********************************************************************
        '  IsValidChild()
        ' **********************************************************************
        Public Overrides Function IsValidChild(ByVal qtnNode As VeltaLiaGraphNode) As Boolean
            ' Only system containers may be nested under a system container; every other node type
            ' is refused.
            If TypeOf qtnNode Is VeltaLiaSystemContainerNode Then Return True
            Return False
        End Function

        Public Overrides Function IsValidChild(ByVal ntType As VeltaLiaGraphNodeType) As Boolean
            If ntType = VeltaLiaGraphNodeType.SystemContainer Then Return True
            Return False
        End Function

        Public Overrides Function IsValidChild(ByVal ntType As VeltaLiaGraphNodeType, ByVal strClass As String) As Boolean
            ' The class name is ignored; the decision rests on the node type alone.
            Return IsValidChild(ntType)
        End Function

        Public Overrides Function IsValidChild(ByVal ntInfo As VeltaLiaStencilMaster) As Boolean
            ' Stencil masters are judged by their graph node type in the same way, so only system
            ' container stencils can be dropped here.
            Return ntInfo.GraphNodeType = VeltaLiaGraphNodeType.SystemContainer
        End Function

        ' **********************************************************************
        '  AddNode()
        ' **********************************************************************
        Public Overrides Sub AddNode(ByVal qtNode As VeltaLiaGraphNode, _
            Optional ByVal intMovePosition As VeltaLiaNodeMovePosition = VeltaLiaNodeMovePosition.None, _
            Optional ByVal qtnMoveRelativeTo As VeltaLiaGraphNode = Nothing)

            ' Only system container nodes are stored. Any other node type falls through the Select
            ' and is silently ignored.
            Select Case qtNode.NodeType.Value
                Case VeltaLiaGraphNodeType.SystemContainer
                    ' The shared helper places the node in the list according to the move position
                    ' and reference node. The parent link is set afterwards so that the relation
                    ' points both ways.
                    VeltaLiaGraphNode.AddNodeToList(Of VeltaLiaSystemContainerNode)(mvarChildContainers, DirectCast(qtNode, VeltaLiaSystemContainerNode), intMovePosition, qtnMoveRelativeTo)
                    qtNode.AddParentNode(Me)
            End Select
        End Sub

        Public Overrides Sub RemoveChildNode(ByVal qtnNode As VeltaLiaGraphNode)
            ' Mirrors AddNode: removes the node from the child list and clears its parent link.
            ' Other node types are ignored.
            Select Case qtnNode.NodeType.Value
                Case VeltaLiaGraphNodeType.SystemContainer
                    mvarChildContainers.Remove(DirectCast(qtnNode, VeltaLiaSystemContainerNode))
                    qtnNode.RemoveParentNode(Me)
            End Select
        End Sub

        ' **********************************************************************
        '  Context Menu 
        ' **********************************************************************
        Private paramsContextMenu As VeltaLiaContextMenu.CreateContextMenuItemParameters
        ''' <summary>
        ''' Maps each Prometheus "create" menu item to its catalog entry. Every item shares one
        ''' parameter object whose PrometheusSystem is overwritten while the menu is built, so the
        ''' click handler uses this map to recover the entry that was actually chosen.
        ''' </summary>
        Private mvarPrometheusMenuSystems As New Dictionary(Of System.Windows.Forms.ToolStripItem, VeltaLiaPrometheusSystemCatalogItem)

        Public Overrides Function GetContextMenuItems(ByVal params As VeltaLiaContextMenu.CreateContextMenuItemParameters) As List(Of System.Windows.Forms.ToolStripItem)
            Dim listItems As List(Of System.Windows.Forms.ToolStripItem)
            Dim strError As String = String.Empty

            listItems = New List(Of System.Windows.Forms.ToolStripItem)()
            ' Kept on the instance, and the same object is placed in every menu item's Tag so that
            ' the click handlers can find the tree node.
            paramsContextMenu = params
            ' Cleared on every menu build so that items from an earlier menu can never map to
            ' catalog entries.
            mvarPrometheusMenuSystems.Clear()

            Dim mnuTool As System.Windows.Forms.ToolStripMenuItem
            Dim mnuDs As System.Windows.Forms.ToolStripMenuItem
            Dim mnuDsImport As System.Windows.Forms.ToolStripMenuItem

            mnuTool = Nothing

            mnuTool = New System.Windows.Forms.ToolStripMenuItem("Tools")
            mnuTool.Tag = params
            listItems.Add(mnuTool)

            ' Add "Prometheus" menu
            If VeltaLiaGlobals.Current.HasModuleSsPrometheus Then
                Dim mnuPrometheus As System.Windows.Forms.ToolStripMenuItem
                Dim catalog As VeltaLiaPrometheusSystemCatalog
                Dim catalogItem As VeltaLiaPrometheusSystemCatalogItem
                Dim mnuOpenItem As System.Windows.Forms.ToolStripMenuItem

                mnuPrometheus = New System.Windows.Forms.ToolStripMenuItem("Prometheus")
                mnuTool.DropDownItems.Add(mnuPrometheus)
                mnuPrometheus.Tag = params

                catalog = VeltaLiaPrometheus.SystemCatalog(strError)
                If catalog IsNot Nothing Then
                    ' An existing managed Prometheus file means this system was already defined,
                    ' so an edit entry is offered; otherwise the catalog tree is offered for
                    ' creating a new definition.
                    If GetPrometheusFile() IsNot Nothing Then
                        ' This system catalog item is already converted to a Prometheus System File - Add OPEN menu
                        catalogItem = catalog.FindPrometheusSystem(Me, strError)

                        mnuOpenItem = New System.Windows.Forms.ToolStripMenuItem("Edit System Definition...", Nothing, AddressOf mnuPrometheusOpen_Click)
                        params.PrometheusSystem = catalogItem
                        ' A lookup error is carried inside the action string with an "Error:"
                        ' prefix, and the click handler shows it instead of opening the form.
                        If strError <> String.Empty Then
                            params.PrometheusAction = "Error:" & strError
                        Else
                            params.PrometheusAction = "Open"
                        End If
                        mnuOpenItem.Tag = params
                        mnuPrometheus.DropDownItems.Add(mnuOpenItem)
                    Else
                        CreatePrometheusCreateMenu(mnuPrometheus, catalog.RootItems, params)
                    End If
                End If
            End If

            ' Add "Designer Suite Drawing" menu
            mnuDs = New System.Windows.Forms.ToolStripMenuItem("Designer Suite")
            mnuTool.DropDownItems.Add(mnuDs)
            mnuDsImport = New System.Windows.Forms.ToolStripMenuItem("Import Designer Suite Drawing...", Nothing, AddressOf mnuDsImport_Click)
            mnuDs.DropDownItems.Add(mnuDsImport)
            mnuDsImport.Tag = params

            ' Add "Estimating" menu
            If VeltaLiaGlobals.Current.HasModuleSsEstimator Then
                Dim mnuEstimating As System.Windows.Forms.ToolStripMenuItem
                Dim mnuEstimatingSetMultiplier As System.Windows.Forms.ToolStripMenuItem
                Dim mnuSoccImport As System.Windows.Forms.ToolStripMenuItem

                mnuEstimating = New System.Windows.Forms.ToolStripMenuItem("Estimating")
                mnuTool.DropDownItems.Add(mnuEstimating)
                mnuEstimatingSetMultiplier = New System.Windows.Forms.ToolStripMenuItem("Set Estimate Multiplier...", Nothing, AddressOf mnuEstimatingSetMultiplier_Click)
                mnuEstimating.DropDownItems.Add(mnuEstimatingSetMultiplier)
                mnuEstimatingSetMultiplier.Tag = params
                mnuSoccImport = New System.Windows.Forms.ToolStripMenuItem("Import SOCC Estimate...", Nothing, AddressOf mnuSoccImport_Click)
                mnuEstimating.DropDownItems.Add(mnuSoccImport)
                mnuSoccImport.Tag = params
            End If

            ' Reordering needs at least two children. ChildNodes counts the base children and the
            ' system containers together.
            If Me.ChildNodes.Count > 1 Then
                params.ReorderChildItemsMenuText = "Reorder Items"
                params.ReorderMenuItems.AddMenuItem("By Name", New VeltaLiaNodeComparer(Of VeltaLiaGraphNode)("Name", True))
                params.ReorderMenuItems.AddMenuItem("By Name and Number", New VeltaLiaNodeNameAndNumberComparer(Of VeltaLiaGraphNode)())
            End If

            ' Add DELETE CHILD ITEMS menu item
            params.DeleteChildItemsMenuText = "Delete Child Items"

            Return listItems
        End Function


        ' **********************************************************************
        '  TypicalOf_ValueChanged() 
        ' **********************************************************************
        Private Sub TypicalOf_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' A value of exactly 1 shows the plain name. Any other value, including 0, selects the
            ' format that shows the count, such as "(Typical of 4)".
            If TypicalOf.Value = 1 Then
                DisplayTextFormat = "{Name}"
            Else
                DisplayTextFormat = "{Name} (Typical of {TypicalOf})"
            End If
        End Sub

        ' **********************************************************************
        '  GetPartTotals()
        ' **********************************************************************
        Public Function GetPartTotals(ByVal boolIncludeChildSystems As Boolean, _
            ByVal boolMultiplyByTypicalOf As Boolean) As VeltaLiaPartTotals
            Dim qtTotals As VeltaLiaPartTotals
            Dim intTypicalOf As Integer
            Dim listParts As VeltaLiaPartList

            qtTotals = New VeltaLiaPartTotals()
            If PartManager Is Nothing Then Return qtTotals

            ' The factor is this system's TypicalOf value when multiplying is requested, and 1
            ' otherwise.
            intTypicalOf = SwInteger.IIf(boolMultiplyByTypicalOf, TypicalOf.Value, 1)
            listParts = PartManager.GetPartList()
            For Each qtPart As Parts.VeltaLiaPartNode In listParts
                Dim dblQuantity As Double

                If qtPart.ShowOnBom.Value = False Then Continue For

                dblQuantity = qtPart.Quantity.Value
                ' Parts flagged IsNotTypical are counted once, not per copy. Example: with
                ' TypicalOf 3 and a part of quantity 2 at list price 10, the part adds 60 to the
                ' list total and 6 to the count; with IsNotTypical set it adds 20 and 2.
                If Not qtPart.IsNotTypical.Value Then
                    dblQuantity = dblQuantity * intTypicalOf
                End If
                qtTotals.TotalListPrice += dblQuantity * qtPart.ListPrice.Value
                qtTotals.TotalNetCost += dblQuantity * qtPart.NetCost()
                qtTotals.TotalEstimatePrice += dblQuantity * qtPart.EstimatePrice()
                qtTotals.TotalPartCount += dblQuantity
            Next qtPart

            If boolIncludeChildSystems Then
                Dim qtTotals2 As VeltaLiaPartTotals

                ' Each child always totals its own subtree with its own TypicalOf applied, even
                ' when this call does not multiply. The child's result is then passed to Add
                ' together with this system's factor.
                For Each qtSystem As VeltaLiaSystemContainerNode In ChildContainers
                    qtTotals2 = qtSystem.GetPartTotals(True, True)
                    qtTotals.Add(qtTotals2, intTypicalOf)
                Next qtSystem
            End If

            Return qtTotals
        End Function


        Private Sub mnuEstimatingSetMultiplier_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim mnuItem As System.Windows.Forms.ToolStripMenuItem
            Dim paramsContextMenu As VeltaLiaContextMenu.CreateContextMenuItemParameters
            Dim qtnSystem As VeltaLiaSystemContainerNode
            Dim qtForm As VeltaLiaFormSetEstimateMultiplier
            Dim dblMultiplier As Double
            Dim boolApplyToChildSystems As Boolean

            mnuItem = DirectCast(sender, System.Windows.Forms.ToolStripMenuItem)
            ' The Tag holds the parameter object stored when the menu was built. This local
            ' variable hides the field of the same name.
            paramsContextMenu = DirectCast(mnuItem.Tag, VeltaLiaContextMenu.CreateContextMenuItemParameters)
            If paramsContextMenu Is Nothing Then Exit Sub

            qtnSystem = DirectCast(paramsContextMenu.TreeNode.DataNode, VeltaLiaSystemContainerNode)

            qtForm = New VeltaLiaFormSetEstimateMultiplier()

            ' Only Cancel aborts; any other dialog result applies the values read from the form.
            If qtForm.ShowDialog() = DialogResult.Cancel Then
                qtForm.Dispose()
                Exit Sub
            End If

            ' The numeric control's Decimal value is converted to Double before being handed to
            ' the part manager.
            dblMultiplier = Convert.ToDouble(qtForm.nudMultiplier.Value)
            boolApplyToChildSystems = qtForm.chkApplyToChildSystems.Checked
            qtForm.Dispose()
            SwForm.HourglassOn(VeltaLiaGlobals.Current.StudioForm)
            ' The multiplier is applied to the system the menu was opened on. The dialog's
            ' checkbox decides whether child systems are included, and the hourglass is shown
            ' while it runs.
            qtnSystem.PartManager.SetEstimateMultiplier(dblMultiplier, boolApplyToChildSystems)
            SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
        End Sub

        ' **********************************************************************
        '  Prometheus Functions 
        ' **********************************************************************
        Public Function GetPrometheusFile() As VeltaLiaFileNode
            Dim qtnFile As VeltaLiaFileNode

            ' Looks up the managed Prometheus definition file attached to this node.
            ' GetContextMenuItems uses the result to choose between the edit and create menus.
            qtnFile = FileManager.FindFileByName(VeltaLiaPrometheus.ManagedFileNames.DefinedSystemFileName, False)
            If qtnFile Is Nothing Then
                Return Nothing
            Else
                ' A found file is brought up to its latest version before it is returned.
                qtnFile.EnsureLatestVersion("")
                Return qtnFile
            End If
        End Function

        ''' <summary>
        ''' Walks the catalog tree recursively. Group entries become submenus and system entries
        ''' become clickable items. Each entry's Enabled flag is copied onto its menu item.
        ''' </summary>
        Private Sub CreatePrometheusCreateMenu(ByVal mnuParent As System.Windows.Forms.ToolStripMenuItem, ByVal listCatalogItems As VeltaLiaPrometheusSystemCatalogItemList, ByVal params As VeltaLiaContextMenu.CreateContextMenuItemParameters)
            For Each catalogItem As VeltaLiaPrometheusSystemCatalogItem In listCatalogItems
                Dim mnuItem As System.Windows.Forms.ToolStripMenuItem

                mnuItem = New System.Windows.Forms.ToolStripMenuItem(catalogItem.MenuText, Nothing, AddressOf mnuPrometheusOpen_Click)
                mnuItem.Enabled = catalogItem.Enabled
                If catalogItem.IsSystem Then
                    ' The shared parameter object ends up holding the last system visited. The map
                    ' entry on the next step keeps the right entry for each item.
                    params.PrometheusSystem = catalogItem
                    params.PrometheusAction = "New"
                    mnuItem.Tag = params
                    mvarPrometheusMenuSystems(mnuItem) = catalogItem
                    mnuParent.DropDownItems.Add(mnuItem)
                Else
                    mnuParent.DropDownItems.Add(mnuItem)
                    CreatePrometheusCreateMenu(mnuItem, catalogItem.ChildItems, params)
                End If
            Next catalogItem
        End Sub

        Private Sub mnuPrometheusOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim qtForm As VeltaLiaFormPrometheus = Nothing
            Dim strError As String = String.Empty
            Dim mnuItem As System.Windows.Forms.ToolStripMenuItem
            Dim paramsContextMenu As VeltaLiaContextMenu.CreateContextMenuItemParameters
            Dim strTemplatePath As String
            Dim strSystemID As String
            Dim strManagedFile As String
            Dim qtnSystem As VeltaLiaSystemContainerNode

            mnuItem = DirectCast(sender, System.Windows.Forms.ToolStripMenuItem)
            paramsContextMenu = DirectCast(mnuItem.Tag, VeltaLiaContextMenu.CreateContextMenuItemParameters)
            If paramsContextMenu Is Nothing Then Exit Sub
            ' Restores the catalog entry that belongs to the clicked item. Edit items are not in
            ' the map and keep the entry stored when the menu was built.
            If mvarPrometheusMenuSystems.ContainsKey(mnuItem) Then paramsContextMenu.PrometheusSystem = mvarPrometheusMenuSystems(mnuItem)

            ' An error recorded while the menu was built is only reported; no form is created.
            If paramsContextMenu.PrometheusAction.StartsWith("Error:") Then
                strError = SwString.StrRightAfterString(paramsContextMenu.PrometheusAction, "Error:")
                GoTo Cleanup
            End If

            strTemplatePath = paramsContextMenu.PrometheusSystem.FullPath
            strSystemID = paramsContextMenu.PrometheusSystem.SystemID
            qtnSystem = DirectCast(paramsContextMenu.TreeNode.DataNode, VeltaLiaSystemContainerNode)

            ' Gets the node's managed file path for the Prometheus definition. The form receives
            ' it so that it knows where the definition is kept.
            strManagedFile = qtnSystem.FileManager.GetNodeManagedFile(VeltaLiaPrometheus.ManagedFileNames.DefinedSystemFileName, False)

            SwForm.HourglassOn(VeltaLiaGlobals.Current.StudioForm)

            qtForm = New VeltaLiaFormPrometheus()
            qtForm.ResourcesPath = strTemplatePath
            qtForm.CommonDataXlsFile = VeltaLiaPrometheus.PrometheusCommonPath(True) & "System Data.xls"
            ' Initialize must succeed before anything is loaded. Its error message ends the
            ' handler through Cleanup, which disposes the form.
            strError = qtForm.Initialize(strSystemID, qtnSystem, strManagedFile)
            If strError <> String.Empty Then GoTo Cleanup

            ' "Open" loads the existing definition. "New" starts the form from the chosen template
            ' without loading.
            If paramsContextMenu.PrometheusAction = "Open" Then
                strError = qtForm.LoadFile(False)
                If strError <> String.Empty Then GoTo Cleanup
            End If

            SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
            ' On success the form stays open as a modeless window. Execution then falls into
            ' Cleanup, where the empty error string leaves the form alone.
            qtForm.Show()

Cleanup:
            ' The cursor is restored on every path. The form is disposed and the message shown
            ' only when an error occurred.
            SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
            If strError <> String.Empty AndAlso qtForm IsNot Nothing Then qtForm.Dispose()
            If strError <> String.Empty Then MessageBox.Show(strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub

        ' **********************************************************************
        '  SOCC Import Functions 
        ' **********************************************************************
        Private Sub mnuSoccImport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim strError As String = String.Empty
            Dim mnuItem As System.Windows.Forms.ToolStripMenuItem
            Dim paramsContextMenu As VeltaLiaContextMenu.CreateContextMenuItemParameters
            Dim strEstimateFile As String
            Dim qtnSystem As VeltaLiaSystemContainerNode
            Dim strExtractFileName As String
            Dim strTempCstFile As String
            Dim strTempZipFile As String
            Dim connCst As SwDbConnection
            Dim strMdwFileName As String
            Dim zip As SwZipFile

            ' The file is chosen before the menu tag is read, so cancelling the dialog returns
            ' before any other work.
            strEstimateFile = SwFile.GetFileOpen("C:\Concerto Suite Projects", String.Empty, "Select SOCC Estimate File to Import", "SOCC Estimates (*.kst)|*.kst", True)
            If strEstimateFile = String.Empty Then Exit Sub

            mnuItem = DirectCast(sender, System.Windows.Forms.ToolStripMenuItem)
            paramsContextMenu = DirectCast(mnuItem.Tag, VeltaLiaContextMenu.CreateContextMenuItemParameters)
            If paramsContextMenu Is Nothing Then Exit Sub

            SwForm.HourglassOn(VeltaLiaGlobals.Current.StudioForm)

            qtnSystem = DirectCast(paramsContextMenu.TreeNode.DataNode, VeltaLiaSystemContainerNode)

            ' Copy KST to Temp Folder
            strTempZipFile = VeltaLiaGlobals.Current.TempFileGetName("ImportFromSocc.kst")
            strError = SwFile.FileCopy(strEstimateFile, strTempZipFile, True)
            If strError <> String.Empty Then GoTo Cleanup

            ' Open KST File
            zip = New SwZipFile()
            strError = zip.Open(strTempZipFile)
            If strError <> String.Empty Then GoTo Cleanup

            ' Extract the CST File from inside the KST file
            strExtractFileName = SwFile.FileSpecFilePrefix(strEstimateFile) & ".cst"
            strTempCstFile = VeltaLiaGlobals.Current.TempFileGetName(strExtractFileName) & ".mdb"
            strError = zip.ZipExtractFile(strExtractFileName, strTempCstFile)
            If strError <> String.Empty Then GoTo Cleanup

            ' Open CST File
            strMdwFileName = SwFile.ApplicationPathWithTrailingSlash & "Resources\Databases\ICS.mdw"
            connCst = New SwDbConnection(strTempCstFile)
            connCst.MdwFile = strMdwFileName
            connCst.UserID = "ICSADM"
            connCst.Password = "<ics-database-password>"

            ' Areas, their systems and their parts are created as nested containers under the
            ' system the menu was opened on.
            strError = SoccEstimateLoadAreas(connCst, qtnSystem)
            If strError <> String.Empty Then GoTo Cleanup

Cleanup:
            ' Refresh and Expand run even after a failure, so any containers imported before the
            ' error still show in the tree.
            qtnSystem.Refresh()
            qtnSystem.Expand(False)
            SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
            If strError <> String.Empty Then
                strError = "Unable to Import from SOCC estimate '" & SwFile.FileSpecFileName(strEstimateFile) & "': " & strError
                VeltaLiaMessageBox.ShowError(strError)
            End If
        End Sub

        ''' <summary>
        ''' Each row with a non-empty Area_Name becomes a new child container, which is then filled
        ''' with its systems. The first error stops the loop, and containers already added remain in
        ''' place.
        ''' </summary>
        Private Function SoccEstimateLoadAreas(ByVal connCst As SwDbConnection, ByVal qtSystemContainer As VeltaLiaSystemContainerNode) As String
            Dim dt As DataTable
            Dim strError As String = String.Empty
            Dim strSql As String = String.Empty

            strSql = String.Empty

            strSql = "SELECT * FROM Area_Data WHERE Area_Name <> ''"
            ' ExecuteDataTable reports failure by returning Nothing, and that case is turned into
            ' a fixed message here.
            dt = connCst.ExecuteDataTable(strSql, "Areas", strError)
            If dt Is Nothing Then
                strError = "Unable to Load Areas data"
                Return strError
            End If

            For Each dr As DataRow In dt.Rows
                Dim intAreaID As Integer
                Dim strAreaName As String
                Dim qtAreaNode As VeltaLiaSystemContainerNode

                intAreaID = SwDataRow.GetIntegerValue(dr, "Area_ID")
                strAreaName = SwDataRow.GetStringValue(dr, "Area_Name").Trim()
                ' New containers come from the project graph so that they belong to the project
                ' before they are attached.
                qtAreaNode = ParentProject.ProjectGraph.CreateGraphNode(Of VeltaLiaSystemContainerNode)("SystemContainer")
                If qtAreaNode Is Nothing Then
                    strError = "Unable to create System Container"
                    Exit For
                End If
                qtAreaNode.Name.Value = strAreaName
                qtSystemContainer.AddNode(qtAreaNode)
                strError = SoccEstimateLoadSystems(connCst, qtAreaNode, intAreaID, strAreaName)
                If strError <> String.Empty Then Exit For
            Next dr

            Return strError
        End Function

        Private Function SoccEstimateLoadSystems(ByVal connCst As SwDbConnection, ByVal qtArea As VeltaLiaSystemContainerNode, _
            ByVal intAreaID As Integer, ByVal strAreaName As String) As String
            Dim dt As DataTable
            Dim strError As String = String.Empty
            Dim strSql As String

            strError = String.Empty

            ' Systems are read for one area in Syst_Nr order, so child containers are added in
            ' estimate numbering order.
            strSql = "SELECT * FROM Est_Systems WHERE Syst_Area = " & intAreaID.ToString() & " ORDER BY Syst_Nr"
            dt = connCst.ExecuteDataTable(strSql, "Areas", strError)
            If dt Is Nothing Then
                strError = "Unable to Load System data for Area '" & strAreaName & "'"
                Return strError
            End If

            For Each dr As DataRow In dt.Rows
                Dim intSystemNr As Integer
                Dim strSystemName As String
                Dim qtSystemNode As VeltaLiaSystemContainerNode
                Dim intTypicalOf As Integer

                strSystemName = SwDataRow.GetStringValue(dr, "Syst_Name").Trim()
                intTypicalOf = SwDataRow.GetIntegerValue(dr, "Syst_Typical")
                intSystemNr = SwDataRow.GetIntegerValue(dr, "Syst_Nr")
                qtSystemNode = ParentProject.ProjectGraph.CreateGraphNode(Of VeltaLiaSystemContainerNode)("SystemContainer")
                If qtSystemNode Is Nothing Then
                    strError = "Unable to create System Container"
                    Exit For
                End If
                qtSystemNode.Name.Value = strSystemName
                ' Setting TypicalOf raises the node's ValueChanged handler, so any value other
                ' than 1 makes the display text show the count.
                qtSystemNode.TypicalOf.Value = intTypicalOf
                qtArea.AddNode(qtSystemNode)
                ' Syst_Nr is the key that links a system to its estimate quantity rows (E_SysNr).
                strError = SoccEstimateLoadParts(connCst, qtSystemNode, intSystemNr, strSystemName)
                If strError <> String.Empty Then Exit For
            Next dr

            Return strError
        End Function

        Private Function SoccEstimateLoadParts(ByVal connCst As SwDbConnection, _
            ByVal qtSystem As VeltaLiaSystemContainerNode, ByVal intSystemID As Integer, _
            ByVal strSystemName As String) As String
            Dim dt As DataTable
            Dim strError As String = String.Empty
            Dim strSql As String

            strSql = String.Empty

            ' The LEFT JOIN keeps estimate lines whose item has no L_ITM record. Such a line still
            ' yields a part, with empty item columns.
            strSql = "SELECT EST_QTY.E_PartNr, EST_QTY.E_Qty_Est, L_ITM.P_REFMAN, L_ITM.P_LIST, L_ITM.P_PROC1, L_ITM.P_NMSHORT " & _
                "FROM EST_QTY " & _
                "LEFT JOIN L_ITM ON EST_QTY.e_item_id = L_ITM.ITEMID " & _
                "WHERE EST_QTY.E_SysNr = " & intSystemID.ToString
            dt = connCst.ExecuteDataTable(strSql, "Areas", strError)
            If dt Is Nothing Then
                strError = "Unable to Load Part data for System '" & strSystemName & "'"
                Return strError
            End If

            With qtSystem.PartManager
                For Each drPart As DataRow In dt.Rows
                    Dim drDsPart As DataRow
                    Dim qtPart As Parts.VeltaLiaPartNode
                    Dim dblMultiplier As Double

                    qtPart = New Parts.VeltaLiaPartNode()

                    qtPart.PartNumber.Value = SwDataRow.GetStringValue(drPart, "E_PartNr")
                    ' Every imported part is shown on the BOM and treated as typical, so
                    ' GetPartTotals counts it and multiplies it by the system's TypicalOf.
                    qtPart.ShowOnBom.Value = True
                    qtPart.Quantity.Value = SwDataRow.GetDoubleValue(drPart, "E_Qty_Est")
                    qtPart.IsNotTypical.Value = False

                    drDsPart = VeltaLiaDsPartsDbInterface.GetPartRecord(qtPart.PartNumber.Value, strError)
                    ' Manufacturer, price, multiplier, description and PDF links come from the
                    ' parts database when it knows the part number; otherwise the estimate's own
                    ' columns are used.
                    If drDsPart IsNot Nothing Then
                        qtPart.ManufacturerID.Value = SwDataRow.GetStringValue(drDsPart, "MfgID")
                        qtPart.ListPrice.Value = SwDataRow.GetDoubleValue(drDsPart, "MfgListPrice")
                        qtPart.CostMultiplier.Value = SwDataRow.GetDoubleValue(drDsPart, "VendorMultiplier")
                        qtPart.Description.Value = SwDataRow.GetStringValue(drDsPart, "Description")
                        qtPart.PdfSubmittal.Value = SwDataRow.GetStringValue(drDsPart, "PdfSubmittal")
                        qtPart.PdfInstall.Value = SwDataRow.GetStringValue(drDsPart, "PdfInstall")
                    Else
                        qtPart.ManufacturerID.Value = SwDataRow.GetStringValue(drPart, "P_REFMAN")
                        qtPart.ListPrice.Value = SwDataRow.GetDoubleValue(drPart, "P_LIST")
                        dblMultiplier = SwDataRow.GetDoubleValue(drPart, "P_PROC1")
                        ' The cost multiplier is derived as the P_PROC1 cost divided by the list
                        ' price. For example, a cost of 120 on a list price of 200 gives 0.6.
                        qtPart.CostMultiplier.Value = SwDouble.Divide(dblMultiplier, qtPart.ListPrice.Value)
                        qtPart.Description.Value = SwDataRow.GetStringValue(drPart, "P_NMSHORT")
                    End If

                    ' The estimate multiplier starts at 1.0 for every imported part; the
                    ' Estimating menu can change it later.
                    qtPart.EstimateMultiplier.Value = 1.0
                    .AddPart(qtPart, False)
                Next drPart
                ' The list is updated once, after all parts of the system have been added.
                .UpdateList(False)
            End With

            Return strError
        End Function

        ' **********************************************************************
        '  Designer Suite Drawing Import Functions 
        ' **********************************************************************
        Private Sub mnuDsImport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim strError As String = String.Empty
            Dim mnuItem As System.Windows.Forms.ToolStripMenuItem
            Dim paramsContextMenu As VeltaLiaContextMenu.CreateContextMenuItemParameters
            Dim qtnDsFile As VeltaLiaFileNode
            Dim qtnSystem As VeltaLiaSystemContainerNode
            Dim connProjectDatabase As SwDbConnection
            Dim strMessage As String = String.Empty
            Dim vsdApp As Aldenor.Office.SwVisioApplication = Nothing

            mnuItem = DirectCast(sender, System.Windows.Forms.ToolStripMenuItem)
            paramsContextMenu = DirectCast(mnuItem.Tag, VeltaLiaContextMenu.CreateContextMenuItemParameters)
            If paramsContextMenu Is Nothing Then Exit Sub

            qtnSystem = DirectCast(paramsContextMenu.TreeNode.DataNode, VeltaLiaSystemContainerNode)

            ' The drawing is chosen through the node-aware file dialog, filtered to .vsd files.
            ' Cancelling returns before the hourglass is shown.
            qtnDsFile = VeltaLiaFormGetFileOpen.GetFileOpen(qtnSystem, "Select a Designer Suite Drawing", , "*.vsd")
            If qtnDsFile Is Nothing Then Exit Sub

            SwForm.HourglassOn(VeltaLiaGlobals.Current.StudioForm)

            ' Scan the VSD file into a temporary project database
            connProjectDatabase = DsDrawingScanVsdFileToTempProject(qtnDsFile, strError)
            If connProjectDatabase Is Nothing Then GoTo Cleanup

            ' Create or find a System Container for the Drawing
            strError = DsDrawingLoadSystems(connProjectDatabase, qtnSystem)
            If strError <> String.Empty Then GoTo Cleanup

Cleanup:
            SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
            If strError <> String.Empty Then
                strError = "Unable to Import from Designer Suite Drawing: " & strError
                VeltaLiaMessageBox.ShowError(strError)
            End If
        End Sub



        ''' <summary>
        ''' Builds a scratch Designer Suite project in the application's Temp\DsVsdScan folder,
        ''' scans the drawing into it with Visio, and returns a connection to the filled project
        ''' database. Each failure is replaced by a fixed message.
        ''' </summary>
        Private Function DsDrawingScanVsdFileToTempProject(ByVal qtDsFile As VeltaLiaFileNode, ByRef strError As String) As SwDbConnection
            Dim folderTypeTable As Aldenor.Applications.DesignerSuite.DsFolderTypeTable
            Dim strTempFolder As String
            Dim strDs2Template As String
            Dim strDs2File As String
            Dim strMdbTemplate As String
            Dim strMdbFile As String
            Dim swAppVisio As Aldenor.Office.SwVisioApplication = Nothing
            Dim strDs2Folder As String
            Dim strVsdFile As String
            Dim projectDb As Aldenor.Applications.DesignerSuite.ProjectDb
            Dim connProjectDatabase As SwDbConnection

            strMdbFile = String.Empty
            strError = String.Empty

            ' Make sure the "Temp\DsVsdScan" folder is empty
            strTempFolder = SwFile.ApplicationPathWithTrailingSlash() & "Temp\DsVsdScan"
            ' The folder is deleted and recreated so that nothing from an earlier scan is left in
            ' the scratch project.
            SwDirectory.DirectoryDelete(strTempFolder)
            strError = SwDirectory.DirectoryEnsureExists(strTempFolder)
            If strError <> String.Empty Then
                strError = "Unable to create Temp\DsVsdScan folder"
                GoTo Cleanup
            End If

            ' Create a temporary .DS2 project file
            strDs2Template = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\DS2 Default Profile.mdb"
            strDs2File = strTempFolder & "\Temp.ds2"
            ' Both scratch databases are copied from templates under Resources\Databases, so every
            ' scan starts from the same empty state.
            strError = SwFile.FileCopy(strDs2Template, strDs2File)
            If strError <> String.Empty Then
                strError = "Unable to create temporary .DS2 project file"
                GoTo Cleanup
            End If

            ' Create a temporary Project Database file
            strMdbTemplate = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\DS2 Project Database.mdb"
            strMdbFile = strTempFolder & "\Project Database.mdb"
            strError = SwFile.FileCopy(strMdbTemplate, strMdbFile)
            If strError <> String.Empty Then
                strError = "Unable to create temporary Project Database file"
                GoTo Cleanup
            End If

            ' Create a 29Temp subfolder under temp folder
            strDs2Folder = strTempFolder & "\29Temp"
            strError = SwDirectory.DirectoryEnsureExists(strDs2Folder)
            If strError <> String.Empty Then
                strError = "Unable to create Temp\DsVsdScan\29Temp folder"
                GoTo Cleanup
            End If

            ' Copy VSD file into 29Temp subfolder
            strVsdFile = strDs2Folder & "\Temp.vsd"
            ' The user's drawing is copied, not scanned in place, so the source file is never
            ' touched.
            strError = SwFile.FileCopy(qtDsFile.FileFullPath, strVsdFile)
            If strError <> String.Empty Then
                strError = "Unable to copy VSD file into temporary folder"
                GoTo Cleanup
            End If

            ' Open connection to the temporary .DS2 file
            connProjectDatabase = New SwDbConnection(strDs2File)

            ' Load Folder/Type Reference table from .DS2 temporary file
            folderTypeTable = Aldenor.Applications.DesignerSuite.DsProject.LoadFolderTypeTable(connProjectDatabase, strError)

            ' Open Visio
            swAppVisio = New Aldenor.Office.SwVisioApplication(True)

            ' Initialize .MDB file name to ...\Resources\Databases\DS2005.mdb
            Aldenor.Applications.DesignerSuite.DsGlobals.SetPartPropsDbFileName(SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\DS2005.mdb")

            ' Import the VSD file into temporary database
            projectDb = New Aldenor.Applications.DesignerSuite.ProjectDb(strMdbFile, strTempFolder, folderTypeTable, VeltaLiaDsPartsDbInterface.GetPartsDatabaseFileName())
            projectDb.EnsureDatabaseIsCurrent(4.0)
            strError = projectDb.ScanVsdFile(strVsdFile, False, Nothing, False, swAppVisio)
            If strError <> String.Empty Then
                strError = "Unable to scan VSD file"
                GoTo Cleanup
            End If

' Cleanup runs on success and on failure alike, so Visio is not left running.
Cleanup:
            ' Close VSD application if it is open
            If swAppVisio IsNot Nothing Then
                swAppVisio.Quit()
            End If

            ' If any errors occurred, return no connection
            If strError <> String.Empty Then
                Return Nothing
            Else
                ' On success the connection points to the scanned project database, not to the
                ' .ds2 file opened above.
                Return New SwDbConnection(strMdbFile)
            End If
        End Function

        ''' <summary>
        ''' Maps the scanned drawing's systems onto the tree and returns an empty string on success.
        ''' </summary>
        Private Function DsDrawingLoadSystems(ByVal connProjectDatabase As SwDbConnection, ByVal qtSystemContainer As VeltaLiaSystemContainerNode) As String
            Dim dt As DataTable
            Dim strError As String = String.Empty
            Dim strSql As String

            strError = String.Empty

            strSql = "SELECT * FROM VsdSystems"
            dt = connProjectDatabase.ExecuteDataTable(strSql, "Systems", strError)
            If dt Is Nothing Then
                strError = "Unable to Load System list"
                GoTo Cleanup
            End If

            ' A drawing with exactly one system loads its parts straight into the selected
            ' container. Zero or several systems go through the loop, which creates one child
            ' container per row; for example, two rows yield two new children.
            If dt.Rows.Count = 1 Then
                Dim drSystem As DataRow
                Dim intVsdSystemID As Integer
                Dim strSystemName As String
                Dim intTypicalOf As Integer

                drSystem = dt.Rows(0)

                intVsdSystemID = SwDataRow.GetIntegerValue(drSystem, "VsdSystemID")
                strSystemName = SwDataRow.GetStringValue(drSystem, "System")
                intTypicalOf = SwDataRow.GetIntegerValue(drSystem, "TypicalOf")
                strError = DsDrawingLoadParts(connProjectDatabase, qtSystemContainer, intVsdSystemID, strSystemName)

                If strError <> String.Empty Then GoTo Cleanup

                ' TypicalOf is set only after the parts load without error.
                qtSystemContainer.TypicalOf.Value = intTypicalOf
            Else
                For Each drSystem As DataRow In dt.Rows
                    Dim intTypicalOf As Integer
                    Dim intVsdSystemID As Integer
                    Dim strSystemName As String
                    Dim qtSystemNode As VeltaLiaSystemContainerNode

                    intVsdSystemID = SwDataRow.GetIntegerValue(drSystem, "VsdSystemID")
                    strSystemName = SwDataRow.GetStringValue(drSystem, "System")
                    intTypicalOf = SwDataRow.GetIntegerValue(drSystem, "TypicalOf")
                    qtSystemNode = ParentProject.ProjectGraph.CreateGraphNode(Of VeltaLiaSystemContainerNode)("SystemContainer")
                    If qtSystemNode Is Nothing Then
                        strError = "Unable to create System Container"
                        GoTo Cleanup
                    End If
                    qtSystemNode.Name.Value = strSystemName
                    qtSystemNode.TypicalOf.Value = intTypicalOf
                    qtSystemContainer.AddNode(qtSystemNode)
                    strError = DsDrawingLoadParts(connProjectDatabase, qtSystemNode, intVsdSystemID, strSystemName)

                    If strError <> String.Empty Then GoTo Cleanup
                Next drSystem
                ' Refresh and Expand run only on the several-systems path, once all child
                ' containers exist.
                qtSystemContainer.Refresh()
                qtSystemContainer.Expand(False)
            End If

Cleanup:
            Return strError
        End Function

        Private Function DsDrawingLoadParts(ByVal connProjectDatabase As SwDbConnection, ByVal qtSystem As VeltaLiaSystemContainerNode, ByVal intVsdSystemID As Integer, ByVal strSystemName As String) As String
            Dim dt As DataTable
            Dim strError As String = String.Empty
            Dim strSql As String

            strError = String.Empty

            ' Rows flagged IsPoint are excluded, so only real parts reach the part manager.
            strSql = "SELECT * FROM VsdParts WHERE IsPoint = False AND VsdSystemID = " & intVsdSystemID.ToString
            dt = connProjectDatabase.ExecuteDataTable(strSql, "Parts", strError)
            If dt Is Nothing Then
                strError = "Unable to Load Part data for System '" & strSystemName & "'"
                Return strError
            End If

            With qtSystem.PartManager
                For Each drPart As DataRow In dt.Rows
                    Dim drDsPart As DataRow
                    Dim qtPart As Parts.VeltaLiaPartNode

                    qtPart = New Parts.VeltaLiaPartNode()

                    qtPart.PartNumber.Value = SwDataRow.GetStringValue(drPart, "PartNumber")
                    qtPart.BomTag.Value = SwDataRow.GetStringValue(drPart, "BomTag")
                    qtPart.ShowOnBom.Value = SwDataRow.GetBooleanValue(drPart, "ShowOnBom")
                    qtPart.Quantity.Value = SwDataRow.GetDoubleValue(drPart, "Quantity")
                    ' Unlike the SOCC import, ShowOnBom and IsNotTypical come from the drawing, so
                    ' GetPartTotals respects the per-part settings made in the drawing.
                    qtPart.IsNotTypical.Value = SwDataRow.GetBooleanValue(drPart, "IsNotTypical")
                    qtPart.ManufacturerID.Value = SwDataRow.GetStringValue(drPart, "MfgID")
                    qtPart.Description.Value = SwDataRow.GetStringValue(drPart, "Description")
                    qtPart.PdfSubmittal.Value = SwDataRow.GetStringValue(drPart, "PdfSubmittal")
                    qtPart.PdfInstall.Value = SwDataRow.GetStringValue(drPart, "PdfInstall")

                    drDsPart = VeltaLiaDsPartsDbInterface.GetPartRecord(qtPart.PartNumber.Value, strError)
                    ' Only pricing is taken from the parts database. When the part number is not
                    ' found there, this method leaves list price and cost multiplier unset.
                    If drDsPart IsNot Nothing Then
                        qtPart.ListPrice.Value = SwDataRow.GetDoubleValue(drDsPart, "MfgListPrice")
                        qtPart.CostMultiplier.Value = SwDataRow.GetDoubleValue(drDsPart, "VendorMultiplier")
                    End If

                    qtPart.EstimateMultiplier.Value = 1.0
                    .AddPart(qtPart, False)
                Next drPart
                ' As in the SOCC import, the list is updated once after all parts have been added.
                .UpdateList(False)
            End With

            Return strError
        End Function
    End Class
End Namespace
