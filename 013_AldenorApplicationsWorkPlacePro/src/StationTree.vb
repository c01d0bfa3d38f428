' Keeps a WinForms TreeView of StationNode items and fills it from either a station XML document
' or a category (Wpu) XML element, then adds a fixed set of notification table nodes under
' station/services/notifications. Synchronisation compares a new station XML with the current
' tree: every non-"wpu." node is first marked None, matched nodes become Full, new branches are
' inserted and marked Added, and nodes still None at the end are collected into SyncNodesNotFound.
' BeginUpdate and EndUpdate keep a nesting counter, so nested bulk operations suspend and resume
' painting only at the outermost level. Check-box changes feed each node's collection-selection
' state and mark the owning form dirty. Most lookups assume Nodes(0) is the station node.
Imports System.Xml
Imports Aldenor.Xml
Imports Aldenor.Drawing

Public Class StationTree

    ''' <summary>
    ''' Values are image indexes and must follow the order of the Add calls in LoadImageList. An
    ''' implicit value follows the member just before it, so each alias keeps the next colour in
    ''' step: AnalogLog = 4 makes LogGreen 5, BooleanLog = 5 makes LogBlue 6, and MultistateLog = 6
    ''' makes LogPurple 7.
    ''' </summary>
    Public Enum Images
        Unknown
        Container
        Station
        Log
        LogOrange
        AnalogLog = LogOrange
        LogGreen
        BooleanLog = LogGreen
        LogBlue
        IntegerLog = LogBlue
        MultistateLog = LogBlue
        LogPurple
        LogGray
        StringLog = LogGray
    End Enum

    ''' <summary>
    ''' Declared WithEvents so that tv_AfterCheck receives the control's AfterCheck events.
    ''' </summary>
    Private WithEvents mvarTreeView As TreeView
    Private mvarForm As IStationTreeForm
    ''' <summary>
    ''' Depth of nested BeginUpdate calls; 0 means painting is not suspended.
    ''' </summary>
    Private mvarUpdateNestLevel As Integer
    ''' <summary>
    ''' Both fonts are created in the constructor from the tree's original font and released in
    ''' Dispose.
    ''' </summary>
    Private mvarFontBold As Font
    Private mvarFontUnbold As Font
    ''' <summary>
    ''' These hold the nodes reported by the last synchronisation; IsSynching reads their counts.
    ''' </summary>
    Private mvarSyncNodesNotFound As Collection
    Private mvarSyncNodesAdded As Collection

    Property TreeView() As TreeView
        Get
            Return mvarTreeView
        End Get
        Set(ByVal vTree As TreeView)
            mvarTreeView = vTree
        End Set
    End Property

    ''' <summary>
    ''' Stores this wrapper in tv.Tag so that code holding only the TreeView can reach it. Both
    ''' fonts are built from the control's font before the control is switched to bold.
    ''' </summary>
    Public Sub New(ByVal tv As TreeView)
        TreeView = tv
        tv.Tag = Me
        mvarFontUnbold = New Font(tv.Font, FontStyle.Regular)
        mvarFontBold = New Font(tv.Font, FontStyle.Bold)
        ' Nodes without their own NodeFont draw bold from here on; UpdateTreeNodeAfterLoad gives
        ' loaded nodes the unbold font.
        tv.Font = mvarFontBold
    End Sub

    ''' <summary>
    ''' Only the two fonts are disposed, not the TreeView. FontBold and FontUnbold return disposed
    ''' objects after this.
    ''' </summary>
    Public Sub Dispose()

        mvarFontBold.Dispose()

        mvarFontUnbold.Dispose()
    End Sub

    Property Form() As IStationTreeForm
        Get
            Return mvarForm
        End Get
        Set(ByVal vForm As IStationTreeForm)
            mvarForm = vForm
        End Set
    End Property

    ReadOnly Property FontBold() As Font
        Get
            Return mvarFontBold
        End Get
    End Property

    ReadOnly Property FontUnbold() As Font
        Get
            Return mvarFontUnbold
        End Get
    End Property

    ''' <summary>
    ''' Must run before nodes are shown with images. LoadImageList adds to tv.ImageList and does not
    ''' create it, so an ImageList must already be assigned. HideSelection = False keeps the
    ''' selected node highlighted when the tree loses focus.
    ''' </summary>
    Public Sub ConfigureTree()

        TreeView.HideSelection = False

        LoadImageList()
    End Sub

