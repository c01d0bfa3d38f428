' Builds the ordered list of menu entries for a tree node's right-click menu. The data node first
' adds its own entries and can fill the parameter object with a delete-children text and reorder
' choices, which are read later in the same call. In a read-only project the edit commands (Add,
' Cut, Duplicate, Paste, Delete, Rename, Reorder) are left out, while Copy, Map Folder and the
' property entries stay. The Add submenu is built from the toolbox categories, keeping only
' stencil masters the node accepts as a drop target. Separators go through one helper, so the list
' never starts with a separator or has two in a row.
Option Strict

Imports Aldenor.Data
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Stencils

Namespace UI.Application

''' <summary>
''' Builds a tree node's right-click menu. Handlers tell entries apart by Tag: a string for fixed
''' commands, a VeltaLiaStencilMaster for Add entries, a ReorderMenuItem for reorder choices.
''' </summary>
Public Class VeltaLiaContextMenu

    ''' <summary>
    ''' Each clickable entry uses the shared ehOnClick handler. The list is returned unattached, for
    ''' the caller to place in a menu.
    ''' </summary>
    Public Shared Function CreateContextMenuItems(ByVal enumTreeType As VeltaLiaTreeType, ByVal tnNode As VeltaLiaTreeNode, ByVal ehOnClick As EventHandler, ByVal listImages As System.Windows.Forms.ImageList) As List(Of System.Windows.Forms.ToolStripItem)
        Dim listMenuItems As New List(Of System.Windows.Forms.ToolStripItem)
        Dim blnCanPaste As Boolean = False
        Dim menuAddItems As ToolStripMenuItem
        Dim tnOutlook As VeltaLiaTreeNode

        Dim dataNode As VeltaLiaGraphNode = tnNode.DataNode
        ' The data node receives this object in GetContextMenuItems and may set
        ' DeleteChildItemsMenuText and ReorderMenuItems, which are read further down.
        Dim param As New CreateContextMenuItemParameters(tnNode)

        'Add items that correspond to any custom menus for this specific node
        Dim listMenuItems2 As List(Of ToolStripItem) = dataNode.GetContextMenuItems(param)
        ' The node's own entries go first. The separator is added only when there are any, so the
        ' list never starts with one.
        If listMenuItems2.Count > 0 Then
            For Each objMenuItem As ToolStripItem In listMenuItems2
                listMenuItems.Add(objMenuItem)
            Next
            AddToolBarSeparator(listMenuItems)
        End If


        ' The project's read-only state is checked here and again before Duplicate, so in a
        ' read-only project Copy is the only editing entry left.
        If Not dataNode.ParentProject.IsReadOnly() Then
            'ADD CUSTOM STENCIL ITEMS
            menuAddItems = CreateAddItemsMenuItem(tnNode, ehOnClick, listImages)
            If menuAddItems IsNot Nothing Then listMenuItems.Add(menuAddItems)

            tnOutlook = Nothing
            ' Read now but used only after Duplicate, so Paste comes after Cut, Copy and Duplicate
            ' in the menu.
            blnCanPaste = tnNode.CanPaste

            AddToolBarSeparator(listMenuItems)

            If tnNode.CanCut Then
                Dim menuCut = New ToolStripMenuItem("Cut", listImages.Images("Cut"), ehOnClick)
                menuCut.Tag = "Cut"
                menuCut.ImageTransparentColor = Color.Magenta
                listMenuItems.Add(menuCut)
            End If
        End If

        If tnNode.CanCopy Then
            Dim menuCopy = New ToolStripMenuItem("Copy", listImages.Images("Copy"), ehOnClick)
            menuCopy.Tag = "Copy"
            listMenuItems.Add(menuCopy)
            menuCopy.ImageTransparentColor = Color.Magenta
        End If

        If Not dataNode.ParentProject.IsReadOnly() Then
            If tnNode.CanDuplicate Then
                Dim menuCut = New ToolStripMenuItem("Duplicate", Nothing, ehOnClick)
                menuCut.Tag = "Duplicate"
                listMenuItems.Add(menuCut)

                Dim menuDuplicateToOtherProject = New ToolStripMenuItem("Duplicate X...", Nothing, ehOnClick)
                menuDuplicateToOtherProject.Tag = "DuplicateX"
                listMenuItems.Add(menuDuplicateToOtherProject)
            End If

            If blnCanPaste Then
                Dim menuPaste = New ToolStripMenuItem("Paste", listImages.Images("Paste"), ehOnClick)
                menuPaste.Tag = "Paste"
                menuPaste.ImageTransparentColor = Color.Magenta
                listMenuItems.Add(menuPaste)
            End If

            AddToolBarSeparator(listMenuItems)

            If tnNode.CanDelete Then
                Dim menuDelete = New ToolStripMenuItem("Delete", Nothing, ehOnClick)
                menuDelete.Tag = "Delete"
                listMenuItems.Add(menuDelete)
            End If

            'Now if there is a special delete dialogue for child levels, then add it here
            If param.DeleteChildItemsMenuText <> String.Empty AndAlso tnNode.DataNode.GetChildNodeCount > 0 Then
                Dim menuDeleteChildItems = New ToolStripMenuItem(param.DeleteChildItemsMenuText & "...", Nothing, ehOnClick)
                menuDeleteChildItems.Tag = "Delete Child Items"
                listMenuItems.Add(menuDeleteChildItems)
            End If


            Dim menuRename = New ToolStripMenuItem("Rename", Nothing, ehOnClick)
            menuRename.Tag = "Rename"
            listMenuItems.Add(menuRename)

            ' The parent entry has no click handler and is tagged with its text. Each child entry
            ' carries its ReorderMenuItem, whose comparer the handler gets from the Tag.
            If param.ReorderMenuItems.Count > 0 Then
                Dim menuReorder As New ToolStripMenuItem(param.ReorderChildItemsMenuText, Nothing)
                menuReorder.Tag = param.ReorderChildItemsMenuText
                listMenuItems.Add(menuReorder)
                For Each item As ReorderMenuItem In param.ReorderMenuItems
                    Dim itemMenu As New ToolStripMenuItem(item.MenuText, Nothing, ehOnClick)
                    itemMenu.Tag = item
                    menuReorder.DropDownItems.Add(itemMenu)
                Next
            End If
        End If

        AddToolBarSeparator(listMenuItems)


        ' Download is offered only when the project's WorkConnected is set. Map Folder and the
        ' property entries below are always added.
        If tnNode.DataNode.ParentProject.WorkConnected Then
            Dim menuDownloadFiles As New ToolStripMenuItem("Download All Files...", Nothing, ehOnClick)
            menuDownloadFiles.Tag = "Download Files"
            listMenuItems.Add(menuDownloadFiles)
        End If

        Dim menuMapFolder As New ToolStripMenuItem("Map Folder to Drive Letter...", Nothing, ehOnClick)
        menuMapFolder.Tag = "Map Folder As Drive"
        listMenuItems.Add(menuMapFolder)

        AddToolBarSeparator(listMenuItems)

        Dim menuProperties As New ToolStripMenuItem("Properties...", Nothing, ehOnClick)
        menuProperties.Tag = "Properties"
        listMenuItems.Add(menuProperties)

        Dim menuPropertySheet As New ToolStripMenuItem("Property Sheet and Reports...", Nothing, ehOnClick)
        menuPropertySheet.Tag = "Property Sheet"
        listMenuItems.Add(menuPropertySheet)

        Dim menuTaskChecklist As New ToolStripMenuItem("Task Checklist and Reports...", Nothing, ehOnClick)
        menuTaskChecklist.Tag = "Task Checklist"
        listMenuItems.Add(menuTaskChecklist)

        Return listMenuItems
    End Function

    ''' <summary>
    ''' Adds nothing to an empty list or after an existing separator. For example, if a read-only
    ''' node allows no Copy and has no custom entries, the separator calls before Download find the
    ''' list empty and add nothing.
    ''' </summary>
    Private Shared Sub AddToolBarSeparator(ByVal listMenuItems As List(Of System.Windows.Forms.ToolStripItem))
        If listMenuItems.Count = 0 Then Exit Sub
        If SwType.IsSameClassOrSubclass(listMenuItems(listMenuItems.Count - 1), GetType(System.Windows.Forms.ToolStripSeparator)) Then Exit Sub
        'otherwise
        listMenuItems.Add(New System.Windows.Forms.ToolStripSeparator)
    End Sub

    ''' <summary>
    ''' Builds one submenu per toolbox category that has at least one usable stencil. With a single
    ''' category its entries are moved up under Add. Returns Nothing when no category qualifies, so
    ''' the caller adds no Add entry at all.
    ''' </summary>
    Private Shared Function CreateAddItemsMenuItem(ByVal tnNode As VeltaLiaTreeNode, ByVal ehOnClick As EventHandler, ByVal listImages As System.Windows.Forms.ImageList) As ToolStripMenuItem
        Dim blnItemAdded = False

        Dim menuAddItems = New ToolStripMenuItem("Add")

        Dim toolboxManager As SwToolboxManager = VeltaLiaGlobals.Current.IStudioForm.ToolboxManager

        For Each cat As SwToolboxCategory In toolboxManager.GetToolboxCategories
            Dim catMenuItem As ToolStripMenuItem = CreateAddItemsMenuForCategory(cat, tnNode, ehOnClick, listImages)
            If catMenuItem IsNot Nothing Then
                menuAddItems.DropDownItems.Add(catMenuItem)
            End If
        Next

        If menuAddItems.DropDownItems.Count = 1 Then
            'only dropdown, put everything in main menu
            Dim categoryMenuItem As ToolStripMenuItem = CType(menuAddItems.DropDownItems(0), ToolStripMenuItem)
            Dim colMenuItems As New List(Of ToolStripMenuItem)
            ' The entries are copied to a separate list first, because adding an item to another
            ' drop-down takes it out of its old owner's collection, which would change the
            ' collection being enumerated.
            For Each objMenuItem As ToolStripMenuItem In categoryMenuItem.DropDownItems
                colMenuItems.Add(objMenuItem)
            Next

            'clear out category menu items
            categoryMenuItem.DropDownItems.Clear()
            For Each objMenuItem In colMenuItems
                menuAddItems.DropDownItems.Add(objMenuItem)
            Next

            'remove the category item now that is should be empty
            menuAddItems.DropDownItems.Remove(categoryMenuItem)
        End If

        If menuAddItems.DropDownItems.Count > 0 Then
            Return menuAddItems
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' A stencil is listed only if the node accepts it as a drop target and its ShowInToolbox is
    ''' set. Its icon key is ImageName plus "_Normal", so "Task" looks up "Task_Normal". Returns
    ''' Nothing when no stencil qualifies, so empty categories are dropped.
    ''' </summary>
    Private Shared Function CreateAddItemsMenuForCategory(ByVal cat As SwToolboxCategory, ByVal tnNode As VeltaLiaTreeNode, ByVal ehOnClick As EventHandler, ByVal listImages As System.Windows.Forms.ImageList) As System.Windows.Forms.ToolStripMenuItem
        Dim categoryMenuItem = New System.Windows.Forms.ToolStripMenuItem(cat.Text)


        Dim primaryNode As VeltaLiaGraphNode = tnNode.DataNode

        For Each toolboxItem As SwToolboxItem In cat.GetToolboxItems
            ' A toolbox Tag of any type other than VeltaLiaStencilMaster throws InvalidCastException
            ' here.
            Dim mstTemplate As VeltaLiaStencilMaster = CType(toolboxItem.Tag, VeltaLiaStencilMaster)

            If primaryNode.IsValidDropTarget(mstTemplate, True) AndAlso mstTemplate.ShowInToolbox Then
                Dim menuAddItem = New ToolStripMenuItem(mstTemplate.DisplayName, listImages.Images(mstTemplate.ImageName & "_Normal"), ehOnClick)
                menuAddItem.ImageTransparentColor = Color.White
                menuAddItem.Tag = mstTemplate
                categoryMenuItem.DropDownItems.Add(menuAddItem)
            End If

        Next

        If categoryMenuItem.DropDownItems.Count > 0 Then
            Return categoryMenuItem
        Else
            Return Nothing
        End If

    End Function


    ''' <summary>
    ''' The Tag of one reorder choice; the click handler reads MenuText and Comparer from it.
    ''' </summary>
    Public Class ReorderMenuItem
        Public MenuText As String = String.Empty
        Public Comparer As IComparer(Of VeltaLiaGraphNode)

        Public Sub New(ByVal strMenuText As String, ByVal comparer As IComparer(Of VeltaLiaGraphNode))
            Me.MenuText = strMenuText
            Me.Comparer = comparer
        End Sub
    End Class

    Public Class ReorderMenuItemList
        Inherits List(Of ReorderMenuItem)
        Public Sub AddMenuItem(ByVal strMenuText As String, ByVal comparer As IComparer(Of VeltaLiaGraphNode))
            MyBase.Add(New ReorderMenuItem(strMenuText, comparer))
        End Sub
    End Class

    ''' <summary>
    ''' Passed to the data node's GetContextMenuItems. Left at its defaults, it adds no
    ''' delete-children entry and no reorder submenu.
    ''' </summary>
    Public Class CreateContextMenuItemParameters
        Public Property TreeNode As VeltaLiaTreeNode
        Public Property DeleteChildItemsMenuText As String = String.Empty
        Public Property ReorderChildItemsMenuText As String = "Reorder Items"
        Public Property ReorderMenuItems As New ReorderMenuItemList
        Public Property PrometheusSystem As Qt.Prometheus.VeltaLiaPrometheusSystemCatalogItem
        Public Property PrometheusAction As String = String.Empty

        Public Sub New(ByVal tnTreeNode As VeltaLiaTreeNode)
            Me.TreeNode = tnTreeNode
        End Sub
    End Class
End Class
End Namespace
