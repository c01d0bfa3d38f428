' Builds station XML objects and links for two compiler stages. The Lon part connects ASD block
' output attributes to the NVs of a Lon shadow object through conversion nodes chosen by SNVT data
' type. It also links pairs of attributes with local bind, net bind or normal links according to
' the link types recorded on them. The GcmSerial part gives each Gcm a device node with a
' PollOnDemand container, under a serial network in its destination Unc, and fills that container
' with serial interface blocks for signal points. State lives on the model objects: attributes
' record the Swid and property to link to, blocks keep an ancillary object list with a vertical
' cursor, and each Gcm keeps its device node, container and point list.
' GenerateGcmSerialDevicesInUnc must run for a Gcm before GenerateGcmSerialLinkablePoint, because
' the point blocks are created in the PollOnDemand container that it stores.
Option Strict On
Option Explicit On
Option Infer On

Imports Aldenor.Xml
Imports Aldenor.Xml.SwXml
Imports Aldenor.Qt.Types
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraStationManager
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links
Imports Aldenor.Qt.Node.Devices.UmsLon
Imports Aldenor.Qt.Node.Devices.Lon.Snvt
Imports Aldenor.Qt.Node.Devices.UmsLonSci
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Compiler.VeltaLiaCompilerAsdGcmToUnc
Imports Aldenor.Qt.Compiler.VeltaLiaCompilerParameters
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.NodeParams

Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc

#Region "Lon"
    Partial Public Class Lon

        ''' <summary>
        ''' 
        ''' 1.	New Input Attribute finds that the NV it is mapped to has already
        ''' been added to the Lon Shadow Object by another Attribute
        '''   (which therefore already has a link to it, Normal or DeMux or Math)
        ''' 2.	Regardless of the type of binding, either Normal or DeMux,
        ''' we always link at the Attribute level directly into the
        ''' Lon Shadow Object’s NV (property).
        ''' </summary>
        Public Shared Function CreateLonLinkBetweenAttributes(ByVal xmlShadowObject As XmlElement, ByVal attrInput As VeltaLiaAsdBlockAttributeNode, ByVal attrDest As VeltaLiaAsdBlockAttributeNode) As String
            ' Every link this method adds goes under the links root of the shadow object. Each Add
            ' call takes the destination Swid and property first and the source second.
            Dim xmlLinksRoot As XmlElement = VeltaLiaNiagaraXmlFile.Links.GetLinksRoot(xmlShadowObject)

            ' The special cases apply only when both attributes already have a link type. If
            ' either is None, or neither special case matches (for example one NV is a structure),
            ' control falls through to the generic choice below.
            If attrInput.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.None OrElse _
                attrDest.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.None Then
                ' continue below
            Else
                ' input is FlexAnalog and dest is Direct
                If attrInput.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.FlexAnalog AndAlso attrDest.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.Direct Then
                    ' A FlexAnalog input feeding a Direct destination is bound locally between the
                    ' two attributes' own Swids and properties. That check comes before the net
                    ' bind branch, so this pair never becomes a net bind even when both SNVTs are
                    ' scalar.
                    VeltaLiaNiagaraXmlFile.Links.AddLonLocalBindLink(xmlLinksRoot, attrDest.PmGenLinkSwid, attrDest.PmGenLinkProperty, attrInput.PmGenLinkSwid, attrInput.PmGenLinkProperty, "standard")
                    Return attrDest.PmGenLinkSwidEx

                ElseIf (attrInput.LonNv.Snvt.SnvtDataType <> SnvtDataType.Structure AndAlso _
                    attrDest.LonNv.Snvt.SnvtDataType <> SnvtDataType.Structure) Then
                    ' When both NVs are non-structured, the link goes between the shadow Swids and
                    ' properties rather than between the attributes. Example: input Direct,
                    ' destination Direct, both scalar SNVTs gives a net bind here, not a local
                    ' bind. The shadow SwidEx is returned instead of the attribute one.
                    VeltaLiaNiagaraXmlFile.Links.AddLonNetBindLink(xmlLinksRoot, attrDest.PmGenLinkLonShadowSwid, attrDest.PmGenLinkLonShadowProperty, attrInput.PmGenLinkLonShadowSwid, attrInput.PmGenLinkLonShadowProperty)
                    Return attrDest.PmGenLinkLonShadowSwidEx
                End If
            End If

            ' Fallback: if either side is Direct, a standard local bind is made; both Direct
            ' branches make the same call. Otherwise a normal link is added. Example: input AI and
            ' destination MuxDemux gives AddNormalLink. Every fallback path returns the
            ' destination's PmGenLinkSwidEx.
            If attrInput.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.Direct Then
                AddLonLocalBindLink(xmlLinksRoot, attrDest.PmGenLinkSwid, attrDest.PmGenLinkProperty, attrInput.PmGenLinkSwid, attrInput.PmGenLinkProperty, "standard")
                Return attrDest.PmGenLinkSwidEx
            ElseIf attrDest.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.Direct Then
                AddLonLocalBindLink(xmlLinksRoot, attrDest.PmGenLinkSwid, attrDest.PmGenLinkProperty, attrInput.PmGenLinkSwid, attrInput.PmGenLinkProperty, "standard")
                Return attrDest.PmGenLinkSwidEx
            Else
                AddNormalLink(xmlLinksRoot, attrDest.PmGenLinkSwid, attrDest.PmGenLinkProperty, attrInput.PmGenLinkSwid, attrInput.PmGenLinkProperty)
                Return attrDest.PmGenLinkSwidEx
            End If

        End Function


        ''' <summary>
        ''' Create whatever Object is necessary to link to the Output Attribute
        ''' at the LonShadow file
        ''' </summary>
        Public Shared Sub CreateLonOutputAttributeAncillaryObjects(ByVal attr As VeltaLiaAsdBlockAttributeNode, ByVal xmlLonShadowObject As XmlElement, ByVal xmlLinksRoot As XmlElement)
            ' Picks a conversion node by the NV's SNVT data type. A node already in the parent
            ' block's ancillary list under the same generated name is reused, so several
            ' attributes on one NV share one node and its bind from the shadow NV is added only
            ' once. On success the attribute's link type, Swid, property and report are set so
            ' later link creation starts from the node's output. Unsupported cases only set an
            ' error report and exit.
            Dim xmlAncillary As XmlElement

            With attr.LonNv
                Select Case .Snvt.SnvtDataType
                Case SnvtDataType.FlexAnalog, SnvtDataType.IntegerMinusOneToPlusOneSigned16bit
                    ' FlexAnalog and signed 16-bit SNVTs share an analog input node named from the
                    ' NV, e.g. NV "nvoTemp" gives "Ai_nvoTemp".
                    Dim strName As String = "Ai_" & attr.LonNv.NvName
                    xmlAncillary = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(strName)
                    If xmlAncillary Is Nothing Then
                        ' New ancillary nodes are created beside the shadow object, as children of
                        ' its parent element. Their layout comes from the ancillary list: x 0, y
                        ' at the block's bottom cursor, height 48. The cursor is then advanced by
                        ' the same height so the next object stacks below; a cursor of 96 places
                        ' this node at 96 and moves to 144.
                        xmlAncillary = VeltaLiaNiagaraXmlFile.Node.CreateNode(ParentElement(xmlLonShadowObject), strName, "tridium.control.AnalogInputNode", "coreRuntime", 100, 100, "", Nothing)
                        attr.ParentBlock.PmGenAncillaryObjects.Add(PmCompilerAncillaryObject.AncillaryObjectTypes.AI, xmlAncillary, 0, attr.ParentBlock.PmGenAncillaryObjects.BottomCursorYOffset, 48)
                        attr.ParentBlock.PmGenAncillaryObjects.BottomCursorYOffset += 48
                        ' The shadow object's NV property, named by NvName, is bound into the new
                        ' node's statusInput, but only when the node is first created.
                        AddLonLocalBindLink(xmlLinksRoot, VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlAncillary), "statusInput", VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonShadowObject), .NvName, "standard")
                    End If
                    ' From here on the attribute links from the analog input's statusOutput,
                    ' whether the node was new or reused.
                    attr.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.AI
                    attr.PmGenLinkSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlAncillary)
                    attr.PmGenLinkProperty = "statusOutput"
                    attr.PmGenAttributeReportCode = Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalOutputLinkableToLonDirect
                    ' PmGenLinkSwidEx is read after PmGenLinkSwid has been set, so the note
                    ' reflects the new target.
                    attr.PmGenAttributeReportNote = "Output Linkable to Lon Shadow at " & attr.PmGenLinkSwidEx

                Case SnvtDataType.bitwise
                    Stop

                Case SnvtDataType.Structure
                    ' Structured SNVTs are handled only when the SNVT is flagged for demux
                    ' generation; otherwise an error report is set and no link fields change.
                    If Not .Snvt.DeMuxNiagaraGenerate Then
                        attr.PmGenAttributeReportCode = Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorNotYetImplemented
                        attr.PmGenAttributeReportNote = "Not yet able to link Structured SNVT types for Lon OUTPUT NV '" & .ToString(attr.LonNvElement.Value)
                        Exit Sub
                    End If
                    Dim strName As String = "Demux_" & attr.LonNv.NvName
                    xmlAncillary = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(strName)
                    If xmlAncillary Is Nothing Then
                        ' The demux node's class, module and height all come from the SNVT
                        ' definition. The same height is used for both the layout entry and the
                        ' cursor advance.
                        xmlAncillary = VeltaLiaNiagaraXmlFile.Node.CreateNode(ParentElement(xmlLonShadowObject), strName, .Snvt.DeMuxNiagaraClass(), .Snvt.DeMuxNiagaraModule, 100, 100, "", Nothing)
                        attr.ParentBlock.PmGenAncillaryObjects.Add(PmCompilerAncillaryObject.AncillaryObjectTypes.LonDemux, xmlAncillary, 0, attr.ParentBlock.PmGenAncillaryObjects.BottomCursorYOffset, .Snvt.DeMuxNiagaraObjectHeight)
                        attr.ParentBlock.PmGenAncillaryObjects.BottomCursorYOffset += .Snvt.DeMuxNiagaraObjectHeight

                        'Link the new LonDemux's input attribute with the old lon attribute
                        ' thus connecting NV with LonDemux
                        AddLonLocalBindLink(xmlLinksRoot, VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlAncillary), .Snvt.DeMuxNiagaraInputAttribute, VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonShadowObject), .NvName, "standard")
                    End If

                    ' link the ASD Attribute with the LonDemux Output
                    attr.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.MuxDemux
                    attr.PmGenLinkSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlAncillary)
                    ' The output property comes from the SNVT element whose index matches the
                    ' attribute's LonNvElement. Attributes mapped to different elements of the
                    ' same structured NV therefore link to different outputs of one shared demux
                    ' node.
                    attr.PmGenLinkProperty = .Snvt.SnvtElements.FindByElementIndex(attr.LonNvElement.Value).DeMuxNiagaraProperty
                    attr.PmGenAttributeReportCode = Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalOutputLinkableToLonDemuxOutput
                    attr.PmGenAttributeReportNote = "Output Linkable to Lon Demux at " & attr.PmGenLinkSwidEx

                Case SnvtDataType.Enumeration
                    ' Enumeration SNVTs follow the same pattern as structures, gated by their own
                    ' generation flag.
                    If Not .Snvt.FromEnumNiagaraGenerate Then
                        attr.PmGenAttributeReportCode = Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorNotYetImplemented
                        attr.PmGenAttributeReportNote = "Not yet able to link Enum SNVT types for Lon output NV '" & .ToString(attr.LonNvElement.Value)
                        Exit Sub
                    End If

                    Dim strName As String = "FromEnum_" & attr.LonNv.NvName
                    xmlAncillary = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(strName)
                    If xmlAncillary Is Nothing Then

                        xmlAncillary = VeltaLiaNiagaraXmlFile.Node.CreateNode(ParentElement(xmlLonShadowObject), strName, .Snvt.FromEnumNiagaraClass(), .Snvt.FromEnumNiagaraModule, 100, 100, "", Nothing)
                        attr.ParentBlock.PmGenAncillaryObjects.Add(PmCompilerAncillaryObject.AncillaryObjectTypes.LonEnumToVal, xmlAncillary, 0, attr.ParentBlock.PmGenAncillaryObjects.BottomCursorYOffset, .Snvt.FromEnumNiagaraObjectHeight)
                        attr.ParentBlock.PmGenAncillaryObjects.BottomCursorYOffset += .Snvt.FromEnumNiagaraObjectHeight

                        ' The enum conversion node's input attribute name comes from the SNVT
                        ' definition and is bound from the shadow NV only on first creation.
                        AddLonLocalBindLink(xmlLinksRoot, VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlAncillary), .Snvt.FromEnumNiagaraInputAttribute, VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonShadowObject), .NvName, "standard")
                    End If

                    attr.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.ToEnumFromEnum
                    attr.PmGenLinkSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlAncillary)
                    ' The attribute links from the conversion node's output attribute, which is
                    ' also named by the SNVT definition.
                    attr.PmGenLinkProperty = .Snvt.FromEnumNiagaraOutputAttribute
                    attr.PmGenAttributeReportCode = Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalOutputLinkableToLonEnumOutput
                    attr.PmGenAttributeReportNote = "Output Linkable to Lon ToEnum at " & attr.PmGenLinkSwidEx

                    'Now create DV boolean for all so attributes (out)
                    'convert output enum into a boolean using FsToBs
                    Dim xmlFsToBs As XmlElement = Nothing
                    ' Only attributes whose name starts with "DV" get an extra FsToBs stage. For
                    ' them the link fields set just above are overwritten, so the attribute links
                    ' from the FsToBs statusOutput instead of the enum output. Other names keep
                    ' the FromEnum link.
                    If attr.AttributeName.Value.StartsWith("DV") Then
                        Dim strNameFsToBs As String = "FsToBs_" & attr.LonNv.NvName
                        xmlFsToBs = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(strNameFsToBs)
                        If xmlFsToBs Is Nothing Then
                            ' The FsToBs node follows the same reuse-by-name and stacking rules as
                            ' the other ancillary nodes, with a fixed height of 48.
                            xmlFsToBs = VeltaLiaNiagaraXmlFile.Node.CreateNode(ParentElement(xmlLonShadowObject), strNameFsToBs, "tridiumx.aldenor.conversion.FsToBs", "aldenor", 100, 100, "", Nothing)
                            attr.ParentBlock.PmGenAncillaryObjects.Add(PmCompilerAncillaryObject.AncillaryObjectTypes.LonFsToBs, xmlFsToBs, 0, attr.ParentBlock.PmGenAncillaryObjects.BottomCursorYOffset, 48)
                            attr.ParentBlock.PmGenAncillaryObjects.BottomCursorYOffset += 48
                            ' A smart link feeds the FromEnum output into FsToBs statusInput. It
                            ' is made only when the FsToBs node is created, so a reused node keeps
                            ' its single feed.
                            VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlFsToBs, "statusInput", xmlAncillary, .Snvt.FromEnumNiagaraOutputAttribute)
                        End If

                        'Link the FsToBs Boolean output with the so output
                        ' connecting FsToBs with ASD Attribute
                        attr.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.FsToBs
                        attr.PmGenLinkSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlFsToBs)
                        attr.PmGenLinkProperty = "statusOutput"
                        attr.PmGenAttributeReportCode = Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalOutputLinkableToLonEnumOutput
                        attr.PmGenAttributeReportNote = "Output Linkable to Lon ToEnum (converted to Boolean) at " & attr.PmGenLinkSwidEx
                    Else
                    End If
                ' Any other SNVT data type gets an error report and leaves the attribute's link
                ' fields untouched.
                Case Else
                    attr.PmGenAttributeReportCode = Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                    attr.PmGenAttributeReportNote = "Unable to determine data type of Lon NV '" & .ToString(attr.LonNvElement.Value)
                    Exit Sub

                End Select
            End With

        End Sub

    End Class
#End Region

#Region "GcmSerial"

    Partial Public Class GcmSerial

        ''' <summary>
        ''' Generate all Gcm Serial Object in a Unc file for a particular Asd File
        ''' </summary>
        ''' <remarks>GenerateGcmSerialDevicesInUncs can also go through pmcParams.AsdFiles and filter out only those ASD files which have the same Network/Panel
        ''' that these Gcms have </remarks>
        Public Shared Function GenerateGcmSerialDevicesInUncs(ByVal pmcParams As VeltaLiaCompilerParameters) As String
            ' Processes the Gcms in list order and stops at the first non-empty error, which is
            ' returned. An empty string means every Gcm succeeded, including when the list is
            ' empty.
            Dim strError As String = String.Empty
            For Each qtGcm As VeltaLiaGcmDeviceNode In pmcParams.Gcms
                strError = GenerateGcmSerialDevicesInUnc(pmcParams, qtGcm)
                If strError <> String.Empty Then Exit For
            Next
            Return strError
        End Function


        ''' <remarks>GenerateGcmSerialDevicesInUnc can also go through pmcParams.AsdFiles and filter out only those ASD files which have the same Network/Panel
        ''' that the Gcm has </remarks>
        Public Shared Function GenerateGcmSerialDevicesInUnc(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtGcm As VeltaLiaGcmDeviceNode) As String
            Dim strError As String = String.Empty
            ' The destination Unc is resolved from the Gcm. On failure, the error text filled in
            ' by that call is prefixed with the Gcm's device name.
            Dim qtUnc As VeltaLiaNiagaraDeviceNode = qtGcm.PmGenDesitnationSingleUnc(strError)
            If qtUnc Is Nothing Then
                strError = "Unable to generate Gcm Serial Device in UNC for GCM '" & qtGcm.DeviceName & "': " & strError
                Return strError
            End If
            With qtUnc.StationManager
                ' The service number stays 0. It is used as the comm service id, the serial
                ' network's service number and the GcmSerialDevice index.
                Dim intService As Integer = 0

                ' The serial network is created once per Unc station manager and cached in
                ' XmlGcmSerialNetwork. Later Gcms going to the same Unc reuse it and do not add a
                ' second comm service.
                Dim xmlGcmSerialNetworkFolder As XmlElement = qtUnc.StationManager.XmlGcmSerialNetwork
                If xmlGcmSerialNetworkFolder Is Nothing Then

                    ' create a commservice node
                    Dim params As New VeltaLiaNiagaraXmlFile.GcmSerial.GcmCommServiceParameters
                    params.serviceId = intService
                    ' The comm service is created under the station before the serial network, and
                    ' both use the same service number.
                    Dim xmlCommService As XmlElement = VeltaLiaNiagaraXmlFile.GcmSerial.CreateGcmCommService(.XmlStation, params)

                    ' create a serial network if it doesn't exist yet
                    xmlGcmSerialNetworkFolder = VeltaLiaNiagaraXmlFile.GcmSerial.CreateGcmSerialNetwork(.XmlStation, intService)
                    qtUnc.StationManager.XmlGcmSerialNetwork = xmlGcmSerialNetworkFolder
                End If

                ' create a GcmDevice node
                Dim nParamsGcmDevice As NodeParams = New NodeParams(qtGcm.DeviceName, "tridiumx.gcm.devices.GcmDevice", 64, 64, "gcm", "")
                Dim xmlGcmDeviceData As XmlElement = Nothing
                ' CreateNode returns the device folder and fills xmlGcmDeviceData, which receives
                ' the network and panel numbers as text from the Gcm's values.
                Dim xmlGcmDeviceFolder As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlGcmSerialNetworkFolder, nParamsGcmDevice, xmlGcmDeviceData)
                SetChildNodeText(xmlGcmDeviceData, "network", qtGcm.NetworkNumber.Value.ToString(), True)
                SetChildNodeText(xmlGcmDeviceData, "panel", qtGcm.GcmNumber.Value.ToString(), True)

                ' create a PollOnDemand Container and put it in the Gcm device
                Dim nParamsPodContainer As NodeParams = New NodeParams("PollOnDemand", "tridium.containers.PollOnDemandContainer", 48, 112, 1500, 1500, "coreRuntime", "")
                ' The PollOnDemand container is placed inside the Gcm device node; every serial
                ' interface block for this Gcm is later created inside it.
                Dim xmlGcmPollOnDemand As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlGcmDeviceFolder, nParamsPodContainer, Nothing)
                ' Registers a layout cursor for the container. The block generators call GetCursor
                ' with this container and Nothing to get this cursor back and place blocks by it.
                .LogicContainerCursors.GetCursor(xmlGcmPollOnDemand, New Aldenor.Types.SwCursor(64, 16, 1400, 1400, 176, 48))
                ' The index is the service number, which is 0, so for a Unc that receives several
                ' Gcms this slot holds the Gcm processed last.
                .GcmSerialDevice(intService) = qtGcm

                ' Storing the device and container on the Gcm lets GenerateGcmSerialLinkablePoint
                ' find where to create blocks.
                qtGcm.PmGenXmlGcmSerialDevice = xmlGcmDeviceFolder
                qtGcm.PmGenXmlPollOnDemand = xmlGcmPollOnDemand

            End With

            Return strError

        End Function