#Region " Load tree from station.xml "

    ''' <summary>
    ''' Walks only the first root node and its subtree.
    ''' </summary>
    Public Sub UpdateTreeAfterLoad()
        UpdateTreeNodeAfterLoad(TreeView.Nodes(0), True)
    End Sub

    ''' <summary>
    ''' A node counts as selected for collection when it is checked or its parent is already
    ''' selected. Parents are handled before their children, so selection spreads down: a checked
    ''' container makes every descendant selected, even unchecked ones. This passes False as the
    ''' second argument, where the check handler passes True.
    ''' </summary>
    Private Sub UpdateTreeNodeAfterLoad(ByVal snode As StationNode, ByVal boolRecurseDown As Boolean)
        Dim snodeParent As StationNode
        Dim snodeChild As StationNode

        snodeParent = snode.ParentStationNode
        snode.NodeFont = FontUnbold

        'set values that default to false when loading from station.xml
        snode.SetSelectedForCollection(snode.Checked OrElse (snodeParent IsNot Nothing AndAlso snodeParent.IsSelectedForCollection), False)

        If boolRecurseDown Then
            For Each snodeChild In snode.Nodes
                UpdateTreeNodeAfterLoad(snodeChild, boolRecurseDown)
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Only the step from 0 to 1 calls TreeView.BeginUpdate. The new depth is returned, so two
    ''' nested calls return 1 and then 2.
    ''' </summary>
    Public Function BeginUpdate() As Integer

        If mvarUpdateNestLevel = 0 Then
            TreeView.BeginUpdate()
        End If
        mvarUpdateNestLevel = mvarUpdateNestLevel + 1
        Return mvarUpdateNestLevel
    End Function

    ''' <summary>
    ''' Decrements first and resumes painting at depth 0. Forcing resumes painting early but still
    ''' lowers the counter by only one, so the outermost EndUpdate calls TreeView.EndUpdate again.
    ''' </summary>
    Public Function EndUpdate(Optional ByVal boolForceEndUpdate As Boolean = False) As Integer

        mvarUpdateNestLevel = mvarUpdateNestLevel - 1
        If (mvarUpdateNestLevel = 0) OrElse boolForceEndUpdate Then
            TreeView.EndUpdate()
        End If
        Return mvarUpdateNestLevel
    End Function

    Private Sub tv_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles mvarTreeView.AfterCheck

        ' Implicit conversion; every node in this tree is expected to be a StationNode.
        Dim snode As StationNode = e.Node
        ' Mono unchecks every node when CheckBoxes is turned off; that is no user's choice.
        If Not TreeView.CheckBoxes Then Exit Sub

        'Save status in IsCheckedSave.  (Only matters when IsSelectedForCollection=True)
        snode.IsCheckedSave = snode.Checked

        ' Uses the same parent rule as UpdateTreeNodeAfterLoad, but applies it only to the node
        ' whose check changed.
        snode.SetSelectedForCollection(snode.Checked OrElse (snode.Parent IsNot Nothing AndAlso DirectCast(snode.Parent, StationNode).IsSelectedForCollection), True)

        ' A form is optional; without one, check changes are not reported as unsaved edits.
        If Form IsNot Nothing Then
            Form.IsDirty = True
        End If

    End Sub

    ''' <summary>
    ''' Each Add appends at the next index, so this order fixes the numbers in the Images enum
    ''' (Unknown = 0 through LogGray = 8). All nine loads write their error text into the same
    ''' strError.
    ''' </summary>
    Private Sub LoadImageList()
        Dim strError As String
        Dim tv As TreeView = TreeView

        tv.ImageList.Images.Add(SwImage.LoadImageFromAssembly("Unknown.bmp", strError))
        tv.ImageList.Images.Add(SwImage.LoadImageFromAssembly("Container.bmp", strError))
        tv.ImageList.Images.Add(SwImage.LoadImageFromAssembly("Station.bmp", strError))
        tv.ImageList.Images.Add(SwImage.LoadImageFromAssembly("Log.bmp", strError))
        tv.ImageList.Images.Add(SwImage.LoadImageFromAssembly("LogOrange.bmp", strError))
        tv.ImageList.Images.Add(SwImage.LoadImageFromAssembly("LogGreen.bmp", strError))
        tv.ImageList.Images.Add(SwImage.LoadImageFromAssembly("LogBlue.bmp", strError))
        tv.ImageList.Images.Add(SwImage.LoadImageFromAssembly("LogPurple.bmp", strError))
        tv.ImageList.Images.Add(SwImage.LoadImageFromAssembly("LogGray.bmp", strError))
    End Sub

