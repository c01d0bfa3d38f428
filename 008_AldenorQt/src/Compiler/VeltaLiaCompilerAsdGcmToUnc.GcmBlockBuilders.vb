' Turns ASD logic blocks of a GCM into Niagara XML nodes under the current page's root container,
' and records the generated element, swid and report codes back on each block and attribute.
' Build_SwJarGcmBlock is the common path: it picks a class name, creates the node at the shared
' cursor, advances the cursor, and writes attribute values through the GCM attribute table. The
' type-specific builders (Build_GcmLogicBlock, Build_APT, Build_DPT, Build_OSS, Build_HOLI) call
' it and then add properties, links and extra log, alarm or status nodes. APT and DPT copy
' setpoint-table values into block attributes before the common path runs, because attribute
' processing reads those attributes. OSS and HOLI need their schedule or calendar to already have
' an element for this UNC.
Imports Aldenor.Types
Imports Aldenor.Types.SwString
Imports Aldenor.Xml
Imports Aldenor.Xml.SwXml
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.PmToBeMoved

Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc

    Partial Public Class GcmBlocks

#Region "GCM Blocks Generation"

        ''' <summary>
        ''' Builds the common node, then adds extras by block type. MTR gets a string log fed from
        ''' OutputMessage. COS and ALARM get an alarming binary input fed from STATE. ENTHL may
        ''' rewrite its IUNIT property. SLECT flags inputs that are both empty. Every other type
        ''' gets only the common node. The created element is returned through xmlBlock.
        ''' </summary>
        Private Shared Sub Build_GcmLogicBlock( _
            ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal block As VeltaLiaAsdBlockNode, _
           Optional ByRef xmlBlock As System.Xml.XmlElement = Nothing)
            Dim xmlProperties As System.Xml.XmlElement = Nothing
            ' This must run first, because the cases below link from block.PmGenXmlElement and
            ' read xmlBlock's properties, and Build_SwJarGcmBlock sets both.
            Build_SwJarGcmBlock(genParams, block, xmlBlock, "")
            Select Case block.BlockType.Value
                Case "MTR"
                    ' The log is named after the block's Niagara name plus "_Log" and is placed at
                    ' the current cursor position.
                    Dim params As New Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Logs.LogParams( _
                            block.BlockTypeAndNameForNiagara() & "_Log", genParams.Cursor.XInt, genParams.Cursor.YInt, "")
                    params.SetArchiveSetup(True, True, False)
                    Dim xmlLog = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Logs.CreateStringLog(genParams.PageRootBlock.PmGenPageRootContainerXmlElement, params, xmlProperties)
                    ' The cursor is advanced after every created node so the next node does not
                    ' land on the same position.
                    genParams.Cursor.MoveNext()
                    ' The block's OutputMessage output drives the log's input slot.
                    Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddSmartLink(block.PmGenXmlElement, "OutputMessage", xmlLog, "input")
                    ' The log is added to the block's ancillary object list alongside any other
                    ' extra nodes made for this block.
                    Dim ao As New PmCompilerAncillaryObject(PmCompilerAncillaryObject.AncillaryObjectTypes.Log, xmlLog, 112, 144, 48)
                    block.PmGenAncillaryObjects.Add(ao)

                Case "COS", "ALARM"
                    Dim xmlCos As System.Xml.XmlElement = Nothing
                    ' CreateBinaryInputNode also hands back xmlCos through its last argument. The
                    ' text and alarm settings below are applied to xmlCos, not to xmlAlarm.
                    Dim xmlAlarm = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Io.CreateBinaryInputNode(block.BlockTypeAndNameForNiagara() & "_Alarm", genParams.PageRootBlock.PmGenPageRootContainerXmlElement, genParams.Cursor.XInt, genParams.Cursor.YInt, xmlCos)
                    ' MESSG text is stripped of unprintable characters before it becomes the alarm
                    ' message.
                    Dim msg As String = SwString.StrRemoveUnprintableCharacters(block.GetAttributeValue("MESSG"), True, True)
                    Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.SetActiveInactiveText(xmlCos, "ALARM", "Normal")
                    ' The notification class comes from the compile parameters' alarm settings, so
                    ' every alarm built here uses the same one.
                    Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.SetAlarmProperties(xmlCos, msg, True, False, True, True, genParams.PmcParams.AlarmParams.NotificationClass)
                    genParams.Cursor.MoveNext()
                    ' The block's STATE output drives the binary input's statusInput. The alarm
                    ' condition therefore follows the block state.
                    Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddSmartLink(block.PmGenXmlElement, "STATE", xmlAlarm, "statusInput")
                    Dim ao As New PmCompilerAncillaryObject(PmCompilerAncillaryObject.AncillaryObjectTypes.Alarm, xmlAlarm, 112, -32, 48)
                    block.PmGenAncillaryObjects.Add(ao)

                Case "ENTHL"
                    ' IUNIT may be absent; the Nothing check keeps the case from throwing. Only a
                    ' value starting with "DEG C" (for example "DEG C") is rewritten to "DEG_C".
                    ' Any other value keeps what attribute processing already emitted.
                    Dim attr = block.Attributes("IUNIT")
                    If attr IsNot Nothing AndAlso attr.AttributeValue.Value.StartsWith("DEG C") Then
                        ' xmlProperties stays Nothing until a case actually needs the properties
                        ' element, so it is fetched here.
                        xmlProperties = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlBlock)
                        SetChildNodeText(xmlProperties, "IUNIT", "DEG_C", True)
                    End If

                ' Example: AINP1 empty but DINP1 "ON" leaves IN1Empty unset. Both AINP2 and DINP2
                ' empty sets IN2Empty to "true".
                Case "SLECT"
                    ' An input counts as empty only when both its analog and its digital attribute
                    ' are empty.
                    If VeltaLiaAsdBlockAttributeNode.ValueIsEmpty(block.Attributes.GetAttributeValue("AINP1", "")) _
                            AndAlso VeltaLiaAsdBlockAttributeNode.ValueIsEmpty(block.Attributes.GetAttributeValue("DINP1", "")) Then
                        xmlProperties = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlBlock)
                        SetChildNodeText(xmlProperties, "IN1Empty", "true", True)
                    End If
                    If VeltaLiaAsdBlockAttributeNode.ValueIsEmpty(block.Attributes.GetAttributeValue("AINP2", "")) _
                            AndAlso VeltaLiaAsdBlockAttributeNode.ValueIsEmpty(block.Attributes.GetAttributeValue("DINP2", "")) Then
                        xmlProperties = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlBlock)
                        SetChildNodeText(xmlProperties, "IN2Empty", "true", True)
                    End If

            End Select
        End Sub

        ''' <summary>
        ''' Creates the node for any GCM block and stores the result on the block. An empty
        ''' strClassName means the class is looked up from the block type. OSS passes an explicit
        ''' class instead. The node is created at the cursor position under the page root container,
        ''' and the cursor is then advanced.
        ''' </summary>
        Private Shared Sub Build_SwJarGcmBlock( _
            ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal block As VeltaLiaAsdBlockNode, _
            Optional ByRef xmlBlock As System.Xml.XmlElement = Nothing, _
            Optional ByVal strClassName As String = "")
            Dim xmlProperties As System.Xml.XmlElement = Nothing
            If strClassName = String.Empty Then
                strClassName = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.NiagaraClassNames.Aldenor.Gcm.GetClassName(block.BlockType.Value)
            End If
            Dim params As New Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.NodeParams(block.BlockTypeAndNameForNiagara(), strClassName, genParams.Cursor.XInt, genParams.Cursor.YInt, "coreRuntime", "")
            ' The node goes under the page root container of genParams. Every block of the page is
            ' therefore a sibling in the same container.
            xmlBlock = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.CreateNode(genParams.PageRootBlock.PmGenPageRootContainerXmlElement, params, xmlProperties)
            genParams.Cursor.MoveNext()
            ' Attributes are written into the new node's properties before the block is marked as
            ' generated.
            ProcessGcmBlockAttributes(genParams, block, xmlBlock)
            ' The station, element, swid and generated flag are stored on the block. Other
            ' builders read PmGenXmlElement for links, and callers check PmGenWasGenerated.
            block.PmGenStation = genParams.Unc
            block.PmGenXmlElement = xmlBlock
            block.PmGenSwid = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlBlock)
            block.PmGenWasGenerated = True
            ' This runs last, once the block's element, swid and generated flag are in place.
            FillInAttributePmGenProperties(genParams.PmcParams, block, genParams.Gcm)
        End Sub

        ''' <summary>
        ''' Walks every attribute of the block and looks up its table entry by block type and
        ''' attribute name. A missing entry marks the attribute ErrorDataNotFound and skips it. A
        ''' "P" attribute whose action is "emit" or "assert and emit" becomes a property. An "I"
        ''' attribute with action "link" and a constant value becomes a default&lt;NAME&gt;
        ''' property. Nothing is written for "O" or other types.
        ''' </summary>
        Private Shared Sub ProcessGcmBlockAttributes(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal block As VeltaLiaAsdBlockNode, ByVal xmlBlock As System.Xml.XmlElement)
            Dim Table As PmCompilerAsdBlockAttributeTable = genParams.PmcParams.GcmBlockAttributeTable
            Dim xmlProperties As System.Xml.XmlElement = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlBlock)
            For Each attr In block.Attributes
                ' Find the attribute in the Table
                Dim tEntryAttr As PmCompilerAsdBlockAttributeTableEntry
                Dim strErrorText As String = String.Empty
                ' GetEntry can report failure through strErrorText as well as by returning
                ' Nothing. Both count as a missing entry.
                tEntryAttr = Table.GetEntry(attr.ParentBlock.BlockType.Value, attr.AttributeName.Value, strErrorText)
                If (tEntryAttr Is Nothing) OrElse (strErrorText <> String.Empty) Then
                    attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                    attr.PmGenAttributeReportNote = "Unable to find Attribute Table Entry"
                    Continue For
                End If

                ' Process attribute
                Dim action As String = tEntryAttr.PmGenAction.ToLower()
                Select Case attr.AttributeType.Value
                    Case "P"
                        If (action = "emit") Or (action = "assert and emit") Then
                            GenerateGcmParameterAsProperty(attr, tEntryAttr, xmlProperties)
                        End If

                    Case "I"
                        If action = "link" Then
                            ' Inputs wired to other blocks (not constant) produce nothing here.
                            If attr.ValueIsConstant Then
                                Dim constText As String = attr.AttributeValue.Value
                                ' Translation failures come back through strErrorText. It is still
                                ' empty at this point, because any earlier error text led to
                                ' Continue For.
                                Dim constValue As String = tEntryAttr.AttributeValueTextToNiagaraXmlValue(attr.AttributeValue.Value, strErrorText)
                                If strErrorText <> String.Empty Then
                                    ' Translation was not successful
                                    attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                                    attr.PmGenAttributeReportNote = strErrorText
                                Else
                                    ' Example: constant input AINP1 translating to v sets property
                                    ' "defaultAINP1" to v. An empty translation only records a
                                    ' warning and writes nothing.
                                    If constValue <> String.Empty Then
                                        ' Value is Constant
                                        SetChildNodeText(xmlProperties, "default" & attr.AttributeName.Value, constValue, True)
                                        attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                                        attr.PmGenAttributeReportNote = "Constant input value set as Default Input Value '" & constValue & "' as property in generated block"
                                    Else
                                        ' Constant value is empty
                                        attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.WarningEmptyAttributeValue
                                        attr.PmGenAttributeReportNote = "No value specified to generate as Default Input Value as property in generated block"
                                    End If
                                End If
                            End If
                        End If

                    ' Output attributes are left untouched by this pass.
                    Case "O"

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Emits one named parameter of a block. It returns a message only when the block has no
        ''' attribute of that name. A missing table entry returns an empty string and is reported
        ''' only through the attribute's report code.
        ''' </summary>
        Private Shared Function GenerateGcmParameterAsProperty( _
            ByVal genParams As BuildGcmAsdLogicInUncStationParameters, _
            ByVal block As VeltaLiaAsdBlockNode, ByVal xmlBlock As System.Xml.XmlElement, _
            ByVal strAttributeName As String) As String
            Dim Table As PmCompilerAsdBlockAttributeTable = genParams.PmcParams.GcmBlockAttributeTable
            Dim xmlProperties As System.Xml.XmlElement = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlBlock)
            Dim attr As VeltaLiaAsdBlockAttributeNode = block.Attributes.FindByAttributeName(strAttributeName)
            If attr Is Nothing Then Return "Unable to find Attribute '" & strAttributeName & "' for block '" & block.BlockTypeAndName & "'"
            Dim tEntryAttr As PmCompilerAsdBlockAttributeTableEntry
            Dim strErrorText As String = String.Empty
            tEntryAttr = Table.GetEntry(attr.ParentBlock.BlockType.Value, attr.AttributeName.Value, strErrorText)
            If (tEntryAttr Is Nothing) OrElse (strErrorText <> String.Empty) Then
                attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                attr.PmGenAttributeReportNote = "Unable to find Attribute Table Entry"
                Return String.Empty
            End If
            ' Unlike ProcessGcmBlockAttributes, the entry's action is not checked here. The
            ' property is written whatever the action is.
            GenerateGcmParameterAsProperty(attr, tEntryAttr, xmlProperties)
            Return String.Empty
        End Function

        ''' <summary>
        ''' Writes one attribute value, translated by its table entry, into the property named by
        ''' the entry's PmGenProperty. It records ErrorDataNotFound when no property name is given
        ''' or the translation fails, and then writes nothing.
        ''' </summary>
        Private Shared Sub GenerateGcmParameterAsProperty( _
            ByVal attr As VeltaLiaAsdBlockAttributeNode, ByVal entryAttribute As PmCompilerAsdBlockAttributeTableEntry, _
            ByVal xmlProperties As System.Xml.XmlElement)
            Dim strErrorText As String = String.Empty
            Dim strNiagaraPropertyName As String = entryAttribute.PmGenProperty
            If strNiagaraPropertyName = String.Empty Then
                attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                attr.PmGenAttributeReportNote = "PmGenProperty not specified for 'emit' action"
                Exit Sub
            End If
            Dim asdValue As String = attr.AttributeValue.Value
            ' The ASD text is converted to the Niagara XML form by the table entry. Any failure
            ' text stops the emission before the property is touched.
            Dim niagaraValueString As String = entryAttribute.AttributeValueTextToNiagaraXmlValue(attr.AttributeValue.Value, strErrorText)
            If strErrorText <> String.Empty Then
                attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                attr.PmGenAttributeReportNote = strErrorText
                Exit Sub
            End If

            ' Property will be emitted
            SetChildNodeText(xmlProperties, strNiagaraPropertyName, niagaraValueString, True)
            ' A report code of 1000 or above already on the attribute is kept. Only lower codes
            ' are replaced by the normal "emitted" code and note.
            If attr.PmGenAttributeReportCode < 1000 Then
                attr.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalParameterEmitedToBlock
                attr.PmGenAttributeReportNote = "Parameter Value emitted as '" & niagaraValueString & "' in generated block"
            End If
        End Sub

        ''' <summary>
        ''' Finds the setpoint record for this GCM, block type and block name. No record gives
        ''' ErrorDataNotFound, and a record not flagged for generation gives a review code; neither
        ''' creates a node. Otherwise the setpoint values are copied into AINP and DFTAV, the node
        ''' is built, and units, precision and start-up override values are set.
        ''' </summary>
        Private Shared Sub Build_APT(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal block As VeltaLiaAsdBlockNode)
            Dim strError As String = String.Empty
            Dim sp = genParams.PmcParams.Setpoints.FindByGcmBlock(genParams.Gcm.GcmName, block.BlockType.Value, block.BlockName.Value, "")
            If sp Is Nothing Then
                ' Nothing fond in Setpoint Table
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                block.PmGenBlockReportNote = "Unable to find Setpoint Table record for " & block.ToString()
            Else
                If Not sp.PmGenGenerate.Value Then
                    block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
                    block.PmGenBlockReportNote = "NOT generating logic (by request) for APT Setpoint " & block.ToString()
                    Exit Sub
                End If

                Dim AINP = block.Attributes("AINP")
                ' An empty current value makes AINP "NaN". A non-empty current string replaces
                ' AINP. Otherwise AINP keeps its ASD value.
                If sp.CurrentValueIsEmpty.Value Then
                    AINP.AttributeValue.Value = "NaN"
                Else
                    If sp.CurrentValueString <> String.Empty Then
                        AINP.AttributeValue.Value = sp.CurrentValueString
                    End If
                End If

                Dim DFTAV = block.Attributes("DFTAV")
                ' A setpoint default replaces DFTAV only when it is non-empty.
                If sp.DefaultValueString <> String.Empty Then
                    DFTAV.AttributeValue.Value = sp.DefaultValueString
                End If
                ' Example: no default anywhere and AINP "72.5" sets DFTAV to "72.5". If AINP
                ' points to another block, DFTAV stays empty.
                If (DFTAV.AttributeValue.Value = String.Empty) AndAlso (Not AINP.ValueIsPointer) Then
                    DFTAV.AttributeValue.Value = AINP.AttributeValue.Value
                End If

                Dim xmlBlock As System.Xml.XmlElement = Nothing
                ' The node is built only after AINP and DFTAV are updated, so attribute processing
                ' emits the setpoint values.
                Build_SwJarGcmBlock(genParams, block, xmlBlock, "")
                If Not block.PmGenWasGenerated Then
                    Exit Sub
                End If

                Dim xmlProperties As System.Xml.XmlElement = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlBlock)
                ' Units are set only when the setpoint's units are found in the units table. The
                ' precision is always set.
                Dim units As Types.VeltaLiaEngineeringUnitsTableEntry = sp.GetUnits(genParams.PmcParams.UnitsTable)
                If Not units Is Nothing Then
                    Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.SetUnits(xmlProperties, units.NiagaraEngUnitsEnum)
                End If
                Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.SetDecimalFormatPrecision(xmlProperties, sp.Precision.Value)

                If AINP.ValueIsPointer Then
                    Dim orifValue As String = DFTAV.AttributeValue.Value
                    ' The pointed-to case writes defaultAINP with the invariant culture, so 21.5
                    ' is emitted as "21.5" even under a comma-decimal locale.
                    If sp.DefaultValueString <> String.Empty Then ' There is an AI pointed to
                        SetChildNodeText(xmlProperties, "defaultAINP", sp.DefaultValueDouble.ToString(Global.System.Globalization.CultureInfo.InvariantCulture), True)
                    End If
                Else
                    ' For a constant input with a current value, the block starts overridden at
                    ' that value. HoldOverrideValue is the compile option lowercased to "true" or
                    ' "false".
                    If Not sp.CurrentValueIsEmpty.Value Then
                        SetChildNodeText(xmlProperties, "HoldOverrideValue", genParams.PmcParams.AptDptHoldOverride.ToString.ToLower, True)
                        SetChildNodeText(xmlProperties, "LastIsOverridden", "true", True)
                        SetChildNodeText(xmlProperties, "LastOverrideValue", sp.CurrentValueDouble.ToString(Global.System.Globalization.CultureInfo.InvariantCulture), True)
                    Else
                    End If
                End If

                ' The element is stored on the setpoint record, which keeps a reference to the
                ' generated APT node.
                sp.PmGenXmlAptUnc = xmlBlock
            End If
        End Sub

        ''' <summary>
        ''' Same flow as Build_APT for digital setpoints. DINP and DFTDV are overwritten from the
        ''' setpoint strings even when those are empty. An empty current value also adds a status
        ''' node with Fault set.
        ''' </summary>
        Private Shared Sub Build_DPT(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal block As VeltaLiaAsdBlockNode)
            Dim sp = genParams.PmcParams.Setpoints.FindByGcmBlock(genParams.Gcm.GcmName, block.BlockType.Value, block.BlockName.Value, "")
            If sp Is Nothing Then
                ' Nothing fond in Setpoint Table
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                block.PmGenBlockReportNote = "Unable to find Setpoint Table record for " & block.ToString()
            Else
                If Not sp.PmGenGenerate.Value Then
                    block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
                    block.PmGenBlockReportNote = "NOT generating logic (by request) for DPT Setpoint " & block.ToString()
                    Exit Sub
                End If

                Dim DINP = block.Attributes("DINP")
                DINP.AttributeValue.Value = sp.CurrentValueString

                Dim DFTDV = block.Attributes("DFTDV")
                DFTDV.AttributeValue.Value = sp.DefaultValueString
                ' With no default: a constant DINP is copied, so DINP "ON" gives DFTDV "ON". A
                ' pointer DINP gives "OFF".
                If (DFTDV.AttributeValue.Value = String.Empty) Then
                    If Not DINP.ValueIsPointer Then
                        DFTDV.AttributeValue.Value = DINP.AttributeValue.Value
                    Else
                        DFTDV.AttributeValue.Value = "OFF"
                    End If
                End If

                Dim xmlBlock As System.Xml.XmlElement = Nothing
                Build_SwJarGcmBlock(genParams, block, xmlBlock, "")
                If Not block.PmGenWasGenerated Then
                    Exit Sub
                End If

                Dim xmlProperties As System.Xml.XmlElement = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlBlock)
                ' The active and inactive text come from the setpoint record.
                Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.SetActiveInactiveText(xmlProperties, sp.ActiveText.Value, sp.InactiveText.Value)

                If DINP.ValueIsPointer Then
                    ' Boolean values are lowercased so the XML text is "true" or "false".
                    SetChildNodeText(xmlProperties, "defaultDINP", sp.DefaultValueBoolean.ToString.ToLower, True)
                Else
                    If Not sp.CurrentValueIsEmpty.Value Then
                        SetChildNodeText(xmlProperties, "HoldOverrideValue", genParams.PmcParams.AptDptHoldOverride.ToString.ToLower, True)
                        SetChildNodeText(xmlProperties, "LastIsOverridden", "true", True)
                        SetChildNodeText(xmlProperties, "LastOverrideValue", sp.CurrentValueBoolean.ToString.ToLower, True)
                    Else
                    End If
                End If

                sp.PmGenXmlDptUnc = xmlBlock

                ' An empty current value gets a status node named with "_Empty" and Fault "true".
                ' It is linked into DINP, and also into DFTDV when the setpoint default is empty.
                ' This node is placed at 0,0 and does not move the cursor.
                If sp.CurrentValueIsEmpty.Value Then
                    ' Create the Fault = TRUE status value
                    Dim xmlStatusValue As System.Xml.XmlElement = Nothing
                    Dim params As New Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.NodeParams( _
                            block.BlockTypeAndNameForNiagara & "_Empty", "tridiumx.aldenor.objects.StatusValue", _
                            0, 0, "aldenor", "" _
                        )
                    Dim xmlStatus As System.Xml.XmlElement = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.CreateNode(genParams.PageRootBlock.PmGenPageRootContainerXmlElement, params, xmlStatusValue)
                    SetChildNodeText(xmlStatusValue, "Fault", "true", True)
                    Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlBlock, "DINP", xmlStatus, "bsOut")
                    If sp.DefaultValue.Value = String.Empty Then Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlBlock, "DFTDV", xmlStatus, "bsOut")

                    ' The offset is lowered before each such node is created, so successive ones
                    ' stack 64 apart. Example: an offset of 0 becomes -64.
                    block.PmGenAncillaryObjects.TopCursorYOffset -= 64
                    Dim ao As New PmCompilerAncillaryObject(PmCompilerAncillaryObject.AncillaryObjectTypes.StatusValueForEmptyDpt, xmlStatus, _
                            0, block.PmGenAncillaryObjects.TopCursorYOffset, 64)
                    block.PmGenAncillaryObjects.Add(ao)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Requires the block's schedule and that schedule's UNC element, otherwise it records
        ''' ErrorDataNotFound. The class is OSS when a PMC container exists with the true-OSS flag
        ''' set, and OSSX otherwise. Schedule outputs are linked into the block, and the block's
        ''' holidayOverride is linked back into the schedule.
        ''' </summary>
        Private Shared Sub Build_OSS(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal block As VeltaLiaAsdBlockNode)
            If block.Schedule Is Nothing Then
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                block.PmGenBlockReportNote = "Unable to find Schedule object"
            ElseIf block.Schedule.PmGenXmlScheduleUnc Is Nothing Then
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                block.PmGenBlockReportNote = "Linked Schedule '" & block.Schedule.ScheduleName & "' was not generated in UNC"
            Else
                Dim PMC As VeltaLiaPmcContainerNode = genParams.PmcParams.PmcContainer
                Dim strClassName As String = String.Empty
                ' No PMC container means OSSX. The short-circuit also guarantees PMC is not
                ' Nothing wherever UseTrueOss is later True.
                Dim UseTrueOss As Boolean = ((Not PMC Is Nothing) AndAlso (PMC.PmcOssGenerateTrueOss.Value))
                If UseTrueOss Then
                    strClassName = "tridiumx.aldenor.gcm.OSS"
                Else
                    strClassName = "tridiumx.aldenor.gcm.OSSX"
                End If

                Dim xmlBlock As System.Xml.XmlElement = Nothing
                Build_SwJarGcmBlock(genParams, block, xmlBlock, strClassName)
                If Not block.PmGenWasGenerated Then
                    Exit Sub
                End If

                ' The schedule element is looked up for this UNC station, so the schedule must
                ' have been generated for genParams.Unc.
                Dim xmlSchedule As System.Xml.XmlElement = block.Schedule.PmGenXmlScheduleUnc.Item(genParams.Unc)
                Links.AddSmartLink(xmlBlock, "Schedule", xmlSchedule, "statusOutput")
                Links.AddSmartLink(xmlBlock, "nextEventTime", xmlSchedule, "nextEventTime")
                Links.AddSmartLink(xmlBlock, "nextEventValue", xmlSchedule, "nextEventValue")
                ' This link runs the other way, from the block's holidayOverride into the
                ' schedule.
                Links.AddSmartLink(xmlSchedule, "holidayOverride", xmlBlock, "holidayOverride")

                If UseTrueOss AndAlso PMC.PmcOssGenerateMsgLogs.Value Then
                    Dim xmlLog As System.Xml.XmlElement = Nothing
                    Dim params As New Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Logs.LogParams( _
                        block.BlockTypeAndNameForNiagara() & "_Log", genParams.Cursor.XInt, genParams.Cursor.YInt, "")
                    ' The third archive flag is True here, unlike the MTR log, which passes False.
                    params.SetArchiveSetup(True, True, True)
                    xmlLog = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Logs.CreateStringLog(genParams.PageRootBlock.PmGenPageRootContainerXmlElement, params, xmlLog)
                    genParams.Cursor.MoveNext()
                    Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Links.AddSmartLink(block.PmGenXmlElement, "Message", xmlLog, "input")
                    Dim ao As New PmCompilerAncillaryObject(PmCompilerAncillaryObject.AncillaryObjectTypes.Log, xmlLog, 96, 272, 48)
                    block.PmGenAncillaryObjects.Add(ao)
                End If

                If UseTrueOss Then
                    ' With a true OSS, the block's DiagDisableOss input is driven by the shared
                    ' disable object held in genParams.
                    Links.AddSmartLink(block.PmGenXmlElement, "DiagDisableOss", genParams.DisableOssBoXml, "statusOutput")
                    Dim xmlProperties = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlBlock)
                    ' The diagnostic flags are written as integer text; a flags value of 3 becomes
                    ' "3".
                    SetChildNodeText(xmlProperties, "defaultDiagFlags", CInt(genParams.PmcParams.PmcContainer.PmcOssDiagnosticFlags.Value).ToString, True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Requires the block's calendar and that calendar's element for this UNC, otherwise it
        ''' records ErrorDataNotFound. It then builds the common node and links the calendar's
        ''' statusOutput into the block's Calendar input.
        ''' </summary>
        Private Shared Sub Build_HOLI(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal block As VeltaLiaAsdBlockNode)
            If block.Calendar Is Nothing Then
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                block.PmGenBlockReportNote = "Unable to find Calendar object"
            ElseIf block.Calendar.PmGenXmlCalendarUnc Is Nothing Then
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                block.PmGenBlockReportNote = "Linked Calendar '" & block.Calendar.CalendarName & "' was not generated in UNC"
            Else
                Dim xmlBlock As System.Xml.XmlElement = Nothing
                Build_SwJarGcmBlock(genParams, block, xmlBlock, "")
                If Not block.PmGenWasGenerated Then
                    Exit Sub
                End If

                Dim xmlCalendar As System.Xml.XmlElement = block.Calendar.PmGenXmlCalendarUnc.Item(genParams.Unc)
                Links.AddSmartLink(xmlBlock, "Calendar", xmlCalendar, "statusOutput")
            End If
        End Sub

#End Region

    End Class

End Class
End Namespace
