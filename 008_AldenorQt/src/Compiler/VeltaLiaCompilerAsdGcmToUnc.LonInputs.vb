' Maps the attributes of an ASD SIM block onto the network variables of a Lon shadow object in a
' Niagara XML station, and creates any helper nodes and links needed to do it.
' MapLonSimAttributesToShadowSnvts loads the device's Lon profile through GetLonDeviceProfile and
' resolves each attribute to a profile NV. It checks that the attribute's direction agrees with
' the NV's "nvo" prefix and then hands input attributes down a dispatch chain: by SNVT data type,
' then nci versus nvi, then empty, constant or pointer value. Each leaf records the link target
' (type, swid, property) and a report code and note on the attribute rather than returning a
' result. Helper nodes are looked up by name in the parent block's ancillary object list before
' creation, so attributes mapped to the same NV share one node and one link.
Imports System.Xml
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Node.Devices.Lon.Snvt
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.PmToBeMoved
Imports ComFileType = Aldenor.Qt.Node.Files.VeltaLiaCom.ComFileType

Namespace Compiler
    Partial Public Class VeltaLiaCompilerAsdGcmToUnc
        Partial Public Class Lon

            ''' <summary>
            ''' Walks every attribute of the block and fills in its Lon NV, shadow swid, shadow
            ''' property, link fields and report code and note. Failures on one attribute are
            ''' recorded on that attribute and the loop continues. The returned string is empty on
            ''' success. It holds the profile error when the profile cannot be resolved, in which
            ''' case no attribute is touched.
            ''' </summary>
            Public Shared Function MapLonSimAttributesToShadowSnvts _
                (ByVal blockDevice As VeltaLiaAsdBlockNode, _
                 ByVal deviceLon As VeltaLiaLonDeviceNode, _
                 ByVal xmlLonShadowObject As XmlElement, _
                 ByVal unc As VeltaLiaNiagaraDeviceNode) As String

                Dim lonProfile As VeltaLiaLonProfile
                Dim strProfileError As String = String.Empty
                ' The links root is fetched once here and passed down to every helper that adds a
                ' link for this shadow object.
                Dim xmlLinksRoot As XmlElement = VeltaLiaNiagaraXmlFile.Links.GetLinksRoot(xmlLonShadowObject)
                Dim lonNv As VeltaLiaLonNv
                lonProfile = GetLonDeviceProfile(deviceLon, strProfileError)
                ' Without a profile no NV can be resolved, so the whole block is skipped and the
                ' caller gets the reason.
                If lonProfile Is Nothing Then Return strProfileError


                For Each asdAttr As VeltaLiaAsdBlockAttributeNode In blockDevice.Attributes

                    ' Attributes whose names begin with AIN, DIN, AV or DV are not mapped to Lon
                    ' at all. They are only marked as ignored, and no NV lookup is made for them.
                    If asdAttr.AttributeName.Value.StartsWith("AIN") _
                    OrElse asdAttr.AttributeName.Value.StartsWith("DIN") _
                    OrElse asdAttr.AttributeName.Value.StartsWith("AV") _
                    OrElse asdAttr.AttributeName.Value.StartsWith("DV") _
                    Then
                        asdAttr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalAttributeIgnored
                        asdAttr.PmGenAttributeReportNote = "SIM block attribute ignored"
                        Continue For
                    End If

                    ' The attribute's LonNvIndex selects the NV in the profile. A missing index is
                    ' reported on the attribute and nothing else is set for it.
                    lonNv = lonProfile.ProfileNvs.FindByNvIndex(asdAttr.LonNvIndex.Value)
                    If lonNv Is Nothing Then
                        asdAttr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                        asdAttr.PmGenAttributeReportNote = "Unable to find Lon Nv # " & asdAttr.LonNvIndex.Value & " in Profile."
                        Continue For
                    End If
                    ' These three fields are set before the direction checks below, so an
                    ' attribute rejected for direction still carries its NV and shadow references.
                    asdAttr.LonNv = lonNv
                    asdAttr.PmGenLinkLonShadowSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonShadowObject)
                    asdAttr.PmGenLinkLonShadowProperty = lonNv.NvName

                    ' Only the type code "I" counts as an input; any other value takes the output
                    ' branch.
                    If asdAttr.AttributeType.Value = "I" Then
                        ' INPUT

                        If lonNv.NvName.StartsWith("nvo") Then
                            ' The "nvo" prefix of the NV name is what marks it as an output; an
                            ' output NV cannot feed a SIM input, so no objects or links are
                            ' created.
                            asdAttr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorLonNvOutputOnSimInput
                            asdAttr.PmGenAttributeReportNote = "Output nv '" & lonNv.ToString(asdAttr.LonNvElement.Value) & "' specified on input attribute; no links were made."
                            Continue For
                        End If

                        CreateLonInputAttributeAncillaryObjects(asdAttr, xmlLonShadowObject, xmlLinksRoot)

                    Else
                        ' OUTPUT

                        If Not lonNv.NvName.StartsWith("nvo") Then
                            ' Mirror of the input check: an output attribute needs an NV whose
                            ' name starts with "nvo".
                            asdAttr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorLonNvOutputOnSimInput
                            asdAttr.PmGenAttributeReportNote = "Input nv '" & lonNv.ToString(asdAttr.LonNvElement.Value) & "' specified on output attribute; no links were made."
                            Continue For
                        End If

                        CreateLonOutputAttributeAncillaryObjects(asdAttr, xmlLonShadowObject, xmlLinksRoot)

                    End If
                Next

                Return strProfileError

            End Function
            ''' <summary>
            ''' Resolves the Lon profile for a device, returning Nothing and setting strError on any
            ''' failure. A profile class name takes precedence: when it is set, the file name is
            ''' never consulted. With neither set, the device is reported as having no profile.
            ''' </summary>
            Public Shared Function GetLonDeviceProfile _
                (ByVal qtLonDevice As VeltaLiaLonDeviceNode, ByRef strError As String) _
                As VeltaLiaLonProfile

                Dim msgs As SwMessageCollection
                Dim myProfile As VeltaLiaLonProfile = Nothing
                Dim myProfileFile As VeltaLiaFileNode
                ' Lookup in the global database uses both the class name and the manufacturer
                ' name, shown in the error as "Manufacturer.Class".
                If qtLonDevice.LonProfileClassName.Value <> String.Empty Then
                    ' By Name from the Database
                    myProfile = VeltaLiaLonProfileDatabase.GlobalDatabase.Profiles.FindByProfileName(qtLonDevice.LonProfileClassName.Value, qtLonDevice.LonProfileManufacturerName.Value)
                    If myProfile Is Nothing Then
                        strError = "Unable to find Lon Profile '" & qtLonDevice.LonProfileManufacturerName.Value & "." & qtLonDevice.LonProfileClassName.Value & "' in database"
                        Return Nothing
                    End If
                ElseIf qtLonDevice.LonProfileFileName.Value <> String.Empty Then
                    ' By FileName
                    myProfile = New VeltaLiaLonProfile
                    ' The file manager may write its own message into strError. On failure that
                    ' text is kept and prefixed with the file name.
                    myProfileFile = qtLonDevice.FileManager.FindFileByNameAndEnsureLatestVersion(qtLonDevice.LonProfileFileName.Value, strError)
                    If myProfileFile Is Nothing Then strError = "Unable to find Lon Profile File '" & qtLonDevice.LonProfileFileName.Value & "': " & strError : Return Nothing
                    msgs = myProfile.LoadFromFile(myProfileFile.FileFullPath)
                    ' Only the first error is reported; the full log is not.
                    If msgs.GetFirstError IsNot Nothing Then
                        strError = "Unable to Load Lon Profile from file '" & qtLonDevice.LonProfileFileName.Value & "': " & msgs.GetFirstError.Message
                        Return Nothing
                    End If
                    ' Warnings are treated as fatal here just like errors: the whole message log,
                    ' joined with CR/LF, becomes the error and no profile is returned.
                    If msgs.WarningCount > 0 Then
                        strError = "There were errors loading the Lon Profile from file '" & qtLonDevice.LonProfileFileName.Value & "': " & msgs.GetMessageLog(False, vbCrLf)
                        Return Nothing
                    End If
                Else
                    strError = "The Lon Profile is not specified for device '" & qtLonDevice.DeviceName & "'"
                    Return Nothing
                End If
                Return myProfile
            End Function
            ''' <summary>
            ''' Chooses the input builder from the NV's SNVT data type. BOOLEAN and NUMERIC share
            ''' the numeric path, and STRUCT and ENUM have their own builders. Any other type is
            ''' reported as data not found without creating objects.
            ''' </summary>
            Public Shared Sub CreateLonInputAttributeAncillaryObjects _
                (ByVal attr As VeltaLiaAsdBlockAttributeNode, _
                 ByVal xmlLonShadowObject As XmlElement, _
                 ByVal xmlLinksRoot As XmlElement)

                Dim lonNv As VeltaLiaLonNv
                Dim strError As String = String.Empty

                lonNv = attr.LonNv

                Select Case lonNv.Snvt.SnvtDataType
                    Case SnvtDataType.BOOLEAN
                        CreateLonNumericInputAttributeAncillaryObjects(attr, xmlLonShadowObject, xmlLinksRoot)

                    Case SnvtDataType.NUMERIC
                        CreateLonNumericInputAttributeAncillaryObjects(attr, xmlLonShadowObject, xmlLinksRoot)

                    Case SnvtDataType.STRING
                        ' SHOULD NEVER HAPPEN
                        System.Diagnostics.Debugger.Break()

                    Case SnvtDataType.STRUCT
                        CreateLonStructInputAttributeAncillaryObjects(attr, xmlLonShadowObject, xmlLinksRoot)

                    Case SnvtDataType.ENUM
                        CreateLonEnumInputAttributeAncillaryObjects(attr, xmlLonShadowObject, xmlLinksRoot)

                    Case Else
                        attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                        attr.PmGenAttributeReportNote = "Unable to determine data type of Lon NV '" & lonNv.ToString(attr.LonNvElement.Value)
                        Return
                End Select

            End Sub

            ''' <summary>
            ''' Splits numeric inputs by NV kind: nci NVs go to the nci builder, all others to the
            ''' nvi builder.
            ''' </summary>
            Public Shared Sub CreateLonNumericInputAttributeAncillaryObjects _
                (ByVal attr As VeltaLiaAsdBlockAttributeNode, _
                 ByVal xmlLonShadowObject As XmlElement, _
                 ByVal xmlLinksRoot As XmlElement)

                Dim lonNv As VeltaLiaLonNv
                Dim strError As String = String.Empty

                lonNv = attr.LonNv

                If lonNv.IsNci = True Then
                    CreateLonNumericNciInputAttributeAncillaryObjects(attr, xmlLonShadowObject, xmlLinksRoot)
                    Return
                End If

                CreateLonNumericNviInputAttributeAncillaryObjects(attr, xmlLonShadowObject, xmlLinksRoot)

            End Sub

            ''' <summary>
            ''' Routes an nvi numeric input by the attribute's value. An empty value creates nothing
            ''' and gets a normal report code, and a constant gets an AI node holding a default.
            ''' Anything else is treated as a pointer to be linked at run time.
            ''' </summary>
            Public Shared Sub CreateLonNumericNviInputAttributeAncillaryObjects _
                (ByVal attr As VeltaLiaAsdBlockAttributeNode, _
                 ByVal xmlLonShadowObject As XmlElement, _
                 ByVal xmlLinksRoot As XmlElement)

                Dim strError As String = String.Empty

                If attr.ValueIsEmpty Then
                    attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                    attr.PmGenAttributeReportNote = "Input is empty"
                    Exit Sub
                End If

                If attr.ValueIsConstant Then
                    CreateLonNumericNviConstantInputAttributeAncillaryObjects(attr, xmlLonShadowObject, xmlLinksRoot)
                    Exit Sub
                End If

                CreateLonNumericNviPointerInputAttributeAncillaryObjects(attr, xmlLonShadowObject, xmlLinksRoot)

            End Sub

            ''' <summary>
            ''' Links a pointer-valued nvi input. Analog attributes link straight to the NV property
            ''' on the shadow object. Digital attributes, meaning any name starting with "D", are
            ''' routed through a BsToFs converter so the boolean status becomes a float status of 0
            ''' or 1.
            ''' </summary>
            Public Shared Sub CreateLonNumericNviPointerInputAttributeAncillaryObjects _
                (ByVal attr As VeltaLiaAsdBlockAttributeNode, _
                 ByVal xmlLonShadowObject As XmlElement, _
                 ByVal xmlLinksRoot As XmlElement)

                Dim lonNv As VeltaLiaLonNv
                Dim strError As String = String.Empty
                Dim newLonNode As XmlElement = Nothing
                Dim newLonNodeName As String
                Dim newLonPropNode As XmlElement

                lonNv = attr.LonNv


                If attr.AttributeName.Value.StartsWith("D") Then
                    ' Digital Input must be replaced with BsToFs

                    If attr.LonNv.NvName = "Hwr" Then
                        System.Diagnostics.Debugger.Break()
                    End If

                    ' The converter's name is derived from the NV name, for example NV "nviTemp"
                    ' gives "BsToFs_nviTemp". That name is the key for reusing an existing
                    ' converter.
                    newLonNodeName = "BsToFs_" & attr.LonNv.NvName

                    ' When an earlier attribute already created this converter it is reused as is,
                    ' and its link and properties are not added again.
                    newLonNode = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(newLonNodeName)
                    If newLonNode Is Nothing Then
                        newLonNode = VeltaLiaNiagaraXmlFile.Node.CreateNode _
                            (SwXml.ParentElement(xmlLonShadowObject), _
                             newLonNodeName, "tridiumx.aldenor.conversion.BsToFs", "aldenor", 100, 100, "", Nothing)
                        ' The block's top cursor moves up by 48 before each new node is added, and
                        ' the new offset is passed as its position. Starting from 0, the first
                        ' node goes at -48 and the next at -96, so ancillary nodes stack without
                        ' overlapping.
                        attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset -= 48
                        attr.ParentBlock.PmGenAncillaryObjects.Add(PmCompilerAncillaryObject.AncillaryObjectTypes.LonBsToFs, newLonNode, 0, attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset, 48)
                        newLonPropNode = VeltaLiaNiagaraXmlFile.Node.GetProperties(newLonNode)
                        ' The converter emits 1 for true and 0 for false, matching the 1/0
                        ' convention used for constant digital inputs further down.
                        SwXml.SetChildNodeText(newLonPropNode, "trueValue", "1", True)
                        SwXml.SetChildNodeText(newLonPropNode, "falseValue", "0", True)
                        ' The converter's statusOutput is bound to the NV property on the shadow
                        ' object, so the block links to the converter's statusInput instead of the
                        ' shadow NV.
                        VeltaLiaNiagaraXmlFile.Links.AddLonLocalBindLink(xmlLinksRoot, newLonNode, "statusOutput", xmlLonShadowObject, lonNv.NvName, "standard")
                    End If

                    ' These fields are set on every call, whether the converter was just created
                    ' or reused, so each attribute sharing the converter points at the same swid.
                    attr.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.BsToFs
                    attr.PmGenLinkSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(newLonNode)
                    attr.PmGenLinkProperty = "statusInput"

                    attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ReviewLonNumericSnvtOnDi
                    attr.PmGenAttributeReportNote = "Digital input is mapped to numeric Snvt " & lonNv.ToString(0) & "; Value is converted to FloatStatus of 0 or 1"

                Else
                    ' No helper node is needed for analog pointers; the attribute's link target is
                    ' the shadow object's swid and the NV name as property.
                    attr.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.Direct
                    attr.PmGenLinkSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonShadowObject)
                    attr.PmGenLinkProperty = lonNv.NvName

                    attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalInputLinkedOk
                    attr.PmGenAttributeReportNote = "Numeric nvi input linked directly to shadow object for Snvt " & lonNv.ToString(0)

                End If

                Return

            End Sub


            ''' <summary>
            ''' Turns a constant nvi input into an AI node named "AI_" plus the NV name, whose
            ''' statusOutput is bound to the shadow NV. The constant is written to the AI's
            ''' defaultInput, and the block attribute links to the AI's statusInput. An existing AI
            ''' of the same name is reused, but its defaultInput is always overwritten with this
            ''' attribute's value.
            ''' </summary>
            Public Shared Sub CreateLonNumericNviConstantInputAttributeAncillaryObjects _
                (ByVal attr As VeltaLiaAsdBlockAttributeNode, _
                 ByVal xmlLonShadowObject As XmlElement, _
                 ByVal xmlLinksRoot As XmlElement)

                Dim lonNv As VeltaLiaLonNv
                Dim lonNodeName As String
                Dim strError As String = String.Empty
                Dim newPropValue As String
                Dim lonNode As XmlElement = Nothing
                Dim lonPropNode As XmlElement

                lonNv = attr.LonNv

                lonNodeName = "AI_" & attr.LonNv.NvName
                lonNode = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(lonNodeName)
                If lonNode Is Nothing Then
                    lonNode = VeltaLiaNiagaraXmlFile.Node.CreateNode _
                        (SwXml.ParentElement(xmlLonShadowObject), _
                         lonNodeName, "tridium.control.AnalogInputNode", "coreRuntime", 100, 100, "", Nothing)
                    attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset -= 48
                    ' Same stacking rule as the BsToFs converter: 48 units up per new AI.
                    attr.ParentBlock.PmGenAncillaryObjects.Add(PmCompilerAncillaryObject.AncillaryObjectTypes.AI, lonNode, 0, attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset, 48)
                    ' Unlike the converter path, this overload of the bind link is given the swids
                    ' of both nodes rather than the elements.
                    VeltaLiaNiagaraXmlFile.Links.AddLonLocalBindLink(xmlLinksRoot, VeltaLiaNiagaraXmlFile.Node.GetSwid(lonNode), "statusOutput", VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLonShadowObject), attr.LonNv.NvName, "standard")
                End If

                lonPropNode = VeltaLiaNiagaraXmlFile.Node.GetProperties(lonNode)
                ' This first parse is overwritten by every branch below, so it does not affect the
                ' final value.
                Dim dblAttributeValue As Double = SwDouble.Parse(attr.AttributeValue.Value, 0)
                newPropValue = dblAttributeValue.ToString
                ' An empty value writes "0"; the normal caller never reaches here with an empty
                ' value because the nvi router stops on empty first.
                If attr.ValueIsEmpty Then
                    newPropValue = "0"
                Else
                    ' Digital constants become 1 or 0 from their boolean value, for example "True"
                    ' gives "1". Analog constants are parsed as Double and written back in
                    ' Double.ToString form.
                    If attr.AttributeName.Value.StartsWith("D") Then
                        ' Digital Input is mapped to numeric snvt; convert to 1/0
                        newPropValue = SwString.IIf(SwBoolean.Parse(attr.AttributeValue.Value), "1", "0")
                    Else
                        dblAttributeValue = SwDouble.Parse(attr.AttributeValue.Value, 0)
                        newPropValue = dblAttributeValue.ToString
                    End If
                End If
                SwXml.SetChildNodeText(lonPropNode, "defaultInput", newPropValue, True)
                attr.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.AI
                attr.PmGenLinkSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(lonNode)
                attr.PmGenLinkProperty = "statusInput"

                attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                attr.PmGenAttributeReportNote = "Input is constant; Lon nvi default value in AI set to '" & newPropValue & "'"

                Return

            End Sub

            ''' <summary>
            ''' Handles nci numeric inputs. Digital attributes are rejected with an error report and
            ''' no links. An input tied to a setpoint or holding a pointer gets a FlexAnalog node
            ''' smart-linked to the shadow NV. A plain constant is written straight into the shadow
            ''' object's NV property, and anything else leaves the nci unreferenced.
            ''' </summary>
            Public Shared Sub CreateLonNumericNciInputAttributeAncillaryObjects _
                (ByVal attr As VeltaLiaAsdBlockAttributeNode, _
                 ByVal xmlLonShadowObject As XmlElement, _
                 ByVal xmlLinksRoot As XmlElement)

                Dim lonNv As VeltaLiaLonNv
                Dim strError As String = String.Empty
                Dim newPropValue As String

                lonNv = attr.LonNv

                Dim lonNodeName As String
                Dim newLonNode As XmlElement
                Dim newLonPropNode As XmlElement
                Dim newAttributeValue As String
                Dim newLonPropertyNode As XmlElement

                If attr.AttributeName.Value.StartsWith("D") Then
                    ' Digital Input cannot be mapped to numeric snvt
                    attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorNumericSnvtOnSimDI
                    attr.PmGenAttributeReportNote = "Digital nci input is mapped to numeric Snvt " & lonNv.ToString(0) & "; no links will be made"
                Else
                    ' A FlexAnalog is required whenever the value can change at run time: either
                    ' the input is linked to a setpoint or it is a pointer. A constant also takes
                    ' this path when the input is setpoint-linked.
                    If attr.PmGenIsInputLinkedToSetpoint = True OrElse attr.ValueIsPointer Then
                        lonNodeName = "FA_" & attr.LonNv.NvName
                        newLonPropNode = Nothing
                        newLonNode = attr.ParentBlock.PmGenAncillaryObjects.FindXmlObjectByObjectName(lonNodeName)
                        ' The FlexAnalog's properties are fetched on both paths because the
                        ' constant branch below needs them even when the node was reused.
                        If newLonNode Is Nothing Then
                            newLonNode = VeltaLiaNiagaraXmlFile.Node.CreateNode _
                                (SwXml.ParentElement(xmlLonShadowObject), _
                                 lonNodeName, "tridiumx.programlib.control.FlexAnalogNode", "programLib", 100, 100, "", Nothing)
                            newLonPropNode = VeltaLiaNiagaraXmlFile.Node.GetProperties(newLonNode)
                            ' allowLinkToLondevices is only set on creation, along with the
                            ' 64-unit cursor step and the smart link, so a reused FlexAnalog keeps
                            ' its earlier setup.
                            SwXml.SetChildNodeText(newLonPropNode, "allowLinkToLondevices", "true", True)
                            attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset -= 64
                            attr.ParentBlock.PmGenAncillaryObjects.Add(PmCompilerAncillaryObject.AncillaryObjectTypes.FlexAnalog, newLonNode, 0, attr.ParentBlock.PmGenAncillaryObjects.TopCursorYOffset, 64)
                            VeltaLiaNiagaraXmlFile.Links.AddSmartLink(newLonNode, "link", xmlLonShadowObject, attr.LonNv.NvName)
                        Else
                            newLonPropNode = VeltaLiaNiagaraXmlFile.Node.GetProperties(newLonNode)
                        End If
                        ' For a setpoint-linked constant, the parsed Double goes into the
                        ' FlexAnalog's defaultInput. A pointer only records that the FlexAnalog
                        ' was created.
                        If attr.ValueIsConstant Then
                            Dim dblAttributeValue As Double = SwDouble.Parse(attr.AttributeValue.Value, 0)
                            newPropValue = dblAttributeValue.ToString
                            SwXml.SetChildNodeText(newLonPropNode, "defaultInput", newPropValue, True)
                            attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                            attr.PmGenAttributeReportNote = "Input is constant; Lon nci FlexAnalog Default value set to '" & newPropValue & "'"
                        Else
                            attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalInputLinkedOk
                            attr.PmGenAttributeReportNote = "Lon nci FlexAnalog created for input value"
                        End If
                        ' The block attribute links to the FlexAnalog's propertyInput, not to the
                        ' shadow object.
                        attr.PmGenLinkLonLinkType = VeltaLiaAsdBlockAttributeNode.LonLinkType.FlexAnalog
                        attr.PmGenLinkSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(newLonNode)
                        attr.PmGenLinkProperty = "propertyInput"
                    Else
                        ' Input Linked to a constant; no new objects
                        If attr.ValueIsConstant Then

                            ' With no setpoint or pointer, the constant is stored directly as the
                            ' shadow object's NV property value, so no link fields are set on the
                            ' attribute.
                            Dim dblAttributeValue As Double = SwDouble.Parse(attr.AttributeValue.Value, 0)
                            newAttributeValue = dblAttributeValue.ToString
                            newLonPropertyNode = VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlLonShadowObject)
                            SwXml.SetChildNodeText(newLonPropertyNode, attr.LonNv.NvName, newAttributeValue, True)
                            attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                            attr.PmGenAttributeReportNote = "Input is constant; Lon nci Default value in Shadow Object set to '" & newAttributeValue & "'"
                        Else
                            ' Neither constant nor pointer, so nothing writes to this nci. Its
                            ' report code says it is never linked and no objects are created.
                            attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalLonNciInputNeverLinked
                            attr.PmGenAttributeReportNote = "Input is empty; Lon nci value is never referenced"
                        End If
                    End If
                End If
            End Sub

        End Class
    End Class
End Namespace