#Region " Load tree from station.XML "

    ''' <summary>
    ''' Returns the load error text when the file can't be read or parsed; otherwise the tree is
    ''' rebuilt by the overload taking an XmlDocument.
    ''' </summary>
    Public Function LoadTreeFromNiagaraXml(ByVal strXmlFileName As String) As String

        Dim oDoc As XmlDocument
        Dim oErr As Exception

        oDoc = New XmlDocument
        Try
            oDoc.Load(strXmlFileName)
        Catch oErr
            ' The message looks like: Unable to load 'file.xml': <parser message>.
            Return "Unable to load '" & strXmlFileName & "': " & oErr.Message
        End Try

        LoadTreeFromNiagaraXml(oDoc)
    End Function

    ''' <summary>
    ''' The document element itself is skipped and its first child element becomes the single root
    ''' node. When there is no such child, the method exits before clearing, so the old tree stays.
    ''' </summary>
    Private Sub LoadTreeFromNiagaraXml(ByVal xmlDoc As XmlDocument)
        'clear the tree and repopulate it with logs based on the station xml

        Dim xmlParent As XmlElement, xmlChild As XmlElement
        Dim snodeParent As StationNode

        xmlParent = SwXml.GetFirstChildElement(xmlDoc.DocumentElement)
        'document root is <NiagaraStation>.  It must contain a child element (type unknown).

        If xmlParent Is Nothing Then
            Exit Sub
        End If

        BeginUpdate()
        TreeView.Nodes.Clear()

        ' The station node is added even if none of its descendants is a log.
        snodeParent = New StationNode(xmlParent, XmlFileType.Niagara)
        TreeView.Nodes.Add(snodeParent)

        For Each xmlChild In SwXml.GetChildElements(xmlParent)
            LoadTreeFromNiagaraXml(snodeParent, xmlChild, StationNodeTypes.Logs)
        Next

        ' Must follow population, because it looks up "services" under the freshly added Nodes(0).
        AddNotificationTables()
        EndUpdate()
    End Sub

    ''' <summary>
    ''' The StationNode is built before anyone knows whether it will be kept. A container joins its
    ''' parent only after its subtree has yielded a log, so empty branches vanish. Example:
    ''' container A holds container B, which holds log L. L is added to B, B returns True and is
    ''' added to A, and A returns True and is added to the parent.
    ''' </summary>
    Private Function LoadTreeFromNiagaraXml(ByVal snodeParent As StationNode, ByVal xmlChild As XmlElement, ByVal flagsIncludeTypes As StationNodeTypes) As Boolean
        'recursively parse the XmlElement node tree, and add any containers containing (or containing children containing) nodes matching the requested type.  Return true for success, false if argument's type not requested.
        Dim boolSuccess As Boolean = False
        Dim snodeChild As StationNode = New StationNode(xmlChild, XmlFileType.Niagara)
        Dim xmlGrandChild As XmlElement

        'Is this node of a requested type?
        '(Right now we're only requesting logs)
        If (flagsIncludeTypes And StationNodeTypes.Logs) > 0 AndAlso snodeChild.IsLog Then
            snodeParent.Nodes.Add(snodeChild)
            boolSuccess = True

        ElseIf ((flagsIncludeTypes And StationNodeTypes.Logs) > 0) OrElse snodeChild.IsContainer Then

            'we lump all other content types into containers

            'If any of this node's children are matches, add this node to the parent.
            For Each xmlGrandChild In SwXml.GetChildElements(xmlChild)
                ' Uses Or rather than OrElse so that every grandchild is still loaded after the
                ' first match.
                boolSuccess = boolSuccess Or LoadTreeFromNiagaraXml(snodeChild, xmlGrandChild, flagsIncludeTypes)
            Next

            If boolSuccess Then
                snodeParent.Nodes.Add(snodeChild)
            End If

            boolSuccess = boolSuccess
        Else
            'This element is not a container or log; return false.
        End If

        Return boolSuccess
    End Function

#End Region

