' Translates three kinds of network GCM blocks (RNET, RLCM, POLL) into Niagara XML for a UNC
' station. Each builder first hands the block and xmlBlock to Build_SwJarGcmBlock, then works on
' that same element to decide where the block's input comes from. Every outcome is recorded as a
' report code and note, on the block or on an SNET attribute. RNET reads another GCM's SNET block:
' it either writes a constant default into the XML properties or records the pointed-to attribute
' and adds the block to the shared GcmReceiveBlocks list. RLCM links to PmGenRlcmObject, which
' must already be set on the block. POLL links to PmGenPollLcmSerialObject, which must already be
' set, or joins the same GcmReceiveBlocks list.
#Region " Imports "

Imports System
Imports System.Drawing
Imports System.Xml

Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara

#End Region

#Region " Global Compiler "
Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc
#Region " GCM Components "

    Partial Public Class GcmBlocks

#Region " Convert GCM to UNC Blocks "


        ''' <summary>
        ''' Resolves the value this RNET reads from the SNET block of the GCM named by GCNUM. The
        ''' steps run in order: GCM number, GCM lookup, SNET lookup, point name, SNET attribute,
        ''' then a branch on the attribute's value kind. Any failure sets a report code and note and
        ''' returns, leaving the element from Build_SwJarGcmBlock as it is.
        ''' </summary>
        Private Shared Sub Build_RNET(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal block As VeltaLiaAsdBlockNode, Optional ByRef xmlBlock As XmlElement = Nothing)

            Build_SwJarGcmBlock(genParams, block, xmlBlock, "")

            Dim snetAttribute As VeltaLiaAsdBlockAttributeNode

            Dim useDefault As Boolean = False

            Dim gcmNumber As Integer = Aldenor.Types.SwInteger.Parse(block.Attributes("GCNUM").AttributeValue.Value, 0, "")
            ' A GCNUM of 0 is treated as a request for defaults: the block gets a review code, not
            ' an error, and no GCM lookup happens.
            If gcmNumber = 0 Then
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
                block.PmGenBlockReportNote = "The RNET block has a GCNUM of 0, so it will return default values"
                useDefault = True
                Return
            End If

            Dim gcm As VeltaLiaGcmDeviceNode = genParams.PmcParams.Gcms.FindByGcmNumber(gcmNumber)
            If gcm Is Nothing Then
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                block.PmGenBlockReportNote = "GCM Number " & gcmNumber & " was not found"
                Return
            End If
            Dim snet As VeltaLiaAsdBlockNode = gcm.AsdBlockList.FindByBlockTypeSingular("SNET")
            If snet Is Nothing Then
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                block.PmGenBlockReportNote = "The SNET block was not found in GCM Number " & gcmNumber.ToString
                Return
            End If

            ' Only the first character of DATYP matters here. "A" selects the analog path; any
            ' other value, including an empty one, takes the digital path.
            Dim dataType As String = Aldenor.Types.SwString.StrLeft(block.Attributes("DATYP").AttributeValue.Value, 1)
            Dim vNum As Integer = 0
            Dim pointName As String = String.Empty
            If dataType = "A" Then
                vNum = Aldenor.Types.SwInteger.Parse(block.Attributes("AVNUM").AttributeValue.Value, 0, "")
                ' A zero AVNUM sets the review code and returns, so the block keeps its
                ' default values.
                If (vNum = 0) Then
                    block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
                    block.PmGenBlockReportNote = "The RNET block has an AVNUM of 0, so it will return default values"
                    useDefault = True
                    Return
                End If
                pointName = "AIN" & vNum.ToString
            Else
                vNum = Aldenor.Types.SwInteger.Parse(block.Attributes("DVNUM").AttributeValue.Value, 0, "")
                If (vNum = 0) Then
                    block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
                    block.PmGenBlockReportNote = "The RNET block has a DVNUM of 0, so it will return default values"
                    useDefault = True
                    Return
                End If
                ' Example: DVNUM 7 gives "DIN7" and DVNUM 100 gives "DI100", while AVNUM 3 on the
                ' analog path gives "AIN3". The name must match an SNET attribute name exactly.
                If vNum < 100 Then
                    pointName = "DIN" & vNum.ToString
                Else
                    pointName = "DI" & vNum.ToString
                End If
            End If
            snetAttribute = snet.Attributes(pointName)
            If snetAttribute Is Nothing Then
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                block.PmGenBlockReportNote = "Could not find attribute '" & pointName & "' in SNET block of GCM " & gcmNumber.ToString
                Return
            End If

            ' An empty SNET value writes no default and no link, and it leaves the report code as
            ' it is.
            If snetAttribute.ValueIsEmpty Then
                ' Nothing to do
            ElseIf snetAttribute.ValueIsConstant Then
                ' For a constant, the value is converted using the GCM attribute table entry for
                ' the SNET block type and attribute name. It is then written to defaultAnalogInput
                ' or defaultDigitalInput, matching the DATYP branch above. Errors on this path are
                ' reported on the SNET attribute, not on the RNET block.
                Dim properties As XmlElement = VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlBlock)
                Dim attributeTable As PmCompilerAsdBlockAttributeTable = genParams.PmcParams.GcmBlockAttributeTable
                Dim errors As String = String.Empty
                Dim tableEntry As PmCompilerAsdBlockAttributeTableEntry = attributeTable.GetEntry(snetAttribute.ParentBlock.BlockType.Value, snetAttribute.AttributeName.Value, errors)
                If tableEntry Is Nothing OrElse errors <> String.Empty Then
                    snetAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                    snetAttribute.PmGenAttributeReportNote = "Unable to find Attribute Table Entry"
                    Return
                End If
                Dim textValue As String = snetAttribute.AttributeValue.Value
                Dim xmlValue As String = tableEntry.AttributeValueTextToNiagaraXmlValue(snetAttribute.AttributeValue.Value, errors)
                If errors <> String.Empty Then
                    snetAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                    snetAttribute.PmGenAttributeReportNote = errors
                    Return
                End If
                If dataType = "A" Then
                    Aldenor.Xml.SwXml.SetChildNodeText(properties, "defaultAnalogInput", xmlValue, True)
                Else
                    Aldenor.Xml.SwXml.SetChildNodeText(properties, "defaultDigitalInput", xmlValue, True)
                End If

            ElseIf snetAttribute.ValueIsPointer Then

                Dim pRemoteAttributeName As String = String.Empty
                ' ValueAsPointedToBlock searches only the target GCM's block list, and it fills
                ' pRemoteAttributeName by reference with the attribute part of the pointer.
                Dim remoteBlock As VeltaLiaAsdBlockNode = snetAttribute.ValueAsPointedToBlock(gcm.AsdBlockList, pRemoteAttributeName)
                If remoteBlock Is Nothing Then
                    block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                    block.PmGenBlockReportNote = "Could not find pointed to value " & snetAttribute.AttributeValue.Value & " in SNET block of GCM " & gcmNumber.ToString
                    Return
                End If

                ' The remote attribute is kept on the block, and the block is added to the shared
                ' GcmReceiveBlocks list held by genParams.PmcParams.
                block.ReceiveAttribute = remoteBlock.Attributes(pRemoteAttributeName)
                genParams.PmcParams.GcmReceiveBlocks.Add(block)

                ' Several RNETs can link to the same SNET attribute. The first one sets the report
                ' code and a "Linked from" note naming genParams.Gcm and this block. Later ones
                ' only extend that note.
                If snetAttribute.PmGenAttributeReportCode <> VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalSnetAttributeLinkedToRnet Then
                    snetAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalSnetAttributeLinkedToRnet
                    snetAttribute.PmGenAttributeReportNote = "Linked from " & genParams.Gcm.GcmName & ":" & block.BlockTypeAndName()
                Else
                    ' Example: after the first link the note is "Linked from G1:RNET A". A second
                    ' RNET finds no ";", so the count starts at 1 and goes to 2. Because 2 is
                    ' below 3, it appends " and G2:RNET B; total RNETs: (2)". A third RNET reads
                    ' the 2 between the parentheses and keeps the text before ";". The count
                    ' becomes 3, so no name is added and the note ends "; total RNETs: (3)". Only
                    ' the first two names are ever listed.
                    Dim rnetCount As Integer = 1
                    Dim oldNote As String = snetAttribute.PmGenAttributeReportNote
                    If InStr(oldNote, ";") > 0 Then
                        Dim countString As String = Aldenor.Types.SwString.StrRightAfterString(oldNote, ";")
                        oldNote = Aldenor.Types.SwString.StrLeftBeforeString(oldNote, ";", "")
                        Dim newCountString As String = String.Empty
                        Aldenor.Types.SwString.StrInsideDelimiters(countString, "(", ")", True, newCountString)
                        rnetCount = Aldenor.Types.SwInteger.Parse(newCountString, 0, "")
                    End If
                    rnetCount += 1
                    If rnetCount < 3 Then
                        oldNote &= " and " & genParams.Gcm.GcmName & ":" & block.BlockTypeAndName
                    End If
                    oldNote &= "; total RNETs: (" & rnetCount.ToString & ")"
                    snetAttribute.PmGenAttributeReportNote = oldNote
                End If

            Else
                Stop
            End If

        End Sub

        ''' <summary>
        ''' Links the block's input to the RLCM object stored earlier on block.PmGenRlcmObject. The
        ''' branch is chosen by RlcmPollDataType, not by DATYP. A type other than analog or digital
        ''' adds no link and no report.
        ''' </summary>
        Private Shared Sub Build_RLCM(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal block As VeltaLiaAsdBlockNode, Optional ByRef xmlBlock As XmlElement = Nothing)

            Build_SwJarGcmBlock(genParams, block, xmlBlock, "")

            Dim useDefault As Boolean = False

            Dim dataType As String = Aldenor.Types.SwString.StrLeft(block.Attributes("DATYP").AttributeValue.Value, 1)
            Dim vNum As Integer = 0
            Dim pointName As String = String.Empty

            Select Case block.RlcmPollDataType()
                Case Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType.AnalogPoint
                    ' Only a value of exactly 0 stops here as a request for defaults. Any other
                    ' value, including the -1 passed as the second argument, goes on to the link
                    ' step.
                    vNum = block.GetAttributeValueInteger("AVNUM", -1)
                    If vNum = 0 Then
                        block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
                        block.PmGenBlockReportNote = "The RLCM block has an AVNUM of 0, so it will return default values"
                        useDefault = True
                        Exit Select
                    End If
                    ' Exit Select leaves the method without linking, so the report code set just
                    ' before is the only result.
                    Dim analogOut As XmlElement = block.PmGenRlcmObject
                    If analogOut Is Nothing Then
                        block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                        block.PmGenBlockReportNote = "The RLCMAnalog object was not generated"
                        Exit Select
                    End If
                    ' The smart link joins this block's AnalogInput slot to the object's anaValue.
                    ' The digital case below uses DigitalInput and bValue instead.
                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlBlock, "AnalogInput", analogOut, "anaValue")
                Case Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType.DigitalPoint
                    vNum = block.GetAttributeValueInteger("DVNUM", -1)
                    If vNum = 0 Then
                        block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
                        block.PmGenBlockReportNote = "The RLCM block has a DVNUM of 0, so it will return default values"
                        useDefault = True
                        Exit Select
                    End If
                    Dim digitalOut As XmlElement = block.PmGenRlcmObject
                    If digitalOut Is Nothing Then
                        block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                        block.PmGenBlockReportNote = "The RLCMBoolean object was not generated"
                        Exit Select
                    End If
                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlBlock, "DigitalInput", digitalOut, "bValue")
            End Select

        End Sub

        ''' <summary>
        ''' Parses the POLL node address. If adr2 is above zero, the block is linked to the LCM
        ''' serial object stored earlier on the block. Otherwise the block is added to
        ''' GcmReceiveBlocks with its report code unchanged.
        ''' </summary>
        Private Shared Sub Build_POLL(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal block As VeltaLiaAsdBlockNode, Optional ByRef xmlBlock As XmlElement = Nothing)

            Build_SwJarGcmBlock(genParams, block, xmlBlock, "")

            Dim addressError As String = String.Empty
            Dim adr3 As Integer
            Dim adr1, adr2 As Integer
            ' PollNodeAddressParse returns an error string, empty on success, and fills the three
            ' parts by reference. Note that adr3 is passed first. The error note quotes the raw
            ' NOADD value.
            addressError = block.PollNodeAddressParse(adr3, adr1, adr2)
            If addressError <> String.Empty Then
                block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorPollBlockNodeAddressInvalid
                block.PmGenBlockReportNote = "Invalid POLL Node Address '" & block.GetAttributeValue("NOADD") & "': " & addressError
                Return
            End If

            ' An adr2 of zero or less selects the receive-list path instead of a serial-object
            ' link.
            If adr2 > 0 Then
                If block.PmGenPollLcmSerialObject Is Nothing Then
                    block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                    block.PmGenBlockReportNote = "The LCM Serial Object was not created for this POLL block"
                Else
                    Select Case block.RlcmPollDataType()
                        Case Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType.AnalogPoint
                            ' The source slot name comes from PmGenPollLcmSerialObjectProperty on
                            ' the block, unlike RLCM, which uses fixed names.
                            VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlBlock, "AnalogInput", block.PmGenPollLcmSerialObject, block.PmGenPollLcmSerialObjectProperty)
                        Case Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType.DigitalPoint
                            VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlBlock, "DigitalInput", block.PmGenPollLcmSerialObject, block.PmGenPollLcmSerialObjectProperty)
                        Case Else
                            Stop
                    End Select
                    ' The success note names the serial object by its Swid so the link can be
                    ' traced in the report.
                    block.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.NormalBlockGenerated
                    block.PmGenBlockReportNote = "POLL block input linked to " & VeltaLiaNiagaraXmlFile.Node.GetSwid(block.PmGenPollLcmSerialObject)
                End If
            Else
                genParams.PmcParams.GcmReceiveBlocks.Add(block)
            End If

        End Sub


#End Region

    End Class

#End Region

End Class
End Namespace
#End Region
