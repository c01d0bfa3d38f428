' Wraps a VeltaLiaGraphNode in a WinForms tree node, copying its name, display text and image keys
' and setting a back-link on the graph node so each side can reach the other. Display-text changes
' and the graph node's RefreshNode and ExpandNode events flow back into this node, with refreshes
' going through the VeltaLiaTreeViewManager. Tree walks compare nodes by QTNID and recurse through
' Nodes or Parent. Cut, copy and paste take two steps: PerformCut or PerformCopy records this node
' and its stencil master name on VeltaLiaClipboard, and a later PerformPaste on the destination
' dispatches by clipboard data type to item import, PasteTreeNode or PasteTreeNodeFromOtherStudio.
Option Explicit On
Option Strict On
Option Compare Binary

Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.UI.TreeViewBase
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Paths
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Bacnet
Imports Aldenor.Qt.Node.Points
Imports Aldenor.Qt.Node.Communications
Imports Aldenor.Qt.Globals

Namespace UI.Tree

    ''' <summary>
    ''' Most members dereference DataNode, and any tree node argument, without a check, so both must
    ''' be set when those members are called.
    ''' </summary>
    Public Class VeltaLiaTreeNode

        Inherits TreeNode

#Region "Member Variables"

        ''' <summary>
        ''' WithEvents makes the Handles clauses below follow whatever graph node this field holds,
        ''' including one assigned through the DataNode setter. The DisplayText handler is added
        ''' separately, and only in the constructor.
        ''' </summary>
        Private WithEvents mvarDataNode As VeltaLiaGraphNode
        Private tmManager As VeltaLiaTreeViewManager

#End Region

#Region "Constructor"

        ''' <summary>
        ''' mvarDataNode must be assigned first because Name, Text and SetImageKeys all read it. The
        ''' graph node's TreeNode property is then pointed back at this node.
        ''' </summary>
        Public Sub New(ByVal qtGraphNode As VeltaLiaGraphNode, ByVal Manager As VeltaLiaTreeViewManager)
            MyBase.New()

            mvarDataNode = qtGraphNode

            Me.Name = mvarDataNode.Name.Value
            Me.Text = mvarDataNode.DisplayText.Value

            SetImageKeys()

            tmManager = Manager
            qtGraphNode.TreeNode = Me
            mvarDataNode.DisplayText.AddValueChangedHandler(AddressOf DisplayTextChanged)
        End Sub

        ''' <summary>
        ''' Image keys are the graph node's ImageName plus a suffix, so an ImageName of Folder gives
        ''' Folder_Normal and Folder_Selected; the tree's ImageList needs both keys. Only the
        ''' constructor calls this here, so a changed ImageName needs another call.
        ''' </summary>
        Public Sub SetImageKeys()
            Me.ImageKey = mvarDataNode.ImageName.Value & "_Normal"
            Me.SelectedImageKey = mvarDataNode.ImageName.Value & "_Selected"
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Assigning a new node moves the RefreshNode and ExpandNode handlers to it. Name, Text,
        ''' image keys, the DisplayText subscription and the graph node's TreeNode link stay as they
        ''' were.
        ''' </summary>
        Public Property DataNode() As VeltaLiaGraphNode
            Get
                Return mvarDataNode
            End Get
            Set(ByVal Value As VeltaLiaGraphNode)
                mvarDataNode = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns Nothing for a top-level node; a parent that is a plain TreeNode makes the CType
        ''' throw InvalidCastException.
        ''' </summary>
        Public Shadows ReadOnly Property Parent() As VeltaLiaTreeNode
            Get
                Return (CType(MyBase.Parent, VeltaLiaTreeNode))
            End Get
        End Property

        ''' <summary>
        ''' Shows the data node's Name rather than its DisplayText, and falls back to the base text
        ''' only when no data node is set.
        ''' </summary>
        Public Overloads Overrides Function ToString() As String
            If DataNode IsNot Nothing Then
                Return DataNode.Name.Value
            Else
                Return MyBase.ToString()
            End If
        End Function

        Public Property TreeManager() As VeltaLiaTreeViewManager
            Get
                Return tmManager
            End Get
            Set(ByVal Value As VeltaLiaTreeViewManager)
                tmManager = Value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns True when tnNode is this node or lies beneath it. Each step matches by reference
        ''' or by equal QTNID, then retries with tnNode's parent until it reaches the top. For Site
        ''' &gt; Bldg &gt; Floor, Bldg.IsDescendent(Floor) checks Floor, then Bldg, and returns
        ''' True. Floor.IsDescendent(Bldg) checks Bldg, then Site, then finds no parent and returns
        ''' False.
        ''' </summary>
        Public Overridable Function IsDescendent(ByVal tnNode As VeltaLiaTreeNode) As Boolean
            If Me.Equals(tnNode) OrElse DataNode.QTNID.Equals(tnNode.DataNode.QTNID) Then
                Return True
            End If

            If tnNode.Parent Is Nothing Then
                Return False
            End If

            Return IsDescendent(tnNode.Parent)
        End Function

        ''' <summary>
        ''' Searches direct children only and returns the first whose QTNID equals the argument, or
        ''' Nothing when none matches.
        ''' </summary>
        Public Function FindChildByQtnid(ByVal intQtnidMoving As Integer) As VeltaLiaTreeNode
            Dim QtTreeNode As VeltaLiaTreeNode

            For Each QtTreeNode In Me.Nodes
                If QtTreeNode.DataNode.QTNID.Value = intQtnidMoving Then
                    Return QtTreeNode
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Collects in depth-first pre-order and excludes this node itself. The set filter only
        ''' decides whether a node is added, never whether its subtree is searched. With children A
        ''' (in the set, with child A1 in the set) and B (not in the set, with child B1 in the set),
        ''' the full walk returns A, A1, B1.
        ''' </summary>
        Public Overridable Function GetDescendentNodes(ByVal boolDirectChildrenOnly As Boolean, ByVal intGraphNodeSet As VeltaLiaGraphNodeSetName) As VeltaLiaTreeNodeList
            Dim VeltaLiaTreeNodeChild As VeltaLiaTreeNode
            Dim qtnlDescendents As New VeltaLiaTreeNodeList

            For Each VeltaLiaTreeNodeChild In Nodes
                If VeltaLiaTreeNodeChild.DataNode.IsInGraphNodeSet(intGraphNodeSet) Then
                    qtnlDescendents.Add(VeltaLiaTreeNodeChild)
                End If
                If boolDirectChildrenOnly = False Then
                    qtnlDescendents.AddRange(VeltaLiaTreeNodeChild.GetDescendentNodes(False, intGraphNodeSet))
                End If
            Next

            Return qtnlDescendents
        End Function

        ''' <summary>
        ''' The three ByRef flags accumulate an OR over this node and, when boolRecursive is set,
        ''' over its whole subtree; callers normally pass them in as False. Because OrElse
        ''' short-circuits, a flag that is already True skips fetching that list.
        ''' </summary>
        Public Overridable Sub HasAssociatedItems(ByRef boolHasFiles As Boolean, ByRef boolHasEmails As Boolean, ByRef boolHasTasks As Boolean, ByVal boolRecursive As Boolean)
            Dim VeltaLiaTreeNodeChild As VeltaLiaTreeNode

            ' If we already know we have all the items (i.e. we already found them), then don't go down the line.
            If boolHasFiles = True OrElse DataNode.GetFileList(True, "", "").Count > 0 Then
                boolHasFiles = True
            End If
            If boolHasEmails = True OrElse DataNode.GetEmailList.Count > 0 Then
                boolHasEmails = True
            End If
            If boolHasTasks = True OrElse DataNode.GetTaskList.Count > 0 Then
                boolHasTasks = True
            End If

            ' Once all three flags are True the walk stops here. Every remaining sibling call in
            ' an ancestor's loop also returns after three cheap checks.
            If boolHasFiles = True AndAlso boolHasEmails = True AndAlso boolHasTasks = True Then Exit Sub

            If boolRecursive Then
                ' Otherwise, check children
                For Each VeltaLiaTreeNodeChild In Nodes
                    VeltaLiaTreeNodeChild.HasAssociatedItems(boolHasFiles, boolHasEmails, boolHasTasks, boolRecursive)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Builds a slash-separated name path that ends in a slash, starting from the top node or
        ''' from tnRelativeRoot, whose own name is included. For Site &gt; Bldg &gt; Floor, Floor
        ''' gives Site/Bldg/Floor/, or Bldg/Floor/ with Bldg as the relative root. A relative root
        ''' that is not an ancestor is never reached, so the path runs to the top.
        ''' </summary>
        Public Function GetPathByName(Optional ByVal tnRelativeRoot As VeltaLiaTreeNode = Nothing) As String
            Return GetPathByName(String.Empty, tnRelativeRoot)
        End Function

        ''' <summary>
        ''' Prepends this node's name to the path built so far, then passes the result up to the
        ''' parent.
        ''' </summary>
        Private Function GetPathByName(ByVal strPath As String, ByVal tnRelativeRoot As VeltaLiaTreeNode) As String
            strPath = DataNode.Name.Value & "/" & strPath
            If Parent Is Nothing OrElse Me Is tnRelativeRoot Then Return strPath
            Return Parent.GetPathByName(strPath, tnRelativeRoot)
        End Function

#End Region

#Region "Events"

        Public Overridable Sub DisplayTextChanged(ByVal sender As Object, ByVal e As Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
            Text = mvarDataNode.DisplayText.Value
        End Sub

        ''' <summary>
        ''' Rebuilds this node through the manager, so tmManager must be set before the graph node
        ''' raises RefreshNode.
        ''' </summary>
        Public Overridable Sub DataNode_RefreshNode(ByVal sender As Object, ByVal e As System.EventArgs) Handles mvarDataNode.RefreshNode
            tmManager.ReloadTreeNode(Me, DataNode)
        End Sub

        Public Overridable Sub DataNode_ExpandNode(ByVal sender As Object, ByVal e As System.EventArgs) Handles mvarDataNode.ExpandNode
            Expand()
        End Sub

#End Region

#Region "Right Click Menu Methods"

        ''' <summary>
        ''' Bus nodes cannot be copied; the same rule guards cut, and duplicate also requires a
        ''' parent.
        ''' </summary>
        Public Overridable Function CanCopy() As Boolean
            Return (mvarDataNode.NodeType.Value <> VeltaLiaGraphNodeType.Bus)
        End Function

        Public Overridable Function CanCut() As Boolean
            Return (mvarDataNode.NodeType.Value <> VeltaLiaGraphNodeType.Bus)
        End Function

        Public Overridable Function CanDuplicate() As Boolean
            Return (mvarDataNode.NodeType.Value <> VeltaLiaGraphNodeType.Bus AndAlso Parent IsNot Nothing)
        End Function

        ''' <summary>
        ''' Checks whatever is on the system clipboard right now.
        ''' </summary>
        Public Overridable Function CanPaste() As Boolean
            Return CanPaste(Clipboard.GetDataObject())
        End Function

        ''' <summary>
        ''' Item-type data is always accepted. Tree nodes and stencil masters need a writable
        ''' project and a valid drop target for their stencil master. A node from another studio is
        ''' checked through the stencil master named in its clipboard parameters. A type with no
        ''' Case leaves the Select, and the function returns False, the Boolean default.
        ''' </summary>
        Public Overridable Function CanPaste(ByVal data As System.Windows.Forms.IDataObject) As Boolean
            Select Case VeltaLiaClipboard.GetDataObjectType(data)
                Case VeltaLiaDataObjectType.Unknown
                    Return False
                Case VeltaLiaDataObjectType.Links, VeltaLiaDataObjectType.Devices, VeltaLiaDataObjectType.MiscText, VeltaLiaDataObjectType.NetworkDevices, VeltaLiaDataObjectType.NetworkStandalones, VeltaLiaDataObjectType.Points
                    Return True
                Case VeltaLiaDataObjectType.TreeNode, VeltaLiaDataObjectType.StencilMaster

                    If DataNode.ParentProject.IsReadOnly() Then Return False
                    Dim stencilMaster As VeltaLiaStencilMaster = Nothing

                    ' The data object only classifies the content; the node or stencil master
                    ' itself comes from VeltaLiaClipboard.CurrentObject, and the CType throws if
                    ' that object is of another type.
                    If VeltaLiaClipboard.GetDataObjectType(data) = VeltaLiaDataObjectType.TreeNode Then
                        Dim treeNode As VeltaLiaTreeNode = CType(VeltaLiaClipboard.CurrentObject, VeltaLiaTreeNode)
                        If treeNode Is Nothing Then
                            Return False
                        End If
                        stencilMaster = treeNode.DataNode.StencilMaster
                    Else
                        stencilMaster = CType(VeltaLiaClipboard.CurrentObject, VeltaLiaStencilMaster)
                    End If
                    Return DataNode.IsValidDropTarget(stencilMaster, True)

                Case VeltaLiaDataObjectType.TreeNodeFromOtherStudio

                    Dim clipboardParameters As New VeltaLiaClipboardParameters(data)
                    ' Looks the master up by the name GetClipboardParams stored under
                    ' stencilmaster, using an empty name when the key is absent.
                    Dim stencilMasterOtherStudio As VeltaLiaStencilMaster = VeltaLiaStencilMasterList.GetStencilMasterList.StencilMasterDictionary(clipboardParameters.Params.GetParameterString("stencilmaster", ""))
                    If stencilMasterOtherStudio Is Nothing Then
                        Return False
                    End If
                    Return DataNode.IsValidDropTarget(stencilMasterOtherStudio, True)

            End Select
        End Function

        ''' <summary>
        ''' Top-level nodes and Bus nodes cannot be deleted.
        ''' </summary>
        Public Overridable Function CanDelete() As Boolean
            Return Not (Parent Is Nothing OrElse DataNode.NodeType.Value = VeltaLiaGraphNodeType.Bus)
        End Function

        ''' <summary>
        ''' Cut and copy differ only in the action recorded; the actual move or copy happens at
        ''' paste time, where PasteTreeNode reads VeltaLiaClipboard.Action.
        ''' </summary>
        Public Overridable Sub PerformCut()
            SetClipboardObject(VeltaLiaClipboardAction.Cut)
        End Sub

        Public Overridable Sub PerformCopy()
            SetClipboardObject(VeltaLiaClipboardAction.Copy)
        End Sub

        Private Sub SetClipboardObject(ByVal intAction As VeltaLiaClipboardAction)
            VeltaLiaClipboard.SetClipboardParams(Me, GetClipboardParams, intAction)
        End Sub

        ''' <summary>
        ''' The stencilmaster entry is what CanPaste reads back for TreeNodeFromOtherStudio data.
        ''' </summary>
        Public Function GetClipboardParams() As VeltaLiaClipboardParameters
            Dim cpParams As VeltaLiaClipboardParameters = VeltaLiaClipboardParameters.CreateParamsForObject(Me, DataNode.ParentProject)
            cpParams.Params.Add("stencilmaster", DataNode.StencilMaster.StencilMasterName)
            Return cpParams
        End Function

        ''' <summary>
        ''' strError is cleared first, so callers can test it for empty after any branch. Data types
        ''' without a Case do nothing and leave it empty.
        ''' </summary>
        Public Overridable Sub PerformPaste(ByVal dataObj As System.Windows.Forms.IDataObject, ByRef strError As String, Optional ByVal boolShowConfirmCopy As Boolean = True)
            'default
            strError = String.Empty
            Select Case VeltaLiaClipboard.GetDataObjectType(dataObj)
                Case VeltaLiaDataObjectType.Links, VeltaLiaDataObjectType.Devices, VeltaLiaDataObjectType.MiscText, VeltaLiaDataObjectType.NetworkDevices, VeltaLiaDataObjectType.NetworkStandalones, VeltaLiaDataObjectType.Points
                    ' A wait cursor covers the item import, which uses the clipboard action as
                    ' well as the data.
                    Cursor.Current = Cursors.WaitCursor
                    strError = DataNode.AddItemsFromClipboardDataObject(dataObj, VeltaLiaClipboard.Action)
                    Cursor.Current = Cursors.Default
                    System.Windows.Forms.Application.DoEvents() '   Done to display the treeview as "selected"
                    If strError <> String.Empty Then Exit Sub
                Case VeltaLiaDataObjectType.TreeNode
                    strError = PasteTreeNode(boolShowConfirmCopy)
                Case VeltaLiaDataObjectType.TreeNodeFromOtherStudio
                    strError = PasteTreeNodeFromOtherStudio(boolShowConfirmCopy)
            End Select

        End Sub

        ''' <summary>
        ''' Moves or copies the clipboard's tree node under this node, returning an empty string on
        ''' success or a user message otherwise. Both actions first reject a missing source and a
        ''' destination inside the source. When the stencils differ, every source descendant must be
        ''' a valid drop target here. Copy deep-copies through the graph with a progress form and
        ''' renames the copy to avoid sibling clashes; cut converts if needed, detaches the node
        ''' from its old parent and reattaches it here.
        ''' </summary>
        Public Function PasteTreeNode(ByVal boolShowConfirmCopy As Boolean, Optional ByVal intMovePosition As VeltaLiaNodeMovePosition = VeltaLiaNodeMovePosition.None, Optional ByVal qtnMoveRelativeTo As VeltaLiaGraphNode = Nothing) As String

            Dim strError As String = String.Empty
            Dim tnSource As VeltaLiaTreeNode = CType(VeltaLiaClipboard.CurrentObject, VeltaLiaTreeNode)
            ' tnSource.IsDescendent(Me) is True when Me is the source or any node beneath it, so
            ' pasting a folder into itself or its own subtree is refused.
            If tnSource Is Nothing Then
                Return "Cannot perform action.  The item cannot be found."
            ElseIf tnSource.IsDescendent(Me) Then
                Return "Cannot perform action.  The destination item is a child of the source."

            Else
                ' Computed once, it decides both the descendant check below and whether a cut must
                ' convert the node.
                Dim boolNeedsConverting As Boolean = DataNode.StencilNeedsConverting(tnSource.DataNode.StencilMaster)

                ' Logic to check each child to make sure it's OK:
                If boolNeedsConverting Then
                    Dim dnChild As VeltaLiaGraphNode
                    For Each dnChild In tnSource.DataNode.GetDescendentChildren(False)
                        ' Each descendant is tested against this destination rather than against
                        ' its own parent, and the first failure aborts before anything changes.
                        If DataNode.IsValidDropTarget(dnChild.StencilMaster, True) = False Then
                            Return "Cannot perform action.  The folder contains items which are not allowed in the destination item."
                        End If
                    Next
                End If

                If VeltaLiaClipboard.Action = VeltaLiaClipboardAction.Copy Then

                    Dim fProgress As New VeltaLiaProgressForm
                    fProgress.Initialize(True)
                    fProgress.Text = "Copying Item..."
                    fProgress.MainMessage = tnSource.DataNode.Name.Value
                    ' The progress range is the source's file count plus its email count, and
                    ' CopyNode advances it through fProgress.
                    Dim intTotalChildCount As Integer = tnSource.DataNode.GetFileCountTotal(True)
                    intTotalChildCount += tnSource.DataNode.GetEmailCountTotal(True)
                    fProgress.ResetMainProgress(intTotalChildCount)
                    fProgress.ShowOnTop()

                    Dim dnCopiedNode As VeltaLiaGraphNode = TreeManager.CurrentGraph.CopyNode(DataNode, tnSource.DataNode, True, strError, fProgress)

                    ' Closed before the error test so a failed copy does not leave the form open.
                    fProgress.Close()
                    If strError <> String.Empty Then
                        Return strError
                    End If

                    ' Named against this node's current children before the copy is added, so it
                    ' does not clash with the source or earlier copies.
                    dnCopiedNode.Name.Value = GetUniqueNodeName(dnCopiedNode.Name.Value)

                    DataNode.AddChildNode(dnCopiedNode, intMovePosition, qtnMoveRelativeTo)
                ElseIf VeltaLiaClipboard.Action = VeltaLiaClipboardAction.Cut Then
                    'move them, remove the source
                    Dim dnParent As VeltaLiaTreeNode = tnSource.Parent
                    ' A top-level source has no parent to detach it from, so it cannot be cut.
                    If dnParent Is Nothing Then
                        Return "Cannot perform action.  The item cannot be moved."
                    End If
                    Dim dnNewNode As VeltaLiaGraphNode = Nothing
                    ' Conversion runs before the source is detached, so a failed conversion
                    ' returns with the tree unchanged. A Nothing result with no message becomes a
                    ' generic error.
                    If boolNeedsConverting Then
                        ' New stencil.  We have to convert this.
                        dnNewNode = TreeManager.CurrentGraph.ConvertNode(DataNode, tnSource.DataNode, strError)
                        If dnNewNode Is Nothing AndAlso strError = String.Empty Then
                            strError = "Cannot perform action.  The item could not be converted."
                        End If
                        If strError <> String.Empty Then
                            Return strError
                        End If
                    End If
                    ' Without conversion the same graph node object is re-parented; with
                    ' conversion, the converted node is added in its place.
                    dnParent.DataNode.RemoveChildNode(tnSource.DataNode)
                    If boolNeedsConverting Then
                        DataNode.AddChildNode(dnNewNode, intMovePosition, qtnMoveRelativeTo)
                    Else
                        DataNode.AddChildNode(tnSource.DataNode, intMovePosition, qtnMoveRelativeTo)
                    End If
                    ' The old parent is refreshed to drop the moved node, and the clipboard is
                    ' cleared so a cut is pasted only once; a copy stays on the clipboard for
                    ' further pastes.
                    dnParent.DataNode.Refresh()
                    VeltaLiaClipboard.Clear()
                End If
                ' Both actions end by refreshing and expanding the destination. strError is always
                ' empty by this point, because every error path returned earlier.
                DataNode.Refresh()
                DataNode.Expand(False)
                Return strError
            End If
        End Function
        ''' <summary>
        ''' Builds parameters from the system clipboard at call time rather than from a passed data
        ''' object, and has the graph copy the node in under this node while an hourglass shows on
        ''' the studio form. A Nothing result returns the graph's message; on success this node is
        ''' refreshed and expanded.
        ''' </summary>
        Public Function PasteTreeNodeFromOtherStudio(ByVal boolShowConfirmCopy As Boolean, Optional ByVal intMovePosition As VeltaLiaNodeMovePosition = VeltaLiaNodeMovePosition.None, Optional ByVal qtnMoveRelativeTo As VeltaLiaGraphNode = Nothing) As String
            Dim strError As String = String.Empty
            Dim cpParams As New VeltaLiaClipboardParameters(Clipboard.GetDataObject)

            SwForm.HourglassOn(VeltaLiaGlobals.Current.StudioForm)
            Dim dnNew As VeltaLiaGraphNode = TreeManager.CurrentGraph.CopyNodeFromOtherStudio(cpParams, DataNode, strError)
            SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)

            If dnNew Is Nothing Then
                Return strError
            End If

            DataNode.Refresh()
            Expand()
            Return strError
        End Function

        ''' <summary>
        ''' Returns strName unchanged unless a child has exactly that name. Otherwise it returns
        ''' strName (Copy n), with n the lowest number not already taken in the sorted run. With
        ''' children Pump, Pump (Copy 1) and Pump (Copy 3) it returns Pump (Copy 2); with only Pump
        ''' it returns Pump (Copy 1). Only this node's direct children are considered, and the match
        ''' is case-sensitive.
        ''' </summary>
        Private Function GetUniqueNodeName(ByVal strName As String) As String
            'Get the copies, if any
            Dim strNewName As String = strName
            Dim listOfCopiedNodes As New List(Of VeltaLiaTreeNode)
            Dim boolExactFound As Boolean = False

            For Each tnNode As VeltaLiaTreeNode In nodes
                If tnNode.DataNode.Name.Value.StartsWith(strName & " (Copy ") OrElse tnNode.DataNode.Name.Value = strName Then
                    listOfCopiedNodes.Add(tnNode)
                    If tnNode.DataNode.Name.Value = strName Then
                        boolExactFound = True
                    End If
                End If
            Next

            'sort the list
            If boolExactFound = True Then
                ' CopyCompare puts the exact name first and the copies in numeric order, so the
                ' loop compares index 1 onward against Copy 1, Copy 2 and so on, stopping at the
                ' first gap.
                listOfCopiedNodes.Sort(AddressOf CopyCompare)
                Dim counter As Integer = 1
                For sub1 As Integer = 1 To listOfCopiedNodes.Count - 1
                    Dim tempName As String = strName & " (Copy " & CStr(counter) & ")"
                    If listOfCopiedNodes(sub1).DataNode.Name.Value <> tempName Then
                        strNewName = tempName
                        Exit For
                    End If
                    counter += 1
                Next
                ' counter holds the first free number whether the loop stopped at a gap or ran
                ' out, so this line gives the final name in both cases.
                strNewName = strName & " (Copy " & CStr(counter) & ")"
            End If
            Return strNewName
        End Function

        ''' <summary>
        ''' Orders first by the position just past the last (Copy, then by the number parsed between
        ''' there and the last closing parenthesis. A name without (Copy gets position 4 from -1 +
        ''' 5, which is less than for any copy of the same base name, so it sorts first. For Pump
        ''' (Copy 10) the slice is " 10", which parses as 10, so it follows Pump (Copy 9)
        ''' numerically; a slice that cannot be parsed counts as 0.
        ''' </summary>
        Private Function CopyCompare(ByVal tnX As VeltaLiaTreeNode, ByVal tnY As VeltaLiaTreeNode) As Integer
            Dim strX As String = tnX.DataNode.Name.Value
            Dim strY As String = tnY.DataNode.Name.Value

            If strX = strY Then Return 0

            Dim copStrtX As Integer = strX.LastIndexOf("(Copy") + 5
            Dim copStrtY As Integer = strY.LastIndexOf("(Copy") + 5

            If copStrtX < copStrtY Then Return -1
            If copStrtX > copStrtY Then Return 1

            Dim copEndX As Integer = strX.LastIndexOf(")")
            Dim copEndY As Integer = strY.LastIndexOf(")")

            Dim counterX As Integer = 0
            Dim counterY As Integer = 0

            Integer.TryParse(strX.Substring(copStrtX, copEndX - copStrtX), counterX)
            Integer.TryParse(strY.Substring(copStrtY, copEndY - copStrtY), counterY)

            If counterX < counterY Then Return -1
            If counterX > counterY Then Return 1

            Return 0
        End Function

#End Region

    End Class

    Public Class VeltaLiaTreeNodeList
        Inherits List(Of VeltaLiaTreeNode)

        ''' <summary>
        ''' Keeps list order. Going through CObj lets the conversion compile for any TDest, and a
        ''' data node that is not a TDest throws InvalidCastException at run time.
        ''' </summary>
        Public Function ConvertToListOf(Of TDest As VeltaLiaNode)() As List(Of TDest)
            Dim veltaLiaChildList As New List(Of TDest)
            For Each veltaLiaTreeNodeChild As VeltaLiaTreeNode In Me
                veltaLiaChildList.Add(CType(CObj(veltaLiaTreeNodeChild.DataNode), TDest))
            Next
            Return veltaLiaChildList
        End Function

        ''' <summary>
        ''' Returns the data nodes in the same order as the tree nodes.
        ''' </summary>
        Public Function GetDataNodeList() As VeltaLiaGraphNodeList
            Dim veltaLiaChildList As New VeltaLiaGraphNodeList
            For Each veltaLiaTreeNodeChild As VeltaLiaTreeNode In Me
                veltaLiaChildList.Add(veltaLiaTreeNodeChild.DataNode)
            Next
            Return veltaLiaChildList
        End Function
    End Class

End Namespace
