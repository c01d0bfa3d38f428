' Builds Niagara station XML elements for analog and binary output points, block outputs, GX
' graphics objects and log nodes, each as a child of an element the caller supplies. Most creators
' follow one path. A parameter object carrying the node name, class, module and position goes to
' CreateNode, which returns the new node and is relied on to hand back its properties element
' through the ByRef xmlProperties argument. The creator then appends type-specific children under
' that properties element. Many optional parts are written only when their parameter holds a
' value, with NaN, an unset Nullable or an empty string marking a value as absent. Callers get the
' properties element back so they can keep adding children after the creator returns.
Option Explicit On
Option Infer Off

Imports Aldenor.Xml.SwXml

Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Logs
Namespace Node.Devices.Niagara

Partial Public Class VeltaLiaNiagaraXmlFile

    Partial Public Class Io

        '----------------------------------------------------------------------------
        ' Parameter data class for creating IO nodes in the Niagara XML file
        '----------------------------------------------------------------------------
        Public Class AnalogOutputParams : Inherits Node.NodeParams
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            Public Sub New()
            End Sub


            '----------------------------------------------------------------------------
            ' Classes used to create IO nodes in Niagara XML file
            '----------------------------------------------------------------------------
            Public Sub New(ByVal strNodeName As String, ByVal intX As Integer, ByVal intY As Integer)
                ' Fixes the node class to the analog output class and the module to coreRuntime,
                ' so callers supply only the name and the position.
                MyBase.New(strNodeName, "tridium.control.AnalogOutputNode", intX, intY, "coreRuntime")
            End Sub

            '----------------------------------------------------------------------------
            ' Additional properties for all IO Nodes
            '----------------------------------------------------------------------------
            Public CommandTagManualSet As String = String.Empty
            ''' <summary>
            ''' These command tag names are written under commandTags by CreateAnalogOutputNode. All
            ''' four are passed on even while still empty, and SetCommandTags is the usual way to
            ''' fill them.
            ''' </summary>
            Public CommandTagManualAuto As String = String.Empty
            Public CommandTagEmergencySet As String = String.Empty
            Public CommandTagEmergencyAuto As String = String.Empty

            '----------------------------------------------------------------------------
            ' Documentation for CopySettingsToOtherStation command:
            '
            '   Now-x-x    Immediately-executed setpoints
            ' <manualSetpoint>
            '  xhold-x-xvalue            Set priority value
            '  provideTransitionOnTimer  yes/no
            '  <clocks>
            '    <hold-x-xuseTimerHours> yes/no
            '  <weeklySchedule>
            '    <time>
            '      <hours>               hour
            '      <minutes>             minutes
            '      <seconds>             seconds
            ' <priority>
            '  x<level_1>                level_1 = Emergency
            '  x<level_8>                level_8 = Manual

            Public ManualSetpointValue As Double = Double.NaN
            ''' <summary>
            ''' ManualSetpointValue above starts as NaN, which CreateAnalogOutputNode reads as no
            ''' manual setpoint, and it then writes no manualSetpoint element at all. This Auto flag
            ''' and the level_8 priority below are emitted only once a real value has been set.
            ''' </summary>
            Public ManualSetpointAuto As Boolean = True
            Public ManualSetpointPriority As String = "level_8"
            ''' <summary>
            ''' The emergency setpoint uses the same NaN marker and is written as a separate
            ''' emergencySetpoint element. It defaults to priority level_1 rather than the manual
            ''' level_8.
            ''' </summary>
            Public EmergencySetpointValue As Double = Double.NaN
            Public EmergencySetpointAuto As Boolean = True
            Public EmergencySetpointPriority As String = "level_1"

            ''' <summary>
            ''' Overwrites all four command tags at once. The emergency pair defaults to empty
            ''' strings, so a two-argument call such as SetCommandTags("MS", "MA") also clears any
            ''' emergency tags set earlier.
            ''' </summary>
            Public Overloads Sub SetCommandTags(ByVal strManualSet As String, ByVal strManualAuto As String, _
                        Optional ByVal strEmergencySet As String = "", Optional ByVal strEmergencyAuto As String = "")
                CommandTagManualSet = strManualSet
                CommandTagManualAuto = strManualAuto
                CommandTagEmergencySet = strEmergencySet
                CommandTagEmergencyAuto = strEmergencyAuto
            End Sub

            ''' <summary>
            ''' Stores a manual setpoint, which makes CreateAnalogOutputNode emit it. boolAuto
            ''' defaults to False here although the field starts at True, so SetManualSetpoint(72.5)
            ''' leaves ManualSetpointAuto False and the XML gets auto false. Passing Double.NaN as
            ''' the value withdraws the setpoint again.
            ''' </summary>
            Public Overloads Sub SetManualSetpoint(ByVal dblSetpointValue As Double, _
                                    Optional ByVal boolAuto As Boolean = False, _
                                    Optional ByVal strPriority As String = "level_8")
                ManualSetpointValue = dblSetpointValue
                ManualSetpointAuto = boolAuto
                ManualSetpointPriority = strPriority
            End Sub

            ''' <summary>
            ''' Works like SetManualSetpoint but for the emergency slot. Any non-NaN value,
            ''' including 0, is emitted; boolAuto defaults to False and the priority to level_1.
            ''' </summary>
            Public Overloads Sub SetEmergencySetpoint(ByVal dblSetpointValue As Double, _
                                    Optional ByVal boolAuto As Boolean = False, _
                                    Optional ByVal strPriority As String = "level_1")
                EmergencySetpointValue = dblSetpointValue
                EmergencySetpointAuto = boolAuto
                EmergencySetpointPriority = strPriority
            End Sub
        End Class


        '----------------------------------------------------------------------------
        ' Parameter data class for creating IO nodes in the Niagara XML file
        '----------------------------------------------------------------------------
        Public Class BinaryOutputParams : Inherits Node.NodeParams
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            Public Sub New(ByVal strNodeName As String, ByVal intX As Integer, ByVal intY As Integer)
                ' This is the only constructor, so unlike the analog params a binary output always
                ' starts with a name, the binary output class, coreRuntime and a position.
                MyBase.New(strNodeName, "tridium.control.BinaryOutputNode", intX, intY, "coreRuntime")
            End Sub

            '----------------------------------------------------------------------------
            ' Additional properties for all IO Nodes
            '----------------------------------------------------------------------------
            Public CommandTagManualActive As String = String.Empty
            ''' <summary>
            ''' Binary outputs carry six command tags: an active, an inactive and an auto tag for
            ''' each of manual and emergency. CreateBinaryOutputNode passes all six on whether set
            ''' or not.
            ''' </summary>
            Public CommandTagManualInactive As String = String.Empty
            Public CommandTagManualAuto As String = String.Empty
            Public CommandTagEmergencyActive As String = String.Empty
            Public CommandTagEmergencyInactive As String = String.Empty
            Public CommandTagEmergencyAuto As String = String.Empty

            '----------------------------------------------------------------------------
            ' Documentation for CopySettingsToOtherStation command:
            '
            '   Now-x-x    Immediately-executed setpoints
            ' <manualSetpoint>
            '  xhold-x-xvalue            Set priority value
            '  provideTransitionOnTimer  yes/no
            '  <clocks>
            '    <hold-x-xuseTimerHours> yes/no
            '  <weeklySchedule>
            '    <time>
            '      <hours>               hour
            '      <minutes>             minutes
            '      <seconds>             seconds
            ' <priority>
            '  x<level_1>                level_1 = Emergency
            '  x<level_8>                level_8 = Manual

            Public ManualSetpointValue As Nullable(Of Boolean)
            ''' <summary>
            ''' ManualSetpointValue above is a Nullable Boolean rather than a NaN double. Without a
            ''' value, CreateBinaryOutputNode skips the manualCommand element, and False is a real
            ''' command that is emitted, not a marker for absent.
            ''' </summary>
            Public ManualSetpointAuto As Boolean = True
            Public ManualSetpointPriority As String = "level_8"

            ''' <summary>
            ''' The emergency command follows the same rule. Once set, it goes out as an
            ''' emergencyCommand element with priority level_1 unless another level is given.
            ''' </summary>
            Public EmergencySetpointValue As Nullable(Of Boolean)
            Public EmergencySetpointAuto As Boolean = True
            Public EmergencySetpointPriority As String = "level_1"

            ''' <summary>
            ''' Replaces the three manual tags together. The emergency tags are untouched and are
            ''' set separately through SetEmergencyCommandTags.
            ''' </summary>
            Public Overloads Sub SetManualCommandTags(ByVal strManualActive As String, ByVal strManualInactive As String, ByVal strManualAuto As String)
                CommandTagManualActive = strManualActive
                CommandTagManualInactive = strManualInactive
                CommandTagManualAuto = strManualAuto
            End Sub

            ''' <summary>
            ''' Replaces only the three emergency tags, leaving the manual ones as they were.
            ''' </summary>
            Public Overloads Sub SetEmergencyCommandTags(ByVal strEmergencyActive As String, ByVal strEmergencyInactive As String, ByVal strEmergencyAuto As String)
                CommandTagEmergencyActive = strEmergencyActive
                CommandTagEmergencyInactive = strEmergencyInactive
                CommandTagEmergencyAuto = strEmergencyAuto
            End Sub

            ''' <summary>
            ''' Stores a manual command value, turning the Nullable from empty to set so that it is
            ''' emitted. As with the analog version, boolAuto defaults to False, unlike the field's
            ''' initial True. Nothing in this class clears the value back to empty other than
            ''' assigning Nothing to the field directly.
            ''' </summary>
            Public Overloads Sub SetManualSetpoint(ByVal boolSetpointValue As Boolean, _
                                    Optional ByVal boolAuto As Boolean = False, _
                                    Optional ByVal strPriority As String = "level_8")
                ManualSetpointValue = boolSetpointValue
                ManualSetpointAuto = boolAuto
                ManualSetpointPriority = strPriority
            End Sub

            ''' <summary>
            ''' Emergency counterpart of SetManualSetpoint, defaulting the priority to level_1.
            ''' </summary>
            Public Overloads Sub SetEmergencySetpoint(ByVal boolSetpointValue As Boolean, _
                                    Optional ByVal boolAuto As Boolean = False, _
                                    Optional ByVal strPriority As String = "level_1")
                EmergencySetpointValue = boolSetpointValue
                EmergencySetpointAuto = boolAuto
                EmergencySetpointPriority = strPriority
            End Sub
        End Class


        '----------------------------------------------------------------------------
        '----------------------------------------------------------------------------
        Public Overloads Shared Function CreateAnalogOutputNode(ByVal xmlParent As Global.System.Xml.XmlElement, _
                ByVal params As AnalogOutputParams, ByRef xmlProperties As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement

            ' CreateNode builds the node from params and is relied on to hand back the properties
            ' element through the ByRef argument, since every child below is appended under
            ' xmlProperties.
            Dim xmlNode As Global.System.Xml.XmlElement = CreateNode(xmlParent, params, xmlProperties)

            '------------------------------------------------------------------------
            ' Setpoint commandTag entries
            '
            '   <commandTags>
            '    <manualSet>         command tag name
            '    <manualAuto>        command tag name
            '    <emergencySet>      command tag name
            '    <emergencyAuto>     command tag name
            '------------------------------------------------------------------------
            Dim xmlCommandTags As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "commandTags")

            ' The tags are written in a fixed order: manualSet, manualAuto, emergencySet,
            ' emergencyAuto. There is no check for empty names, so all four entries go to
            ' SetChildNodeText even when unset.
            SetChildNodeText(xmlCommandTags, "manualSet", params.CommandTagManualSet, True)
            SetChildNodeText(xmlCommandTags, "manualAuto", params.CommandTagManualAuto, True)
            SetChildNodeText(xmlCommandTags, "emergencySet", params.CommandTagEmergencySet, True)
            SetChildNodeText(xmlCommandTags, "emergencyAuto", params.CommandTagEmergencyAuto, True)

            '----------------------------------------------------------------------------
            ' Manual setpoint
            '----------------------------------------------------------------------------
            If Not Double.IsNaN(params.ManualSetpointValue) Then
                ' Runs only when ManualSetpointValue is not NaN; a value of 0 counts as set and is
                ' emitted.
                Dim xmlManualSetpoint As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "manualSetpoint")
                ' Invariant formatting keeps the decimal point independent of the machine culture:
                ' 72.5 is written as 72.5 even where the local separator is a comma.
                SetChildNodeText(xmlManualSetpoint, "value", params.ManualSetpointValue.ToString(Global.System.Globalization.CultureInfo.InvariantCulture), True)
                ' Boolean ToString gives True or False, which is lowered to true or false for the
                ' XML.
                SetChildNodeText(xmlManualSetpoint, "auto", params.ManualSetpointAuto.ToString.ToLower, True)
                SetChildNodeText(xmlManualSetpoint, "priority", params.ManualSetpointPriority, True)
            End If

            '----------------------------------------------------------------------------
            ' Emergency setpoint
            '----------------------------------------------------------------------------
            If Not Double.IsNaN(params.EmergencySetpointValue) Then
                ' Same shape as the manual block, but under emergencySetpoint and only when
                ' EmergencySetpointValue is not NaN, so either setpoint element, both or neither
                ' can appear.
                Dim xmlEmergencySetpoint As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "emergencySetpoint")
                SetChildNodeText(xmlEmergencySetpoint, "value", params.EmergencySetpointValue.ToString(Global.System.Globalization.CultureInfo.InvariantCulture), True)
                SetChildNodeText(xmlEmergencySetpoint, "auto", params.EmergencySetpointAuto.ToString.ToLower, True)
                SetChildNodeText(xmlEmergencySetpoint, "priority", params.EmergencySetpointPriority, True)
            End If

            ' Returns the node itself. The properties element, with the commandTags and any
            ' setpoint children, reaches the caller through xmlProperties.
            Return xmlNode
        End Function


        '----------------------------------------------------------------------------
        '----------------------------------------------------------------------------
        Public Overloads Shared Function CreateBinaryOutputNode(ByVal xmlParent As Global.System.Xml.XmlElement, _
                ByVal params As BinaryOutputParams, ByRef xmlProperties As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement

            ' Starts the same way as the analog creator: params supply the node, and the
            ' properties element comes back in xmlProperties for the children below.
            Dim xmlNode As Global.System.Xml.XmlElement = CreateNode(xmlParent, params, xmlProperties)

            '------------------------------------------------------------------------
            ' Setpoint commandTag entries
            '
            '   <commandTags>
            '    <manualActive>        command tag name
            '    <manualInactive>      command tag name
            '    <manualAuto>          command tag name
            '    <emergencyActive>     command tag name
            '    <emergencyInactive>   command tag name
            '    <emergencyAuto>       command tag name
            '------------------------------------------------------------------------
            Dim xmlCommandTags As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "commandTags")

            ' All six tags are passed on in manual-then-emergency order, whether or not they were
            ' set.
            SetChildNodeText(xmlCommandTags, "manualActive", params.CommandTagManualActive, True)
            SetChildNodeText(xmlCommandTags, "manualInactive", params.CommandTagManualInactive, True)
            SetChildNodeText(xmlCommandTags, "manualAuto", params.CommandTagManualAuto, True)
            SetChildNodeText(xmlCommandTags, "emergencyActive", params.CommandTagEmergencyActive, True)
            SetChildNodeText(xmlCommandTags, "emergencyInactive", params.CommandTagEmergencyInactive, True)
            SetChildNodeText(xmlCommandTags, "emergencyAuto", params.CommandTagEmergencyAuto, True)

            '----------------------------------------------------------------------------
            ' Manual setpoint
            '----------------------------------------------------------------------------
            If params.ManualSetpointValue.HasValue Then
                ' Binary outputs use the element name manualCommand where analog outputs use
                ' manualSetpoint. It is written only when the Nullable has a value.
                Dim xmlManualSetpoint As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "manualCommand")
                ' A set Nullable Boolean formats as True or False, so after lowering the value is
                ' true or false. The HasValue check above means it is never an empty string here.
                SetChildNodeText(xmlManualSetpoint, "value", params.ManualSetpointValue.ToString.ToLower, True)
                SetChildNodeText(xmlManualSetpoint, "auto", params.ManualSetpointAuto.ToString.ToLower, True)
                SetChildNodeText(xmlManualSetpoint, "priority", params.ManualSetpointPriority, True)
            End If

            '----------------------------------------------------------------------------
            ' Emergency setpoint
            '----------------------------------------------------------------------------
            If params.EmergencySetpointValue.HasValue Then
                ' Written only when the emergency value has been set, under emergencyCommand, with
                ' the same value, auto and priority children as the manual command.
                Dim xmlEmergencySetpoint As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "emergencyCommand")
                SetChildNodeText(xmlEmergencySetpoint, "value", params.EmergencySetpointValue.ToString.ToLower, True)
                SetChildNodeText(xmlEmergencySetpoint, "auto", params.EmergencySetpointAuto.ToString.ToLower, True)
                SetChildNodeText(xmlEmergencySetpoint, "priority", params.EmergencySetpointPriority, True)
            End If

            ' Returns the node; the command tags and command children are reached through
            ' xmlProperties.
            Return xmlNode
        End Function


        '----------------------------------------------------------------------------
        ' Creates a niagara block output node of the specified block type and 
        ' instance number.  Used when defining the output of an ANR node.
        '
        ' Example:
        '
        '    <node name="BlockOutput_ReportsEnabled1" class="tridiumx.ibsAsd.devices.BlockOutput" module="ibsAsd" release="2.2.854" x="-195" y="-979">
        '      <properties> 
        '        <blockType>Reports Enabled</blockType>
        '        <instance>1</instance>
        '        <outputSelect>
        '          <property>ExportReports/History1_1AutoSelect</property>
        '          <propertyType>1</propertyType>
        '          <id>0</id>
        '          <asdType>0</asdType>
        '          <blockType>Reports Enabled</blockType>
        '          <dataType>0</dataType>
        '        </outputSelect>
        '      </properties>
        '    </node>
        '
        '-------------------------------------------------------------------------------
        Public Overloads Shared Sub CreateBlockOutputNode(ByVal xmlParent As Global.System.Xml.XmlElement, ByVal strBlockType As String, _
                                                ByVal intInstance As Integer, ByVal intX As Integer, ByVal intY As Integer)
            ' The owner document is needed later to create the outputSelect element directly with
            ' CreateElement, because that element is built without the node helpers.
            Dim xmlDoc As Global.System.Xml.XmlDocument = xmlParent.OwnerDocument
            ' Starts as Nothing and is filled by this CreateNode overload through its last
            ' argument; the appends below depend on it being set.
            Dim xmlProperties As Global.System.Xml.XmlElement = Nothing
            ' The node name joins the prefix, the block type and the instance with no separator or
            ' cleanup. Block type ReportsEnabled with instance 1 gives
            ' BlockOutput_ReportsEnabled1, and a block type containing spaces keeps them in the
            ' name. The class and module are fixed to the BlockOutput class in ibsAsd.
            Dim xmlNode As Global.System.Xml.XmlElement = CreateNode(xmlParent, _
                "BlockOutput_" & strBlockType & intInstance.ToString, _
                "tridiumx.ibsAsd.devices.BlockOutput", "ibsAsd", intX, intY, "", xmlProperties)
            ' blockType and instance are written directly under properties. The same block type is
            ' repeated inside outputSelect below.
            AppendNamedNode(xmlProperties, "blockType", strBlockType)
            AppendNamedNode(xmlProperties, "instance", intInstance.ToString)

            ' Created on the owner document and then appended explicitly, because
            ' XmlDocument.CreateElement returns an element not yet attached to any parent.
            Dim xmlOutputSelect As Global.System.Xml.XmlElement = xmlDoc.CreateElement("outputSelect")
            xmlProperties.AppendChild(xmlOutputSelect)

            ' property is written empty, and propertyType, id, asdType and dataType get fixed
            ' values; only blockType varies with the arguments. Because this is a Sub, the caller
            ' gets no handle to the node it builds.
            AppendNamedNode(xmlOutputSelect, "property", "")
            AppendNamedNode(xmlOutputSelect, "propertyType", "1")
            AppendNamedNode(xmlOutputSelect, "id", "0")
            AppendNamedNode(xmlOutputSelect, "asdType", "0")
            AppendNamedNode(xmlOutputSelect, "blockType", strBlockType)
            AppendNamedNode(xmlOutputSelect, "dataType", "0")
        End Sub

    End Class


    '********************************************************************************
    '********************************************************************************
    Public Class Gx

        '-----------------------------------------------------------------------
        ' Additional parameter data classes for GX objects.
        '-----------------------------------------------------------------------
        Public Class GxPageNodeParams : Inherits Node.NodeParams
            ''' <summary>
            ''' Takes the station so the coreRuntime release can be read from its
            ''' ModuleReleaseVersions and passed to the base constructor. Most other params classes
            ''' here omit the release.
            ''' </summary>
            Public Sub New(ByVal station As VeltaLiaNiagaraStationManager, ByVal strNodeName As String, _
                                        ByVal intX As Integer, ByVal intY As Integer, _
                                        ByVal intWidth As Integer, ByVal intHeight As Integer)
                MyBase.New(strNodeName, "tridium.containers.GxPageNode", intX, intY, intWidth, intHeight, "coreRuntime", station.ModuleReleaseVersions.coreRuntime)
            End Sub
        End Class


        '-----------------------------------------------------------------------
        ' Additional parameter data classes for GX objects.
        '-----------------------------------------------------------------------
        Public Class GxImageParams : Inherits Node.NodeParams
            ''' <summary>
            ''' There are two constructors. This one takes the release from the station's
            ''' ModuleReleaseVersions; the one below uses the base overload without a release.
            ''' </summary>
            Public Sub New(ByVal station As VeltaLiaNiagaraStationManager, ByVal strNodeName As String, _
                                        ByVal intX As Integer, ByVal intY As Integer, _
                                        ByVal intWidth As Integer, ByVal intHeight As Integer)
                MyBase.New(strNodeName, "tridium.gx.GxImage", intX, intY, intWidth, intHeight, "coreRuntime", station.ModuleReleaseVersions.coreRuntime)
            End Sub

            Public Sub New(ByVal strNodeName As String, ByVal intX As Integer, ByVal intY As Integer, _
                                        ByVal intWidth As Integer, ByVal intHeight As Integer)
                MyBase.New(strNodeName, "tridium.gx.GxImage", intX, intY, intWidth, intHeight, "coreRuntime")
            End Sub

            '-----------------------------------------------------------------------
            '   <node name="GxImage53" class="tridium.gx.GxImage" module="coreRuntime" release="2.3.837" x="-65" y="0">
            '      <properties> 
            '          <image>
            '           <url>builtin:</url>
            '          </image>
            '      </properties>
            '    </node>
            '
            '    <node name="GotoMainMenu" class="tridium.gx.GxImage" module="coreRuntime" release="2.3.837" x="0" y="1650">
            '      <properties> 
            '        <image>
            '          <url>local:|module://smtGx/rc/RESetup.jpg</url> 
            '        </image>
            '        <hyperlinkOnClick>url</hyperlinkOnClick> 
            '        <hyperlinkUrl>
            '          <url>station:|slot:/Graphics/MainPage</url> 
            '        </hyperlinkUrl>
            '      </properties>
            '    </node>
            '-----------------------------------------------------------------------
            Public ImageUrl As String = String.Empty
            ''' <summary>
            ''' ImageUrl and HyperlinkUrl start empty, and CreateGxImage emits them only when
            ''' non-empty. The layer defaults to layer_6, so it is written unless a caller clears
            ''' it.
            ''' </summary>
            Public HyperlinkUrl As String = String.Empty
            Public Layer As String = "layer_6"

            ''' <summary>
            ''' Sets all three values together. A caller wanting only an image must pass an empty
            ''' hyperlink and, to keep the default layer, layer_6 again.
            ''' </summary>
            Public Sub SetGxImageParameters(ByVal strImageUrl As String, ByVal strHyperlinkUrl As String, ByVal strLayer As String)
                ImageUrl = strImageUrl
                HyperlinkUrl = strHyperlinkUrl
                Layer = strLayer
            End Sub
        End Class


        '-----------------------------------------------------------------------
        ' Additional GX object property classes
        '-----------------------------------------------------------------------
        Public Class GxFloatParams : Inherits Node.NodeParams
            ''' <summary>
            ''' Width and height default to -1 when omitted and are passed to the base constructor
            ''' unchanged.
            ''' </summary>
            Public Sub New(ByVal strNodeName As String, _
                                        ByVal intX As Integer, ByVal intY As Integer, _
                                        Optional ByVal intWidth As Integer = -1, Optional ByVal intHeight As Integer = -1)
                MyBase.New(strNodeName, "tridium.gx.GxFloat", intX, intY, intWidth, intHeight, "coreRuntime")
            End Sub

            '------------------------------------------------------------------------
            ' Used to set the ranges for a GxFloat object.  The GxRangeType 
            ' structure has values for low, high, color, and image.
            '------------------------------------------------------------------------
            Public Ranges As List(Of GxFloatRange) = New List(Of GxFloatRange)

            ''' <summary>
            ''' Appends a range. CreateGxFloatObject writes ranges in the order they were added, and
            ''' no check is made that Low is below High or that ranges do not overlap. The new
            ''' range's Color stays Empty, so no color element is emitted for it unless the Color
            ''' field is set on the object in Ranges afterwards.
            ''' </summary>
            Public Sub AddRange(ByVal dblLow As Double, ByVal dblHigh As Double, ByVal strImageUrl As String)
                Dim gxRange As New GxFloatRange(dblLow, dblHigh, strImageUrl)
                Ranges.Add(gxRange)
            End Sub

            ''' <summary>
            ''' Holds one GxRangeType entry: a low and a high bound, an optional color and an
            ''' optional image URL.
            ''' </summary>
            Public Class GxFloatRange
                Public Sub New(ByVal dblLow As Double, ByVal dblHigh As Double, ByVal strImageUrl As String)
                    Low = dblLow
                    High = dblHigh
                    ImageUrl = strImageUrl
                End Sub

                ''' <summary>
                ''' The NaN defaults never survive construction, because the only constructor always
                ''' assigns Low and High.
                ''' </summary>
                Public Low As Double = Double.NaN
                Public High As Double = Double.NaN
                ''' <summary>
                ''' Empty is the marker for no color. CreateGxFloatObject compares against it and
                ''' skips the color element.
                ''' </summary>
                Public Color As Color = color.Empty
                Public ImageUrl As String = String.Empty
            End Class
        End Class


        '-----------------------------------------------------------------------
        '-----------------------------------------------------------------------
        Public Shared Function CreateGxPage(ByVal xmlParent As Global.System.Xml.XmlElement, ByVal params As GxPageNodeParams, Optional ByRef xmlProperties As Global.System.Xml.XmlElement = Nothing) As Global.System.Xml.XmlElement
            ' A page needs nothing beyond the base node, so this only delegates to CreateNode.
            ' xmlProperties is optional and is forwarded by reference for callers that want to add
            ' children.
            Return CreateNode(xmlParent, params, xmlProperties)
        End Function

        '-----------------------------------------------------------------------
        '-----------------------------------------------------------------------
        Public Shared Function CreateGxImage(ByVal xmlParent As Global.System.Xml.XmlElement, ByVal params As GxImageParams, Optional ByRef xmlProperties As Global.System.Xml.XmlElement = Nothing) As Global.System.Xml.XmlElement
            ' Builds the base node first. The image, hyperlink and layer children below are
            ' appended under the properties element that comes back through xmlProperties.
            Dim xmlNode As Global.System.Xml.XmlElement = CreateNode(xmlParent, params, xmlProperties)

            '-----------------------------------------------------------------------
            ' Image properties
            '-----------------------------------------------------------------------
            If Not params.ImageUrl = String.Empty Then
                ' VB string comparison treats Nothing as equal to String.Empty, so a Nothing
                ' ImageUrl is skipped the same way as an empty one.
                Dim xmlImage As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "image")
                CreateChildElementNode(xmlImage, "url").InnerText = params.ImageUrl
            End If

            '-----------------------------------------------------------------------
            ' Hyperlink properties
            '-----------------------------------------------------------------------
            If Not params.HyperlinkUrl = String.Empty Then
                ' A hyperlink needs two siblings: hyperlinkOnClick set to url, and a hyperlinkUrl
                ' wrapper holding the target. Both are written only when a target was given.
                CreateChildElementNode(xmlProperties, "hyperlinkOnClick").InnerText = "url"
                Dim xmlHyperlinkUrl As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "hyperlinkUrl")
                CreateChildElementNode(xmlHyperlinkUrl, "url").InnerText = params.HyperlinkUrl
            End If

            '-----------------------------------------------------------------------
            ' Layer
            '-----------------------------------------------------------------------
            If Not params.Layer = String.Empty Then
                ' Written whenever the layer is non-empty, which with the layer_6 default is the
                ' usual case.
                CreateChildElementNode(xmlProperties, "layer").InnerText = params.Layer
            End If

            ' Returns the node; the properties element reaches the caller through the optional
            ' ByRef argument.
            Return xmlNode
        End Function


        '------------------------------------------------------------------------------------------------------------------------
        ' Creates a GX Boolean GX object.
        '
        '   <node name="GxBoolean4" class="tridium.gx.GxBoolean" module="coreRuntime" release="1.3.9.2" x="-435" y="-70">
        '    	<properties> 
        '    		<position>                 c
        '    			<x>-435</x>              c
        '    			<y>-70</y>               c
        '    		</position>	               c
        '    		<size>                     c
        '    			<width>29</width>        c
        '    			<height>29</height>      c
        '    		</size>	                   c
        '    		<activeImage>              c
        '    			<url>egx:/rc_48.jpg</url> c
        '    		</activeImage>	           c
        '    		<inactiveImage>            c
        '    			<url>egx:/rc_49.jpg</url> c
        '    		</inactiveImage>	       c
        '    		<layer>layer_1</layer>     c
        '    	</properties>	               c
        '    </node>                           c
        ' 
        '------------------------------------------------------------------------------------------------------------------------
        Public Overloads Shared Function CreateGxBooleanObject(ByVal xmlGxPage As Global.System.Xml.XmlElement, ByVal strNodeName As String, _
                ByVal intX As Integer, ByVal intY As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, _
                ByVal strImageActiveUrl As String, ByVal strImageInactiveUrl As String, ByRef xmlProperties As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement
            ' Builds the node by hand rather than through CreateNode. The release therefore comes
            ' from the default module versions instead of a station, and position and size are
            ' written as property children.
            Dim strCoreRuntimeRelease As String = ModuleReleaseVersions.GetDefaults.coreRuntime

            Dim xmlNode As Global.System.Xml.XmlElement = CreateChildElementNode(xmlGxPage, "node")
            ' The four attributes are set directly. No x or y attribute is added; the position
            ' goes only into the properties below.
            SetAttributeValue(xmlNode, "name", strNodeName, True)
            SetAttributeValue(xmlNode, "class", "tridium.gx.GxBoolean", True)
            SetAttributeValue(xmlNode, "module", "coreRuntime", True)
            SetAttributeValue(xmlNode, "release", strCoreRuntimeRelease, True)

            ' Assigned to the ByRef parameter so the caller receives the properties element and
            ' can add more children.
            xmlProperties = CreateChildElementNode(xmlNode, "properties")

            '---------------------------------------------------------------------
            '   <position>                 c
            '    <x>-435</x>              c
            '    <y>-70</y>               c
            '   </position>	               c
            '---------------------------------------------------------------------
            Dim xmlPosition As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "position")
            ' Coordinates are written with Integer ToString, so -435 becomes -435.
            CreateChildElementNode(xmlPosition, "x").InnerText = intX.ToString
            CreateChildElementNode(xmlPosition, "y").InnerText = intY.ToString

            '---------------------------------------------------------------------
            '   <size>                     c
            '    <width>29</width>        c
            '    <height>29</height>      c
            '   </size>                    c
            '---------------------------------------------------------------------
            Dim xmlSize As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "size")
            ' Width and height are always written, even when zero.
            CreateChildElementNode(xmlSize, "width").InnerText = intWidth.ToString
            CreateChildElementNode(xmlSize, "height").InnerText = intHeight.ToString

            '---------------------------------------------------------------------
            '    <activeImage>              c
            '    	<url>egx:/rc_48.jpg</url> c
            '   </activeImage>	            c
            '---------------------------------------------------------------------
            If Not strImageActiveUrl = String.Empty Then
                ' Each image is optional: an empty or Nothing URL omits its wrapper entirely, so a
                ' node may end up with one image, both or neither.
                Dim xmlActiveImage As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "activeImage")
                CreateChildElementNode(xmlActiveImage, "url").InnerText = strImageActiveUrl
            End If

            '---------------------------------------------------------------------
            '   <inactiveImage>            c
            '    	<url>egx:/rc_49.jpg</url> c
            '   </inactiveImage>	        c
            '---------------------------------------------------------------------
            If Not strImageInactiveUrl = String.Empty Then
                Dim xmlInactiveImage As Global.System.Xml.XmlElement = CreateChildElementNode(xmlProperties, "inactiveImage")
                CreateChildElementNode(xmlInactiveImage, "url").InnerText = strImageInactiveUrl
            End If

            ' Returns the node; the hand-built properties element reaches the caller through
            ' xmlProperties.
            Return xmlNode
        End Function


        '-----------------------------------------------------------------------
        ' Create a GxFloat object within the Niagara station.  
        '
        ' Example:
        '
        '	<node name="GxFloat3" class="tridium.gx.GxFloat" module="coreRuntime" release="2.3.1149" x="0" y="0">
        '		<properties> 
        '			<position>             c
        '				<x>0</x>             c
        '				<y>0</y>             c
        '			</position>            c
        '			<ranges>               c
        '				<set>                c
        '					<GxRangeType>      c
        '						<low>0.0</low>   c
        '						<high>60.0</high>c
        '						<color>          c
        '							<blue>0</blue> c
        '							<green>255</green>c
        '							<red>255</red> c
        '						</color>         c
        '						<image>          c
        '							<url>builtin:</url>c
        '						</image>         c
        '					</GxRangeType>     c
        '					<GxRangeType>      c
        '						<low>60.0</low>  c
        '						<high>70.0</high>c
        '					</GxRangeType>     c
        '					<GxRangeType>      c
        '						<low>70.0</low>  c
        '						<high>100.0</high>c
        '					</GxRangeType>     c
        '				</set>               c
        '			</ranges>              c
        '		</properties>            c
        '	</node>                    c
        '
        '-----------------------------------------------------------------------------
        Public Shared Function CreateGxFloatObject(ByVal xmlGxPage As Global.System.Xml.XmlElement, _
                            ByVal params As GxFloatParams, ByRef xmlProperties As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement
            ' CreateNode supplies xmlProperties. The ranges element and its set child are then
            ' obtained with FindChildElementByName, and every GxRangeType below is appended under
            ' set.
            Dim xmlNode As Global.System.Xml.XmlElement = CreateNode(xmlGxPage, params, xmlProperties)
            Dim xmlRanges As Global.System.Xml.XmlElement = FindChildElementByName(xmlProperties, "ranges", True)
            Dim xmlSet As Global.System.Xml.XmlElement = FindChildElementByName(xmlRanges, "set", True)

            '------------------------------------------------------------------------------------------
            ' Add sensor ranges
            '
            '     <ranges>               c
            '      <set>                c
            '       <GxRangeType>      c
            '        <low>0.0</low>   c
            '        <high>60.0</high>c
            '        <color>          c
            '         <blue>0</blue> c
            '         <green>255</green>c
            '         <red>255</red> c
            '        </color>         c
            '        <image>          c
            '         <url>builtin:</url>c
            '        </image>         c
            '       </GxRangeType>     c
            '
            '------------------------------------------------------------------------------------------
            For Each gxRange As GxFloatParams.GxFloatRange In params.Ranges
                ' Writes one GxRangeType per entry in params.Ranges, in list order; an empty list
                ' leaves set with no children.
                Dim xmlGxRangeType As Global.System.Xml.XmlElement = CreateChildElementNode(xmlSet, "GxRangeType")
                ' Low and High are formatted with Double ToString under the current culture, so a
                ' bound of 60 is written as 60.
                SetChildNodeText(xmlGxRangeType, "low", gxRange.Low.ToString, True)
                SetChildNodeText(xmlGxRangeType, "high", gxRange.High.ToString, True)

                ' Color is emitted only when it differs from Color.Empty. AddRange never sets it,
                ' so colors appear only when set on the range object directly.
                If gxRange.Color <> Color.Empty Then
                    AppendColorElement(xmlGxRangeType, "color", gxRange.Color)
                End If

                ' The image wrapper appears only for a non-empty URL, as in CreateGxImage.
                If Not gxRange.ImageUrl = String.Empty Then
                    Dim xmlImage As Global.System.Xml.XmlElement = CreateChildElementNode(xmlGxRangeType, "image")
                    CreateChildElementNode(xmlImage, "url").InnerText = gxRange.ImageUrl
                End If
            Next

            Return xmlNode
        End Function


        '-----------------------------------------------------------------------
        ' 	<node name="BarGraph" class="tridium.gx.GxBarGraph" module="coreRuntime" release="1.3.9.2" x="-255" y="15">
        '		<properties> 
        '			<position>
        '				<x>-255</x>
        '				<y>15</y>
        '			</position>
        '			<size>
        '				<height>318</height>
        '				<width>75</width>
        '			</size>
        '			<foregroundColor> 
        '				<blue>0</blue> 
        '				<green>0</green> 
        '				<red>0</red> 
        '			</foregroundColor>
        '			<backgroundColor> 
        '				<blue>255</blue> 
        '				<green>255</green> 
        '				<red>255</red> 
        '			</backgroundColor>
        '			<labelsColor> 
        '				<blue>0</blue> 
        '				<green>0</green> 
        '				<red>0</red> 
        '			</labelsColor>
        '			<orientation>auto</orientation> 
        '			<minValue>0.</minValue>
        '			<maxValue>100.</maxValue>
        '			<showLabels>true</showLabels>
        '		</properties>
        '	</node>
        '-----------------------------------------------------------------------
        Public Shared Function CreateGxBarGraphObject(ByVal xmlGxPage As Global.System.Xml.XmlElement, _
                            ByVal params As GxBarGraphParams, ByRef xmlProperties As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement
            ' Unlike the optional parts of the other creators, every child below is written
            ' unconditionally. All three colors, the orientation, the limits and showLabels are
            ' always requested, even while a color is still Color.Empty.
            Dim xmlNode As Global.System.Xml.XmlElement = Node.CreateNode(xmlGxPage, params, xmlProperties)

            Node.AppendColorElement(xmlProperties, "foregroundColor", params.ForegroundColor)
            Node.AppendColorElement(xmlProperties, "backgroundColor", params.BackgroundColor)
            Node.AppendColorElement(xmlProperties, "labelsColor", params.LabelsColor)

            ' Enum ToString lowered gives auto, vertical or horizontal, matching the element text
            ' in the example above.
            CreateChildElementNode(xmlProperties, "orientation").InnerText = params.Orientation.ToString.ToLower
            ' Min and max use Double ToString, so the defaults 0 and 100 are written as 0 and 100.
            CreateChildElementNode(xmlProperties, "minValue").InnerText = params.MinValue.ToString
            CreateChildElementNode(xmlProperties, "maxValue").InnerText = params.MaxValue.ToString
            ' Lowering True gives true.
            CreateChildElementNode(xmlProperties, "showLabels").InnerText = params.ShowLabels.ToString.ToLower

            Return xmlNode
        End Function


        '-----------------------------------------------------------------------
        ' Additional parameter data classes for GX objects.
        '-----------------------------------------------------------------------
        Public Class GxBarGraphParams : Inherits Node.NodeParams
            ''' <summary>
            ''' The member names, lowered, are the literal orientation text written by
            ''' CreateGxBarGraphObject, so renaming a member changes the XML.
            ''' </summary>
            Public Enum GxBarGraphOrientation
                Auto
                Vertical
                Horizontal
            End Enum

            Public Sub New(ByVal strNodeName As String, ByVal intX As Integer, ByVal intY As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer)
                MyBase.New(strNodeName, "tridium.gx.GxBarGraph", intX, intY, intWidth, intHeight, "coreRuntime")
            End Sub

            ''' <summary>
            ''' The colors stay Color.Empty unless set, and are still passed to AppendColorElement.
            ''' </summary>
            Public ForegroundColor As Color = Color.Empty
            Public BackgroundColor As Color = Color.Empty
            Public LabelsColor As Color = color.Empty

            Public Orientation As GxBarGraphOrientation = GxBarGraphOrientation.Auto
            ''' <summary>
            ''' The defaults give a 0 to 100 scale with labels shown.
            ''' </summary>
            Public MinValue As Double = 0
            Public MaxValue As Double = 100
            Public ShowLabels As Boolean = True
        End Class


        '-----------------------------------------------------------------------
        'GxText5
        '-----------------------------------------------------------------------
        Public Overloads Shared Function CreateGxTextObject(ByVal xmlGxPage As Global.System.Xml.XmlElement, _
                            ByVal params As GxTextParams, ByRef xmlProperties As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement
            ' Builds the base node first. The properties element that comes back through
            ' xmlProperties then receives text, colors, font, justification and border width, in
            ' that order.
            Dim xmlNode As Global.System.Xml.XmlElement = Node.CreateNode(xmlGxPage, params, xmlProperties)

            '----------------------------------------------------------------------------
            ' Text and Font
            '----------------------------------------------------------------------------
            If Not params.Text = String.Empty Then
                ' Skipped for empty text, so a node built with an empty string carries no text
                ' element.
                SetChildNodeText(xmlProperties, "text", params.Text, True)
            End If

            '----------------------------------------------------------------------------
            ' Foreground, background, and border color for filled rectangles and other
            ' objects
            '----------------------------------------------------------------------------
            Node.AppendColorElement(xmlProperties, "foregroundColor", params.TextColor)
            ' TextColor above goes out as foregroundColor. These three color elements are
            ' requested on every call, whatever the color values.
            Node.AppendColorElement(xmlProperties, "backgroundColor", params.BackColor)
            Node.AppendColorElement(xmlProperties, "borderColor", params.BorderColor)

            ' The font is written only when a font name is given; size, bold and italics have no
            ' effect without a name.
            If Not params.FontName = String.Empty Then
                Node.AppendFontElement(xmlProperties, params.FontName, params.FontSize, params.FontBold, params.FontItalics)
            End If

            '----------------------------------------------------------------------------
            '                           right                      left
            ' <justification>left</justification> 
            '                           bottom                    top
            ' <verticalJustification>top</verticalJustification> 
            '----------------------------------------------------------------------------
            If Not params.TextAlignment = String.Empty Then
                ' TextAlignment has no initializer and so starts as Nothing, which VB string
                ' comparison treats as empty, so justification is omitted until an alignment is
                ' set. The text is written as given, with no check against the allowed values.
                CreateChildElementNode(xmlProperties, "justification").InnerText = params.TextAlignment
            End If


            '----------------------------------------------------------------------------
            ' Misc
            '----------------------------------------------------------------------------
            CreateChildElementNode(xmlProperties, "borderWidth").InnerText = params.BorderWidth.ToString

            ' borderWidth above is always written, as 0 when never set.
            Return xmlNode
        End Function


        '------------------------------------------------------------------------------------------------------------------------
        ' Adds a text node
        '------------------------------------------------------------------------------------------------------------------------
        Public Overloads Shared Function CreateGxTextObject(ByVal xmlGxPage As Global.System.Xml.XmlElement, ByVal strNodeName As String, _
                                                ByVal intX As Integer, ByVal intY As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, _
                                                ByVal strText As String, Optional ByRef xmlProperties As Global.System.Xml.XmlElement = Nothing) As Global.System.Xml.XmlElement
            ' Wraps the parameter form. It builds GxTextParams with the size and text, leaves
            ' every color, font, alignment and border value at its default, then delegates.
            Dim params As New GxTextParams(strNodeName, intX, intY, intWidth, intHeight, strText)
            ' xmlProperties is passed through by reference, so the caller still receives the
            ' properties element.
            Dim xmlNode As Global.System.Xml.XmlElement = CreateGxTextObject(xmlGxPage, params, xmlProperties)
            Return xmlNode
        End Function


        '-----------------------------------------------------------------------
        ' Additional parameter data classes for GX objects.
        '-----------------------------------------------------------------------
        Public Class GxTextParams : Inherits Node.NodeParams
            ''' <summary>
            ''' Bit flags for OverrideValues, combinable with Or. All is -1, with every bit set, so
            ''' And with any flag is nonzero. Font Or Colors gives 5, which copies the font and
            ''' color groups and skips Border, since 5 And 2 is 0.
            ''' </summary>
            Public Enum OverrideValuesFlags
                All = -1
                Font = 1
                Border = 2
                Colors = 4
                Size = 8
                TextAlignment = 16
            End Enum

            ''' <summary>
            ''' Without a size, the base constructor overload lacking width and height is used.
            ''' </summary>
            Public Sub New(ByVal strNodeName As String, ByVal intX As Integer, ByVal intY As Integer, ByVal strText As String)
                MyBase.New(strNodeName, "tridium.gx.GxText", intX, intY, "coreRuntime")
                Text = strText
            End Sub

            ''' <summary>
            ''' With a size, the base overload taking width and height is used. The second
            ''' CreateGxTextObject overload always goes through this constructor.
            ''' </summary>
            Public Sub New(ByVal strNodeName As String, ByVal intX As Integer, ByVal intY As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal strText As String)
                MyBase.New(strNodeName, "tridium.gx.GxText", intX, intY, intWidth, intHeight, "coreRuntime")
                Text = strText
            End Sub

            ''' <summary>
            ''' Copies selected groups of settings from another GxTextParams, leaving this
            ''' instance's name, position and Text untouched. Each group is tested separately with
            ''' And, so with flags 0 nothing is copied.
            ''' </summary>
            Public Sub OverrideValues(ByVal paramsCopyFrom As GxTextParams, intFlags As GxTextParams.OverrideValuesFlags)
                If (intFlags And GxTextParams.OverrideValuesFlags.Font) > 0 Then
                    FontName = paramsCopyFrom.FontName
                    FontSize = paramsCopyFrom.FontSize
                    FontBold = paramsCopyFrom.FontBold
                    FontItalics = paramsCopyFrom.FontItalics
                End If

                If (intFlags And GxTextParams.OverrideValuesFlags.Border) > 0 Then
                    BorderColor = paramsCopyFrom.BorderColor
                    BorderWidth = paramsCopyFrom.BorderWidth
                End If

                If (intFlags And GxTextParams.OverrideValuesFlags.Colors) > 0 Then
                    BackColor = paramsCopyFrom.BackColor
                    TextColor = paramsCopyFrom.TextColor
                End If

                If (intFlags And GxTextParams.OverrideValuesFlags.Size) > 0 Then
                    ' Width and Height are the inherited NodeParams values, so the Size flag
                    ' copies the base size.
                    Width = paramsCopyFrom.Width
                    Height = paramsCopyFrom.Height
                End If

                If (intFlags And GxTextParams.OverrideValuesFlags.TextAlignment) > 0 Then
                    TextAlignment = paramsCopyFrom.TextAlignment
                End If
            End Sub

            ''' <summary>
            ''' Text defaults to empty, which CreateGxTextObject treats as no text element.
            ''' </summary>
            Public Text As String = String.Empty
            Public TextAlignment As String
            Public TextColor As Color = Color.Empty
            Public BackColor As Color = Color.Empty
            Public BorderColor As Color = color.Empty
            ''' <summary>
            ''' BorderWidth and FontSize start at 0. BorderWidth is always emitted, while FontSize
            ''' appears only through the font element when FontName is set.
            ''' </summary>
            Public BorderWidth As Integer
            Public FontName As String = String.Empty
            Public FontSize As Double
            Public FontBold As Boolean
            Public FontItalics As Boolean
        End Class
    End Class


    '--------------------------------------------------------------------------------
    ' Logs
    '
    ' Classes used to create log nodes in Niagara XML file
    '
    '  <node name="AnalogLog1" class="tridium.apps.AnalogLogNode" module="coreRuntime" release="2.2.854" x="0" y="200">
    '  	<properties>      
    '  		<position>
    '  			<x>0</x>
    '  			<y>200</y>
    '  		</position>   
    '  		<size>
    '  			<height>74</height>
    '  			<width>200</width>
    '  		</size>
    '  		<collectionModeOption>interval</collectionModeOption>
    '  		<maxRecordCount>1980</maxRecordCount>
    '  		<logCOVIncrement>0.5</logCOVIncrement>
    '  		<stopWhenDisabled>yes</stopWhenDisabled> 
    '   </properties>	              
    ' </node>                       
    '--------------------------------------------------------------------------------
    Partial Public Class Logs

        '--------------------------------------------------------
        '--------------------------------------------------------
        Public Shared Function CreateAnalogLog(ByVal xmlParent As Global.System.Xml.XmlElement, _
                                                ByVal params As LogParams, ByRef xmlProperties As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement
            ' The class is assigned on the caller's params before CreateNode, which builds the
            ' node from params. The node therefore gets the analog log class whatever Class held
            ' before.
            params.Class = "tridium.apps.AnalogLogNode"
            Dim xmlNode As Global.System.Xml.XmlElement = Node.CreateNode(xmlParent, params, xmlProperties)

            '----------------------------------------------------------------------------
            ' Set the collection mode default to interval
            '----------------------------------------------------------------------------
            If params.CollectionMode = LogCollectionMode.None Then
                ' Done after CreateNode but before AddLogProperties, so the default reaches the
                ' properties that AddLogProperties writes. It also changes the caller's params: if
                ' they are reused for another log, they keep interval instead of falling back to
                ' that creator's own default.
                params.CollectionMode = LogCollectionMode.interval
            End If

            '----------------------------------------------------------------------------
            ' Add common properties
            '----------------------------------------------------------------------------
            AddLogProperties(xmlProperties, params)

            Return xmlNode
        End Function


        '--------------------------------------------------------
        '--------------------------------------------------------
        Public Shared Function CreateBinaryLog(ByVal xmlParent As Global.System.Xml.XmlElement, _
                                                ByVal params As LogParams, ByRef xmlProperties As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement
            ' Same pattern as CreateAnalogLog with the binary log class; the only other difference
            ' is the default collection mode.
            params.Class = "tridium.apps.BinaryLogNode"
            Dim xmlNode As Global.System.Xml.XmlElement = Node.CreateNode(xmlParent, params, xmlProperties)

            '----------------------------------------------------------------------------
            ' Set the collection mode default to COV
            '----------------------------------------------------------------------------
            If params.CollectionMode = LogCollectionMode.None Then
                ' Binary logs default to change_of_value rather than interval; an explicitly
                ' chosen mode is kept.
                params.CollectionMode = LogCollectionMode.change_of_value
            End If

            '----------------------------------------------------------------------------
            ' Add common properties
            '----------------------------------------------------------------------------
            AddLogProperties(xmlProperties, params)

            Return xmlNode
        End Function


        '--------------------------------------------------------
        '--------------------------------------------------------
        Public Shared Function CreateMultistateLog(ByVal xmlParent As Global.System.Xml.XmlElement, _
                                                ByVal params As LogParams, ByRef xmlProperties As Global.System.Xml.XmlElement) As Global.System.Xml.XmlElement
            ' Multistate logs follow the analog pattern, including the interval default.
            params.Class = "tridium.apps.MultistateLogNode"
            Dim xmlNode As Global.System.Xml.XmlElement = Node.CreateNode(xmlParent, params, xmlProperties)

            '----------------------------------------------------------------------------
            ' Set the collection mode default to interval
            '----------------------------------------------------------------------------
            If params.CollectionMode = LogCollectionMode.None Then
                params.CollectionMode = LogCollectionMode.interval
            End If

            '----------------------------------------------------------------------------
            ' Add common properties
            '----------------------------------------------------------------------------
            AddLogProperties(xmlProperties, params)

            Return xmlNode
        End Function
    End Class
End Class
End Namespace