#Region " Load tree from category xml "

    ''' <summary>
    ''' Unlike the station loader, this one does no filtering and does not call
    ''' AddNotificationTables. Returns String.Empty after a load. When the element has no child
    ''' element, the tree is left unchanged and Exit Function returns Nothing.
    ''' </summary>
    Public Function LoadTreeFromWpuXml(ByVal xmlRootNode As XmlElement) As String
        'clear the tree and repopulate it with logs based on the category xml
        'return error message if load fails

        Dim xmlParent As XmlElement, xmlChild As XmlElement
        Dim snodeParent As StationNode

        'xmlRootNode is either the document root for wpu.xml, or an element from cat. xml saved by WorkPlacePro.exe
        'xmlParent is the station node
        xmlParent = SwXml.GetFirstChildElement(xmlRootNode)
        If xmlParent Is Nothing Then
            Exit Function
        End If

        BeginUpdate()
        TreeView.Nodes.Clear()

        ' The first child element of the root becomes the station node; each of its child elements
        ' is loaded recursively below it.
        snodeParent = New StationNode(xmlParent, XmlFileType.Wpu)
        TreeView.Nodes.Add(snodeParent)

        For Each xmlChild In SwXml.GetChildElements(xmlParent)
            LoadTreeFromWpuXml(snodeParent, xmlChild)
        Next
        EndUpdate()

        Return String.Empty
    End Function

    ''' <summary>
    ''' Every element is added before its type is checked, so logs and any other leaf elements
    ''' appear. Only containers are descended into.
    ''' </summary>
    Public Sub LoadTreeFromWpuXml(ByVal snodeParent As StationNode, ByVal xmlChild As XmlElement)

        Dim snodeChild As StationNode
        Dim xmlGrandChild As XmlElement

        snodeChild = New StationNode(xmlChild, XmlFileType.Wpu)
        snodeParent.Nodes.Add(snodeChild)

        If snodeChild.IsContainer Then
            For Each xmlGrandChild In SwXml.GetChildElements(xmlChild)
                LoadTreeFromWpuXml(snodeChild, xmlGrandChild)
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Creates services/notifications with five table nodes. Each node gets a local table name and
    ''' an archive name of the form SCHEMA.TABLE; the two alert tables get no
    ''' NotificationXmlElementName. Nothing is added if the station has no "services" child. Every
    ''' class here starts with "wpu.", so SetMatchType skips these nodes and their subtrees.
    ''' </summary>
    Private Function AddNotificationTables() As String
        Dim snodeServices As StationNode

        Dim snodeNotifications As StationNode, snodeUnackedAlarms As StationNode, snodeAlarmHistory As StationNode
        Dim snodeUnackedAlerts As StationNode, snodeAlertHistory As StationNode
        Dim snodeDevicesDown As StationNode
        Dim snodeParent As StationNode

        snodeParent = TreeView.Nodes(0)
        If snodeParent Is Nothing Then
            Return String.Empty
        End If

        snodeServices = snodeParent.FindChildByNodeName("services")
        If snodeServices Is Nothing Then
            Return String.Empty
        End If

        ' UpdateNodeText is called on each node only after its name and table fields are set.
        snodeNotifications = New StationNode()
        snodeNotifications.NodeName = "notifications"
        snodeNotifications.NodeClass = "wpu.container"
        snodeNotifications.UpdateNodeText()
        snodeServices.Nodes.Add(snodeNotifications)

        snodeUnackedAlarms = New StationNode()
        snodeUnackedAlarms.NodeName = "UnackedAlarms"
        snodeUnackedAlarms.NodeClass = "wpu.eventHistoryTable"
        snodeUnackedAlarms.TableNameLocalOverride = "UnackedAlarms"
        snodeUnackedAlarms.NotificationXmlElementName = "unackedEventTable"
        ' UpdateNotificationTables later rewrites this archive name for this node and three
        ' others, but not for DevicesDown.
        snodeUnackedAlarms.TableNameArchiveOverride = "EVENT.UNACKEDALARMS"      '  oracle schema name.tablename
        snodeUnackedAlarms.UpdateNodeText()
        snodeNotifications.Nodes.Add(snodeUnackedAlarms)

        snodeAlarmHistory = New StationNode()
        snodeAlarmHistory.NodeName = "EventHistory"
        snodeAlarmHistory.NodeClass = "wpu.eventHistoryTable"
        snodeAlarmHistory.TableNameLocalOverride = "EventHistory"
        snodeAlarmHistory.NotificationXmlElementName = "eventHistoryTable"
        snodeAlarmHistory.TableNameArchiveOverride = "EVENT.EVENTHISTORY"      '  oracle schema name.tablename
        snodeAlarmHistory.UpdateNodeText()
        snodeNotifications.Nodes.Add(snodeAlarmHistory)

        snodeUnackedAlerts = New StationNode()
        snodeUnackedAlerts.NodeName = "UnackedAlerts"
        snodeUnackedAlerts.NodeClass = "wpu.alertHistoryTable"
        snodeUnackedAlerts.TableNameLocalOverride = "UnackedAlerts"
        snodeUnackedAlerts.TableNameArchiveOverride = "ALERT.UNACKEDALERTS"      '  oracle schema name.tablename
        snodeUnackedAlerts.UpdateNodeText()
        snodeNotifications.Nodes.Add(snodeUnackedAlerts)

        snodeAlertHistory = New StationNode()
        snodeAlertHistory.NodeName = "AlertHistory"
        snodeAlertHistory.NodeClass = "wpu.alertHistoryTable"
        snodeAlertHistory.TableNameLocalOverride = "AlertHistory"
        snodeAlertHistory.TableNameArchiveOverride = "ALERT.ALERTHISTORY"      '  oracle schema name.tablename
        snodeAlertHistory.UpdateNodeText()
        snodeNotifications.Nodes.Add(snodeAlertHistory)

        ' DevicesDown is not listed in UpdateNotificationTables, so its archive name stays
        ' "APP.DEVICESDOWN".
        snodeDevicesDown = New StationNode()
        snodeDevicesDown.NodeName = "DevicesDown"
        snodeDevicesDown.NodeClass = "wpu.devicesDownTable"
        snodeDevicesDown.TableNameLocalOverride = "DevicesDown"
        snodeDevicesDown.TableNameArchiveOverride = "APP.DEVICESDOWN"      '  oracle schema name.tablename
        snodeDevicesDown.UpdateNodeText()
        snodeNotifications.Nodes.Add(snodeDevicesDown)
    End Function

    ''' <summary>
    ''' Rewrites archive table names for the four named notification nodes. Without SQL, each node
    ''' gets the fixed name at the same index. With SQL, the name is the database name, a dot and
    ''' the node name, e.g. "Archive" and UnackedAlarms give "Archive.UnackedAlarms". Returns
    ''' quietly if any container on the path is missing.
    ''' </summary>
    Public Function UpdateNotificationTables(ByVal boolUseSql As Boolean, ByVal strArchiveDatabaseName As String) As String

        Dim snodeParent As StationNode, snodeServices As StationNode, snodeNotifications As StationNode
        Dim strNotificationNames() As String, strTableNames() As String
        Dim idx As Integer
        Dim snodeTable As StationNode

        snodeParent = TreeView.Nodes(0)
        If snodeParent Is Nothing Then
            Return String.Empty
        End If

        snodeServices = snodeParent.FindChildByNodeName("services")
        If snodeServices Is Nothing Then
            Return String.Empty
        End If

        snodeNotifications = snodeServices.FindChildByNodeName("notifications")
        If snodeNotifications Is Nothing Then
            Return String.Empty
        End If

        ' Parallel arrays: the name at index i selects the table name at index i, so both must
        ' keep the same length and order.
        strNotificationNames = New String() {"UnackedAlarms", "EventHistory", "UnackedAlerts", "AlertHistory"}
        strTableNames = New String() {"EVENT.UNACKEDALARMS", "EVENT.EVENTHISTORY", "ALERT.UNACKEDALERTS", "ALERT.ALERTHISTORY"}

        For Each snodeTable In snodeNotifications.Nodes
            ' Array.IndexOf uses exact, case-sensitive string equality; a node such as DevicesDown
            ' gives -1 and is left unchanged.
            idx = Array.IndexOf(strNotificationNames, snodeTable.NodeName)
            If idx >= 0 Then
                If Not boolUseSql Then
                    snodeTable.TableNameArchiveOverride = strTableNames(idx)
                Else
                    snodeTable.TableNameArchiveOverride = strArchiveDatabaseName & "." & snodeTable.NodeName
                End If
            End If
        Next
    End Function

#Region " Synch tree with station.xml "

    ''' <summary>
    ''' Same file-load error format as LoadTreeFromNiagaraXml; a parsed document is passed on.
    ''' </summary>
    Public Function SynchToNiagaraXml(ByVal strXmlFileName As String, ByVal boolReimportDescriptions As Boolean) As String

        Dim oDoc As XmlDocument
        Dim oErr As Exception

        oDoc = New XmlDocument
        Try
            oDoc.Load(strXmlFileName)
        Catch oErr
            Return "Unable to load '" & strXmlFileName & "': " & oErr.Message
        End Try

        Return SynchToNiagaraXml(oDoc, boolReimportDescriptions)
    End Function

    ''' <summary>
    ''' SyncNodesAdded is created before the walk so that nodes marked Added can be recorded in it.
    ''' When the document element has no child element, the method returns before BeginUpdate, so no
    ''' EndUpdate is left unpaired.
    ''' </summary>
    Public Function SynchToNiagaraXml(ByVal xmlDoc As XmlDocument, ByVal boolReimportDescriptions As Boolean) As String
        'load tree from niagara xml.
        'Compare the new list with any existing nodes;
        '1)  add any missing nodes;
        '2)  set flag on missing nodes and the clear loglist table's 'exists' flags (to indicate that those which don't get flagged must be tag deleted.
        'return error message if load fails

        Dim xmlFirstChild As XmlElement
        Dim snodeStation As StationNode
        Dim strStationName As String, strErr As String

        'The parent node contains the station xml's root element.
        'Find it (just below the root);  then compare all of the parent's children.
        SyncNodesAdded = New Collection
        ' SyncNodesNotFound stays Nothing during the walk and is filled only after every match has
        ' been made.
        SyncNodesNotFound = Nothing

        xmlFirstChild = SwXml.GetFirstChildElement(xmlDoc.DocumentElement)
        'document root is <NiagaraStation>.  It must contain a child element (type unknown).

        If xmlFirstChild Is Nothing Then
            Exit Function
        End If

        BeginUpdate()

        snodeStation = TreeView.Nodes(0)
        strStationName = SwXml.GetAttributeValue(xmlFirstChild, "name", "")
        ' The new file's "name" attribute (empty when missing) must equal the station node's
        ' NodeName exactly.
        If strStationName <> snodeStation.NodeName Then
            strErr = "This selected XML file represents a station named '" & strStationName & "'; the existing station is named '" & snodeStation.NodeName & "'.  You cannot synchronize with a different station."
            ' Jumping to the end leaves all match types as they were, and EndUpdate still balances
            ' the BeginUpdate above.
            GoTo EndSynchToNiagaraXml
        End If

        TreeView.SelectedNode = snodeStation
        ' All non-"wpu." nodes are reset to None first, so any node the walk does not reach
        ' remains None and is reported as not found.
        SetMatchType(StationNodeMatchType.None)
        snodeStation.MatchType = StationNodeMatchType.Full

        SynchToNiagaraXml(snodeStation, xmlFirstChild, boolReimportDescriptions)

        ' Collects every node still marked None. That collection does not filter by class, so
        ' "wpu." nodes left as None are included too.
        SyncNodesNotFound = GetNodesWithMatchNotFound()

EndSynchToNiagaraXml:

        ' Passing False behaves like EndUpdate(): painting resumes only at depth 0.
        EndUpdate(False)

        Return strErr
    End Function

    ''' <summary>
    ''' For each child element, a throwaway StationNode is built just to classify it and to read its
    ''' description. Only logs and containers are compared. Matching is by the "name" attribute
    ''' among the direct children of snodeOld.
    ''' </summary>
    Public Function SynchToNiagaraXml(ByVal snodeOld As StationNode, ByVal xmlNewNode As XmlElement, ByVal boolReimportDescriptions As Boolean) As String
        'recursively synchronize tree.

        Dim xmlChild As XmlElement
        Dim snodeChild As StationNode, snodeExisting As StationNode
        Dim strNodeName As String

        For Each xmlChild In SwXml.GetChildElements(xmlNewNode)

            snodeChild = New StationNode(xmlChild, XmlFileType.Niagara)
            If snodeChild.IsLog OrElse snodeChild.IsContainer Then
                'load the new node's name and try to find it in the existing tree.
                'If found, update its 'not found' flag
                strNodeName = SwXml.GetAttributeValue(xmlChild, "name", "")
                snodeExisting = snodeOld.FindChildByNodeName(strNodeName)
                If snodeExisting Is Nothing Then
                    'the node is new and doesn't exist in current database; add it.
                    LoadTreeFromNiagaraXml(snodeOld, xmlChild, StationNodeTypes.Logs Or StationNodeTypes.Containers)

                    snodeChild = snodeOld.FindChildByNodeName(strNodeName)
                    If snodeChild IsNot Nothing Then
                        ' Marks the new node and its non-"wpu." descendants Added, recording each
                        ' in SyncNodesAdded, then sets their fonts and selection state as after a
                        ' load.
                        SetMatchType(snodeChild, StationNodeMatchType.Added)
                        UpdateTreeNodeAfterLoad(snodeChild, True)
                    End If
                Else
                    'the node was found; update its status, if necessary, and then recurse downwards.
                    snodeExisting.MatchType = StationNodeMatchType.Full
                    If boolReimportDescriptions Then
                        ' The description is copied from the throwaway node only when a re-import
                        ' of descriptions is requested.
                        snodeExisting.NodeDescription = snodeChild.NodeDescription
                        snodeExisting.UpdateNodeText()
                    End If
                    SynchToNiagaraXml(snodeExisting, xmlChild, boolReimportDescriptions)
                End If
            End If
        Next

    End Function

