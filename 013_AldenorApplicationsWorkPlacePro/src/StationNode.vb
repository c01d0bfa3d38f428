Option Explicit On
Option Strict On


Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.IO
Imports System.Xml


Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.SmartControls
Imports Aldenor.Files.Text


''' =====================================================================================================
''' Aldenor.Applications.Workplace
''' StationNode.vb
''' These are the objects that populate the StationTree class's TreeView.Nodes collection.
''' =====================================================================================================
Public Class StationNode
    Inherits System.Windows.Forms.TreeNode

#Region "attributes"
    Private mvarNodeName As String = ""             'name attribute from Niagara
    Private mvarNodeClass As String = ""            'class attribute from Niagara
    Private mvarNodeAlias As String = ""            'alias attribute from WPU.xml
    Private mvarToolTipText As String = ""          'tooltip attribute from WPU.xml (unless private storage is being used)
    Private mvarNodeDescription As String = ""      'description attribute from WPU.xml
    Private mvarIsStation As Boolean                'this node is a station if the class name is Tridium.Foundation.Station
    Private mvarIsContainer As Boolean              'this node is a container if it is or descends from a Tridium.Containers.Container
    Private mvarLogType As LogType = LogType.None   'if not None then type of log table for this node
    Private mvarIsCheckedSave As Boolean            'value from WPU.xml 'checked' attribute (tracks with Checked until SaveToWpuXml gets called)
    Private mvarIsSelectedForCollection As Boolean  'whether or not this node or an ancestor is checked
    Private mvarLocalTableExists As Boolean         'whether or not there is a local table for this node in the Polling database

    'WPU.xml override version of the default table name setting (in xxx_PollCodes table) based on an archive name, e.g. "D_101D14B1_MIL_AVC3_OA_TEMP_ATM"
    'This entry is created when the user edits the default table name of an archive using the UI, which doesn't really get ued in the app since we no longer directly edit tables
    Private mvarTableNameArchiveOverride As String

    'WPU.xml override version of the default local table name based on a local table name, e.g. "MIL_AVC3__OA_TEMP_ATM" (user can change this using UI)
    'This entry is created when the user edits the default local table name of an archive using the UI, and defines the name of a local table reached via a transforming view for a historical data table archive.
    Private mvarTableNameLocalOverride As String

    'WPU.xml override version of the default name of an XML tag for this node to be used when dynamically generating alert emails, etc.
    'This overrides the notificationnodename parameter from the XML preferences file, applied to nodes that match any class in the xmlpreferences/notificationclass entries)
    Private mvarNotificationXmlElementName As String
    Private mvarIsNotificationTable As Boolean      'WPU.xml flag that identifies this node to be treated as a notification table regardless of node and class naming

#End Region

#Region "properties"
    'The "Name" property from the XML.  Identifies the path that the data in this node represents in the exported XML and attached to the Niagara instance.
    Public Property NodeName() As String
        Get
            Return Me.mvarNodeName
        End Get
        Set(ByVal Value As String)
            Me.mvarNodeName = Value
        End Set
    End Property

    'The "Alias" property saved as an attribute of a tree object in WPU.xml.  Set to the same thing as the name if not declared.
    Public Property NodeAlias() As String
        Get
            Return Me.mvarNodeAlias
        End Get
        Set(ByVal Value As String)
            Me.mvarNodeAlias = Value
            UpdateNodeText()
        End Set
    End Property

    'Read-only using NodeAlias first and then NodeName if the former is blank.
    Public ReadOnly Property NodeAliasOrName() As String
        Get
            ' A blank alias falls back to NodeName.
            If Me.NodeAlias = "" Then
                Return Me.NodeName
            Else
                Return Me.mvarNodeAlias
            End If
        End Get
    End Property

    'The "Class" property, which tells the class of class instance
    Public Property NodeClass() As String
        Get
            Return Me.mvarNodeClass
        End Get
        Set(ByVal Value As String)
            Me.mvarNodeClass = Value
            ' Station, container and log type are derived only here, so they follow the class
            ' whenever it is assigned. The class must not be Nothing, because ClassIsStation
            ' and ClassIsContainer call ToLower on it.
            Me.mvarIsStation = ClassIsStation(Me.mvarNodeClass)
            Me.mvarIsContainer = ClassIsContainer(Me.mvarNodeClass)
            Me.mvarLogType = ClassLogType(Me.mvarNodeClass)
            ' The icon is recalculated from the flags that were just derived, so it must run
            ' after them.
            Me.SetImageIndex()
        End Set
    End Property

    'The Description property as exported (non-editable since it's from the export file -- to set the alias use Alias)
    Public Property NodeDescription() As String
        Get
            Return Me.mvarNodeDescription
        End Get
        Set(ByVal Value As String)
            Me.mvarNodeDescription = Value
        End Set
    End Property

    'Saved in WPU.xml in case the user wants this archive to map to a different database table than the default settings come up with.
    'This is used to either remap the table name based on the PollCodes entry or to create a SELECT query for archives that require a transform of some sort
    Public Property TableNameArchiveOverride() As String
        Get
            Return Me.mvarTableNameArchiveOverride
        End Get
        Set(ByVal Value As String)
            Me.mvarTableNameArchiveOverride = Value
            'If we're overridding the table assigned then we know it's a log table.  It lets the app know where to
            'look for defaults in the Log_Tables and Log_Columns tables.
            If Value <> "" Then
                Me.IsNotificationTable = True
            End If
        End Set
    End Property

    'Saved in WPU.xml in case the user wants this archive to map to a table name other than what is the default based on the name/alias pathing format.
    Public Property TableNameLocalOverride() As String
        Get
            Return Me.mvarTableNameLocalOverride
        End Get
        Set(ByVal Value As String)
            Me.mvarTableNameLocalOverride = Value
        End Set
    End Property

    Public Property NotificationXmlElementName() As String
        Get
            ' Falls back to the node name when no element name has been set in WPU.xml
            If Me.mvarNotificationXmlElementName = String.Empty Then
                Return Me.NodeName
            Else
                Return Me.mvarNotificationXmlElementName
            End If
        End Get
        Set(ByVal value As String)
            Me.mvarNotificationXmlElementName = value
        End Set
    End Property

    'Used sometimes when setting validation errors
    Public Property ToolTipText() As String
        Get
            Return Me.mvarToolTipText
        End Get
        Set(ByVal Value As String)
            Me.mvarToolTipText = Value
        End Set
    End Property

    'Tells whether a node is the root node of a station
    Public ReadOnly Property IsStation() As Boolean
        Get
            Return Me.mvarIsStation
        End Get
    End Property

    'Tells whether a node is a container or descends from a container (only these can have subnodes under them in Niagara)
    Public ReadOnly Property IsContainer() As Boolean
        Get
            Return Me.mvarIsContainer
        End Get
    End Property

    'Tells whether or not the node is an actual history log or one type of another
    Public ReadOnly Property IsLog() As Boolean
        Get
            Return (Me.mvarLogType <> LogType.None)
        End Get
    End Property

    'Tells the type of log (if IsLog is True)
    Public ReadOnly Property LogType() As LogType
        Get
            Return Me.mvarLogType
        End Get
    End Property

    ' Set in the datamodel import code or by the user to define a table as to be used as a notification table
    Public Property IsNotificationTable() As Boolean
        Get
            Return Me.mvarIsNotificationTable
        End Get
        Set(ByVal Value As Boolean)
            Me.mvarIsNotificationTable = Value
        End Set
    End Property

    'Tells whether a local table for this table node exists in the local database (e.g., tables in Node_Tables or similar tables don't yet)
    Public Property LocalTableExists() As Boolean
        Get
            Return Me.mvarLocalTableExists
        End Get
        Set(ByVal Value As Boolean)
            ' The text is rebuilt only when the value changes, and it then adds or removes the
            ' "  √" marker.
            If Me.mvarLocalTableExists <> Value Then
                Me.mvarLocalTableExists = Value
                Me.UpdateNodeText()
            End If
        End Set
    End Property

    'Saved to the XML as the value of the 'checked' attribute used to control what portions of the tree are to be displayed to the user
    Public Property IsCheckedSave() As Boolean
        Get
            Return Me.mvarIsCheckedSave
        End Get
        Set(ByVal Value As Boolean)
            Me.mvarIsCheckedSave = Value
            ' Checked is written only when it differs. Changes made to Checked elsewhere do
            ' not flow back into IsCheckedSave within this class.
            If Me.Checked <> Value Then
                Me.Checked = Value
            End If
        End Set
    End Property

    'Tells whether this node or an ancestor node is checked, meaning that we need to collect data on things that come from this node.
    Public ReadOnly Property IsSelectedForCollection() As Boolean
        Get
            Return Me.mvarIsSelectedForCollection
        End Get
    End Property

    'Sets whether this node is checked, which then gathers data from it instead of the parent station on import
    Public Sub SetSelectedForCollection(ByVal boolIsSelectedForCollection As Boolean, ByVal boolPropagateDown As Boolean)
        ' This does nothing when the value is unchanged, so no font update or propagation
        ' takes place.
        If Me.mvarIsSelectedForCollection <> boolIsSelectedForCollection Then
            Me.mvarIsSelectedForCollection = boolIsSelectedForCollection
            OnChangeSelectedForCollection(boolPropagateDown)
        End If
    End Sub

    'Sets the font style for the node
    Public Sub OnChangeSelectedForCollection(ByVal boolPropagateDown As Boolean)

        Dim schemaTree As StationTree = Me.StationTree

        Me.SetFontBold(Me.IsSelectedForCollection)

        If boolPropagateDown = True Then
            'Selection is inherited down the tree
            Dim childNode As StationNode
            ' Every child must be a StationNode, otherwise the loop conversion throws an
            ' InvalidCastException.
            For Each childNode In Me.Nodes
                ' A child stays selected when its own checkbox is ticked, so clearing a parent
                ' does not deselect checked subtrees. SetSelectedForCollection only recurses
                ' when a value actually changes, so a child that already matches stops the
                ' descent and its descendants are left as they are.
                childNode.SetSelectedForCollection(Me.IsSelectedForCollection Or childNode.Checked, boolPropagateDown)
            Next
        End If

    End Sub

    'Sets the font bold or unbold
    Public Sub SetFontBold(ByVal boolIsBold As Boolean)
        If boolIsBold Then
            Me.NodeFont = Me.StationTree.FontBold
        Else
            Me.NodeFont = Me.StationTree.FontUnbold
        End If
    End Sub

    'Updates the text on the node depending on the type of node it is 
    Public Sub UpdateNodeText()
        ' For example, name "AHU1", alias "Air Handler", description "Roof" and an existing
        ' local table give "AHU1 (Air Handler) [Roof]  √".
        Me.Text = Me.NodeName & _
                  SwString.IIf((Me.NodeAlias <> ""), " (" & Me.NodeAlias & ")", "") & _
                  SwString.IIf((Me.NodeDescription <> ""), " [" & Me.NodeDescription & "]", "") & _
                  SwString.IIf(Me.LocalTableExists, "  √", "")
    End Sub
#End Region

#Region "properties with heirarchy awareness"
    ' This is the same as casting Me.TreeView as a StationTree, but easier to type
    Public ReadOnly Property StationTree() As StationTree
        Get
            ' The owning StationTree is reached through TreeView.Tag. The node must be
            ' attached to a TreeView whose Tag holds the StationTree, otherwise this throws.
            ' Font changes and selection propagation depend on it.
            Return CType(Me.TreeView.Tag, StationTree)
        End Get
    End Property

    'Handy shortcut (just casting the parent property from TreeNode into a ImportedStationTreeNode object, or Nothing if none)
    Public ReadOnly Property ParentStationNode() As StationNode
        Get
            If Me.Parent Is Nothing Then
                Return Nothing
            Else
                ' The cast throws if the parent is not a StationNode.
                Return CType(Me.Parent, StationNode)
            End If
        End Get
    End Property

#End Region

#Region "match type and class properties (used for tying together two different versions of the same station where class changes are possible)"

    'relative status of the node compared to a previously tied set of nodes
    Private mvarMatchType As StationNodeMatchType
    Public Property MatchType() As StationNodeMatchType
        Get
            Return Me.mvarMatchType
        End Get
        Set(ByVal value As StationNodeMatchType)
            Me.mvarMatchType = value
            ' Match types not listed here leave the color and tooltip as they were.
            Select Case value
                Case StationNodeMatchType.Deleted
                    Me.ForeColor = System.Drawing.Color.Red
                    Me.ToolTipText = "This node was not found in the new version of the station"
                Case StationNodeMatchType.Added
                    Me.ForeColor = System.Drawing.Color.MediumBlue
                    Me.ToolTipText = "This node was added in the new version of the station"
                Case StationNodeMatchType.Unchanged
                    Me.ForeColor = System.Drawing.Color.Black
                    Me.ToolTipText = ""
                Case StationNodeMatchType.Warning
                    Me.ForeColor = System.Drawing.Color.Yellow
                    Me.ToolTipText = "This node has warnings"
            End Select
        End Set
    End Property

    'used when matchtype=warning
    Private mvarMatchNewClass As String
    Public Property MatchNewClass() As String
        Get
            Return Me.mvarMatchNewClass
        End Get
        Set(ByVal value As String)
            Me.mvarMatchNewClass = value
        End Set
    End Property

#End Region

#Region "methods"

    ''' <summary>
    ''' Constructor for empty ImportedStationTree node
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Constructor for an ImportedStationTreeNode initialized from the tree data in the SW_Device_Data table (assumes keys values are set, so checks for "" before setting)
    ''' </summary>
    ''' <param name="xmlTreeNode">XmlElement object containing data for this node</param>
    ''' <param name="fileType">XmlFileType of the source XML data</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal xmlTreeNode As XmlElement, ByVal fileType As XmlFileType)
        Me.New()

        'Initialize the node from the current top node in the XmlReader

        Select Case fileType
            Case XmlFileType.Niagara
                Me.LoadFromNiagaraXml(xmlTreeNode)
            Case XmlFileType.Wpu
                Me.LoadFromWpuXml(xmlTreeNode)
        End Select

    End Sub

    ''' <summary>
    ''' Loads the node from an XML node in Niagara's standard XML format.
    ''' </summary>
    ''' <param name="xmlNiagara"></param>
    ''' <remarks></remarks>
    Private Sub LoadFromNiagaraXml(ByVal xmlNiagara As XmlElement)

        Me.NodeName = Xml.SwXml.GetAttributeValue(xmlNiagara, "name", "")
        Me.NodeClass = Xml.SwXml.GetAttributeValue(xmlNiagara, "class", "")
        Me.Text = Me.NodeName
        Me.NodeDescription = Aldenor.Xml.SwXml.XmlProperties.GetPropertyString(xmlNiagara, "properties.description", "")
        ' This replaces the plain name set above with the full text, including the
        ' description. Alias and checked state are not set from Niagara XML.
        Me.UpdateNodeText()

    End Sub

    ''' <summary>
    ''' Loads the node from a WPU XML file
    ''' </summary>
    ''' <param name="xmlWpu">XmlElement for a WPU.xml tree node</param>
    ''' <remarks></remarks>
    Private Sub LoadFromWpuXml(ByVal xmlWpu As XmlElement)

        Me.NodeName = Xml.SwXml.GetAttributeValue(xmlWpu, "name", "")
        Me.NodeClass = Xml.SwXml.GetAttributeValue(xmlWpu, "class", "")
        ' The alias setter refreshes the text before the description is loaded, so the
        ' UpdateNodeText call at the end is needed to show the complete text.
        Me.NodeAlias = Xml.SwXml.GetAttributeValue(xmlWpu, "alias", "")
        Me.NodeDescription = Xml.SwXml.GetAttributeValue(xmlWpu, "description", "")
        Me.TableNameLocalOverride = Xml.SwXml.GetAttributeValue(xmlWpu, "tablenamelocaloverride", "")
        ' Because of the setter, any node with a saved archive override comes back from
        ' WPU.xml with IsNotificationTable set to True.
        Me.TableNameArchiveOverride = Xml.SwXml.GetAttributeValue(xmlWpu, "tablenamearchiveoverride", "")
        Me.IsCheckedSave = Xml.SwXml.GetAttributeBoolean(xmlWpu, "checked", False)
        Me.Checked = Me.IsCheckedSave
        ' UpdateNodeText rebuilds Text from name, alias, description and the local table
        ' marker.
        Me.UpdateNodeText()

    End Sub

    ''' <summary>
    ''' Generates the WPU.xml string for this node and adds it to the tw, starting with a {node} element and then adding this node's children.
    ''' </summary>
    ''' <param name="tw">TextWriter to write the data to</param>
    ''' <param name="intIndentLevel">integer indent level for the {node} tag, used for calculating spaces to be inserted before the opening tag</param>
    ''' <remarks></remarks>
    Public Sub SaveToWpuXml(ByVal tw As TextWriter, ByVal intIndentLevel As Integer)

        Dim n As StationNode
        tw.Write(Space(intIndentLevel * 4) & "<node")
        ' Name, alias and description pass through StrXml before being written, while class
        ' and the two overrides are written as stored.
        Xml.SwXml.EmitAttribute(tw, "name", SwString.StrXml(NodeName), False)
        Xml.SwXml.EmitAttribute(tw, "class", NodeClass, False)
        Xml.SwXml.EmitAttribute(tw, "alias", SwString.StrXml(NodeAlias), False)
        Xml.SwXml.EmitAttribute(tw, "description", SwString.StrXml(NodeDescription), False)
        Xml.SwXml.EmitAttribute(tw, "tablenamelocaloverride", TableNameLocalOverride, True)
        Xml.SwXml.EmitAttribute(tw, "tablenamearchiveoverride", TableNameArchiveOverride, True)
        ' The saved 'checked' value comes from IsCheckedSave, not from the live Checked state.
        Xml.SwXml.EmitAttributeBoolean(tw, "checked", IsCheckedSave)
        tw.WriteLine(">")

        ' Children are written recursively one level deeper, at four spaces per level, so a
        ' node at level 2 is indented by 8 spaces.
        For Each n In Me.Nodes
            n.SaveToWpuXml(tw, intIndentLevel + 1)
        Next

        ' The closing tag is always written on its own line, even for a node without children.
        tw.WriteLine(Space(intIndentLevel * 4) & "</node>")

    End Sub

    ''' <summary>
    ''' Tells whether a class is a station class
    ''' </summary>
    ''' <param name="strClassName">String class name of a node</param>
    ''' <returns>True if the class is a station class, False if not</returns>
    ''' <remarks></remarks>
    Private Function ClassIsStation(ByVal strClassName As String) As Boolean
        ' The comparison is case-insensitive.
        Return strClassName.ToLower() = "tridium.foundation.station"
    End Function

    ''' <summary>
    ''' Tells if a class is a container of if its ancestors includes a container
    ''' </summary>
    ''' <param name="strClassName">String class name</param>
    ''' <returns>Boolean indicating whether a class is a container</returns>
    ''' <remarks></remarks>
    Public Shared Function ClassIsContainer(ByVal strClassName As String) As Boolean

        ' A station class also counts as a container, so a station node has both IsStation and
        ' IsContainer set. The match is case-insensitive.
        Select Case strClassName.ToLower()
            Case "tridium.foundation.station", _
                 "tridium.containers.gxpagenode", _
                 "tridium.containers.bundlenode", _
                 "tridiumx.gcm.devices.gcmdevice", _
                 "tridiumx.gcm.devices.lcmdevice", _
                 "tridiumx.gcm.devices.standalonelcmdevice", _
                 "tridiumx.ibsms.devices.ibsmsdevice", _
                 "tridiumx.ibsasd.devices.zone2.ibsasdzone2", _
                 "tridiumx.ibsasd.devices.flow2.ibsasdflow2", _
                 "tridiumx.ibsasd.devices.lim.ibsasdlim", _
                 "tridiumx.ibsasd.devices.mn2k.ibsasdmn2k", _
                 "tridiumx.ibsasd.devices.mnhpfc.ibsasdmnhpfc", _
                 "tridiumx.ibsasd.devices.pem.ibsasdpem", _
                 "tridiumx.ibsasd.devices.mnflow.ibsasdmnflow", _
                 "tridiumx.dms.devices.dcm", _
                 "tridiumx.dms.devices.dms", _
                 "tridiumx.dms.devices.dms35", _
                 "tridiumx.dms.devices.dms3500", _
                 "tridiumx.dms.devices.dms350a", _
                 "tridiumx.ibslcm.devices.lcmdevice", _
                 "tridiumx.bacnet.objects.bacnetdevice", _
                 "tridiumx.mcquay.devices.mcquaydevice", _
                 "tridiumx.modbusasync.devices.modbusasyncdevice", _
                 "tridiumx.modbusasync.devices.modbustcpdevice", _
                 "wpu.container"
                Return True
            Case Else
                ' Any class with ".containers." in its dotted name counts as a container, even
                ' if it is not listed above.
                If InStr(LCase(strClassName), ".containers.") > 0 Then
                    Return True
                Else
                    Return False
                End If
        End Select

    End Function

    ''' <summary>
    ''' Tells if this node represents a history log (the values in it are data values vs. collections of metadata properties)
    ''' </summary>
    ''' <param name="strClassName">String class name</param>
    ''' <returns>Boolean indicating whether a class represents a log (collection of data values)</returns>
    ''' <remarks></remarks>
    Public Shared Function ClassIsLog(ByVal strClassName As String) As Boolean

        Select Case LCase(strClassName)
            ' This list leaves out the audit and error log services, which ClassLogType maps
            ' to Audit and Error. For those classes IsLog is True while ClassIsLog returns
            ' False. Keep both lists in mind when adding a log class.
            Case "tridium.apps.analoglognode", _
                 "tridium.apps.binarylognode", _
                 "tridium.apps.integerlognode", _
                 "tridium.apps.stringlognode", _
                 "tridium.apps.multistatelognode", _
                 "wpu.eventhistorytable", _
                 "wpu.alerthistorytable", _
                 "wpu.devicesdowntable"
                Return True
            Case Else
                Return False
        End Select

    End Function

    'Sets the log type variable based on the class name
    Private Function ClassLogType(ByVal strClassName As String) As LogType

        Select Case LCase(strClassName)
            Case "tridium.apps.analoglognode"
                Return LogType.Analog
            Case "tridium.apps.binarylognode"
                Return LogType.Boolean
            Case "tridium.apps.integerlognode"
                Return LogType.Integer
            Case "tridium.apps.stringlognode"
                Return LogType.String
            Case "tridium.apps.multistatelognode"
                Return LogType.Multistate
            Case "tridium.services.auditlogservice"
                Return LogType.Audit
            Case "tridium.services.errorlogservice"
                Return LogType.Error
            Case "wpu.eventhistorytable"
                Return LogType.Event
            Case "wpu.alerthistorytable"
                Return LogType.Alert
            Case "wpu.devicesdowntable"
                Return LogType.App
            Case Else
                Return LogType.None
        End Select

    End Function

    'Sets the image index based on type of node and log type
    Private Sub SetImageIndex()

        ' The station test comes first, so a station always gets image 2 even though it is
        ' also a container.
        If Me.IsStation Then
            Me.ImageIndex = Aldenor.Applications.WorkPlacePro.StationTree.Images.Station
        Else
            If Me.IsContainer Then
                Me.ImageIndex = Aldenor.Applications.WorkPlacePro.StationTree.Images.Container
            Else
                If Me.IsLog Then
                    Select Case Me.LogType
                        Case Aldenor.Applications.WorkPlacePro.LogType.Analog
                            Me.ImageIndex = Aldenor.Applications.WorkPlacePro.StationTree.Images.AnalogLog
                        Case Aldenor.Applications.WorkPlacePro.LogType.Audit
                            Me.ImageIndex = Aldenor.Applications.WorkPlacePro.StationTree.Images.LogGreen
                        Case Aldenor.Applications.WorkPlacePro.LogType.Boolean
                            Me.ImageIndex = Aldenor.Applications.WorkPlacePro.StationTree.Images.LogBlue
                        ' App logs share image 6 with Boolean logs. Integer, String,
                        ' Multistate, Event and Alert logs fall through to image 3.
                        Case Aldenor.Applications.WorkPlacePro.LogType.App
                            Me.ImageIndex = Aldenor.Applications.WorkPlacePro.StationTree.Images.LogBlue
                        Case Aldenor.Applications.WorkPlacePro.LogType.Error
                            Me.ImageIndex = Aldenor.Applications.WorkPlacePro.StationTree.Images.LogGray
                        Case Else
                            Me.ImageIndex = Aldenor.Applications.WorkPlacePro.StationTree.Images.Log
                    End Select
                Else
                    ' Non-log, non-container nodes use the same image as containers.
                    Me.ImageIndex = Aldenor.Applications.WorkPlacePro.StationTree.Images.Container
                End If
            End If
        End If

        ' The selected image is kept the same so the icon does not change when the node is
        ' selected.
        Me.SelectedImageIndex = Me.ImageIndex

    End Sub

    'Returns the full path using node names (SWIDs) down from the station's top node down to this node
    Public Function FullPathSwid(Optional ByVal strSeparator As String = "") As String

        ' An empty separator means the tree's PathSeparator, which requires the node to be
        ' attached to a TreeView. The resolved separator is passed up through the recursion,
        ' so the whole path uses one separator.
        If strSeparator = "" Then
            strSeparator = Me.TreeView.PathSeparator()
        End If

        Dim d As String
        d = ""
        If Not Me.Parent Is Nothing Then
            d = Me.ParentStationNode.FullPathSwid(strSeparator) & strSeparator
        End If
        ' The root contributes no leading separator. For example, with separator "\" the
        ' result is "Station1\AHU1\Temp".
        d = d & Me.NodeName

        Return d

    End Function

    'Returns the full path using node aliases (or names if the aliase isn't defined) down from the station's top node down to this node
    Public Function FullPathAlias(Optional ByVal strSeparator As String = "") As String

        If strSeparator = "" Then
            strSeparator = Me.TreeView.PathSeparator()
        End If

        Dim d As String
        d = ""
        If Not Me.Parent Is Nothing Then
            d = Me.ParentStationNode.FullPathAlias(strSeparator) & strSeparator
        End If
        ' This is the same path as FullPathSwid, but each segment is the alias, or the name
        ' when the alias is blank.
        d = d & Me.NodeAliasOrName

        Return d

    End Function

    'Tells the table name of the archive associated with this node, prepending the database name from jobVariables.DatabaseArchive.
    Public Function TableNameArchive(ByVal strArchiveDatabaseName As String) As String

        'If an override is defined, then use it regardless of what the fully qualified path name would be
        If Me.TableNameArchiveOverride <> "" Then
            ' The override is returned exactly as stored, so it gets neither the database
            ' prefix nor upper-casing.
            Return Me.TableNameArchiveOverride
        Else
            'Generate the default table name based on the original Niagara database table naming conventions
            Dim node As StationNode = Me
            Dim archiveTableName As String = Nothing

            While Not node Is Nothing
                ' archiveTableName starts as Nothing, and VB treats Nothing as equal to "", so
                ' the first segment gets no leading underscore.
                If archiveTableName <> "" Then
                    archiveTableName = "_" & archiveTableName
                End If
                ' Underscores inside a name are doubled so that a single "_" always marks a
                ' boundary between path segments. For example, station "MIL", device "AVC3"
                ' and log "OA_TEMP" give "MIL_AVC3_OA__TEMP", which is then upper-cased and
                ' prefixed, as in "Archive.MIL_AVC3_OA__TEMP". A node whose name is empty
                ' drops out together with its separator.
                archiveTableName = node.NodeName.Replace("_", "__") & archiveTableName
                node = node.ParentStationNode
            End While

            'Return the fully qualified table name
            Return strArchiveDatabaseName & "." & archiveTableName.ToUpper()

        End If

    End Function

    'Tells the default local table name associated with this node.
    Public Function TableNameLocal() As String

        'Return the new table name if an override if present
        If Me.TableNameLocalOverride <> "" Then
            Return Me.TableNameLocalOverride
        Else
            'Generate the default local table name (probably based on shared data model edits) also with heirarchical naming
            Dim node As StationNode = Me
            Dim localTableName As String = Nothing

            While Not node Is Nothing
                If localTableName <> "" Then
                    localTableName = "_" & localTableName
                End If
                ' The local name is built from aliases, falling back to names, while
                ' TableNameArchive always uses NodeName. Renaming an alias therefore changes
                ' the local table name but never the archive table name.
                localTableName = node.NodeAliasOrName.Replace("_", "__") & localTableName
                node = node.ParentStationNode
            End While

            Return localTableName

        End If

    End Function

    'Tells the default local table name associated with this node.
    Public Function TableNameLocal(ByVal strNewNodeAlias As String) As String

        'Return the new table name if an override if present
        If Me.TableNameLocalOverride <> "" Then
            Return Me.TableNameLocalOverride
        Else
            'Generate the default local table name (probably based on shared data model edits) also with heirarchical naming
            Dim node As StationNode = Me
            Dim localTableName As String
            ' This computes the local table name as it would be if this node's alias were
            ' strNewNodeAlias, before that alias is applied. An empty value means the node's
            ' NodeName, not its current alias. Ancestors still contribute their current alias
            ' or name.
            If strNewNodeAlias = "" Then
                localTableName = node.NodeName
            Else
                localTableName = strNewNodeAlias
            End If
            localTableName = localTableName.Replace("_", "__")
            node = node.ParentStationNode
            While Not node Is Nothing
                If localTableName <> "" Then
                    localTableName = "_" & localTableName
                End If
                localTableName = node.NodeAliasOrName.Replace("_", "__") & localTableName
                node = node.ParentStationNode
            End While

            Return localTableName

        End If

    End Function

    'Searches through the children of the current node for one with a matching node alias as requested and returns it or nothing if not
    Public Function FindChildByAlias(ByVal strNodeAliases() As String, ByVal intIndex As Integer) As StationNode

        ' intIndex must be a valid index into strNodeAliases, so an empty array throws.
        ' Matching is case-insensitive against the alias, or the name when the alias is blank.
        Dim strNodeAlias As String = strNodeAliases(intIndex).ToLower()

        Dim n As StationNode

        For Each n In Me.Nodes()
            If n.NodeAliasOrName.ToLower() = strNodeAlias Then
                If intIndex = strNodeAliases.Length - 1 Then
                    Return n
                Else
                    ' Only the first child that matches at this level is followed. If that
                    ' branch fails, Nothing is returned and later siblings with the same alias
                    ' are not tried.
                    Return n.FindChildByAlias(strNodeAliases, intIndex + 1)
                End If
            End If
        Next

        Return Nothing

    End Function

    'Provided that the node is in a station import match up, return the associated reference to the Niagara XML node
    Public Function FindNodeInNiagaraXml(ByVal xmlNiagaraDoc As XmlDocument) As XmlElement

        ' The empty separator makes FullPathSwid use the tree's PathSeparator.
        Return Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Document.FindNodeBySwid(xmlNiagaraDoc, Me.FullPathSwid(""))

    End Function

    'Looks for a child node with a specific name and returns the first one found
    Public Function FindChildByNodeName(ByVal strChildNodeName As String) As StationNode

        Dim n As StationNode
        For Each n In Me.Nodes
            ' Unlike FindChildByAlias, this is an exact, case-sensitive match, and it searches
            ' direct children only.
            If n.NodeName = strChildNodeName Then
                Return n
            End If
        Next n

        Return Nothing

    End Function

#End Region

End Class