#Region "Points (generic)"
        ''' <summary>
        ''' For a GCM, generate Serial Point Object for a given Gcm Signal Point (linkablePoint) in a UNC file
        ''' </summary>
        Public Shared Function GenerateGcmSerialLinkablePoint( _
            ByVal pmcParams As VeltaLiaCompilerParameters, _
            ByVal linkPoint As VeltaLiaCompilerLinkablePoints.LinkablePoint, _
            ByVal gcm As VeltaLiaGcmDeviceNode) _
            As Boolean

            Dim strError As String = String.Empty
            ' Points are looked up by physical full name. Several linkable points for the same
            ' physical point share one block, and only the first one creates it.
            Dim ptGcm As SignalGcmSerialPointInfo = gcm.PmGenSerialPoints.FindByPointPhysicalFullName(linkPoint.SignalPointInfo.PointPhysicalFullName)

            If ptGcm Is Nothing Then

                ' The block type depends on the Gcm attribute table entry for the signal point. A
                ' missing entry or any error text sets an error report on the linkable point and
                ' returns False without creating anything.
                Dim entry As PmCompilerAsdBlockAttributeTableEntry = pmcParams.GcmBlockAttributeTable.GetEntry(linkPoint.SignalPointInfo, strError)
                If entry Is Nothing OrElse strError <> String.Empty Then
                    linkPoint.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.ErrorUnableToFindGcmAttribute
                    linkPoint.PmGenReportNote = "Unable to find Gcm Attribute Table Entry"
                    Return False
                End If

                ptGcm = New SignalGcmSerialPointInfo
                ptGcm.AttributeTableEntry = entry
                ptGcm.PointInfo = linkPoint.SignalPointInfo
                ptGcm.Gcm = gcm

                ' Block generation fills ptGcm.XmlGcmBlock and LinkToProperty, which the linking
                ' step below reads.
                GenerateGcmSiBlock(pmcParams, ptGcm, gcm.PmGenXmlPollOnDemand, strError)

                ' Adding the point after its block exists makes later lookups for the same
                ' physical name reuse it.
                gcm.PmGenSerialPoints.Add(ptGcm)

            End If

            ' link the Linkable Point to the Block Attribute (and thus the Lon NV)
            linkPoint.PmGenLinkablePointSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(ptGcm.XmlGcmBlock)
            linkPoint.PmGenLinkablePointProperty = ptGcm.LinkToProperty
            linkPoint.LinkType = VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.GcmSerialBlock
            linkPoint.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.NormalLinkedToGcmSerialBlock
            linkPoint.PmGenReportNote = "Linked to Gcm Serial Object at " & linkPoint.PmGenLinkablePointSwid

            Return True

        End Function


#End Region

#Region "SI Blocks"
        ''' <summary>
        ''' Generate a GCM Serial Interface block based on a Signal Point
        ''' </summary>
        Private Shared Function GenerateGcmSiBlock(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal ptGcm As SignalGcmSerialPointInfo, ByVal xmlPollContainer As XmlElement, ByRef strError As String) As XmlElement
            Dim xmlSiBlock As XmlElement = Nothing

            ' Dispatches on the table entry's attribute type: "O" to an output block, "I" to an
            ' input block, "P" to a parameter block. Each branch returns the created block
            ' element.
            Select Case ptGcm.AttributeTableEntry.AttributeType
                Case "O"
                    Return GenerateGcmSiOutputAttributeBlock(pmcParams, ptGcm, xmlPollContainer, strError)

                Case "I"
                    Return GenerateGcmSiInputAttributeBlock(pmcParams, ptGcm, xmlPollContainer, strError)

                Case "P"
                    Return GenerateGcmSiParameterBlock(pmcParams, ptGcm, xmlPollContainer, strError)

                Case Else
                    Stop

            End Select

            Return xmlSiBlock

        End Function