#End Region

    ''' <summary>
    ''' Covers every root node, with painting suspended during the walk.
    ''' </summary>
    Public Sub ClearLocalTableExistsFlags()
        Dim snodeStation As StationNode

        BeginUpdate()
        For Each snodeStation In TreeView.Nodes
            ClearLocalTableExistsFlags(snodeStation)
        Next
        EndUpdate()
    End Sub

    ''' <summary>
    ''' Clears the flag on every node in the subtree, containers included.
    ''' </summary>
    Public Sub ClearLocalTableExistsFlags(ByVal snode As StationNode)
        Dim snodeChild As StationNode

        snode.LocalTableExists = False

        For Each snodeChild In snode.Nodes
            ClearLocalTableExistsFlags(snodeChild)
        Next
    End Sub

#Region " Find node by name (the element k) "

    ''' <summary>
    ''' Element 0 is compared with each root node's NodeAliasOrName without regard to case, and the
    ''' remaining elements are resolved by FindChildByAlias from index 1 on. The first root that
    ''' matches decides the result, even when that result is Nothing. No matching root gives
    ''' Nothing, and an empty array fails at index 0.
    ''' </summary>
    Public Function FindNodeByAlias(ByVal strNodeAliases() As String) As StationNode
        Dim snode As StationNode

        Dim strNodeAlias As String

        strNodeAlias = strNodeAliases(0).ToLower()
        For Each snode In TreeView.Nodes
            If snode.NodeAliasOrName.ToLower() = strNodeAlias Then

                If strNodeAliases.Length = 1 Then
                    Return snode
                Else
                    Return snode.FindChildByAlias(strNodeAliases, 1)
                End If
            End If
        Next
    End Function

    Public Function FindNodeByLocalTableName(ByVal strLocalTableName As String) As StationNode

        Dim snodeContainer As StationNode, snodeChild As StationNode
        Dim strArySourceTable() As String
        Dim lngIdx As Integer

        ' A name without an underscore is treated as a notification table and compared, without
        ' regard to case, with each node's TableNameLocalOverride.
        If InStr(strLocalTableName, "_") = 0 Then
            'find in notifications container

            snodeContainer = GetNotificationsContainer()
            If snodeContainer Is Nothing Then
                Return Nothing
            Else
                For Each snodeChild In snodeContainer.Nodes
                    If snodeChild.TableNameLocalOverride.ToLower() = strLocalTableName.ToLower() Then
                        Return snodeChild
                    End If
                Next
            End If
            ' Reached when no notification node matches; the function then returns Nothing.
            Exit Function
        End If

        ' A double underscore stands for a literal underscore within one path segment, and a
        ' backtick holds its place during the split. Example: "a___b" becomes "a`_b", splits into
        ' "a`" and "b", and ends as "a_" and "b".
        strLocalTableName = strLocalTableName.Replace("__", "`")
        strArySourceTable = strLocalTableName.Split("_"c)
        For lngIdx = 0 To strArySourceTable.Length - 1
            strArySourceTable(lngIdx) = strArySourceTable(lngIdx).Replace("`", "_")
        Next

        Return FindNodeByAlias(strArySourceTable)

    End Function

