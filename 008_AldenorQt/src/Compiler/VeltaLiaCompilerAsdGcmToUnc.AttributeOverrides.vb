' Generates Niagara override objects for the attributes of GCM logic blocks, then queues links
' from receive blocks to the attributes they read. GenerateGcmAttributeOverrides takes each
' setpoint chosen for a block and creates an APT (analog) or DPT (digital) node at the shared page
' cursor. It fills in the node's default and override values and links the node to the block's own
' XML element, to a sub-object of it, or to the attribute's existing link source. It then rewrites
' the attribute's PmGenLinkSwid and PmGenLinkProperty so that later links target the override node
' instead of the block. GenerateReceiveBlockLinks reads those recorded values for RNET and POLL
' blocks and adds deferred links, so it must run after the override pass has set them.
Imports System.Xml
Imports Aldenor.Types
Imports Aldenor.Xml.SwXml
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks.Points
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node
Imports Aldenor.Qt.Node.Setpoints
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.Utilities
Imports Aldenor.Qt.Types
Imports Aldenor.Qt.Compiler
Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc

#Region "Private Classes"


    ''' <summary>
    ''' Layout dimensions for device pages, in the same coordinate units as the node positions and
    ''' the 112-unit vertical steps used by the override generator below.
    ''' </summary>
    Public Class AsdDevicePageLayoutParameters
        Public Const PageWidth As Integer = 1500
        Public Const PageHeight As Integer = 1500

        Public Const PageYOffset As Integer = 112

        ''' <summary>
        ''' The usable height below the top offset: 1500 page height minus the 112 offset gives
        ''' 1388.
        ''' </summary>
        Public Const PageYArea As Integer = 1388

        Public Const DeviceColumnExtraWidth As Integer = 80
        Public Const ColumnLeftMargin As Integer = 96

        Public Const BlockVerticalSpacing As Integer = 48

        Public Const LeftMargin As Integer = 80
    End Class


#End Region

