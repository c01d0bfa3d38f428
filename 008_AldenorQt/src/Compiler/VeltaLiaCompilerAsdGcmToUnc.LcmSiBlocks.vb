' Builds Niagara serial-interface blocks for LCM devices, and dispatches GCM blocks to their
' type-specific builders. GenerateLcmSiObjects first takes the signal LCM points owned by the
' current GCM, then that GCM's POLL blocks. For each one it picks a poll container under the
' matching LCM device node and sends it through a GenerateLcmSiBlock overload to a builder chosen
' by attribute type. Each builder maps the data type to a block type and value property, places a
' node at the container's cursor, writes a blockName identity, and records the node and property
' on the source object for later linking. GcmBlocks.BuildBlock applies supersede rules, runs the
' builder gated by the pass flags, and then sets the block's report code.
Imports Aldenor.Qt.PmToBeMoved.VeltaLiaPmPrimaryOld
Imports Aldenor.Qt.Type.Network
Imports System.Xml
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node
Imports Aldenor.Qt.Node.Devices.Lcm
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.ReportCodes
Imports Aldenor.Qt.Types
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Gcm.GcmBlocks

Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc
#Region "  Preliminary LCM/VFD Stuff"

  Public Shared Function GenerateLcmSiObjects(ByVal genParams As BuildGcmAsdLogicInUncStationParameters) As String
    ' Shared by every builder through ByRef; the first non-empty value stops the whole run and is
    ' returned, so an empty result means every block was built.
    Dim strError As String = String.Empty

    ' Do Signal Points first
    For Each ptLcm As SignalLcmPointInfo In genParams.PmcParams.SignalLcmPoints
      ' The test compares object references, so a point is built only when it holds this exact GCM
      ' instance, not merely one with the same name.
      If ptLcm.Gcm IsNot genParams.Gcm Then Continue For

      Dim xmlPollContainer As XmlElement = Nothing

      ' The poll type picks which of the two containers on the LCM device node, indexed by
      ' LcmNumber, receives the block; any other poll type leaves xmlPollContainer as Nothing.
      Select Case ptLcm.PollType
        Case VeltaLiaPollType.PollAlways
          xmlPollContainer = genParams.Unc.StationManager.LcmDeviceNodes(ptLcm.LcmNumber).XmlLcmPollAlways
        Case VeltaLiaPollType.PollOnDemand
          xmlPollContainer = genParams.Unc.StationManager.LcmDeviceNodes(ptLcm.LcmNumber).XmlLcmPollOnDemand
        Case Else
          Debugger.Break()
      End Select

      ' The builders already set XmlLcmBlock themselves; this assignment stores the same element,
      ' or Nothing when the attribute type matched no builder.
      ptLcm.XmlLcmBlock = GenerateLcmSiBlock(genParams, ptLcm, xmlPollContainer, strError)
      If strError <> String.Empty Then Return strError

    Next


    ' Second phase: POLL blocks read from the GCM's block manager list, filtered by block type.
    Dim blocks As VeltaLiaAsdBlockList = genParams.Gcm.BlockManager("").BlockList.FindByBlockType("POLL")
    For Each block As VeltaLiaAsdBlockNode In blocks
      ' A POLL block with an LCM number of zero or less has no LCM target and is skipped. Every
      ' POLL block that passes goes into its LCM's PollAlways container.
      If block.PollNodeAddressLcmNumber > 0 Then
        Dim xmlPollContainer As XmlElement = genParams.Unc.StationManager.LcmDeviceNodes(block.PollNodeAddressLcmNumber).XmlLcmPollAlways

        block.PmGenPollLcmSerialObject = GenerateLcmSiBlock(genParams, block, xmlPollContainer, strError)

        If strError <> String.Empty Then Return strError
      End If
    Next
    ' Still empty here, since any error returned earlier.
    Return strError
  End Function

  ''' <summary>
  ''' Routes a signal point by its attribute-type letter: "O" to the output builder, "I" to the
  ''' input (command) builder, "P" to the parameter builder. Any other letter returns Nothing and
  ''' leaves strError unchanged.
  ''' </summary>
  Public Shared Function GenerateLcmSiBlock(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, _
    ByVal ptLcm As SignalLcmPointInfo, _
    ByVal xmlPollContainer As XmlElement, _
    ByRef strError As String) As XmlElement

    Dim ret As XmlElement = Nothing
    Select Case ptLcm.AttributeTableEntry.AttributeType

      Case "O"
        Return GenerateLcmSiOutputAttributeBlock(genParams, ptLcm, xmlPollContainer, strError)

      Case "I"
        Return GenerateLcmSiInputAttributeBlock(genParams, ptLcm, xmlPollContainer, strError)

      Case "P"
        Return GenerateLcmSiParameterBlock(genParams, ptLcm, xmlPollContainer, strError)

      Case Else
        Debugger.Break()
    End Select

    Return ret
  End Function

  ''' <summary>
  ''' Overload for GCM blocks. Only POLL is handled, and it reuses the output-attribute builder;
  ''' other block types return Nothing.
  ''' </summary>
  Public Shared Function GenerateLcmSiBlock( _
    ByVal genParams As BuildGcmAsdLogicInUncStationParameters, _
    ByVal block As VeltaLiaAsdBlockNode, _
    ByVal xmlPollContainer As XmlElement, _
    ByRef strError As String) _
    As XmlElement

    Dim ret As XmlElement = Nothing
    Select Case block.BlockType.Value
      Case "POLL"
        Return GenerateLcmSiOutputAttributeBlock(genParams, block, xmlPollContainer, strError)
      Case Else
        Debugger.Break()
    End Select

    Return ret
  End Function


  ''' <summary>
  ''' Builds a readable value block for an output attribute. The block is named from the cleaned
  ''' full physical point name and placed at the container cursor's current position. It is tagged
  ''' with the point's type, name and attribute, and stored on the point together with the property
  ''' that later links read from. strError is never set here.
  ''' </summary>
  Public Shared Function GenerateLcmSiOutputAttributeBlock(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, _
                                                           ByVal ptLcm As SignalLcmPointInfo, _
                                                           ByVal xmlPollContainer As XmlElement, _
                                                           ByRef strError As String) As XmlElement

    Dim ret As XmlElement = Nothing
    Dim logicObjectName As String = String.Empty
    Dim valueProperty As String = String.Empty

    ' Analog, Binary and TimeString each map to a different block class and value property; for
    ' any other type both strings stay empty.
    Select Case ptLcm.AttributeTableEntry.EngineeringPointDataType
      Case VeltaLiaEngineeringPointDataType.Analog
        logicObjectName = "tridiumx.ibsLcm.blocks.LcmGenericAI"
        valueProperty = "anaValue"

      Case VeltaLiaEngineeringPointDataType.Binary
        logicObjectName = "tridiumx.ibsLcm.blocks.LcmGenericBI"
        valueProperty = "binaryValue"

      Case VeltaLiaEngineeringPointDataType.TimeString
        logicObjectName = "tridiumx.ibsLcm.blocks.LcmTimeStampIn"
        valueProperty = "dateTimeValue"

      Case Else
        Debugger.Break()
    End Select
    ' The position comes from the station manager's cursor for this container. MoveNext after
    ' creation advances it, so the next block placed through the same cursor does not land on this
    ' one.
    Dim logicCursor As SwCursor = genParams.Unc.StationManager.LogicContainerCursors.GetCursor( _
      xmlPollContainer, Nothing)

    Dim ignore As XmlElement = Nothing
    Dim newBlockName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(ptLcm.PointInfo.PointPhysicalFullName, "X_")
    Dim params As New NodeParams( _
          newBlockName, _
          logicObjectName, logicCursor.XInt, logicCursor.YInt, "ibsLcm", "")
    ' CreateNode also fills `ignore` with a second element. The blockName child below is written
    ' under that element, not under the returned node.
    Dim xmlNewBlock As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlPollContainer, params, ignore)
    logicCursor.MoveNext()

    ' The type/name/attribute triple is what identifies the LCM point on the serial side of the
    ' block.
    Dim xmlBlockName As XmlElement = SwXml.CreateChildElementNode(ignore, "blockName")
    SwXml.SetChildNodeText(xmlBlockName, "type", ptLcm.PointInfo.PointType, True)
    SwXml.SetChildNodeText(xmlBlockName, "name", ptLcm.PointInfo.PointPhysicalName, True)
    SwXml.SetChildNodeText(xmlBlockName, "attribute", ptLcm.PointInfo.BlockAttribute, True)


    ptLcm.XmlLcmBlock = xmlNewBlock
    ' Other link code uses this property name, which differs per block class (anaValue,
    ' binaryValue or dateTimeValue), to connect to the block's value.
    ptLcm.LinkToProperty = valueProperty
    Return xmlNewBlock
  End Function
''' <summary>
''' POLL-block variant. The data type comes from RlcmPollDataType and supports only Analog and
''' Binary. The identity triple is parsed from the block's NAME attribute rather than from point
''' info.
''' </summary>
Public Shared Function GenerateLcmSiOutputAttributeBlock(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, _
                                                           ByVal block As VeltaLiaAsdBlockNode, _
                                                           ByVal xmlPollContainer As XmlElement, _
                                                           ByRef strError As String) As XmlElement

    Dim ret As XmlElement = Nothing
    Dim logicObjectName As String = String.Empty
    Dim valueProperty As String = String.Empty

    Select Case block.RlcmPollDataType
      Case VeltaLiaEngineeringPointDataType.Analog
        logicObjectName = "tridiumx.ibsLcm.blocks.LcmGenericAI"
        valueProperty = "anaValue"

      Case VeltaLiaEngineeringPointDataType.Binary
        logicObjectName = "tridiumx.ibsLcm.blocks.LcmGenericBI"
        valueProperty = "binaryValue"

      Case Else
        Debugger.Break()
    End Select
    Dim logicCursor As SwCursor = genParams.Unc.StationManager.LogicContainerCursors.GetCursor( _
      xmlPollContainer, Nothing)


    ' NAME must hold exactly three colon-separated parts. "AI:ZONE1:TEMP" splits into type "AI",
    ' name "ZONE1" and attribute "TEMP". "AI:ZONE1" gives 2 parts and a trailing colon in "A:B:C:"
    ' gives 4, and both set strError.
    Dim strNameAttribute As String = block.GetAttributeValue("NAME")
    Dim splitstring() As String = strNameAttribute.Split(CChar(":"))
    If splitstring.Length <> 3 Then
      ' On this path no node is created and Nothing is returned. The non-empty strError makes
      ' GenerateLcmSiObjects stop and return this message.
      strError = "Invalid NAME parameter '" & strNameAttribute & "'"
    Else


      Dim newBlockName As String
      ' Unlike point blocks, the name joins the GCM device name and the block's type-and-name with
      ' "_" before cleaning.
      newBlockName = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(genParams.Gcm.DeviceName & "_" & block.BlockTypeAndName, "X_")


      Dim ignore As XmlElement = Nothing
      Dim params As New NodeParams( _
            newBlockName, _
            logicObjectName, logicCursor.XInt, logicCursor.YInt, "ibsLcm", "")
      ret = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlPollContainer, params, ignore)
      logicCursor.MoveNext()

      Dim xmlBlockName As XmlElement = SwXml.CreateChildElementNode(ignore, "blockName")
      SwXml.SetChildNodeText(xmlBlockName, "type", splitstring(0), True)
      SwXml.SetChildNodeText(xmlBlockName, "name", splitstring(1), True)
      SwXml.SetChildNodeText(xmlBlockName, "attribute", splitstring(2), True)


      ' The caller assigns the same element again after this returns.
      block.PmGenPollLcmSerialObject = ret
      block.PmGenPollLcmSerialObjectProperty = valueProperty

    End If
    Return ret
  End Function

  ''' <summary>
  ''' Builds a command block for an input attribute. It has the same placement and naming as the
  ''' output builder, but uses command block classes; note that Binary links through "bValue", not
  ''' "binaryValue". TimeString is not mapped here.
  ''' </summary>
  Public Shared Function GenerateLcmSiInputAttributeBlock(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, _
                                                          ByVal ptLcm As SignalLcmPointInfo, _
                                                          ByVal xmlPollContainer As XmlElement, _
                                                          ByRef strError As String) As XmlElement

    Dim ret As XmlElement = Nothing
    Dim logicObjectName As String = String.Empty
    Dim valueProperty As String = String.Empty

    Select Case ptLcm.AttributeTableEntry.EngineeringPointDataType
      Case VeltaLiaEngineeringPointDataType.Analog
        logicObjectName = "tridiumx.ibsLcm.blocks.LcmAnalogCmd"
        valueProperty = "anaValue"

      Case VeltaLiaEngineeringPointDataType.Binary
        logicObjectName = "tridiumx.ibsLcm.blocks.LcmBinaryCmd"
        valueProperty = "bValue"

      Case Else
        Debugger.Break()
    End Select
    Dim logicCursor As SwCursor = genParams.Unc.StationManager.LogicContainerCursors.GetCursor( _
      xmlPollContainer, Nothing)

    Dim ignore As XmlElement = Nothing
    Dim newBlockName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(ptLcm.PointInfo.PointPhysicalFullName, "X_")
    Dim params As New NodeParams( _
          newBlockName, _
          logicObjectName, logicCursor.XInt, logicCursor.YInt, "ibsLcm", "")
    Dim xmlNewBlock As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlPollContainer, params, ignore)
    logicCursor.MoveNext()

    Dim xmlBlockName As XmlElement = SwXml.CreateChildElementNode(ignore, "blockName")
    SwXml.SetChildNodeText(xmlBlockName, "type", ptLcm.PointInfo.PointType, True)
    SwXml.SetChildNodeText(xmlBlockName, "name", ptLcm.PointInfo.PointPhysicalName, True)
    SwXml.SetChildNodeText(xmlBlockName, "attribute", ptLcm.PointInfo.BlockAttribute, True)


    ' Only analog commands get the extra settings. maxValue, autoCmd and manualCmd come from the
    ' PMC style and sit beside blockName under the same element.
    If ptLcm.AttributeTableEntry.EngineeringPointDataType = VeltaLiaEngineeringPointDataType.Analog Then
      SwXml.SetChildNodeText(ignore, "maxValue", genParams.PmcParams.PmcStyle.PmcLcmAnalogCmdMaxValue.ToString, True)
      SwXml.SetChildNodeText(ignore, "autoCmd", genParams.PmcParams.PmcStyle.PmcLcmAnalogCmdAutoCmd, True)
      SwXml.SetChildNodeText(ignore, "manualCmd", genParams.PmcParams.PmcStyle.PmcLcmAnalogCmdManualCmd, True)
    End If
    ptLcm.XmlLcmBlock = xmlNewBlock
    ptLcm.LinkToProperty = valueProperty
    Return xmlNewBlock
  End Function

  ''' <summary>
  ''' Builds a parameter block. TimeString, Analog and Binary each get their own class, but all
  ''' three link through the same "value" property.
  ''' </summary>
  Public Shared Function GenerateLcmSiParameterBlock(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, _
                                                     ByVal ptLcm As SignalLcmPointInfo, _
                                                     ByVal xmlPollContainer As XmlElement, _
                                                     ByRef strError As String) As XmlElement

    Dim ret As XmlElement = Nothing
    Dim logicObjectName As String = String.Empty
    Dim valueProperty As String = String.Empty

    Select Case ptLcm.AttributeTableEntry.EngineeringPointDataType
      Case VeltaLiaEngineeringPointDataType.TimeString
        logicObjectName = "tridiumx.ibsLcm.blocks.LcmTimeParam"
        valueProperty = "value"

      Case VeltaLiaEngineeringPointDataType.Analog
        logicObjectName = "tridiumx.ibsLcm.blocks.LcmAvParam"
        valueProperty = "value"

      Case VeltaLiaEngineeringPointDataType.Binary
        logicObjectName = "tridiumx.ibsLcm.blocks.LcmDvParam"
        valueProperty = "value"

      Case Else
        Debugger.Break()
    End Select
    Dim logicCursor As SwCursor = genParams.Unc.StationManager.LogicContainerCursors.GetCursor( _
      xmlPollContainer, Nothing)

    Dim ignore As XmlElement = Nothing
    Dim newBlockName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(ptLcm.PointInfo.PointPhysicalFullName, "X_")
    Dim params As New NodeParams( _
          newBlockName, _
          logicObjectName, logicCursor.XInt, logicCursor.YInt, "ibsLcm", "")
    Dim xmlNewBlock As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlPollContainer, params, ignore)
    logicCursor.MoveNext()

    Dim xmlBlockName As XmlElement = SwXml.CreateChildElementNode(ignore, "blockName")
    SwXml.SetChildNodeText(xmlBlockName, "type", ptLcm.PointInfo.PointType, True)
    SwXml.SetChildNodeText(xmlBlockName, "name", ptLcm.PointInfo.PointPhysicalName, True)
    SwXml.SetChildNodeText(xmlBlockName, "attribute", ptLcm.PointInfo.BlockAttribute, True)


    ptLcm.XmlLcmBlock = xmlNewBlock
    ptLcm.LinkToProperty = valueProperty
    Return xmlNewBlock
  End Function


#End Region
#Region "Gcm Blocks"

  Partial Public Class GcmBlocks
#Region "  Public Functions"

    ''' <summary>
    ''' Builds one GCM block. A supersede entry can cancel it first; then the builder for its block
    ''' type runs, gated by the pass flags. A report code is filled in only if no builder set one.
    ''' </summary>
    Public Shared Sub BuildBlock(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, _
                           ByVal block As VeltaLiaAsdBlockNode)

      Dim strError As String = String.Empty

      ' First do a pre-processing to check to see if this block is to 
      ' be ignored by request
      Dim supersedesEntry As PmToBeMoved.Supersedes.SupersedesTableEntry = genParams.PmcParams.SupersedeTables.FindByGcmBlock( _
            genParams.Gcm.GcmName, block, "*")
      If supersedesEntry IsNot Nothing Then
        Select Case supersedesEntry.Action
          ' Returning here skips the final report step, so the block keeps this review code and
          ' note.
          Case PmToBeMoved.Supersedes.SupersedeAction.IgnoreBlock
            block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
            block.PmGenBlockReportNote = "Block ignored by request from the Supersede Tables: " & supersedesEntry.Note
            Return

          ' Any other supersede action falls through and the block is built normally.
          Case Else
        End Select
      End If
      Select Case block.BlockType.Value
        ' The following block types are handled when the network block is being built.
        ' This is the case because the logic container must be built before the child 
        ' blocks, since they need references to the rgcm object that is created with the
        ' logic container.
        Case "APT"
          ' Flags is a bit set; APT and DPT setpoint blocks are built only in a pass that includes
          ' GenerateSetpoints.
          If CBool(genParams.Flags And VeltaLiaCompilerAsdGcmToUnc.BuildGcmAsdLogicInUncStationFlags.GenerateSetpoints) Then
            Build_APT(genParams, block)
          End If

        Case "DPT"
          If CBool(genParams.Flags And VeltaLiaCompilerAsdGcmToUnc.BuildGcmAsdLogicInUncStationFlags.GenerateSetpoints) Then
            Build_DPT(genParams, block)
          End If

        Case "OSS"
          ' Schedule blocks are built only in the pass that carries GenerateSchedules, so they
          ' are not created twice across passes.
          If CBool(genParams.Flags And VeltaLiaCompilerAsdGcmToUnc.BuildGcmAsdLogicInUncStationFlags.GenerateSchedules) Then
            Build_OSS(genParams, block)
          End If

        Case "HOLI"
          If CBool(genParams.Flags And VeltaLiaCompilerAsdGcmToUnc.BuildGcmAsdLogicInUncStationFlags.GenerateSchedules) Then
            Build_HOLI(genParams, block)
          End If

        Case "WEEK"
          If CBool(genParams.Flags And VeltaLiaCompilerAsdGcmToUnc.BuildGcmAsdLogicInUncStationFlags.GenerateSchedules) Then
            Build_WEEK(genParams, block)
          End If

        Case "DAILY"
          ' DAILY, TREND and the network-related types below are built in every pass, regardless
          ' of flags. RNET, RLCM and POLL receive Nothing as their third argument.
          Build_DAILY(genParams, block)

        Case "TREND"
          Build_TREND(genParams, block)

        Case "SNET"
          Build_SNET(genParams, block)

        Case "SGCM"
          Build_SGCM(genParams, block)

        Case "SGRP2"
          Build_SGRP2(genParams, block)

        Case "RNET"
          Build_RNET(genParams, block, Nothing)

        Case "RLCM"
          Build_RLCM(genParams, block, Nothing)

        Case "POLL"
          Build_POLL(genParams, block, Nothing)

        Case "ALARM", "AO", "BTUH", "CALEN", "COS", "DCC", "DEGDA", "DELAY", "DO", "EDL", "ENTHL", "FLOW", _
          "HILO", "LIMIT", "LOGIC", "LOOP", "MATH", "MTR", "PWM", "RAMP", "RESET", "SEQ", "SLECT", "TOTAL", "TSTAT"
          ' Logic blocks are built only when GenerateLogic is set, after the network pass
          ' has created the logic container.
          If CBool(genParams.Flags And VeltaLiaCompilerAsdGcmToUnc.BuildGcmAsdLogicInUncStationFlags.GenerateLogic) Then
            Build_GcmLogicBlock(genParams, block, Nothing)
          End If

        Case Else
          ' Codes of 8000 and above, set earlier, are kept. For example, a block already at 8100
          ' keeps its code and note, while a block at None becomes
          ' SystemErrorMissingFunctionality.
          If (block.PmGenBlockReportCode < 8000) Then
            block.PmGenBlockReportNote = "Not yet able to generate UNC block for " & block.ToString
            block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.SystemErrorMissingFunctionality
          End If
      End Select

      ' Set the generation code and note for the block just generated
      If block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.None Then
        ' Runs only when nothing above set a code. PmGenWasGenerated decides between a success
        ' note carrying the generated Swid and a review note. When a flag gate skipped the
        ' builder, the outcome rests on the values the block already held.
        If block.PmGenWasGenerated Then
          block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.NormalBlockGenerated
          block.PmGenBlockReportNote = "Block generated at " & block.PmGenSwid
        Else
          block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
          block.PmGenBlockReportNote = "Block not generated (Generate Flag probably not set)"
        End If
      End If

    End Sub


#End Region

  End Class
#End Region

End Class
End Namespace