#End Region

    ''' <summary>
    ''' Collects, in depth-first order across all roots, every log that is selected for collection.
    ''' </summary>
    Public Function GetNodesSelectedForCollection() As Collection

        Dim colNodes As New Collection
        Dim snode As StationNode

        For Each snode In TreeView.Nodes
            GetNodesSelectedForCollection(snode, colNodes)
        Next
        Return colNodes

    End Function

    ''' <summary>
    ''' Containers are never added, but their children are always searched, whatever the container's
    ''' own state.
    ''' </summary>
    Private Sub GetNodesSelectedForCollection(ByVal snode As StationNode, ByVal collRv As Collection)
        Dim snodeChild As StationNode
        If snode.IsLog AndAlso snode.IsSelectedForCollection Then
            collRv.Add(snode)
        End If

        For Each snodeChild In snode.Nodes
            GetNodesSelectedForCollection(snodeChild, collRv)
        Next

    End Sub

    ''' <summary>
    ''' Starts from the container's children, so the container itself is never tested.
    ''' </summary>
    Public Function GetLogsWithExistingTable(ByVal snodeContainer As StationNode) As Collection
        Dim colNodes As New Collection
        Dim snode As StationNode

        For Each snode In snodeContainer.Nodes
            GetLogsWithExistingTable(snode, colNodes)
        Next
        Return colNodes

    End Function

    Private Sub GetLogsWithExistingTable(ByVal snode As StationNode, ByVal collRv As Collection)
        Dim snodeChild As StationNode
        If snode.IsLog AndAlso snode.LocalTableExists Then
            collRv.Add(snode)
        End If

        For Each snodeChild In snode.Nodes
            GetLogsWithExistingTable(snodeChild, collRv)
        Next

    End Sub