#Region "Output Attribute Block"

        Public Shared Function GenerateGcmSiOutputAttributeBlock( _
            ByVal pmcParams As VeltaLiaCompilerParameters, _
            ByVal ptGcm As SignalGcmSerialPointInfo, _
            ByVal xmlPollContainer As XmlElement, _
            ByRef strError As String) _
            As XmlElement

            Dim xmlGcmBlock As XmlElement = Nothing

            Dim strBlockClass As String = ""
            Dim strBlockValueAttribute As String = ""

            ' The engineering data type picks the block class and the value property that links
            ' attach to: analog uses anaValue, binary uses binaryValue, and date uses
            ' dateTimeValue.
            Select Case ptGcm.AttributeTableEntry.EngineeringPointDataType

                Case VeltaLiaEngineeringPointDataType.DGN_AnalogPoint
                    strBlockClass = "tridiumx.gcm.blocks.GcmGenericAI"
                    strBlockValueAttribute = "anaValue"

                Case VeltaLiaEngineeringPointDataType.DGN_BinaryPoint
                    strBlockClass = "tridiumx.gcm.blocks.GcmGenericBI"
                    strBlockValueAttribute = "binaryValue"

                Case VeltaLiaEngineeringPointDataType.DGN_DatePoint
                    strBlockClass = "tridiumx.gcm.blocks.GcmTimeStampIn"
                    strBlockValueAttribute = "dateTimeValue"

                Case Else
                    Stop
            End Select

            ' Looks up the cursor registered for this PollOnDemand container, resolving the Gcm's
            ' destination Unc again to reach its station manager.
            Dim tblCursor As Aldenor.Types.SwCursor = ptGcm.Gcm.PmGenDesitnationSingleUnc(strError).StationManager.LogicContainerCursors.GetCursor(xmlPollContainer, Nothing)
            Dim xmlGcmBlockFolder As XmlElement = Nothing

            ' The node name is the point's physical full name passed through CleanNodeName with
            ' "X_".
            Dim strNodeName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(ptGcm.PointInfo.PointPhysicalFullName, "X_")
            Dim nParamsGcmBlock As New NodeParams(strNodeName, _
                                                 strBlockClass, _
                                                 tblCursor.xInt, _
                                                 tblCursor.yInt, _
                                                 "ibsLcm", _
                                                 "")

            ' The block is placed at the cursor's current x and y. MoveNext then advances the
            ' cursor so the next block in the same container takes the next slot.
            xmlGcmBlock = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlPollContainer, nParamsGcmBlock, xmlGcmBlockFolder)
            tblCursor.MoveNext()

            Dim xmlPointName As XmlElement
            ' A blockName child carrying the point type, physical name and block attribute is
            ' added to the block's data element returned by CreateNode.
            xmlPointName = CreateChildElementNode(xmlGcmBlockFolder, "blockName")
            SetChildNodeText(xmlPointName, "type", ptGcm.PointInfo.PointType, True)
            SetChildNodeText(xmlPointName, "name", ptGcm.PointInfo.PointPhysicalName, True)
            SetChildNodeText(xmlPointName, "attribute", ptGcm.PointInfo.BlockAttribute, True)

            ' The block and its value property are recorded on the point so
            ' GenerateGcmSerialLinkablePoint can link to them.
            ptGcm.XmlGcmBlock = xmlGcmBlock
            ptGcm.LinkToProperty = strBlockValueAttribute

            Return xmlGcmBlock

        End Function

