' Generates the Niagara helper components that connect a block's LON input attribute to its
' network variable: a mux for structured SNVT elements, a ToEnum converter for enumerated values,
' and BsToFs or FsToBs status converters. Each routine looks up its helper in the parent block's
' ancillary-object list by a name built from the NV name (and element name). It creates and links
' the helper only when it is missing, and stacks new helpers by lowering TopCursorYOffset by the
' helper's height. Results go back through attr: PmGenAttributeReportCode and Note describe the
' outcome, while PmGenLinkLonLinkType, PmGenLinkSwid and PmGenLinkProperty name the component and
' property the block's input must link to. The structured routine first points those link fields
' at the mux and then calls the enum or FsToBs routine, which links its converter to them and
' replaces them with the converter's input, so the calls must run in that order.
Imports System.Xml

Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc

    Partial Public Class Lon

        ''' <summary>
        ''' Handles one input attribute bound to a structured NV element. Three cases stop here: a
        ''' non-NCI NV without mux support, an element that can't be found, and an NCI constant.
        ''' Every other case falls through to build or reuse the NV's mux, optionally write a
        ''' constant default into it, and point the attribute's link fields at the mux property for
        ''' this element.
        ''' </summary>
        Public Shared Sub CreateLonStructInputAttributeAncillaryObjects(ByVal attr As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode, ByVal xmlLonShadowObject As XmlElement, ByVal xmlLinksRoot As XmlElement)
            ' Only passed to the enum default lookup further down and then quoted in that branch's
            ' not-found note.
            Dim enumStr As String = String.Empty
            Dim lonNv As Qt.Node.Devices.Lon.Snvt.VeltaLiaLonNv = attr.LonNv
            ' io is 0 for any NCI, or for an NV whose SNVT answers True to
            ' MuxNiagaraGenerate(False), and 1 otherwise; e.g. a non-NCI NV whose SNVT answers
            ' False gets 1 and takes the error branch below.
            Dim io As Integer = If(lonNv.IsNci OrElse lonNv.Snvt.MuxNiagaraGenerate(False), 0, 1)
            If CBool(io) Then
                '--------------------------------------------------------------------------------
                ' Must Create a Mux Object
                attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorNotYetImplemented
                ' No Exit Sub is needed: this branch is the whole If, so once the report is set
                ' the method ends without creating any objects or setting link fields.
                attr.PmGenAttributeReportNote = "Not yet able to link Structured SNVT types for Lon INPUT NV '" & lonNv.ToString(attr.LonNvElement.Value)

            Else

                ' The element is found by the attribute's element index; every later step uses its
                ' data type and Niagara property names, so nothing can proceed without it.
                Dim snvtElement As Qt.Node.Devices.Lon.Snvt.VeltaLiaLonSnvtElement = lonNv.Snvt.SnvtElements.FindByElementIndex(attr.LonNvElement.Value)
                If snvtElement Is Nothing Then
                    attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                    attr.PmGenAttributeReportNote = "Cannot find structure SNVT element #" & (attr.LonNvElement.Value) & " for " & lonNv.ToString(attr.LonNvElement.Value)
                    Exit Sub
                End If

                ' Only NCIs are special-cased here; a non-NCI NV goes straight to the mux section
                ' below.
                If lonNv.IsNci Then
                    '-------------------------------------------------------------------------------
                    ' Structured Nci
                    If attr.ValueIsPointer Then
                        '-------------------------------------------------------------------------------
                        ' NCI is linked; must build mux object
                        If lonNv.Snvt.MuxNiagaraGenerate(True) = False Then
                            ' A linked NCI needs a mux generated with MuxNiagaraGenerate(True); if
                            ' its SNVT can't provide one, the attribute is reported and left
                            ' unlinked. Otherwise control falls through to the mux section below.
                            attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorNotYetImplemented
                            attr.PmGenAttributeReportNote = "Not yet able to link Structured SNVT types for Lon NCI '" & lonNv.ToString(attr.LonNvElement.Value)
                            Exit Sub
                        End If

                    Else
                        '-------------------------------------------------------------------------------
                        ' NCI is constant
                        ' Set default value in Shadow Object

                        Dim sValue As String
                        ' The data type is lower-cased so that 'Float' and 'FLOAT' both match
                        ' 'float'. A constant NCI is written straight into the shadow object, so
                        ' only float and boolean elements are accepted here.
                        Select Case snvtElement.ElementDataType.ToLower
                            Case "float"
                                ' The text is parsed to a Double and written back through
                                ' ToString, so the XML holds the Double's formatting rather than
                                ' the raw attribute text.
                                Dim d As Double = Aldenor.Types.SwDouble.Parse(attr.AttributeValue.Value, 0.0)
                                sValue = d.ToString()
                            Case "boolean"
                                Dim b As Boolean = Aldenor.Types.SwBoolean.Parse(attr.AttributeValue.Value)
                                ' Lower-cased so the XML gets 'true' or 'false' rather than 'True'
                                ' or 'False'.
                                sValue = b.ToString.ToLower
                            Case Else
                                attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorLonNciNotSimpleType
                                attr.PmGenAttributeReportNote = "Constant value on structured nci input; Unexpected data type '" & snvtElement.ElementDataType.ToString & "'"
                                Exit Sub
                        End Select
                        ' The default goes under the shadow object's properties, inside the child
                        ' element named after the NV, as the child named by the element's
                        ' NiagaraPropertyName.
                        Dim xmlPropertiesLonShadowObject As XmlElement = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlLonShadowObject)
                        Dim xmlStructNvProperty As XmlElement = Aldenor.Xml.SwXml.FindChildElementByName(xmlPropertiesLonShadowObject, lonNv.NvName, True)
                        Aldenor.Xml.SwXml.SetChildNodeText(xmlStructNvProperty, snvtElement.NiagaraPropertyName, sValue, True)

                        ' A constant NCI needs no mux and no link, so the method ends here with a
                        ' success code and the link fields untouched.
                        attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalInputLinkedOk
                        attr.PmGenAttributeReportNote = "Input is contant; Lon nci structure element Default value in Shadow Object set to '" & sValue & "'"
                        Exit Sub

                    End If
                End If

                '-------------------------------------------------------------------------------
                ' Structured Nv or Structured Nci that must be modified, i.e. One of the following is true
                '   - it is a pointer AND it is multiplexed
                '   - it is a constant
                Dim muxFunctionName As String = "Mux_" & attr.LonNv.NvName
                ' One mux per NV name serves every element of that NV on this block: thanks to the
                ' name lookup, only the first element's call creates the mux and its link, and
                ' later elements reuse it.
                Dim xmlLonMuxObject As XmlElement = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(muxFunctionName)
                If xmlLonMuxObject Is Nothing Then
                    ' The mux is created under the shadow object's parent, as a sibling of the
                    ' shadow object.
                    Dim xmlProgram As XmlElement = Aldenor.Xml.SwXml.ParentElement(xmlLonShadowObject)
                    Dim strMuxFunctionName As String = muxFunctionName
                    ' Class, module and height all come from the SNVT and depend on whether the
                    ' variable is an NCI or an NV.
                    Dim nNiagaraClass As String = lonNv.Snvt.MuxNiagaraClass(lonNv.IsNci())
                    Dim nNiagaraModule As String = lonNv.Snvt.MuxNiagaraModule(lonNv.IsNci())
                    Dim nX As Integer = 100
                    Dim nY As Integer = 100
                    Dim xmlMuxRefObject As XmlElement = Nothing
                    ' The node is created at 100,100; its place in the ancillary list is recorded
                    ' separately by Add below.
                    xmlLonMuxObject = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlProgram, strMuxFunctionName, nNiagaraClass, nNiagaraModule, nX, nY, "", xmlMuxRefObject)
                    Dim objectHeight As Integer = lonNv.Snvt.MuxNiagaraObjectHeight(lonNv.IsNci())
                    With attr.ParentBlock.PmGenAncillaryObjects
                        ' Objects stack by lowering the cursor by each height before adding: e.g.
                        ' a cursor at -40 and a mux height of 60 gives -100, and the mux is
                        ' recorded at x 0, y -100 with height 60.
                        .TopCursorYOffset = .TopCursorYOffset - objectHeight
                    End With
                    attr.ParentBlock.PmGenAncillaryObjects.Add(Qt.PmToBeMoved.PmCompilerAncillaryObject.AncillaryObjectTypes.LonMux, xmlLonMuxObject, 0, attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset, objectHeight)

                    ' The mux output feeds the shadow object's property named after the NV: an NCI
                    ' gets a normal link, while an NV gets a LON local bind link of type
                    ' 'standard'.
                    If lonNv.IsNci Then
                        '-------------------------------------------------------------------------------
                        ' Link Nv Structure with Nci Structure
                        Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddNormalLink(xmlLinksRoot,
                                                                                      Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonMuxObject),
                                                                                      lonNv.Snvt.MuxNiagaraOutputAttribute(lonNv.IsNci),
                                                                                      Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonShadowObject),
                                                                                      lonNv.NvName)
                    Else
                        Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddLonLocalBindLink(xmlLinksRoot,
                                                                                      Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonMuxObject),
                                                                                      lonNv.Snvt.MuxNiagaraOutputAttribute(lonNv.IsNci),
                                                                                      Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonShadowObject),
                                                                                      lonNv.NvName, "standard")
                    End If

                End If

                '-------------------------------------------------------------------------------
                ' Set Default Value if it is not linked

                Dim xmlPropertiesMux As XmlElement = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlLonMuxObject)

                ' Runs on every element call, not just the one that created the mux, so each
                ' constant element writes its own default property. NCI constants have already
                ' returned above, so an NCI reaches this point only when ValueIsPointer was true.
                If attr.ValueIsConstant Then
                    '-------------------------------------------------------------------------------
                    ' is a constant

                    If snvtElement.MuxNiagaraDefaultProperty = String.Empty Then
                        ' A constant can't be placed without a named default property on the mux,
                        ' so the attribute is reported and returns before the link fields below
                        ' are set.
                        attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorNotYetImplemented
                        attr.PmGenAttributeReportNote = "Property to set default value in Lon Mux object not specified for " & lonNv.ToString(attr.LonNvElement.Value)
                        Exit Sub
                    End If

                    Dim sFloatValue As String
                    Dim sEnumString As String
                    Dim sBooleanValue As String
                    Dim nEnumValue As Integer
                    Dim nValue As Double
                    Select Case snvtElement.ElementDataType.ToLower
                        Case "float"
                            ' Floats are formatted with the invariant culture, so 21.5 is written
                            ' as '21.5' whatever the machine's locale.
                            nValue = Aldenor.Types.SwDouble.Parse(attr.AttributeValue.Value, 0.0F)
                            sFloatValue = nValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            Aldenor.Xml.SwXml.SetChildNodeText(xmlPropertiesMux,
                                                                                 snvtElement.MuxNiagaraDefaultProperty,
                                                                                 sFloatValue, True)
                            attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                            attr.PmGenAttributeReportNote = "Input is constant; Lon Mux Element Float Default value set to '" & sFloatValue & "'"
                        Case "boolean"
                            ' The parsed boolean is translated by the element into the text its
                            ' mux default property expects.
                            sBooleanValue = snvtElement.GetMuxNiagaraDefaultPropertyValue(Aldenor.Types.SwBoolean.Parse(attr.AttributeValue.Value))
                            Aldenor.Xml.SwXml.SetChildNodeText(xmlPropertiesMux,
                                                                    snvtElement.MuxNiagaraDefaultProperty,
                                                                    sBooleanValue, True)
                            attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                            attr.PmGenAttributeReportNote = "Input is constant; Lon Mux Element Boolean Default value set to '" & sBooleanValue & "'"
                        Case "enum"
                            ' The constant is parsed as a Double and converted with CInt, which
                            ' rounds to the nearest integer with ties to even: '2.6' gives 3 and
                            ' '2.5' gives 2.
                            nEnumValue = CInt(Aldenor.Types.SwDouble.Parse(attr.AttributeValue.Value, 0.0))
                            sEnumString = snvtElement.GetMuxNiagaraDefaultPropertyValueForEnum(nEnumValue, enumStr)
                            ' An empty result means no text was found for this enum value, so
                            ' nothing is written and the link fields stay unset.
                            If sEnumString = String.Empty Then
                                attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                                attr.PmGenAttributeReportNote = "Input is constant; Lon Mux Element is Enum; Can't find default value for enum: " & enumStr
                                Exit Sub
                            End If
                            Aldenor.Xml.SwXml.SetChildNodeText(xmlPropertiesMux,
                                                                    snvtElement.MuxNiagaraDefaultProperty,
                                                                    sEnumString, True)
                            attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                            attr.PmGenAttributeReportNote = "Input is constant; Lon Mux Element Enum Default value set to '" & sEnumString & "'"
                        Case Else
                            ' Any other element type can't be written as a constant default, so
                            ' the attribute returns unlinked.
                            attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorNotYetImplemented
                            attr.PmGenAttributeReportNote = "Input is constant; Don't know how to set default value for data type '" & snvtElement.ElementDataType & "'"
                            Exit Sub
                    End Select

                End If

                ' These three fields tell the block's input where to link: the mux and its
                ' property for this element. They must be set before the helper calls below, which
                ' read them as the target of the converter they add.
                attr.PmGenLinkLonLinkType = Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode.LonLinkType.MuxDemux
                attr.PmGenLinkSwid = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonMuxObject)
                attr.PmGenLinkProperty = snvtElement.MuxNiagaraProperty

                ' Linked enum elements get a ToEnum converter in front of the mux element.
                If snvtElement.ElementDataType.ToLower = "enum" AndAlso attr.ValueIsPointer Then
                    CreateLonStructElementEnumInputAttributeAncillaryObjects(attr, xmlLonShadowObject, xmlLinksRoot, snvtElement)
                End If

                ' A linked boolean element that feeds an attribute whose name starts with 'AIN'
                ' gets an FsToBs converter in front of the mux element.
                If snvtElement.ElementDataType.ToLower = "boolean" AndAlso attr.AttributeName.Value.StartsWith("AIN") AndAlso attr.ValueIsPointer Then
                    CreateLonStructElementFsToBsAncillaryObjects(attr, xmlLonShadowObject, xmlLinksRoot, snvtElement)
                End If

            End If

        End Sub


        ''' <summary>
        ''' Inserts a ToEnum converter between the block input and one structured element property
        ''' on the mux. The caller must already have set attr.PmGenLinkSwid and PmGenLinkProperty to
        ''' the mux element; the converter's output is linked there, and the fields are then
        ''' replaced with the converter's input.
        ''' </summary>
        Public Shared Sub CreateLonStructElementEnumInputAttributeAncillaryObjects(ByVal attr As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode, ByVal xmlLonShadowObject As XmlElement, ByVal xmlLinksRoot As XmlElement, ByVal snvtElement As Qt.Node.Devices.Lon.Snvt.VeltaLiaLonSnvtElement)
            Dim lonNv As Qt.Node.Devices.Lon.Snvt.VeltaLiaLonNv = attr.LonNv
            If snvtElement.ToEnumNiagaraGenerate = False Then
                attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorNotYetImplemented
                attr.PmGenAttributeReportNote = "Not yet able to link Enumerated SNVT structure element type for Lon Input NV '" & lonNv.ToString(attr.LonNvElement.Value) & "'.  Need to to update Lon SnvtElements database table ToEnum values."

                ' Clearing the link fields to None and empty means the attribute ends up not
                ' linked even to the mux element the caller had set.
                attr.PmGenLinkLonLinkType = Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode.LonLinkType.None
                attr.PmGenLinkSwid = String.Empty
                attr.PmGenLinkProperty = String.Empty
                Exit Sub
            End If

            '-------------------------------------------------------------------------------
            ' Create Linkage Component

            Dim toEnumFmObjectName As String = "ToEnum_" & attr.LonNv.NvName & "_" & snvtElement.ElementName
            ' Named by NV and element, so each element of the NV gets its own converter and a
            ' repeat call reuses it.
            Dim xmlLonToEnumObject As XmlElement = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(toEnumFmObjectName)
            If xmlLonToEnumObject Is Nothing Then
                Dim xmlProgram As XmlElement = Aldenor.Xml.SwXml.ParentElement(xmlLonShadowObject)
                Dim strToEnumMuxFunctionName As String = toEnumFmObjectName
                Dim nNiagaraClass As String = snvtElement.ToEnumNiagaraClass()
                Dim nNiagaraModule As String = snvtElement.ToEnumNiagaraModule
                Dim nX As Integer = 100
                Dim nY As Integer = 100
                Dim xmlToEumLonMuxObject As XmlElement = Nothing
                xmlLonToEnumObject = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlProgram, strToEnumMuxFunctionName, nNiagaraClass, nNiagaraModule, nX, nY, "", xmlToEumLonMuxObject)
                With attr.ParentBlock.PmGenAncillaryObjects
                    ' The height comes from the element rather than from the SNVT, unlike the mux.
                    .TopCursorYOffset = .TopCursorYOffset - snvtElement.ToEnumNiagaraObjectHeight
                End With
                attr.ParentBlock.PmGenAncillaryObjects.Add(Qt.PmToBeMoved.PmCompilerAncillaryObject.AncillaryObjectTypes.LonValToEnum, xmlLonToEnumObject, 0, attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset, snvtElement.ToEnumNiagaraObjectHeight)

                '-------------------------------------------------------------------------------
                ' Link Nv Structure element with Enum_1 object
                Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddNormalLink(xmlLinksRoot,
                                                                                    Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonToEnumObject),
                                                                                    snvtElement.ToEnumNiagaraOutputAttribute,
                                                                                    attr.PmGenLinkSwid, attr.PmGenLinkProperty)
            End If
            '-------------------------------------------------------------------------------
            ' Set return values for structure element
            Dim xmlPropertiesLonToEnum As XmlElement = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlLonToEnumObject)
            ' From here the block input links to the converter's input attribute, and the
            ' converter carries the value on to the mux element.
            attr.PmGenLinkLonLinkType = Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode.LonLinkType.ToEnumFromEnum
            attr.PmGenLinkSwid = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonToEnumObject)
            attr.PmGenLinkProperty = snvtElement.ToEnumNiagaraInputAttribute

        End Sub


        ''' <summary>
        ''' Inserts a fixed-class FsToBs converter between the block input and a boolean structured
        ''' element of the mux, reading and then replacing attr's link fields the same way as the
        ''' enum helper. It has no availability check, so every call ends with a link of type
        ''' FsToBs.
        ''' </summary>
        Public Shared Sub CreateLonStructElementFsToBsAncillaryObjects(ByVal attr As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode, ByVal xmlLonShadowObject As XmlElement, ByVal xmlLinksRoot As XmlElement, ByVal snvtElement As Qt.Node.Devices.Lon.Snvt.VeltaLiaLonSnvtElement)
            Dim lonNv As Qt.Node.Devices.Lon.Snvt.VeltaLiaLonNv = attr.LonNv

            ' Named by NV and element, like the element ToEnum converter.
            Dim functionName As String = "FsToBs_" & attr.LonNv.NvName & "_" & snvtElement.ElementName
            Dim xmlLonMuxObject As XmlElement = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(functionName)
            If xmlLonMuxObject Is Nothing Then
                Dim xmlProgram As XmlElement = Aldenor.Xml.SwXml.ParentElement(xmlLonShadowObject)
                Dim strMuxFunctionName As String = functionName
                Dim nNiagaraClass As String = "tridiumx.aldenor.conversion.FsToBs"
                Dim nNiagaraModule As String = "aldenor"
                Dim nX As Integer = 100
                Dim nY As Integer = 100
                Dim xmlLonToEnumObject As XmlElement = Nothing
                xmlLonMuxObject = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlProgram, strMuxFunctionName, nNiagaraClass, nNiagaraModule, nX, nY, "", xmlLonToEnumObject)
                With attr.ParentBlock.PmGenAncillaryObjects
                    ' The converter's height is fixed at 48, used both to lower the cursor and as
                    ' the recorded height; e.g. a cursor at -100 becomes -148.
                    .TopCursorYOffset = .TopCursorYOffset - 48
                End With
                attr.ParentBlock.PmGenAncillaryObjects.Add(Qt.PmToBeMoved.PmCompilerAncillaryObject.AncillaryObjectTypes.LonFsToBs, xmlLonMuxObject, 0, attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset, 48)

                ' Linked only on creation: the target string joins the caller's PmGenLinkSwid and
                ' PmGenLinkProperty with a dot, so the converter's statusOutput goes to the mux
                ' element.
                Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlLonMuxObject, "statusOutput", attr.PmGenLinkSwid & "." & attr.PmGenLinkProperty)
            End If
            attr.PmGenLinkLonLinkType = Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode.LonLinkType.FsToBs
            attr.PmGenLinkSwid = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonMuxObject)
            ' The block input now links to the converter's statusInput.
            attr.PmGenLinkProperty = "statusInput"

        End Sub


        ''' <summary>
        ''' Links an input attribute to an unstructured enumerated NV through a ToEnum converter
        ''' bound to the shadow object's NV property. Attributes whose name starts with 'D' get an
        ''' extra BsToFs stage in front of the converter; any other attribute links to the converter
        ''' directly.
        ''' </summary>
        Public Shared Sub CreateLonEnumInputAttributeAncillaryObjects(ByVal attr As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode, ByVal xmlLonShadowObject As XmlElement, ByVal xmlLinksRoot As XmlElement)
            Dim lonNv As Qt.Node.Devices.Lon.Snvt.VeltaLiaLonNv = attr.LonNv
            ' Without ToEnum support for the SNVT, the attribute is reported and this method sets
            ' no link fields.
            If lonNv.Snvt.ToEnumNiagaraGenerate = False Then
                attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorNotYetImplemented
                attr.PmGenAttributeReportNote = "Not yet able to link Enumerated SNVT types for Lon Input NV '" & lonNv.ToString(attr.LonNvElement.Value) & "'.  Need to to update Lon Snvts database table ToEnum values."
                Exit Sub
            End If

            ' Named only by the NV, so every enum attribute of this NV on the block shares one
            ' converter and one local bind link.
            Dim toEnumFmObjectName As String = "ToEnum_" & attr.LonNv.NvName
            Dim xmlLonToEnumObject As XmlElement = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(toEnumFmObjectName)
            If xmlLonToEnumObject Is Nothing Then
                Dim xmlProgram As XmlElement = Aldenor.Xml.SwXml.ParentElement(xmlLonShadowObject)
                Dim strToEnumMuxFunctionName As String = toEnumFmObjectName
                Dim nNiagaraClass As String = lonNv.Snvt.ToEnumNiagaraClass()
                Dim nNiagaraModule As String = lonNv.Snvt.ToEnumNiagaraModule
                Dim nX As Integer = 100
                Dim nY As Integer = 100
                Dim xmlLonEnumOjbect As XmlElement = Nothing
                xmlLonToEnumObject = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlProgram, strToEnumMuxFunctionName, nNiagaraClass, nNiagaraModule, nX, nY, "", xmlLonEnumOjbect)
                With attr.ParentBlock.PmGenAncillaryObjects
                    .TopCursorYOffset = .TopCursorYOffset - lonNv.Snvt.ToEnumNiagaraObjectHeight
                End With
                attr.ParentBlock.PmGenAncillaryObjects.Add(Qt.PmToBeMoved.PmCompilerAncillaryObject.AncillaryObjectTypes.LonValToEnum, xmlLonToEnumObject, 0, attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset, lonNv.Snvt.ToEnumNiagaraObjectHeight)

                ' Link Nv Structure element with Enum_1 object
                Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddLonLocalBindLink(xmlLinksRoot,
                                                                                    Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonToEnumObject),
                                                                                    lonNv.Snvt.ToEnumNiagaraOutputAttribute,
                                                                                    Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonShadowObject),
                                                                                    lonNv.NvName, "standard")
            End If

            ' Fetched up front because the non-'D' branch writes a constant default into these
            ' properties.
            Dim xmlPropertiesLonToEnum As XmlElement = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlLonToEnumObject)

            ' These stay Nothing unless the attribute name starts with 'D'.
            Dim fromBoolFunctionName As String = Nothing
            Dim xmlLonFromBoolObject As XmlElement = Nothing
            If attr.AttributeName.Value.StartsWith("D") Then

                '-------------------------------------------------------------------------------
                ' If Destination is anything but an output binary attribute, must generate status to Enum Conversion Object.

                If attr.LonNv.NvName = "Hwr" AndAlso System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                ' One BsToFs per NV, placed in front of the shared ToEnum converter.
                fromBoolFunctionName = "BsToFs_" & attr.LonNv.NvName
                ' Reused when another 'D' attribute of the same NV has already created it; in that
                ' case its true/false values and its link are not written again.
                xmlLonFromBoolObject = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(fromBoolFunctionName)
                If xmlLonFromBoolObject Is Nothing Then
                    Dim xmlProgram As XmlElement = Aldenor.Xml.SwXml.ParentElement(xmlLonShadowObject)
                    Dim strlToBoolMuxFunctionName As String = fromBoolFunctionName
                    Dim nNiagaraClass As String = "tridiumx.aldenor.conversion.BsToFs"
                    Dim nNiagaraModule As String = "aldenor"
                    Dim nX As Integer = 100
                    Dim nY As Integer = 100
                    Dim xmlLonFromBoolOjbect As XmlElement = Nothing
                    Dim xmlPropertiesLonFromBool As XmlElement
                    xmlLonFromBoolObject = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlProgram, strlToBoolMuxFunctionName, nNiagaraClass, nNiagaraModule, nX, nY, "", xmlLonFromBoolOjbect)
                    With attr.ParentBlock.PmGenAncillaryObjects
                        .TopCursorYOffset = .TopCursorYOffset - 48
                    End With
                    attr.ParentBlock.PmGenAncillaryObjects.Add(Qt.PmToBeMoved.PmCompilerAncillaryObject.AncillaryObjectTypes.LonBsToFs, xmlLonFromBoolObject, 0, attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset, 48)

                    xmlPropertiesLonFromBool = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlLonFromBoolObject)
                    ' trueValue is set to 1 and falseValue to 0, matching the 0-or-1 FloatStatus
                    ' named in the report note below.
                    Aldenor.Xml.SwXml.SetChildNodeText(xmlPropertiesLonFromBool, "trueValue", "1", True)
                    Aldenor.Xml.SwXml.SetChildNodeText(xmlPropertiesLonFromBool, "falseValue", "0", True)

                    '-------------------------------------------------------------------------------
                    ' Link Nv Structure element with Enum_1 object
                    Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlLonFromBoolObject,
                                                                          "statusOutput",
                                                                          xmlLonToEnumObject,
                                                                          lonNv.Snvt.ToEnumNiagaraInputAttribute)
                End If

                ' The block input links to BsToFs statusInput, giving the chain block, BsToFs,
                ' ToEnum, then the NV.
                attr.PmGenLinkLonLinkType = Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode.LonLinkType.BsToFs
                attr.PmGenLinkSwid = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonFromBoolObject)
                attr.PmGenLinkProperty = "statusInput"

                ' A constant is stored as the BsToFs defaultInput in lower case, e.g. 'true';
                ' whether constant or linked, the outcome is reported with a review code rather
                ' than a normal one.
                If attr.ValueIsConstant Then
                    Dim bConstant As Boolean = Aldenor.Types.SwBoolean.Parse(attr.AttributeValue.Value)
                    Dim xmlPropertiesFromBool As XmlElement = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlLonFromBoolObject)
                    Aldenor.Xml.SwXml.SetChildNodeText(xmlPropertiesFromBool, "defaultInput", bConstant.ToString.ToLower, True)
                    attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ReviewLonEnumSnvtOnDi
                    attr.PmGenAttributeReportNote = "Digital input is mapped to enumerated Snvt " & lonNv.ToString(0) & " set to constant '" & bConstant.ToString & "'"
                Else
                    attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ReviewLonEnumSnvtOnDi
                    attr.PmGenAttributeReportNote = "Digital input is mapped to enumerated Snvt " & lonNv.ToString(0) & "; Value is converted to FloatStatus of 0 or 1"
                End If

            Else
                '-------------------------------------------------------------------------------
                ' Assume destination is a Binary Output.  Do Not generate Enum to Status conversion.

                If attr.ValueIsConstant Then
                    ' A constant needs a named default property on the converter; without one, the
                    ' attribute is reported and returns before any link fields are set.
                    If lonNv.Snvt.ToEnumNiagaraDefaultProperty = String.Empty Then
                        attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorNotYetImplemented
                        attr.PmGenAttributeReportNote = "Input is constant; Property to set default value in Lon ToEnum object not specified for " & lonNv.ToString(attr.LonNvElement.Value)
                        Exit Sub
                    End If

                    ' Parsed to a Double and formatted with Double.ToString before being stored as
                    ' the ToEnum default.
                    Dim nValue As Double = Aldenor.Types.SwDouble.Parse(attr.AttributeValue.Value, 0.0F)
                    Dim sFloatValue As String = nValue.ToString
                    Aldenor.Xml.SwXml.SetChildNodeText(xmlPropertiesLonToEnum,
                                                                    lonNv.Snvt.ToEnumNiagaraDefaultProperty,
                                                                    sFloatValue, True)
                    attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                    attr.PmGenAttributeReportNote = "Input is constant; Lon ToEnum Float Default value set to '" & sFloatValue & "'"
                End If
                ' Whether the value is linked or constant, the block input links to the ToEnum
                ' input attribute.
                attr.PmGenLinkLonLinkType = Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode.LonLinkType.ToEnumFromEnum
                attr.PmGenLinkSwid = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonToEnumObject)
                attr.PmGenLinkProperty = lonNv.Snvt.ToEnumNiagaraInputAttribute
            End If

        End Sub


    End Class

End Class
End Namespace
