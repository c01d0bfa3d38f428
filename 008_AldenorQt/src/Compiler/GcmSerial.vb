' Builds the Niagara XML block for one GCM serial point and keeps the per-point state the compiler
' needs for later steps. GenerateGcmSiParameterBlock picks a block class from the point's
' engineering data type and creates the node in the given poll container at the layout cursor's
' current position. It then adds a blockName child that identifies the GCM point, and writes the
' new element and the property to link to back onto the point info object.
' SignalGcmSerialPointInfo holds that per-point state, and SignalGcmSerialPointInfoList looks
' entries up by descriptor or physical full name.
Imports Aldenor.Types
Imports Aldenor.Qt.Types
Imports Aldenor.Qt.Node.Types
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Asd.Templates
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Signal

Namespace Compiler
    Partial Public Class VeltaLiaCompilerAsdGcmToUnc

#Region "GcmSerial subclass"
        Partial Public Class GcmSerial

#Region "Generate GCM SI Parameter Block"
            ''' <summary>
            ''' Returns the new block element and also updates ptGcm. XmlGcmBlock and LinkToProperty
            ''' are set only after the node and its blockName child exist, so code that reads them
            ''' later sees a finished block. strError is passed ByRef to the destination lookup;
            ''' this function does not inspect it.
            ''' </summary>
            Public Shared Function GenerateGcmSiParameterBlock(ByVal pmcParams As VeltaLiaCompilerParameters, _
                                                               ByVal ptGcm As SignalGcmSerialPointInfo, _
                                                               ByVal xmlPollContainer As System.Xml.XmlElement, _
                                                               ByRef strError As String) _
                                                               As System.Xml.XmlElement
                Dim xmlSiBlock As System.Xml.XmlElement = Nothing
                Dim strBlockClass As String = String.Empty
                Dim strBlockName As String
                Dim lnkProp As String = String.Empty

                ' Get the correct class name for the GCM block based on the datatype of the AV or DV
                Select Case ptGcm.AttributeTableEntry.EngineeringPointDataType
                    ' Each supported data type maps to its own GCM parameter block class, and all
                    ' of them expose the same "value" property for linking.
                    Case VeltaLiaEngineeringPointDataType.Enum
                        strBlockClass = "tridiumx.gcm.blocks.GcmEnumParam"
                        lnkProp = "value"
                    Case VeltaLiaEngineeringPointDataType.Analog
                        strBlockClass = "tridiumx.gcm.blocks.GcmAvParam"
                        lnkProp = "value"
                    Case VeltaLiaEngineeringPointDataType.Digital
                        strBlockClass = "tridiumx.gcm.blocks.GcmDvParam"
                        lnkProp = "value"
                    Case VeltaLiaEngineeringPointDataType.Time
                        strBlockClass = "tridiumx.gcm.blocks.GcmTimeParam"
                        lnkProp = "value"
                    Case Else
                        Stop
                End Select

                ' Create the GCM SI block under the indicated parent (normally the Niagara Poll folder)
                Dim crsFolder As SwCursor = ptGcm.Gcm.PmGenDesitnationSingleUnc(strError).StationManager.LogicContainerCursors.GetCursor(xmlPollContainer, Nothing)
                Dim xmlBlockParent As System.Xml.XmlElement = Nothing

                ' Set the name of the block
                strBlockName = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(ptGcm.PointInfo.PointPhysicalFullName(), "X_")

                Dim nodParams As New VeltaLiaNiagaraXmlFile.Node.NodeParams(strBlockName, _
                                                                        strBlockClass, _
                                                                        crsFolder.XInt, _
                                                                        crsFolder.YInt, _
                                                                        "ibsLcm", _
                                                                        "")
                ' xmlBlockParent starts as Nothing and is passed into CreateNode. The blockName
                ' child below is created under it, not under xmlSiBlock.
                xmlSiBlock = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlPollContainer, nodParams, xmlBlockParent)
                ' The cursor moves on only after its XInt/YInt have been used, so the next block
                ' created through this cursor gets a different position.
                crsFolder.MoveNext()

                ' Create the "blockName" sub-block, where we specify our way of identifying this block.
                Dim xmlBlockName As System.Xml.XmlElement = Aldenor.Xml.SwXml.CreateChildElementNode(xmlBlockParent, "blockName")
                Aldenor.Xml.SwXml.SetChildNodeText(xmlBlockName, "type", ptGcm.PointInfo.PointType, True)
                Aldenor.Xml.SwXml.SetChildNodeText(xmlBlockName, "name", ptGcm.PointInfo.PointPhysicalName, True)
                Aldenor.Xml.SwXml.SetChildNodeText(xmlBlockName, "attribute", ptGcm.PointInfo.BlockAttribute, True)

                ' Storing the element and link property on the point lets callers find and wire
                ' the block without searching the XML.
                ptGcm.XmlGcmBlock = xmlSiBlock
                ptGcm.LinkToProperty = lnkProp

                Return xmlSiBlock
            End Function
#End Region

#Region "Point info classes"
            ''' <summary>
            ''' Per-point record shared between block generation and later linking steps.
            ''' XmlGcmBlock and LinkToProperty stay empty until GenerateGcmSiParameterBlock fills
            ''' them.
            ''' </summary>
            Public Class SignalGcmSerialPointInfo
                Public PointInfo As VeltaLiaSignalProjectTree.PointInfo
                Public AttributeTableEntry As PmCompilerAsdBlockAttributeTableEntry
                Public XmlGcmBlock As System.Xml.XmlElement
                Public LinkToProperty As String = String.Empty
                Public Gcm As VeltaLiaGcmDeviceNode

                ''' <summary>
                ''' True for Analog, Digital and Multistate. Enum, Time and every other type give
                ''' False.
                ''' </summary>
                Public Function IsAnalogDigitalOrMultistate() As Boolean
                    Select Case AttributeTableEntry.EngineeringPointDataType
                        Case VeltaLiaEngineeringPointDataType.Analog
                            Return True
                        Case VeltaLiaEngineeringPointDataType.Digital
                            Return True
                        Case VeltaLiaEngineeringPointDataType.Multistate
                            Return True
                        Case Else
                            Return False
                    End Select
                End Function
            End Class

            ''' <summary>
            ''' Plain list of point records that adds linear lookups.
            ''' </summary>
            Public Class SignalGcmSerialPointInfoList
                Inherits List(Of SignalGcmSerialPointInfo)

                ''' <summary>
                ''' Scans in list order and returns the first entry whose descriptor matches
                ''' exactly, or Nothing if none does. With duplicate descriptors, only the earliest
                ''' entry can be found.
                ''' </summary>
                Public Function FindByPointDescriptor(ByVal strPointDescriptor As String) As SignalGcmSerialPointInfo
                    For Each ptInfo As SignalGcmSerialPointInfo In Me
                        If ptInfo.PointInfo.PointDescriptor = strPointDescriptor Then Return ptInfo
                    Next
                    Return Nothing
                End Function

                ''' <summary>
                ''' Same scan as FindByPointDescriptor, but compares the computed physical full
                ''' name, which is also the source of the block name before cleaning.
                ''' </summary>
                Public Function FindByPointPhysicalFullName(ByVal strPointPhysicalFullName As String) As SignalGcmSerialPointInfo
                    For Each ptInfo As SignalGcmSerialPointInfo In Me
                        If ptInfo.PointInfo.PointPhysicalFullName() = strPointPhysicalFullName Then Return ptInfo
                    Next
                    Return Nothing
                End Function
            End Class
#End Region

        End Class
#End Region

    End Class
End Namespace