#Region " Station node check marks "

    ''' <summary>
    ''' Restores every node's check mark from its IsCheckedSave flag, across all roots.
    ''' </summary>
    Public Sub SetCheckBoxesFromSaveFlag()

        Dim snode As StationNode
        For Each snode In TreeView.Nodes
            SetCheckBoxesFromSaveFlag(snode)
        Next
    End Sub

    Private Sub SetCheckBoxesFromSaveFlag(ByVal snode As StationNode)
        Dim snodeChild As StationNode

        snode.Checked = snode.IsCheckedSave
        For Each snodeChild In snode.Nodes
            SetCheckBoxesFromSaveFlag(snodeChild)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Root nodes whose class starts with "wpu." are skipped along with their whole subtrees.
    ''' </summary>
    Public Sub SetMatchType(ByVal matchType As StationNodeMatchType)
        Dim snode As StationNode

        BeginUpdate()
        For Each snode In TreeView.Nodes
            If Not snode.NodeClass.StartsWith("wpu.") Then
                SetMatchType(snode, matchType)
            End If
        Next
        EndUpdate()
    End Sub

    ''' <summary>
    ''' Added records the node in SyncNodesAdded when that collection exists. Full with the remove
    ''' flag removes the node from SyncNodesAdded, or from SyncNodesNotFound when it was not in
    ''' SyncNodesAdded. None records nothing. The same is applied to every non-"wpu." descendant.
    ''' </summary>
    Public Sub SetMatchType(ByVal snode As StationNode, ByVal matchType As StationNodeMatchType, Optional ByVal boolRemoveFromCollections As Boolean = False)
        Dim snodeChild As StationNode

        snode.MatchType = matchType
        Select Case matchType
            Case StationNodeMatchType.Added
                If SyncNodesAdded IsNot Nothing Then
                    SyncNodesAdded.Add(snode)
                End If

            Case StationNodeMatchType.Full
                If boolRemoveFromCollections Then
                    If Not RemoveStationNodeFromCollection(SyncNodesAdded, snode) Then
                        RemoveStationNodeFromCollection(SyncNodesNotFound, snode)
                    End If
                End If
        End Select

        For Each snodeChild In snode.Nodes
            If Not snodeChild.NodeClass.StartsWith("wpu.") Then
                SetMatchType(snodeChild, matchType, boolRemoveFromCollections)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Unlike SetMatchType, this does not skip "wpu." nodes.
    ''' </summary>
    Public Function GetNodesWithMatchNotFound() As Collection

        Dim colNodes As New Collection
        Dim snode As StationNode

        For Each snode In TreeView.Nodes
            GetNodesWithMatchNotFound(snode, colNodes)
        Next
        Return colNodes

    End Function

    Private Sub GetNodesWithMatchNotFound(ByVal snode As StationNode, ByVal collRv As Collection)
        Dim snodeChild As StationNode
        If snode.MatchType = StationNodeMatchType.None Then
            collRv.Add(snode)
        End If

        For Each snodeChild In snode.Nodes
            GetNodesWithMatchNotFound(snodeChild, collRv)
        Next

    End Sub