#End Region


#Region "Input Attribute Block"
        Public Shared Function GenerateGcmSiInputAttributeBlock( _
            ByVal pmcParams As VeltaLiaCompilerParameters, _
            ByVal ptGcm As SignalGcmSerialPointInfo, _
            ByVal xmlPollContainer As XmlElement, _
            ByRef strError As String) _
            As XmlElement

            Dim xmlGcmBlock As XmlElement = Nothing

            Dim strBlockClass As String = ""
            Dim strBlockValueAttribute As String = ""

            ' Input attributes become command blocks. Analog uses anaValue, while binary uses
            ' bValue rather than the output block's binaryValue. There is no date case here.
            Select Case ptGcm.AttributeTableEntry.EngineeringPointDataType
                Case VeltaLiaEngineeringPointDataType.DGN_AnalogPoint
                    strBlockClass = "tridiumx.gcm.blocks.GcmAnalogCmd"
                    strBlockValueAttribute = "anaValue"

                Case VeltaLiaEngineeringPointDataType.DGN_BinaryPoint
                    strBlockClass = "tridiumx.gcm.blocks.GcmBinaryCmd"
                    strBlockValueAttribute = "bValue"

                Case Else
                    Stop
            End Select


            ' Uses the same container cursor as output blocks, so input and output blocks for one
            ' Gcm are laid out in one shared sequence.
            Dim tblCursor As Aldenor.Types.SwCursor = ptGcm.Gcm.PmGenDesitnationSingleUnc(strError).StationManager.LogicContainerCursors.GetCursor(xmlPollContainer, Nothing)
            Dim xmlGcmBlockFolder As XmlElement = Nothing

            Dim strNodeName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(ptGcm.PointInfo.PointPhysicalFullName, "X_")
            Dim nParamsGcmBlock As New NodeParams(strNodeName, _
                                                 strBlockClass, _
                                                 tblCursor.xInt, _
                                                 tblCursor.yInt, _
                                                 "ibsLcm", _
                                                 "")

            ' The block is created at the cursor position and the cursor is advanced, so the next
            ' block does not overlap this one.
            xmlGcmBlock = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlPollContainer, nParamsGcmBlock, xmlGcmBlockFolder)
            tblCursor.MoveNext()

            Dim xmlPointName As XmlElement
            ' The blockName child gets the same type, name and attribute fields as output blocks.
            xmlPointName = CreateChildElementNode(xmlGcmBlockFolder, "blockName")
            SetChildNodeText(xmlPointName, "type", ptGcm.PointInfo.PointType, True)
            SetChildNodeText(xmlPointName, "name", ptGcm.PointInfo.PointPhysicalName, True)
            SetChildNodeText(xmlPointName, "attribute", ptGcm.PointInfo.BlockAttribute, True)

            ' The block and value property are recorded on the point for the linking step.
            ptGcm.XmlGcmBlock = xmlGcmBlock
            ptGcm.LinkToProperty = strBlockValueAttribute

            Return xmlGcmBlock

        End Function

#End Region

#End Region

    End Class

#End Region

End Class
End Namespace