#Region "References"

    Partial Public Class Lon

    End Class

    Partial Public Class GcmBlocks

        ''' <summary>
        ''' Creates the override objects for one block. genParams supplies the setpoint list, the
        ''' attribute table, the page cursor and the page root container. boolIsDeviceBlock selects
        ''' the block-type offsets, which are used only to place the flex ancillary objects of
        ''' bypass setpoints.
        ''' </summary>
        Public Shared Sub GenerateGcmAttributeOverrides(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, _
                ByVal block As VeltaLiaAsdBlockNode, ByVal boolIsDeviceBlock As Boolean)

            ' Once-only guard. The flag is set before any work is done, so a second call returns
            ' at once, even when the first call found no setpoints or failed on every attribute.
            If block.PmGenAttributeOverridesGenerated Then
                Exit Sub
            End If
            block.PmGenAttributeOverridesGenerated = True

            ' Only setpoints that belong to this GCM and this block are returned. An empty list
            ' ends the method with the flag already set.
            Dim setpoints As VeltaLiaSetpointList = genParams.PmcParams.Setpoints.FindGcmInputOutputAndParameterSetpoints(genParams.Gcm.GcmName, block)

            If setpoints.Count = 0 Then
                Exit Sub
            End If

            ' Using the Device:     "ZONE2:ZN2-1 LOOP ON RCSET:1RCSET"
            ' generate three items for each item in the RCSET setpoint group
            ' the three items are:
            '       1) "ZONE2:ZN2-1 LOOP ON RCSET:ADPTHI"
            '                       ---PT+---APT Obj---+----DPT Obj+----FAN+
            '                           |          |   |          |   |    |
            '                       PT:ZONE2                       |       FAN1
            '                      /               ---+----------+------+
            '       2) "ZONE2:ZN2-1 LOOP ON RCSET:ADPTMED"         |
            '                      \               ---+----------+------+
            '                           |          |   |          +------+------------------+
            '                       ---PT+---APT Obj---------------------+---FlexAnalog Obj---PT
            '                      /               ---+----------+
            '       3) "ZONE2:ZN2-1 LOOP ON RCSET:ADPTLO"
            '

            Dim attributeEntry As PmCompilerAsdBlockAttributeTable = genParams.PmcParams.GcmBlockAttributeTable

            ' Defaults for blocks that are not device blocks. They only take part in the positions
            ' of FlexAnalog and FlexBoolean ancillary objects, as overrideX + 112 and overrideY +
            ' 16.
            Dim overrideX As Integer = 0
            Dim overrideY As Integer = -112


            ' Device blocks get offsets by block type. For example, ZONE2 places a flex object at
            ' (-48 + 112, 320 + 16) = (64, 336). An unlisted type such as XYZ uses (-48, 416),
            ' giving (64, 432). LIM reaches Stop and assigns nothing, so it keeps the defaults if
            ' execution goes on.
            If boolIsDeviceBlock Then
                Select Case block.BlockType.Value
                    Case "ZONE2" ' should get this from internal table
                        overrideX = -48
                        overrideY = 320
                    Case "PEM1"
                        overrideY = 416
                    Case "FLO2"
                        overrideY = 492
                    Case "LIM"  ' is a compare block
                        Stop
                    Case Else
                        overrideX = -48
                        overrideY = 416
                End Select
            End If

            For Each setpoint As VeltaLiaSetpointNode In setpoints

                ' Setpoints not flagged for generation are skipped with no report.
                If Not setpoint.PmGenGenerate.Value Then
                    Continue For
                End If


                ' The attribute is looked up by the setpoint's GCM attribute name. If it is
                ' missing, the error is recorded on the setpoint rather than the attribute,
                ' because there is no attribute to carry it.
                Dim attribute As VeltaLiaAsdBlockAttributeNode = block.Attributes(setpoint.GcmAttributeName.Value)

                If attribute Is Nothing Then
                    setpoint.PmGenSetpointReportNote = "Unable to find attribute for setpoint " & setpoint.DisplayName
                    setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.ErrorDataNotFound
                    Continue For
                End If

                Dim subExtraVar As String = String.Empty
                Dim ate As PmCompilerAsdBlockAttributeTableEntry = Nothing
                ' subExtraVar works as an error channel. It starts empty, and any text left in it
                ' after GetEntry or AttributeValueTextToNiagaraXmlValue is treated as a failure
                ' message.
                ate = attributeEntry.GetEntry(attribute.ParentBlock.BlockType.Value, attribute.AttributeName.Value, subExtraVar)

                ' A missing table entry and a non-empty message are handled the same way: the
                ' attribute is marked not found and no override node is created.
                If ate Is Nothing OrElse subExtraVar <> String.Empty Then
                    attribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                    attribute.PmGenAttributeReportNote = "Unable to find Attribute Table Entry"
                    Continue For
                End If

                ' The block's generated element, used as the link source or target whenever the
                ' table entry names a property or a sub-object.
                Dim ptUncElement As System.Xml.XmlElement = block.PmGenXmlElement

                ' The data type decides between an analog APT with AV/AINP slots and a digital DPT
                ' with DV/DINP slots. The two branches otherwise follow the same steps.
                Select Case setpoint.DataType.Value
                    Case VeltaLiaEngineeringPointDataType.Analog

                        Dim aptPropertiesElement As System.Xml.XmlElement = Nothing
                        ' The node is named "OVR_" + block type and name + "_" + attribute name.
                        ' It is placed at the current cursor position in the page root container.
                        Dim aptParams As New VeltaLiaNiagaraXmlFile.Node.NodeParams( _
                            "OVR_" & block.BlockTypeAndNameForNiagara & "_" & setpoint.GcmAttributeName.Value, _
                            NiagaraClassNames.Aldenor.Gcm.GetClassName("APT"), genParams.Cursor.XInt, genParams.Cursor.YInt, "coreRuntime", "")

                        ' aptPropertiesElement starts as Nothing and is used after this call by
                        ' SetUnits and SetChildNodeText, so those steps rely on CreateNode
                        ' supplying the properties element through this argument.
                        Dim aptUncElement As System.Xml.XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode( _
                            genParams.PageRootBlock.PmGenPageRootContainerXmlElement, aptParams, aptPropertiesElement)

                        ' Moves the shared cursor so the next override node on the page gets its
                        ' own position.
                        genParams.Cursor.MoveNext()

                        ' Set DPT here and let it go to the points
                        Dim unitsTableEntry As VeltaLiaEngineeringUnitsTableEntry = setpoint.GetUnits(genParams.PmcParams.UnitsTable)

                        ' Units are written only when the setpoint resolves to an entry in the
                        ' units table. Precision is always written.
                        If Not unitsTableEntry Is Nothing Then
                            SetUnits(aptPropertiesElement, unitsTableEntry.NiagaraEngUnitsEnum)
                        End If

                        SetDecimalFormatPrecision(aptPropertiesElement, setpoint.Precision.Value)

                        ' For attributes of type "O", no default value is written; the branch is
                        ' empty.
                        If attribute.AttributeType.Value = "O" Then
                            ' ignore, if O make sure it's not an L1 
                            ' and hope the functional workaround is 
                            ' getting the constant as it should
                            ' get the constant via the L1
                        Else
                            ' note that expression values will be extracted via the expression and ignored
                            ' here
                            If attribute.ValueIsConstant OrElse attribute.ValueIsEmpty Then
                                Dim backup As String = attribute.AttributeValue.Value
                                Dim aiValue As String = ate.AttributeValueTextToNiagaraXmlValue(attribute.AttributeValue.Value, subExtraVar)

                                ' Exit Select leaves the whole data-type Select. The APT node
                                ' already created stays on the page, but no link is made, the
                                ' attribute's link target is not updated, and no ancillary entry
                                ' is added.
                                If subExtraVar <> String.Empty Then
                                    attribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                                    attribute.PmGenAttributeReportNote = subExtraVar
                                    Exit Select
                                End If

                                SetChildNodeText(aptPropertiesElement, "defaultAINP", aiValue, True)
                                ' The hold flag from the compiler parameters is written as
                                ' lowercase text, "true" or "false". The converted value is also
                                ' stored as the last override value.
                                SetChildNodeText(aptPropertiesElement, "HoldOverrideValue", genParams.PmcParams.AptDptHoldOverride.ToString.ToLower, True)
                                SetChildNodeText(aptPropertiesElement, "LastOverrideValue", aiValue, True)
                            Else
                                ' The setpoint's default value string is parsed as a double, with
                                ' 0 given as the second argument.
                                SetChildNodeText(aptPropertiesElement, "defaultAINP", SwDouble.Parse(setpoint.DefaultValueString, 0).ToString, True)
                            End If
                        End If

                        ' The setpoint type decides the link direction. For AI, AO and ParAnalog,
                        ' the block's value feeds the APT's AV slot and the attribute is
                        ' redirected to the APT's AINP. GcmParameter uses the reverse pairing,
                        ' described further down.
                        Select Case setpoint.SetpointType.Value
                            Case VeltaLiaSetpointType.AI, VeltaLiaSetpointType.AO, VeltaLiaSetpointType.ParAnalog

                                ' The link source is chosen in this order: first a sub-object path
                                ' "<block swid>/<subSwid>.<property>", then a property directly on
                                ' the block element, and otherwise the attribute's existing link
                                ' source in PmGenLinkSwidEx.
                                If ate.PmGenSubSwid() <> String.Empty Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(aptUncElement, _
                                        "AV", GetSwid(ptUncElement) & "/" & ate.PmGenSubSwid() & "." & ate.PmGenProperty)
                                ElseIf ate.PmGenProperty <> String.Empty Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(aptUncElement, _
                                        "AV", ptUncElement, ate.PmGenProperty)
                                Else
                                    ' A directly bound LON network variable gets a local bind link
                                    ' instead of a smart link. Its link type then becomes
                                    ' AptOverride, so later code sees that the binding now passes
                                    ' through the override.
                                    If attribute.LonNv IsNot Nothing AndAlso attribute.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.Direct Then
                                        VeltaLiaNiagaraXmlFile.Links.AddLonLocalBindLink(aptUncElement, "AV", attribute.PmGenLinkSwidEx)
                                        attribute.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.AptOverride
                                    Else
                                        VeltaLiaNiagaraXmlFile.Links.AddSmartLink(aptUncElement, _
                                            "AV", attribute.PmGenLinkSwidEx)
                                    End If
                                End If

                                ' From here on, anything that links to this attribute, such as
                                ' RNET receive links, resolves to the APT's AINP slot rather than
                                ' to the block.
                                attribute.PmGenLinkSwid = GetSwid(aptUncElement)
                                attribute.PmGenLinkProperty = "AINP"

                            Case VeltaLiaSetpointType.ByPassParAnalog

                                Dim flexAnalogPropertiesElement As System.Xml.XmlElement = Nothing
                                ' The FlexAnalog node is placed 112 units to the right of the APT
                                ' and 16 units lower.
                                Dim flexAnalogParams As New VeltaLiaNiagaraXmlFile.Node.NodeParams( _
                                    "OVR_" & block.BlockTypeAndNameForNiagara & "_" & setpoint.GcmAttributeName.Value & "_Flex", _
                                    "tridiumx.programlib.control.FlexAnalogNode", aptParams.X + 112, aptParams.Y + 16, "coreRuntime", "")

                                Dim flexAnalogUnc As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode( _
                                    genParams.PageRootBlock.PmGenPageRootContainerXmlElement, flexAnalogParams, flexAnalogPropertiesElement)

                                ' Recorded as an ancillary object of the block, at the block-type
                                ' offsets chosen above.
                                block.PmGenAncillaryObjects.Add(New PmCompilerAncillaryObject( _
                                    PmCompilerAncillaryObject.AncillaryObjectTypes.FlexAnalog, flexAnalogUnc, _
                                    overrideX + 112, overrideY + 16, 48))

                                ' The flex node reads the APT's AV slot as its propertyInput and
                                ' takes the block property, or the sub-object property, as its
                                ' link. Unlike the AI case, there is no fallback to
                                ' PmGenLinkSwidEx, even when the property is empty.
                                VeltaLiaNiagaraXmlFile.Links.AddSmartLink(flexAnalogUnc, "propertyInput", _
                                    aptUncElement, "AV")

                                If ate.PmGenSubSwid() <> String.Empty Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(flexAnalogUnc, "link", _
                                        GetSwid(ptUncElement) & "/" & ate.PmGenSubSwid() & "." & ate.PmGenProperty)
                                Else
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(flexAnalogUnc, "link", _
                                        ptUncElement, ate.PmGenProperty)
                                End If
                                attribute.PmGenLinkSwid = GetSwid(aptUncElement)
                                attribute.PmGenLinkProperty = "AINP"

                            ' Discrete bypass setpoints reach Stop in the analog branch and get no
                            ' links. The APT is still stored and stacked below.
                            Case VeltaLiaSetpointType.ByPassParDiscrete
                                Stop
                            ' Nothing here matches the enum's default zero value. For these types
                            ' the source feeds the APT's AINP slot, and the attribute is
                            ' redirected to AV, the reverse of the AI/AO pairing.
                            Case VeltaLiaSetpointType.Unknown, Nothing, VeltaLiaSetpointType.GcmParameter

                                If ate.PmGenSubSwid() <> String.Empty Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(aptUncElement, _
                                        "AINP", GetSwid(ptUncElement) & "/" & ate.PmGenSubSwid() & "." & ate.PmGenProperty)
                                ElseIf ate.PmGenProperty <> String.Empty Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(aptUncElement, _
                                        "AINP", ptUncElement, ate.PmGenProperty)
                                Else
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(aptUncElement, _
                                        "AINP", attribute.PmGenLinkSwidEx)
                                End If

                                attribute.PmGenLinkSwid = GetSwid(aptUncElement)
                                attribute.PmGenLinkProperty = "AV"
                            Case Else
                                Stop
                        End Select

                        ' Stores the APT node on the setpoint so later steps can find the override
                        ' created for it.
                        setpoint.PmGenXmlAptUnc = aptUncElement

                        ' The offset is lowered by 112 before each entry is added, so each
                        ' override on the block stacks 112 units above the previous one. The entry
                        ' reads its Y position from the attribute's parent block.
                        block.PmGenAncillaryObjects.TopCursorYOffset -= 112
                        block.PmGenAncillaryObjects.Add(New PmCompilerAncillaryObject( _
                            PmCompilerAncillaryObject.AncillaryObjectTypes.Apt, _
                            aptUncElement, 0, attribute.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset, 112))

                    ' The digital branch mirrors the analog one, using a DPT, the DV/DINP slots
                    ' and FlexBoolean for bypass setpoints.
                    Case VeltaLiaEngineeringPointDataType.Digital

                        Dim dptPropertiesElement As System.Xml.XmlElement = Nothing
                        Dim dptParams As New VeltaLiaNiagaraXmlFile.Node.NodeParams( _
                            "OVR_" & block.BlockTypeAndNameForNiagara & "_" & setpoint.GcmAttributeName.Value, _
                            NiagaraClassNames.Aldenor.Gcm.GetClassName("DPT"), genParams.Cursor.XInt, genParams.Cursor.YInt, "coreRuntime", "")

                        Dim dptUncElement As System.Xml.XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode( _
                            genParams.PageRootBlock.PmGenPageRootContainerXmlElement, dptParams, dptPropertiesElement)

                        genParams.Cursor.MoveNext()

                        ' The setpoint's active and inactive texts label the DPT's two states.
                        SetActiveInactiveText(dptPropertiesElement, setpoint.ActiveText.Value, setpoint.InactiveText.Value)

                        If attribute.AttributeType.Value = "O" Then
                            ' ignore, if O make sure it's not an L1 
                            ' and hope the functional workaround is 
                            ' getting the constant as it should
                            ' get the constant via the L1
                        Else
                            ' Unlike the analog branch, only constant values are converted here.
                            ' An empty value goes to the setpoint default.
                            If attribute.ValueIsConstant Then
                                ' note that expression values will be extracted via the expression and ignored
                                ' here
                                Dim backup As String = attribute.AttributeValue.Value
                                Dim diValue As String = ate.AttributeValueTextToNiagaraXmlValue(attribute.AttributeValue.Value, subExtraVar)
                                If subExtraVar <> String.Empty Then
                                    attribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                                    attribute.PmGenAttributeReportNote = subExtraVar
                                    ' As in the analog branch, this leaves the data-type Select
                                    ' after the DPT was created, with no links and no ancillary
                                    ' entry.
                                    Exit Select
                                End If
                                SetChildNodeText(dptPropertiesElement, "defaultDINP", diValue, True)
                                SetChildNodeText(dptPropertiesElement, "HoldOverrideValue", genParams.PmcParams.AptDptHoldOverride.ToString.ToLower, True)
                                SetChildNodeText(dptPropertiesElement, "LastOverrideValue", diValue, True)
                            Else
                                ' The default value string is parsed as a boolean and written in
                                ' lowercase, "true" or "false".
                                SetChildNodeText(dptPropertiesElement, "defaultDINP", SwBoolean.Parse(setpoint.DefaultValueString).ToString.ToLower, True)
                            End If
                        End If

                        Select Case setpoint.SetpointType.Value
                            Case VeltaLiaSetpointType.AI, VeltaLiaSetpointType.AO, VeltaLiaSetpointType.ParAnalog

                                If ate.PmGenSubSwid() <> String.Empty Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(dptUncElement, _
                                        "DV", GetSwid(ptUncElement) & "/" & ate.PmGenSubSwid() & "." & ate.PmGenProperty)
                                ElseIf ate.PmGenProperty <> String.Empty Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(dptUncElement, _
                                        "DV", ptUncElement, ate.PmGenProperty)
                                Else
                                    ' The same LON rule as for analog: a direct binding becomes a
                                    ' local bind to the DPT and is marked AptOverride.
                                    If attribute.LonNv IsNot Nothing AndAlso attribute.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.Direct Then
                                        VeltaLiaNiagaraXmlFile.Links.AddLonLocalBindLink(dptUncElement, _
                                            "DV", attribute.PmGenLinkSwidEx)
                                        attribute.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.AptOverride
                                    Else
                                        VeltaLiaNiagaraXmlFile.Links.AddSmartLink(dptUncElement, _
                                            "DV", attribute.PmGenLinkSwidEx)
                                    End If
                                End If
                                attribute.PmGenLinkSwid = GetSwid(dptUncElement)
                                attribute.PmGenLinkProperty = "DINP"

                            Case VeltaLiaSetpointType.ByPassParAnalog

                                Dim flexBoolPropertiesElement As System.Xml.XmlElement = Nothing
                                ' The FlexBoolean node sits 112 units right of and 16 units below
                                ' the DPT.
                                Dim flexBoolParams As New VeltaLiaNiagaraXmlFile.Node.NodeParams( _
                                    "OVR_" & block.BlockTypeAndNameForNiagara & "_" & setpoint.GcmAttributeName.Value & "_Flex", _
                                    "tridiumx.programlib.control.FlexBooleanNode", dptParams.X + 112, dptParams.Y + 16, "coreRuntime", "")

                                Dim flexBoolUnc As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode( _
                                    genParams.PageRootBlock.PmGenPageRootContainerXmlElement, flexBoolParams, flexBoolPropertiesElement)

                                ' This ancillary entry passes 112 as its last argument, where the
                                ' FlexAnalog entry passes 48.
                                block.PmGenAncillaryObjects.Add(New PmCompilerAncillaryObject( _
                                    PmCompilerAncillaryObject.AncillaryObjectTypes.FlexBoolean, flexBoolUnc, _
                                    overrideX + 112, overrideY + 16, 112))

                                VeltaLiaNiagaraXmlFile.Links.AddSmartLink(flexBoolUnc, "propertyInput", _
                                    dptUncElement, "DV")

                                If ate.PmGenSubSwid() <> String.Empty Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(flexBoolUnc, "link", _
                                        GetSwid(ptUncElement) & "/" & ate.PmGenSubSwid() & "." & ate.PmGenProperty)
                                Else
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(flexBoolUnc, "link", _
                                        ptUncElement, ate.PmGenProperty)
                                End If
                                attribute.PmGenLinkSwid = GetSwid(dptUncElement)
                                attribute.PmGenLinkProperty = "DINP"

                            Case VeltaLiaSetpointType.ByPassParDiscrete
                                Stop
                            ' Unlike the analog GcmParameter case, there is no fallback to
                            ' PmGenLinkSwidEx. Without a sub-object, the link always uses the
                            ' block element and PmGenProperty.
                            Case VeltaLiaSetpointType.Unknown, Nothing, VeltaLiaSetpointType.GcmParameter

                                If ate.PmGenSubSwid() <> String.Empty Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(dptUncElement, _
                                        "DINP", GetSwid(ptUncElement) & "/" & ate.PmGenSubSwid() & "." & ate.PmGenProperty)
                                Else
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(dptUncElement, _
                                        "DINP", ptUncElement, ate.PmGenProperty)
                                End If

                                attribute.PmGenLinkSwid = GetSwid(dptUncElement)
                                attribute.PmGenLinkProperty = "DV"
                            Case Else
                                Stop
                        End Select

                        ' Stores the DPT node on the setpoint for later steps.
                        setpoint.PmGenXmlDptUnc = dptUncElement

                        ' Stacks the DPT 112 units above the previous ancillary entry, as in the
                        ' analog branch.
                        block.PmGenAncillaryObjects.TopCursorYOffset -= 112
                        block.PmGenAncillaryObjects.Add(New PmCompilerAncillaryObject( _
                            PmCompilerAncillaryObject.AncillaryObjectTypes.Dpt, _
                            dptUncElement, 0, attribute.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset, 112))

                    ' Any other data type reaches Stop and then moves on to the next setpoint. By
                    ' this point the block lookup has succeeded, but no node has been created.
                    Case Else
                        Stop
                        Continue For
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Queues links for GCM receive blocks instead of writing them directly. Each target is
        ''' given as "Swid.&lt;swid&gt;.&lt;property&gt;" text, built from what earlier generation
        ''' recorded on the source attribute, including redirection to an override node. Each
        ''' deferred link carries the message to report if it cannot be resolved later.
        ''' </summary>
        Public Shared Sub GenerateReceiveBlockLinks(ByVal pmcParams As VeltaLiaCompilerParameters)


            ' scan the pmrcv blocks here, in gmc rcv and attempt to generate the links,
            ' saving anything that ends up with no destination object which will cause
            ' an error
            For Each blockRcv As VeltaLiaAsdBlockNode In pmcParams.GcmReceiveBlocks

                ' Only RNET and POLL blocks are handled; other receive block types are passed over
                ' with no report.
                Select Case blockRcv.BlockType.Value
                    Case "RNET"

                        ' An RNET block without a receive attribute gets no link and no report.
                        Dim attributeRcv As VeltaLiaAsdBlockAttributeNode = blockRcv.ReceiveAttribute

                        If attributeRcv IsNot Nothing Then

                            Dim rcvUncElement As System.Xml.XmlElement = blockRcv.PmGenXmlElement
                            ' For example, an attribute redirected to an APT yields "<APT
                            ' swid>.AINP".
                            Dim gcmSwid As String = attributeRcv.PmGenLinkSwid & "." & attributeRcv.PmGenLinkProperty
                            ' The first character of DATYP picks the receive block's input slot.
                            ' "A" gives AnalogInput, and anything else, including an empty value,
                            ' gives DigitalInput.
                            Dim ai As String = SwString.StrLeft(blockRcv.Attributes("DATYP").AttributeValue.Value, 1)
                            Dim aiType As String = SwString.IIf(ai = "A", "AnalogInput", "DigitalInput")
                            ' Typed as GcmRnetToGcmAttribute, with both the source block and the
                            ' destination attribute attached. The failure text names the device,
                            ' the block and the attribute's full name.
                            pmcParams.DeferredLinks.Add(New VeltaLiaCompilerLinks.DeferredLink(rcvUncElement, _
                                aiType, "Swid." & gcmSwid, "Unable to link RNET:" & _
                                blockRcv.BlockManager.ParentGcm.DeviceName & ":" & blockRcv.BlockName.Value & _
                                " to " & attributeRcv.AttributeFullName(True), _
                                VeltaLiaCompilerLinks.DeferredLink.DeferredLinkType.GcmRnetToGcmAttribute) With {.SourceBlock = blockRcv, .DestAttribute = attributeRcv})
                        End If


                    Case "POLL"

                        ' A result of 0 is rejected as an invalid GCM number before any lookup is
                        ' made.
                        Dim pollNodeAddress As Integer = blockRcv.PollNodeAddressGcmNumber()

                        If pollNodeAddress = 0 Then
                            ' Every POLL failure uses the same report code; only the note tells
                            ' the causes apart.
                            blockRcv.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorPollBlockNodeAddressInvalid
                            blockRcv.PmGenBlockReportNote = "Invalid POLL Gcm Number in NOADD '" & blockRcv.GetAttributeValue("NOADD") & "'"
                            Continue For
                        End If

                        ' The number must match a known GCM; otherwise the block is reported and
                        ' skipped.
                        Dim gcm As VeltaLiaGcmDeviceNode = pmcParams.Gcms.FindByGcmNumber(pollNodeAddress)
                        If gcm Is Nothing Then
                            blockRcv.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorPollBlockNodeAddressInvalid
                            blockRcv.PmGenBlockReportNote = "Unable to find GCM Number " & pollNodeAddress.ToString
                            Continue For
                        End If
                        Dim name As String = blockRcv.GetAttributeValue("NAME")

                        ' NAME must split on ":" into exactly three parts: block type, block name
                        ' and attribute. "ZONE2:ZN2-1:ADPTHI" passes, while a name with two parts
                        ' or with an extra colon is rejected.
                        Dim nameSplit() As String = name.Split(":"c)

                        If nameSplit.Length <> 3 Then
                            blockRcv.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorPollBlockNodeAddressInvalid
                            blockRcv.PmGenBlockReportNote = "Invalid NAME attribute '" & name & "'"
                            Continue For
                        End If

                        Dim blockType As String = nameSplit(0)
                        Dim blockName As String = nameSplit(1)
                        Dim attributeName As String = nameSplit(2)

                        ' The polled block is looked up in the target GCM by both type and name.
                        Dim blockPolled As VeltaLiaAsdBlockNode = gcm.BlockManager("").BlockList.FindByBlockTypeAndName(blockType, blockName)

                        If blockPolled Is Nothing Then
                            blockRcv.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorPollBlockNodeAddressInvalid
                            blockRcv.PmGenBlockReportNote = "Unable to find polled block for attribute '" & name & "'"
                            Continue For
                        End If

                        Dim attributePolled As VeltaLiaAsdBlockAttributeNode = blockPolled.FindAttributeByName(attributeName)

                        If attributePolled Is Nothing Then
                            blockRcv.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorPollBlockNodeAddressInvalid
                            blockRcv.PmGenBlockReportNote = "Unable to find polled block attribute '" & name & "'"
                            Continue For
                        End If

                        ' An empty link swid means no earlier generation gave this attribute a
                        ' link target, so there is nothing to link to.
                        If attributePolled.PmGenLinkSwid = String.Empty Then
                            blockRcv.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorPollBlockNodeAddressInvalid
                            blockRcv.PmGenBlockReportNote = "Unable to link to polled block attribute '" & name & "'; attribute not generated"
                            Continue For
                        End If

                        ' everything is ok, make a deferred link for it

                        Dim rcvUncElement As System.Xml.XmlElement = blockRcv.PmGenXmlElement
                        ' The target text is built the same way as for RNET, from the polled
                        ' attribute's recorded swid and property.
                        Dim gcmSwid As String = attributePolled.PmGenLinkSwid & "." & attributePolled.PmGenLinkProperty
                        Dim aiValue As String = SwString.StrLeft(blockRcv.Attributes("DATYP").AttributeValue.Value, 1)
                        Dim aiType As String = SwString.IIf(aiValue = "A", "AnalogInput", "DigitalInput")
                        ' Unlike RNET, this link is Unspecified and has no source block or
                        ' destination attribute attached. Its failure text uses
                        ' AttributeFullName(False).
                        Dim deferredLink As New VeltaLiaCompilerLinks.DeferredLink _
                            (rcvUncElement, aiType, "Swid." & gcmSwid, "Unable to link POLL:" & _
                            blockRcv.BlockName.Value & " to " & attributePolled.AttributeFullName(False), _
                            VeltaLiaCompilerLinks.DeferredLink.DeferredLinkType.Unspecified)
                        pmcParams.DeferredLinks.Add(deferredLink)

                End Select
            Next

        End Sub

    End Class


#End Region

End Class
End Namespace