#Region " Station tree collections "
    'These collections exist only during station synchronization

    'After an import, list of nodes added (by synchronization with a types file) or not found (by synchronization with a station.xml file)
    Property SyncNodesNotFound() As Collection
        Get
            Return mvarSyncNodesNotFound
        End Get
        Set(ByVal vColl As Collection)
            mvarSyncNodesNotFound = vColl
        End Set
    End Property

    ''' <summary>
    ''' A count of 0 when no sync has created the collection.
    ''' </summary>
    ReadOnly Property SyncNodesNotFoundCount() As Integer
        Get
            If SyncNodesNotFound Is Nothing Then
                Return 0
            Else
                Return SyncNodesNotFound.Count
            End If
        End Get
    End Property

    Property SyncNodesAdded() As Collection
        Get
            Return mvarSyncNodesAdded
        End Get
        Set(ByVal vColl As Collection)
            mvarSyncNodesAdded = vColl
        End Set
    End Property

    ReadOnly Property SyncNodesAddedCount() As Integer
        Get
            If SyncNodesAdded Is Nothing Then
                Return 0
            Else
                Return SyncNodesAdded.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' True only while either collection holds a node. A sync that finds no changes leaves both
    ''' empty, so this returns False.
    ''' </summary>
    Function IsSynching() As Boolean
        If SyncNodesAddedCount > 0 OrElse SyncNodesNotFoundCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' Collection indexes start at 1. Entries are compared by reference, and only the first match
    ''' is removed. Returns False when the node is not present.
    ''' </summary>
    Public Function RemoveStationNodeFromCollection(ByVal collStationNodes As Collection, ByVal snode As StationNode) As Boolean

        Dim idx As Integer, lngCount As Integer

        lngCount = collStationNodes.Count
        For idx = 1 To lngCount
            If collStationNodes(idx) Is snode Then
                collStationNodes.Remove(idx)
                Return True
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Follows the same path as AddNotificationTables: station node, then "services", then
    ''' "notifications". Returns Nothing when any step is missing.
    ''' </summary>
    Public Function GetNotificationsContainer() As StationNode

        Dim snodeParent As StationNode, snodeServices As StationNode

        snodeParent = TreeView.Nodes(0)
        If snodeParent Is Nothing Then
            Return Nothing
        End If

        snodeServices = snodeParent.FindChildByNodeName("services")
        If snodeServices Is Nothing Then
            Return Nothing
        End If

        Return snodeServices.FindChildByNodeName("notifications")

    End Function
End Class
