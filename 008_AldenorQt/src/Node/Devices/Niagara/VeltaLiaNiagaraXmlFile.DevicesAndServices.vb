' Builds and looks up XML elements that describe a station's device blocks and communication
' services. Each device-block creator adds a device node with a size and a deviceAddress property,
' then lays out a fixed set of child object nodes. A matching Move routine can later shift those
' same children by name, and AggregateNodeHeight gives the height a surrounding Aggregate needs
' for each block type. The service helpers find an existing node by class and reuse it, or create
' one under the station or its services node, and then write its properties. The Lon helpers
' classify class-name strings and recursively collect matching nodes, and the Bacnet helper scans
' a router table by network number.
Imports System.Xml

Imports Aldenor.Xml
Imports Aldenor.Xml.SwXml
Imports Aldenor.Types.SwString
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Asd

Namespace Node.Devices.Niagara
    Partial Public Class VeltaLiaNiagaraXmlFile
        Partial Public Class AsdDevices
            Public Shared Function CreateMN2kBlock(ByVal strAsdDeviceContainerName As String, ByVal xmlParent As XmlElement, _
               ByVal intX As Integer, ByVal intY As Integer, ByVal intDeviceAddress As Integer, _
               ByVal intInnerXOffset As Integer, ByVal intInnerYOffset As Integer) As XmlElement

                Dim xmlOwnerDocument As XmlDocument = xmlParent.OwnerDocument
                Dim xmlMN2k As XmlElement
                Dim xmlProperties As XmlElement = Nothing

                ' Node.CreateNode passes the new node's properties element back through
                ' xmlProperties. The next two calls depend on that, because they write the size
                ' and deviceAddress into it.
                xmlMN2k = Node.CreateNode(xmlParent, strAsdDeviceContainerName, "tridiumx.ibsAsd.devices.mn2k.IbsAsdMN2k", "ibsAsd", intX, intY, _
                   "", xmlProperties)
                Node.AppendSizeElement(xmlProperties, 1500, 1500)
                AppendNamedNode(xmlProperties, "deviceAddress", intDeviceAddress.ToString)

                ' The five I/O objects form a grid shifted by the inner offsets. Column X is 0 or
                ' 96 and row Y is 0, 160, 288 or 576. With offsets (16, 32), for example,
                ' MN2kEmsDi lands at (16, 192).
                Call Node.CreateNode(xmlMN2k, "MN2kEmsAi", NiagaraClassNames.Asd.MN2kObjects("MN2kEmsAi"), "ibsAsd", _
                   0 + intInnerXOffset, 0 + intInnerYOffset, "", Nothing)

                Call Node.CreateNode(xmlMN2k, "MN2kEmsDi", NiagaraClassNames.Asd.MN2kObjects("MN2kEmsDi"), "ibsAsd", _
                   0 + intInnerXOffset, 160 + intInnerYOffset, "", Nothing)

                Call Node.CreateNode(xmlMN2k, "MN2kAvOuts", NiagaraClassNames.Asd.MN2kObjects("MN2kAvOuts"), "ibsAsd", _
                   96 + intInnerXOffset, 0 + intInnerYOffset, "", Nothing)

                Call Node.CreateNode(xmlMN2k, "MN2kDvOuts", NiagaraClassNames.Asd.MN2kObjects("MN2kDvOuts"), "ibsAsd", _
                   96 + intInnerXOffset, 288 + intInnerYOffset, "", Nothing)

                Call Node.CreateNode(xmlMN2k, "MN2kAppErr", NiagaraClassNames.Asd.MN2kObjects("MN2kAppErr"), "ibsAsd", _
                   96 + intInnerXOffset, 576 + intInnerYOffset, "", Nothing)

                ' The diagnostics object sits at a fixed (1328, 0) and ignores the inner offsets.
                ' It is also left out of MoveMN2kChildBlocks, so it keeps its place when the other
                ' objects are shifted.
                Call Node.CreateNode(xmlMN2k, "MN2kDiag", NiagaraClassNames.Asd.MN2kObjects("MN2kDiag"), "ibsAsd", _
                   1328, 0, "", Nothing)

                Return xmlMN2k

            End Function
            Public Shared Sub MoveMN2kChildBlocks(ByVal xmlParent As XmlElement, ByVal intXOffset As Integer, _
          ByVal intYOffset As Integer)

                ' These names must match the child names given in CreateMN2kBlock. New String(4)
                ' declares an upper bound of 4, which holds exactly these five names.
                Dim arrayNodeNames As String() = New String(4) {"MN2kEmsAi", "MN2kEmsDi", "MN2kAvOuts", "MN2kDvOuts", "MN2kAppErr"}
                Node.MoveChildNodes(xmlParent, arrayNodeNames, intXOffset, intYOffset)

            End Sub


            Public Shared Function CreateMnFlowBlock(ByVal strAsdDeviceContainerName As String, ByVal xmlParent As XmlElement, _
              ByVal intX As Integer, ByVal intY As Integer, ByVal intDeviceAddress As Integer, _
              ByVal intInnerXOffset As Integer, ByVal intInnerYOffset As Integer) As XmlElement

                Dim xmlOwnerDocument As XmlDocument = xmlParent.OwnerDocument
                Dim xmlMn As XmlElement
                Dim xmlProperties As XmlElement = Nothing

                ' The layout follows the MN2k block, but the lower rows differ: DvOuts is at Y 272
                ' and AppErr at Y 496. The Y values in AggregateNodeHeight for MnFlow (736) and Mn
                ' (400) are separate values and are not derived from these offsets.
                xmlMn = Node.CreateNode(xmlParent, strAsdDeviceContainerName, "tridiumx.ibsAsd.devices.mnFlow.IbsAsdMnFlow", "ibsAsd", intX, intY, _
                   "", xmlProperties)
                Node.AppendSizeElement(xmlProperties, 1500, 1500)
                AppendNamedNode(xmlProperties, "deviceAddress", intDeviceAddress.ToString)

                Call Node.CreateNode(xmlMn, "MnFloEmsAi", NiagaraClassNames.Asd.MnFlowObjects("MnFloEmsAi"), "ibsAsd", _
                   0 + intInnerXOffset, 0 + intInnerYOffset, "", Nothing)

                Call Node.CreateNode(xmlMn, "MnFloEmsDi", NiagaraClassNames.Asd.MnFlowObjects("MnFloEmsDi"), "ibsAsd", _
                   0 + intInnerXOffset, 160 + intInnerYOffset, "", Nothing)
                Call Node.CreateNode(xmlMn, "MnFloAvOuts", NiagaraClassNames.Asd.MnFlowObjects("MnFloAvOuts"), "ibsAsd", _
                   96 + intInnerXOffset, 0 + intInnerYOffset, "", Nothing)

                Call Node.CreateNode(xmlMn, "MnFloDvOuts", NiagaraClassNames.Asd.MnFlowObjects("MnFloDvOuts"), "ibsAsd", _
                   96 + intInnerXOffset, 272 + intInnerYOffset, "", Nothing)

                Call Node.CreateNode(xmlMn, "MnFloAppErr", NiagaraClassNames.Asd.MnFlowObjects("MnFloAppErr"), "ibsAsd", _
                   96 + intInnerXOffset, 496 + intInnerYOffset, "", Nothing)

                ' As in the MN2k block, the diagnostics object is placed at a fixed position and
                ' is not among the names moved by MoveMnFlowChildBlocks.
                Call Node.CreateNode(xmlMn, "MnFloDiag", NiagaraClassNames.Asd.MnFlowObjects("MnFloDiag"), "ibsAsd", _
                   1328, 0, "", Nothing)

                Return xmlMn

            End Function
            Public Shared Sub MoveMnFlowChildBlocks(ByVal xmlParent As XmlElement, ByVal intXOffset As Integer, _
         ByVal intYOffset As Integer)

                Dim arrayNodeNames As String() = New String(4) {"MnFloEmsAi", "MnFloEmsDi", "MnFloAvOuts", "MnFloDvOuts", "MnFloAppErr"}
                Node.MoveChildNodes(xmlParent, arrayNodeNames, intXOffset, intYOffset)

            End Sub

            ''' <summary>
            ''' Unlike the MN2k and MnFlow creators, this one places its children at fixed X values
            ''' of 176 and 272, and adds only intInnerYOffset to their Y. intInnerXOffset is
            ''' accepted but not applied to any child.
            ''' </summary>
            Public Shared Function CreateFlow2Block(ByVal strAsdDeviceContainerName As String, ByVal xmlParent As XmlElement, _
                 ByVal intX As Integer, ByVal intY As Integer, ByVal intDeviceAddress As Integer, _
                 ByVal intInnerXOffset As Integer, ByVal intInnerYOffset As Integer) As XmlElement

                Dim xmlOwnerDocument As XmlDocument = xmlParent.OwnerDocument
                Dim xmlFlow As XmlElement
                Dim xmlAvOuts As XmlElement
                Dim xmlDvOuts As XmlElement
                Dim xmlProperties As XmlElement = Nothing

                xmlFlow = Node.CreateNode(xmlParent, strAsdDeviceContainerName, "tridiumx.ibsAsd.devices.flow2.IbsAsdFlow2", "ibsAsd", intX, intY, _
                   "", xmlProperties)
                Node.AppendSizeElement(xmlProperties, 1500, 1500)
                AppendNamedNode(xmlProperties, "deviceAddress", intDeviceAddress.ToString)

                ' The Y values are 16, 192, 16 and 304 before the offset, so with intInnerYOffset
                ' = 8, MF2EmsDi sits at (176, 200). This block has no AppErr object.
                Call Node.CreateNode(xmlFlow, "MF2EmsAi", NiagaraClassNames.Asd.Flow2Objects("MF2EmsAi"), "ibsAsd", _
                   176, 16 + intInnerYOffset, "", Nothing)

                Call Node.CreateNode(xmlFlow, "MF2EmsDi", NiagaraClassNames.Asd.Flow2Objects("MF2EmsDi"), "ibsAsd", _
                   176, 192 + intInnerYOffset, "", Nothing)

                xmlAvOuts = Node.CreateNode(xmlFlow, "MF2AvOuts", NiagaraClassNames.Asd.Flow2Objects("MF2AvOuts"), "ibsAsd", _
                   272, 16 + intInnerYOffset, "", Nothing)

                xmlDvOuts = Node.CreateNode(xmlFlow, "MF2DvOuts", NiagaraClassNames.Asd.Flow2Objects("MF2DvOuts"), "ibsAsd", _
                   272, 304 + intInnerYOffset, "", Nothing)

                Call Node.CreateNode(xmlFlow, "MF2Diag", NiagaraClassNames.Asd.Flow2Objects("MF2Diag"), "ibsAsd", _
                   1328, 0, "", Nothing)

                Return xmlFlow

            End Function
            Public Shared Sub MoveFlow2ChildBlocks(ByVal xmlParent As XmlElement, ByVal intXOffset As Integer, _
           ByVal intYOffset As Integer)

                ' Only four names are listed, so the diagnostics object stays fixed, matching the
                ' children Flow2 creates.
                Dim arrayNodeNames As String() = New String(3) {"MF2EmsAi", "MF2EmsDi", "MF2AvOuts", "MF2DvOuts"}
                Node.MoveChildNodes(xmlParent, arrayNodeNames, intXOffset, intYOffset)

            End Sub

            Public Shared Function CreateLimBlock(ByVal strAsdDeviceContainerName As String, ByVal xmlParent As XmlElement, _
                ByVal intX As Integer, ByVal intY As Integer, ByVal intDeviceAddress As Integer, _
                ByVal intInnerXOffset As Integer, ByVal intInnerYOffset As Integer) As XmlElement

                Dim xmlOwnerDocument As XmlDocument = xmlParent.OwnerDocument
                Dim xmlLim As XmlElement
                Dim xmlShadowObjects As XmlElement
                Dim parmsShadowObjects As Container.ContainerNodeParams
                Dim xmlProperties As XmlElement = Nothing

                ' The LIM block nests its objects one level deeper than the other creators: they
                ' go into a ShadowObjects container rather than directly under the device node.
                xmlLim = Node.CreateNode(xmlParent, strAsdDeviceContainerName, "tridiumx.ibsAsd.devices.lim.IbsAsdLIM", "ibsAsd", intX, intY, _
                   "", xmlProperties)
                Node.AppendSizeElement(xmlProperties, 1500, 1500)
                AppendNamedNode(xmlProperties, "deviceAddress", intDeviceAddress.ToString)

                ' The container is placed at (128, 32) inside the device and sized 1500 by 1500,
                ' the same size given to the device itself.
                parmsShadowObjects = New Container.ContainerNodeParams("ShadowObjects", 128, 32, 1500, 1500)
                xmlShadowObjects = Container.CreateContainerNode(xmlLim, parmsShadowObjects, Nothing)

                ' All eight shadow objects use fixed coordinates, in three rows at Y 64, 512 and
                ' 944. intInnerXOffset and intInnerYOffset play no part, and no Move routine
                ' exists for this block.
                Call Node.CreateNode(xmlShadowObjects, "LimEmsAi", NiagaraClassNames.Asd.LimObjects("LimEmsAi"), "ibsAsd", _
                   160, 64, "", Nothing)

                Call Node.CreateNode(xmlShadowObjects, "LimWindowAi", NiagaraClassNames.Asd.LimObjects("LimWindowAi"), "ibsAsd", _
                  240, 64, "", Nothing)
                Call Node.CreateNode(xmlShadowObjects, "LimRelay24", NiagaraClassNames.Asd.LimObjects("LimRelay24"), "ibsAsd", _
                 576, 64, "", Nothing)
                Call Node.CreateNode(xmlShadowObjects, "LimEmsDi", NiagaraClassNames.Asd.LimObjects("LimEmsDi"), "ibsAsd", _
                  160, 512, "", Nothing)

                Call Node.CreateNode(xmlShadowObjects, "LimWindowDi", NiagaraClassNames.Asd.LimObjects("LimWindowDi"), "ibsAsd", _
                  240, 512, "", Nothing)

                Call Node.CreateNode(xmlShadowObjects, "LimRelay48", NiagaraClassNames.Asd.LimObjects("LimRelay48"), "ibsAsd", _
                   576, 512, "", Nothing)
                Call Node.CreateNode(xmlShadowObjects, "LimOVI", NiagaraClassNames.Asd.LimObjects("LimOVI"), "ibsAsd", _
                 272, 944, "", Nothing)
                Call Node.CreateNode(xmlShadowObjects, "LimDiag", NiagaraClassNames.Asd.LimObjects("LimDiag"), "ibsAsd", _
                 592, 944, "", Nothing)

                Return xmlLim

            End Function
            ''' <summary>
            ''' Each row of strAiInfo describes one input. Column 0 is the new node's name, and
            ''' column 1 is passed to AddNormalLink together with xmlLinkFrom as the link's source
            ''' side.
            ''' </summary>
            Public Shared Sub CreateAnalogInputSet(ByVal strAiInfo(,) As String, _
              ByVal xmlParent As XmlElement, ByVal xmlLinkFrom As XmlElement, ByVal intX As Integer, ByVal intY As Integer)

                Dim intCol As Integer
                Dim i As Integer
                Dim xmlAi As XmlElement

                ' GetUpperBound(0) walks the rows. An array with no rows has an upper bound of -1,
                ' so no nodes or links are created.
                For i = 0 To strAiInfo.GetUpperBound(0)

                    ' Nodes go four to a column group, 112 apart in X, while Y grows by 16 for
                    ' every row. Row 5, for example, lands at (intX + 112, intY + 80).
                    intCol = i Mod 4

                    xmlAi = Node.CreateNode(xmlParent, strAiInfo(i, 0), "tridium.control.AnalogInputNode", "coreRuntime", _
                      intX + (intCol * 112), intY + (i * 16), "", Nothing)

                    ' The link element is added under the document's root element and targets the
                    ' new node's statusInput slot.
                    Links.AddNormalLink(xmlParent.OwnerDocument.DocumentElement, xmlAi, "statusInput", _
                       xmlLinkFrom, strAiInfo(i, 1))

                Next

            End Sub
            ''' <summary>
            ''' This mirrors CreateAnalogInputSet exactly, including the four-column placement and
            ''' the statusInput link, but creates binary input nodes.
            ''' </summary>
            Public Shared Sub CreateBinaryInputSet(ByVal strBiInfo(,) As String, _
            ByVal xmlParent As XmlElement, ByVal xmlLinkFrom As XmlElement, ByVal intX As Integer, ByVal intY As Integer)

                Dim intCol As Integer
                Dim i As Integer
                Dim xmlBi As XmlElement

                For i = 0 To strBiInfo.GetUpperBound(0)

                    intCol = i Mod 4

                    xmlBi = Node.CreateNode(xmlParent, strBiInfo(i, 0), "tridium.control.BinaryInputNode", "coreRuntime", _
                      intX + (intCol * 112), intY + (i * 16), "", Nothing)

                    Links.AddNormalLink(xmlParent.OwnerDocument.DocumentElement, xmlBi, "statusInput", _
                       xmlLinkFrom, strBiInfo(i, 1))

                Next

            End Sub

            ' Returns the presumed height of an Aggregate containing an ASD sub-device, 
            ' where the sub-device will just "fit inside" the Container, given the specified height for
            ' the sub-device's BlockType.
            '
            ' NOTE: We only calculate this here.  We don't attempt to add it as a <size> element.
            '       This is because when a sub-Device is added inside an Aggregate, the Aggregate
            '       height cannot be less than the calculated height shown , else the child gets placed
            '       OUTSIDE the Aggregate box.
            Public Shared Function AggregateNodeHeight(ByVal strAsdBlockType As String, ByRef boolFound As Boolean) As Integer
                ' boolFound is set True up front and cleared only in the fallback branch, so
                ' callers can tell a real height from the default 64.
                Dim intAdd As Integer
                Dim sdt As VeltaLiaAsdDeviceType

                boolFound = True

                Select Case strAsdBlockType
                    Case "RNET", "RLCM"
                        intAdd = 1
                    Case "POLL"
                        intAdd = 1
                    Case Else
                        intAdd = 0
                End Select

                ' intAdd only marks the RNET, RLCM and POLL cases, which all yield 96. SGRP2 is
                ' checked by name and yields 64 before any device-type lookup happens.
                If intAdd Then
                    Return 96
                ElseIf strAsdBlockType = "SGRP2" Then
                    Return 64
                Else
                    ' Every other block type is mapped to a device type first. For example, a type
                    ' that maps to Flow2 returns 592, which leaves room for the Flow2 children
                    ' placed down to Y 304 and beyond.
                    sdt = VeltaLiaAsdDeviceNode.GcmBlockTypeToAsdDeviceType(strAsdBlockType)
                    Select Case sdt
                        Case VeltaLiaAsdDeviceType.Sgm2
                            Return 864
                        Case VeltaLiaAsdDeviceType.Mn
                            Return 400
                        Case VeltaLiaAsdDeviceType.Flow2
                            Return 592
                        Case VeltaLiaAsdDeviceType.MnFlow
                            Return 736
                        Case VeltaLiaAsdDeviceType.Lim
                            Return 800
                        Case VeltaLiaAsdDeviceType.Rtu
                            Return 32
                        Case Else
                            ' An unmapped type pauses in the debugger only when one is attached.
                            ' It then reports not found and falls back to 64.
                            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                            boolFound = False
                            Return 64
                    End Select
                End If

            End Function
        End Class

        Public Class Lcm
            ''' <summary>
            ''' Defaults used when a caller changes nothing: service 0 on COM4, this GCM id 1,
            ''' communication enabled, and RS-485 mode and time sync off.
            ''' </summary>
            Public Class LcmServiceParameters
                Public serviceId As Integer = 0
                Public commPort As String = "COM4"
                Public thisGcmId As Integer = 1
                Public enableLcmComm As Boolean = True
                Public rs485Mode As Boolean = False
                Public timeSynchEnable As Boolean = False
            End Class
            ''' <summary>
            ''' Get the LcmService within the station, creating it if need be
            ''' </summary>
            ''' <param name="xmlStation"></param>
            ''' <param name="paramsLcm"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Shared Function GetOrCreateLcmService(ByVal xmlStation As XmlElement, _
               ByVal paramsLcm As LcmServiceParameters) As XmlElement

                ' Whether the service already exists or is newly created, every property below is
                ' rewritten from paramsLcm. Calling this again therefore updates an existing
                ' service instead of adding a second one.
                Dim xmlLcmService As XmlElement
                Dim xmlProperties As XmlElement = Nothing

                ' The service is identified by class, so its node name does not matter when
                ' reusing it.
                xmlLcmService = Services.FindServiceNode(xmlStation, "tridiumx.ibsLcm.IbsLcmService")

                If xmlLcmService IsNot Nothing Then
                    xmlProperties = Node.GetProperties(xmlLcmService)
                Else
                    ' A new service goes under the station's services node at (0, 0), and its
                    ' properties element comes back through xmlProperties.
                    xmlLcmService = Node.CreateNode(Services.FindServicesNode(xmlStation), "IbsLcmService", "tridiumx.ibsLcm.IbsLcmService", "ibsLcm", 0, 0, _
                      String.Empty, xmlProperties)
                End If

                SetChildNodeText(xmlProperties, "serviceId", paramsLcm.serviceId.ToString, True)
                SetChildNodeText(xmlProperties, "commPort", paramsLcm.commPort, True)
                SetChildNodeText(xmlProperties, "thisGcmId", paramsLcm.thisGcmId.ToString, True)
                ' The enable flag is stored as the words active or disabled. The two Boolean flags
                ' are stored as lowercase true or false, for example False becomes false.
                SetChildNodeText(xmlProperties, "enableLcmComm", IIf(paramsLcm.enableLcmComm, "active", "disabled"), True)
                SetChildNodeText(xmlProperties, "rs485Mode", paramsLcm.rs485Mode.ToString.ToLower, True)
                ' The field timeSynchEnable is written under the property name timeSyncEnable.
                SetChildNodeText(xmlProperties, "timeSyncEnable", paramsLcm.timeSynchEnable.ToString.ToLower, True)

                Return xmlLcmService

            End Function

            ''' <summary>
            ''' The bus network is looked up by class among the station's children and reused if
            ''' present. Either way, its serviceId and 1500 by 1500 size are reapplied on each call.
            ''' </summary>
            Public Shared Function GetOrCreateLcmBusNetwork(ByVal xmlStation As XmlElement, ByVal intServiceId As Integer) As XmlElement

                Dim xmlLcmBus As XmlElement
                Dim xmlProperties As XmlElement = Nothing

                xmlLcmBus = Node.FindChildNodeByClass(xmlStation, "tridiumx.ibsLcm.containers.LcmBusNetwork")

                If xmlLcmBus IsNot Nothing Then
                    xmlProperties = Node.GetProperties(xmlLcmBus)
                Else
                    ' A new bus is placed at (346, 28) directly under the station, not under the
                    ' services node.
                    xmlLcmBus = Node.CreateNode(xmlStation, "LcmBusNetwork", "tridiumx.ibsLcm.containers.LcmBusNetwork", "ibsLcm", 346, 28, _
                     String.Empty, xmlProperties)
                End If

                SetChildNodeText(xmlProperties, "serviceId", intServiceId.ToString, True)
                Node.SetSize(xmlLcmBus, 1500, 1500)

                Return xmlLcmBus

            End Function
        End Class


        Public Class GcmSerial
            Public Class GcmCommServiceParameters
                Public serviceId As Integer = 0
            End Class

            ''' <summary>
            ''' Unlike the Lcm helpers, this does not look for an existing service. Each call
            ''' creates a new GcmCommService node under the services node.
            ''' </summary>
            Public Shared Function CreateGcmCommService(ByVal xmlStation As XmlElement, ByVal paramsGcm As GcmCommServiceParameters) As XmlElement
                Dim xmlGcmCommService As XmlElement
                Dim xmlProperties As XmlElement = Nothing


                xmlGcmCommService = Node.CreateNode(Services.FindServicesNode(xmlStation), "GcmCommService", "tridiumx.gcm.GcmCommService", "gcm", 0, 0, _
                     String.Empty, xmlProperties)

                SetChildNodeText(xmlProperties, "serviceId", paramsGcm.serviceId.ToString, True)
                Return xmlGcmCommService
            End Function

            Public Shared Function CreateGcmSerialNetwork(ByVal xmlStation As XmlElement, ByVal intServiceId As Integer) As XmlElement
                Dim xmlGcmSerialBus As XmlElement
                Dim xmlProperties As XmlElement = Nothing

                ' Y is 208 + intServiceId * 64, so networks with different service ids stack 64
                ' apart. Id 0 lands at Y 208 and id 2 at Y 336. Each call creates a new node.
                xmlGcmSerialBus = Node.CreateNode(xmlStation, "GcmSerialNetwork", "tridiumx.gcm.containers.GcmSerialNetwork", "gcm", 256, 208 + intServiceId * 64, _
                     String.Empty, xmlProperties)
                SetChildNodeText(xmlProperties, "serviceId", intServiceId.ToString, True)
                Node.SetSize(xmlGcmSerialBus, 1500, 1500)
                Return xmlGcmSerialBus
            End Function
        End Class

        Public Class Bacnet
            ''' <summary>
            ''' The first entry whose networkNumber matches is returned. Nothing is returned if the
            ''' service has no properties/routerTable/table path or no entry matches.
            ''' </summary>
            Public Shared Function FindRouterEntryByNetworkNumber(ByVal xmlBacnetService As XmlElement, ByVal intNetworkNumber As Integer) As XmlElement

                Dim xmlTable As XmlElement = Xml.SwXml.FindChildElementByPath(xmlBacnetService, "properties/routerTable/table", "/"c)
                Dim xmlEntry As XmlElement
                Dim intEntryNetworkNumber As Integer

                If xmlTable Is Nothing Then Return Nothing

                For Each xmlEntry In GetChildElementList(xmlTable, "BACnetRouterEntryType", False, Nothing)
                    ' A missing networkNumber reads as 0, so a search for network 0 also matches
                    ' entries that lack the property.
                    intEntryNetworkNumber = Xml.SwXml.XmlProperties.GetPropertyInteger(xmlEntry, "networkNumber", 0)
                    If intEntryNetworkNumber = intNetworkNumber Then Return xmlEntry
                Next

                Return Nothing

            End Function
        End Class

        Public Class Lon

            ''' <summary>
            ''' These are bit flags, meant to be combined with Or. FindLonDevices tests each bit
            ''' separately, so None collects nothing.
            ''' </summary>
            Public Enum FindLonDevicesFlags As Integer
                None = &H0
                IncludeLonDevices = &H1
                IncludeLonRouters = &H2
            End Enum
            Public Shared Function IsLonDevice(ByVal strClassName As String) As Boolean
                ' Any class under the londevices prefix counts, as does the single DynamicDevice
                ' class under the lonworks devices namespace.
                Return (strClassName.StartsWith("tridiumx.londevices.") OrElse _
                   strClassName = "tridiumx.lonworks.devices.DynamicDevice")
            End Function
            Public Shared Function IsLonRouter(ByVal strClassName As String) As Boolean
                ' StartsWith is used, so any class name that begins with the LonRouter path
                ' matches, including longer names.
                Return strClassName.StartsWith("tridiumx.lonworks.devices.LonRouter")
            End Function

            ''' <summary>
            ''' Parse a Lon class name, such as "tridiumx.londevices.Honeywell.IDM_TAHI"
            ''' and return the Mfg name like "Honeywell" and the profile name like IDM_TAHI.  Various profile naming methods are used by
            ''' Honeywell, very few of them consistent or seeming to make sense.
            ''' </summary>
            ''' <param name="strClassName"></param>
            ''' <param name="strMfgName"></param>
            ''' <param name="strProfileName"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Shared Function ParseLonDeviceClassName(ByVal strClassName As String, ByRef strMfgName As String, ByRef strProfileName As String) As Boolean
                Dim arrayParts As String()

                ' The ByRef outputs are left untouched when the class is not a Lon device, so
                ' callers should check the return value before reading them.
                If Not IsLonDevice(strClassName) Then Return False

                strClassName = StrRightAfterString(strClassName, "tridiumx.londevices.")
                ' The rest of the name after the prefix is split on dots. The first part becomes
                ' the manufacturer and the last the profile, and any parts in between are dropped,
                ' so VendorA.Series.ProfileB yields VendorA and ProfileB.
                arrayParts = strClassName.Split(CType(".", Char()))
                strMfgName = arrayParts(0)
                strProfileName = arrayParts(arrayParts.Length - 1)

                Return True

            End Function

            ''' <summary>
            ''' Search the children of a XmlElement looking for all Lon Devices.
            ''' </summary>
            ''' <param name="xmlParent"></param>
            ''' <param name="listLonDevices"></param>
            ''' <remarks></remarks>
            Public Shared Function FindLonDevices(ByVal xmlParent As XmlElement, ByVal intFlags As VeltaLiaNiagaraXmlFile.Lon.FindLonDevicesFlags, _
                  Optional ByVal listLonDevices As List(Of XmlElement) = Nothing) As List(Of XmlElement)

                ' Each call returns the same list it appends to. The recursion passes that list
                ' down, so one list collects matches from the whole subtree.
                Dim xmlChildNode As XmlElement

                If listLonDevices Is Nothing Then listLonDevices = New List(Of XmlElement)

                For Each xmlChildNode In SwXml.GetChildElementList(xmlParent, "node", False, Nothing)
                    ' Flag tests use a bitwise And against each flag, so a call with both flags
                    ' set collects devices and routers in one pass.
                    If (intFlags And Lon.FindLonDevicesFlags.IncludeLonDevices) > 0 AndAlso _
                       IsLonDevice(Node.GetClass(xmlChildNode)) Then
                        listLonDevices.Add(xmlChildNode)
                    End If
                    If (intFlags And Lon.FindLonDevicesFlags.IncludeLonRouters) > 0 AndAlso _
                       IsLonRouter(Node.GetClass(xmlChildNode)) Then
                        listLonDevices.Add(xmlChildNode)
                    End If
                    ' The recursion runs for every child, matched or not, so devices nested below
                    ' another device or router are also found. Order is depth-first, with a parent
                    ' before its descendants.
                    FindLonDevices(xmlChildNode, intFlags, listLonDevices)
                Next

                Return listLonDevices

            End Function

            ''' <summary>
            ''' An existing service found by class is returned as is, with no properties changed. A
            ''' new one is created with no properties set.
            ''' </summary>
            Public Shared Function FindOrCreateLonWorksService(ByVal xmlStation As XmlElement) As XmlElement

                Dim xmlLonWorksService As XmlElement
                Dim xmlServices As XmlElement

                xmlLonWorksService = Services.FindServiceNode(xmlStation, "tridiumx.lonworks.services.LonWorksService")
                If xmlLonWorksService IsNot Nothing Then Return xmlLonWorksService

                xmlServices = Services.FindServicesNode(xmlStation)
                ' Without a services node there is nowhere to add the service, so the caller
                ' receives Nothing and must handle it.
                If xmlServices Is Nothing Then Return Nothing

                xmlLonWorksService = Node.CreateNode(xmlServices, "LonWorksService", "tridiumx.lonworks.services.LonWorksService", "lonworks", 10, 10, _
                   "", Nothing)

                Return xmlLonWorksService

            End Function
            Public Shared Function FindOrCreateLonTrunk(ByVal xmlStation As XmlElement) As XmlElement

                Dim xmlLonTrunk As XmlElement

                ' The trunk is found by its class attribute. A new one is created at (48, 128)
                ' directly under the station only when none is found.
                xmlLonTrunk = Xml.SwXml.FindChildElementByAttributeValue(xmlStation, "class", "tridiumx.lonworks.containers.LonTrunkNode")
                If xmlLonTrunk IsNot Nothing Then Return xmlLonTrunk

                xmlLonTrunk = Node.CreateNode(xmlStation, "LonTrunk", "tridiumx.lonworks.containers.LonTrunkNode", "lonworks", 48, 128, _
                   "", Nothing)

                Return xmlLonTrunk

            End Function
        End Class

        Partial Public Class Aldenor
            Partial Public Class Gcm
            End Class
        End Class
    End Class
End Namespace
