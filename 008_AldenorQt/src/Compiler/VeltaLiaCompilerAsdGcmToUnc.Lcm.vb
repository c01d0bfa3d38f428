' Produces the LCM output for one GCM in two forms. The first is an Excel input sheet with one row
' per RLCM block and per POLL block that carries an LCM number. The second is a set of Niagara
' station XML objects: an LCM service and bus network, an SGCM container of mailbox nodes, one LCM
' device per referenced LCM number, and RLCM mailbox nodes. GenerateLcmObjectsInUnc drives the XML
' path. It collects LCM numbers 1 to 32 into a flag array, then runs Build_SGCM,
' GenerateLcmDevices and GenerateRlcmObjects in that order. The order matters because the RLCM
' step reads the PollAlways containers that the device step stores in the station manager's
' LcmDeviceNodes table. Each method returns an error string, and an empty string means success.
Imports Aldenor.Data
Imports Aldenor.Office
Imports Aldenor.Office.SwExcel
Imports Aldenor.Types
Imports Aldenor.Qt.Types
Imports Aldenor.Qt.Compiler.VeltaLiaCompilerInputSheet
Imports Microsoft.Office.Interop
Imports System.Xml

Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara

Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc

#Region " LCM Run Time Objects "

    ''' <summary>
    ''' Writes the LCM input sheet for one GCM and returns an error text, or an empty string.
    ''' boolInputSheetGenerated is True only when rows were written and PostGenerateInputSheet
    ''' reported no error.
    ''' </summary>
    Public Shared Function GenerateGcmLcmInputSheet(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtGcm As VeltaLiaGcmDeviceNode, _
                                ByVal strFileName As String, ByVal boolOverwriteExisting As Boolean, _
                                ByRef boolInputSheetGenerated As Boolean) As String


        Dim boolWorksheetAlreadyExists As Boolean = False            ' Input Sheet Already Exists

        Dim strError As String = String.Empty
        ' Reset first so that every early return below leaves the caller's flag at False.
        boolInputSheetGenerated = False

        '----------------------------------
        '  RLCM Analog and Binary Mbx
        '----------------------------------
        Dim listCols As New Office.SwExcel.ManualReports.ColumnDefinitionList()
        ' These eight columns define the sheet layout. Both strValues arrays below supply exactly
        ' eight values in this same order, so adding or moving a column means changing both
        ' arrays.
        listCols.Add(New Office.SwExcel.ManualReports.ColumnDefinition("GcmName", "C"))
        listCols.Add(New Office.SwExcel.ManualReports.ColumnDefinition("GcmBlockType", "C"))
        listCols.Add(New Office.SwExcel.ManualReports.ColumnDefinition("GcmBlockName", "C"))
        listCols.Add(New Office.SwExcel.ManualReports.ColumnDefinition("LCM", "C"))
        listCols.Add(New Office.SwExcel.ManualReports.ColumnDefinition("DATYP", "C"))
        listCols.Add(New Office.SwExcel.ManualReports.ColumnDefinition("AVNUM", "C"))
        listCols.Add(New Office.SwExcel.ManualReports.ColumnDefinition("DVNUM", "C"))
        listCols.Add(New Office.SwExcel.ManualReports.ColumnDefinition("AttributeName", "C"))

        '----------------------------------
        '  Create InputSheet - Excel, Worksheet
        '----------------------------------
        Dim pmcInputSheet As New Aldenor.Qt.Compiler.VeltaLiaCompilerInputSheet()
        Dim xlWorksheet As Excel.Worksheet

        ' Errors come back through strError by reference. When the worksheet already exists, the
        ' method returns an empty string without writing rows, and the generated flag stays False.
        xlWorksheet = pmcInputSheet.PreGenerateInputSheet(qtGcm, strFileName, listCols, boolOverwriteExisting, boolWorksheetAlreadyExists, strError)
        If (strError <> String.Empty) Then Return strError
        If (boolWorksheetAlreadyExists = True) Then Return String.Empty

        '----------------------------------
        '  Get the Xl Workbook associated with this worksheet
        '----------------------------------
        Dim xlWorkbook As Excel.Workbook = Office.SwExcel.Worksheet.GetWorksheetParent(xlWorksheet)

        '----------------------------------
        '  Populate the worksheet
        '----------------------------------
        'This method ensures all the blocks are in (in case a GS file has not yet been unpacked, or the compile requires a GS file unpack)
        qtGcm.BlockManager().EnsureAllIsLoaded()

        ' Starts at 1 and is incremented before each write, so the first data row is 2 and row 1
        ' is left to the column definitions. After both loops i is the last row written. For
        ' example, 3 RLCM blocks and 2 qualifying POLL blocks fill rows 2 to 6 and leave i = 6.
        Dim i As Integer = 1
        Dim listRLCM As VeltaLiaAsdBlockList = qtGcm.BlockManager().BlockList.FindByBlockType("RLCM")
        ' Sorting makes the RLCM rows appear in the order SortByRLCM imposes rather than in
        ' block-list order.
        listRLCM.SortByRLCM()

        For Each rlcmBlock As VeltaLiaAsdBlockNode In listRLCM

            i += 1

            'Get RLCM Information required
            '------------------------------
            Dim lcmNumber As Integer = rlcmBlock.GetAttributeValueInteger("LCM")
            ' DATYP is copied as its raw string. Unlike GenerateRlcmObjects, nothing here
            ' interprets the data type.
            Dim lcmDataType As String = rlcmBlock.GetAttributeValue("DATYP")

            ' Both AVNUM and DVNUM are written for every RLCM, whatever its data type, so the
            ' sheet shows both counts side by side.
            Dim lcmAnalogObjects As Integer = rlcmBlock.GetAttributeValueInteger("AVNUM")
            Dim lcmBinaryObjects As Integer = rlcmBlock.GetAttributeValueInteger("DVNUM")

            'Write the Information
            '------------------------------
            Dim strValues() As String = {qtGcm.GcmName, rlcmBlock.BlockType.Value, rlcmBlock.BlockName.Value, _
                                         lcmNumber.ToString, lcmDataType, lcmAnalogObjects.ToString, _
                                         lcmBinaryObjects.ToString, String.Empty}
            ' The row is written starting at column 1. The AttributeName cell is left empty for
            ' RLCM rows.
            Office.SwExcel.Cell.SetCellRowValues(xlWorksheet, i, 1, strValues)

        Next rlcmBlock

        '----------------------------------
        '  POLL Mbx
        '----------------------------------
        For Each pollBlockNode As VeltaLiaAsdBlockNode In qtGcm.BlockManager().BlockList.FindByBlockType("POLL")

            'Get POLL LCM Number and DataType2
            '------------------------------
            Dim pollLcmNumber As Integer = pollBlockNode.PollNodeAddressLcmNumber()

            ' POLL blocks without a positive LCM number are skipped without advancing i, so the
            ' rows stay contiguous.
            If (pollLcmNumber > 0) Then
                i += 1

                Dim lcmDataType2 As String = pollBlockNode.GetAttributeValue("DATYP")
                ' The POLL block's NAME goes in the AttributeName column. The AVNUM and DVNUM
                ' cells stay empty for POLL rows.
                Dim lcmSignalNode As String = pollBlockNode.GetAttributeValue("NAME")

                '----------------------------------
                '  Write information
                '----------------------------------
                Dim strValues() As String = {qtGcm.GcmName, pollBlockNode.BlockType.Value, pollBlockNode.BlockName.Value, _
                                               pollLcmNumber.ToString, lcmDataType2, String.Empty, String.Empty, lcmSignalNode}
                Office.SwExcel.Cell.SetCellRowValues(xlWorksheet, i, 1, strValues)
            End If
        Next pollBlockNode

        '----------------------------------
        '  Save InputSheet - Excel, Worksheet
        '----------------------------------
        xlWorksheet.Select()
        ' The last row index is passed so the sheet can be finalised over its used range. With no
        ' qualifying blocks, i is still 1.
        strError = pmcInputSheet.PostGenerateInputSheet("LCMs", i)
        If (strError <> String.Empty) Then Return strError

        boolInputSheetGenerated = True
        Return strError
    End Function

    ''' <summary>
    ''' Builds all LCM objects in the UNC station XML for one GCM and returns the first error text
    ''' met, or an empty string. Each sub-step runs only if the previous one returned no error.
    ''' </summary>
    Public Shared Function GenerateLcmObjectsInUnc(ByVal genParams As VeltaLiaCompilerAsdGcmToUnc.BuildGcmAsdLogicInUncStationParameters) As String

        ' A GCM with no SGCM, no RLCM and no POLL block carrying an LCM number produces no XML at
        ' all, not even the LCM service. Signal LCM points are not consulted in this test.
        If (GcmHasLcmReferences(genParams.Gcm) = False) Then Return String.Empty

        '----------------------------------
        '  Process Any SGCM Reference
        '----------------------------------
        Dim stationMgr As VeltaLiaNiagaraStationManager = genParams.Unc.StationManager()

        ' The service parameters come from the GCM number and the PMC style's time-synch and
        ' RS-485 settings.
        Dim lcmInfo As New VeltaLiaNiagaraXmlFile.Lcm.LcmServiceParameters()
        lcmInfo.thisGcmId = genParams.Gcm.GcmNumber.Value
        lcmInfo.timeSynchEnable = genParams.PmcParams.PmcStyle.PmcLcmTimeSynchEnable
        lcmInfo.rs485Mode = genParams.PmcParams.PmcStyle.PmcLcmRs485Mode

        ' GetOrCreate means repeated calls against the same station reuse an existing service or
        ' network rather than adding duplicates. The network lookup reads lcmInfo.serviceId, which
        ' this method never assigns, so it uses whatever value lcmInfo holds after the service
        ' call.
        Dim xLcmService As XmlElement = VeltaLiaNiagaraXmlFile.Lcm.GetOrCreateLcmService(stationMgr.XmlStation, lcmInfo)
        Dim xLcmNetwork As XmlElement = VeltaLiaNiagaraXmlFile.Lcm.GetOrCreateLcmBusNetwork(stationMgr.XmlStation, lcmInfo.serviceId)
        ' Seeds the layout cursor for the bus network with these start and step values. Build_SGCM
        ' and GenerateLcmDevices later fetch the cursor for the same element, so the SGCM
        ' container and the LCM devices follow one placement sequence.
        genParams.Unc.StationManager.ParentContainerCursors.GetCursor(xLcmNetwork, New SwCursor(80, 48, 1400, 1400, 160, 48))

        Dim strError As String = String.Empty
        ' Only the first SGCM block is built. Any further SGCM blocks in the GCM get no objects.
        Dim sgcmBlock As VeltaLiaAsdBlockNode = genParams.Gcm.BlockManager().BlockList.FindByBlockTypeSingular("SGCM") ' returns first occurrence

        If (Not sgcmBlock Is Nothing) Then
            strError = Build_SGCM(genParams, sgcmBlock, xLcmNetwork)
            If (strError <> String.Empty) Then Return strError
        End If

        '----------------------------------
        '  Get RLCM and Poll List Of LCM
        '----------------------------------
        Dim listRLCM As VeltaLiaAsdBlockList = genParams.Gcm.BlockManager.BlockList.FindByBlockType("RLCM")
        listRLCM.SortByRLCM()

        ' VB array bounds give indexes 0 to 32. Index 0 is never set by the RLCM and POLL loops
        ' and is never read by GenerateLcmDevices, so the usable LCM numbers are 1 to 32.
        Dim derivedLcmList(32) As Boolean

        For Each rlcmBlock As VeltaLiaAsdBlockNode In listRLCM
            Dim lcmNumber As Integer = rlcmBlock.GetAttributeValueInteger("LCM")
            ' Only positive LCM numbers are flagged. Each distinct number yields one device
            ' however many blocks share it.
            If (lcmNumber > 0) Then derivedLcmList(lcmNumber) = True
        Next rlcmBlock

        Dim listPoll As VeltaLiaAsdBlockList = genParams.Gcm.BlockManager.BlockList.FindByBlockType("POLL")
        For Each pollBlock As VeltaLiaAsdBlockNode In listPoll
            Dim lcmNumber As Integer = pollBlock.PollNodeAddressLcmNumber()
            ' A POLL block's LCM number comes from PollNodeAddressLcmNumber, not from an
            ' attribute. The same positive-only rule applies.
            If (lcmNumber > 0) Then derivedLcmList(lcmNumber) = True
        Next pollBlock

        '----------------------------------
        '  Check for LCM Parameters of 1-32
        '----------------------------------
        For Each signalPoint As VeltaLiaCompilerAsdGcmToUnc.SignalLcmPointInfo In genParams.PmcParams.SignalLcmPoints
            ' Is compares object references, so only signal points attached to this exact GCM node
            ' are counted.
            If (Not signalPoint.Gcm Is genParams.Gcm) Then Continue For
            ' Unlike the two loops above, this flags the point's LCM number without a positive
            ' check.
            derivedLcmList(signalPoint.LcmNumber) = True
        Next


        '----------------------------------
        '  Generate the LCMs
        '----------------------------------
        strError = GenerateLcmDevices(genParams, xLcmNetwork, derivedLcmList)
        If (strError <> String.Empty) Then Return strError

        '-------------------------------------
        '  Generate the Receive LCM Objects
        '-------------------------------------
        strError = GenerateRlcmObjects(genParams, listRLCM)
        If (strError <> String.Empty) Then Return strError

        '-------------------------------------
        '  Generate the SI Objects
        '-------------------------------------
        strError = GenerateLcmSiObjects(genParams)
        If (strError <> String.Empty) Then Return strError

        Return strError
    End Function

    ''' <summary>
    ''' Returns True as soon as it finds an SGCM block, an RLCM block, or a POLL block with a
    ''' positive LCM number. An RLCM counts even when its LCM attribute is zero.
    ''' </summary>
    Public Shared Function GcmHasLcmReferences(ByVal qtGcm As VeltaLiaGcmDeviceNode) As Boolean

        If (Not qtGcm.BlockManager.BlockList.FindByBlockTypeSingular("SGCM") Is Nothing) Then Return True
        If (Not qtGcm.BlockManager.BlockList.FindByBlockTypeSingular("RLCM") Is Nothing) Then Return True

        For Each pollBlockNode As VeltaLiaAsdBlockNode In qtGcm.BlockManager().BlockList.FindByBlockType("POLL")
            If (pollBlockNode.PollNodeAddressLcmNumber() > 0) Then Return True
        Next pollBlockNode

        Return False ' No LCM References
    End Function

    ''' <summary>
    ''' Builds a container for the SGCM block under the LCM bus network. Each linked AINn or DINn
    ''' input gets an SGCM mailbox node, and each input records a report code and note for the
    ''' compile report. Constant inputs get a local input node linked to the mailbox, while pointer
    ''' inputs are queued as deferred links. It returns an empty string.
    ''' </summary>
    Public Shared Function Build_SGCM(ByVal genParams As VeltaLiaCompilerAsdGcmToUnc.BuildGcmAsdLogicInUncStationParameters, _
                                      ByVal blockSGCM As VeltaLiaAsdBlockNode, _
                                      ByVal xmlLcmBusNetwork As XmlElement) As String

        Dim strError As String = String.Empty

        '----------------------------------
        '  Xml Slot For SMGC Device
        '----------------------------------
        Dim cursorContainer As SwCursor = genParams.Unc.StationManager.ParentContainerCursors.GetCursor(xmlLcmBusNetwork)

        ' The container name joins the GCM name and the block type and name, then passes it
        ' through CleanNodeName with the "X_" argument.
        Dim containerParams As New VeltaLiaNiagaraXmlFile.Container.ContainerNodeParams( _
            VeltaLiaNiagaraXmlFile.Node.CleanNodeName(genParams.Gcm.GcmName + "_" + blockSGCM.BlockTypeAndName(), "X_"), _
                    cursorContainer.XInt, cursorContainer.YInt, 1500, 1500)
        Dim xmlSgcmContainer As XmlElement = VeltaLiaNiagaraXmlFile.Container.CreateContainerNode(xmlLcmBusNetwork, containerParams)

        ' Advancing here gives the first LCM device created later the next cursor position after
        ' this container.
        cursorContainer.MoveNext()

        ' Creates a separate cursor for the mailbox nodes inside the container, stepping from x =
        ' 240.
        Dim cursorSI As SwCursor = genParams.Unc.StationManager.ParentContainerCursors.GetCursor(xmlSgcmContainer, New SwCursor(240, 32, 1400, 1400, 128, 48))


        '########################################################################################
        '  Loop thru each input attribute (AIN1...AIN?,DIN1...DIN?) and create input objects
        '########################################################################################

        Dim attributeName As String
        ' Input Attributes
        Dim SVS As Integer = blockSGCM.GetAttributeValueInteger("AVS")
        ' AVS and DVS set how many AINn and DINn attributes are examined. A zero or negative count
        ' skips the matching loop.
        Dim DVS As Integer = blockSGCM.GetAttributeValueInteger("DVS")

        '--------------------------------------
        '    Do The AIN Loop
        '--------------------------------------
        For i As Integer = 1 To SVS

            attributeName = "AIN" & i.ToString
            Dim attrInput As VeltaLiaAsdBlockAttributeNode = blockSGCM.Attributes(attributeName)

            ' An attribute missing from the block is skipped without any report code.
            If (attrInput Is Nothing) Then
                Continue For
            End If

            '----------------------------------
            '  Objects To Create not linked
            '----------------------------------
            If attrInput.ValueIsEmpty Then
                ' Empty inputs create no node and are only reported as not linked.
                attrInput.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalInputIsNotLinked
                attrInput.PmGenAttributeReportNote = "Input is not linked to anything"

            Else

                '----------------------------------
                '  Set Containers
                '----------------------------------
                Dim slotNodeY As Integer = cursorSI.YInt

                '-----------------------------------
                '  Create SI Info
                '-----------------------------------
                Dim xmlMailbox As XmlElement = Nothing

                Dim siInfo As New VeltaLiaNiagaraXmlFile.Node.NodeParams(attributeName, _
                                "tridiumx.ibsLcm.mailboxes.SGCMAnalog", _
                                cursorSI.XInt, slotNodeY, "ibsLcm", "")
                ' CreateNode returns the new node and hands back its property element through
                ' xmlMailbox by reference. The slot number is written into that element.
                Dim xmlSI As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlSgcmContainer, siInfo, xmlMailbox)

                ' The Y position was read into slotNodeY before this advance, so a constant node
                ' created below sits on the same row as its mailbox.
                cursorSI.MoveNext()
                ' The slot number is the input's index, so AIN3 gets slot 3.
                Aldenor.Xml.SwXml.SetChildNodeText(xmlMailbox, "slotNumber", i.ToString, True)
                ' Records where this input's object lives and which property to link. Other
                ' compile steps can then find it through the attribute.
                attrInput.PmGenLinkSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlSI)
                attrInput.PmGenLinkProperty = "anaOutValue"

                ' A value that is not a pointer is treated as a constant. It is placed in an
                ' AnalogInputNode at x = 64 on the mailbox's row, and that node's statusOutput is
                ' linked with the mailbox's anaOutValue.
                If (attrInput.ValueIsPointer() = False) Then
                    '-----------------------------------
                    '  Create Constant Info
                    '-----------------------------------
                    Dim xmlSiConst As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlSgcmContainer, attributeName + "_AI", _
                                "tridium.control.AnalogInputNode", "coreRuntime", 64, slotNodeY, "")
                    Dim xmlSiConstProp As XmlElement = VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlSiConst)
                    Aldenor.Xml.SwXml.SetChildNodeText(xmlSiConstProp, "defaultInput", attrInput.AttributeValueFloatForNiagara, True)

                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlSI, "anaOutValue", xmlSiConst, "statusOutput")

                    attrInput.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalInputIsConstant
                    attrInput.PmGenAttributeReportNote = "Constant value '" + attrInput.AttributeValueFloatForNiagara + "' used for input"
                Else
                    '-----------------------------------
                    '  Build the Path To Signal Source
                    '-----------------------------------

                    ' Get the Pointed To Attribute
                    Dim attrSource As VeltaLiaAsdBlockAttributeNode = attrInput.ValueAsPointedToAttribute(genParams.Gcm.BlockManager().BlockList)

                    ' When the pointed-to attribute cannot be found, the mailbox node stays in
                    ' place without a link and the input is reported as data not found. Otherwise
                    ' the link is not made here: it is queued in DeferredLinks with its failure
                    ' message, to be resolved later.
                    If (attrSource Is Nothing) Then
                        attrInput.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                        attrInput.PmGenAttributeReportNote = "Unable to find pointed to attribute '" + attrInput.AttributeValue.Value + "'"
                    Else
                        '  SI to source
                        genParams.PmcParams.DeferredLinks.Add( _
                            New VeltaLiaCompilerLinks.DeferredLink(xmlSI, "anaOutValue", attrSource, "Unable to link to SGCM input " + attributeName))

                        attrInput.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalInputLinkedOk
                        attrInput.PmGenAttributeReportNote = "SGCM Object created at " + attrInput.PmGenLinkSwid
                    End If
                End If
            End If

        Next i

        '--------------------------------------
        '    Do The BIN Loop
        '--------------------------------------
        For i As Integer = 1 To DVS

            ' Mirrors the AIN loop, using the SGCMBoolean mailbox, boolOutValue, a BinaryInputNode
            ' and the _BI suffix.
            attributeName = "DIN" + i.ToString
            Dim attrInput As VeltaLiaAsdBlockAttributeNode = blockSGCM.Attributes(attributeName)

            If (attrInput Is Nothing) Then
                Continue For
            End If

            '----------------------------------
            '  Objects To Create not linked
            '----------------------------------
            If attrInput.ValueIsEmpty Then
                attrInput.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalInputIsNotLinked
                attrInput.PmGenAttributeReportNote = "Input is not linked to anything"

            Else

                '----------------------------------
                '  Set Container
                '----------------------------------
                Dim slotNodeY As Integer = cursorSI.YInt

                '-----------------------------------
                '  Create SI Info
                '-----------------------------------
                Dim xmlMailbox As XmlElement = Nothing

                Dim siInfo As New VeltaLiaNiagaraXmlFile.Node.NodeParams(attributeName, _
                                "tridiumx.ibsLcm.mailboxes.SGCMBoolean", _
                                cursorSI.XInt, slotNodeY, "ibsLcm", "")

                Dim xmlSI As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlSgcmContainer, siInfo, xmlMailbox)

                cursorSI.MoveNext()
                ' Digital slots also count from 1, so AIN1 and DIN1 both get slot 1 and are told
                ' apart only by mailbox type.
                Aldenor.Xml.SwXml.SetChildNodeText(xmlMailbox, "slotNumber", i.ToString, True)
                attrInput.PmGenLinkSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlSI)
                attrInput.PmGenLinkProperty = "boolOutValue"

                If (attrInput.ValueIsPointer() = False) Then
                    '-----------------------------------
                    '  Create Constant Info
                    '-----------------------------------
                    Dim xmlSiConst As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlSgcmContainer, attributeName + "_BI", _
                                "tridium.control.BinaryInputNode", "coreRuntime", 64, slotNodeY, "")
                    Dim xmlSiConstProp As XmlElement = VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlSiConst)
                    ' The constant is taken from AttributeValueBooleanForNiagara rather than the
                    ' float form used for analog inputs.
                    Aldenor.Xml.SwXml.SetChildNodeText(xmlSiConstProp, "defaultInput", attrInput.AttributeValueBooleanForNiagara, True)

                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlSI, "boolOutValue", xmlSiConst, "statusOutput")

                    attrInput.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalInputIsConstant
                    attrInput.PmGenAttributeReportNote = "Constant value '" + attrInput.AttributeValueBooleanForNiagara + "' used for input"
                Else
                    '-----------------------------------
                    '  Build the Path To Signal Source
                    '-----------------------------------

                    ' Get the Pointed To Attribute
                    Dim attrSource As VeltaLiaAsdBlockAttributeNode = attrInput.ValueAsPointedToAttribute(genParams.Gcm.BlockManager().BlockList)

                    ' Same outcomes as the analog branch: the node stays unlinked with an error
                    ' report, or the link is deferred and the input reported as linked.
                    If (attrSource Is Nothing) Then
                        attrInput.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
                        attrInput.PmGenAttributeReportNote = "Unable to find pointed to attribute '" + attrInput.AttributeValue.Value + "'"
                    Else
                        '  SI to source
                        genParams.PmcParams.DeferredLinks.Add( _
                            New VeltaLiaCompilerLinks.DeferredLink(xmlSI, "boolOutValue", attrSource, "Unable to link to SGCM input " + attributeName))

                        attrInput.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalInputLinkedOk
                        attrInput.PmGenAttributeReportNote = "SGCM Object created at " + attrInput.PmGenLinkSwid
                    End If
                End If
            End If

        Next i

        '----------------------------------
        '  Acknowledge all Attributes
        '----------------------------------
        blockSGCM.PmGenWasGenerated = True
        ' Marks the whole block as generated and reports its container's id.
        blockSGCM.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.NormalSendBlockInputsNoted
        blockSGCM.PmGenBlockReportNote = "SGCM Blocks created in " & VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlSgcmContainer)

        ' AVS and DVS were consumed as loop counts, so both are acknowledged as normal. UPTIM is
        ' marked as ignored.
        blockSGCM.Attributes("AVS").PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.Normal
        blockSGCM.Attributes("AVS").PmGenAttributeReportNote = "Parameter Value acknowledged"

        blockSGCM.Attributes("DVS").PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.Normal
        blockSGCM.Attributes("DVS").PmGenAttributeReportNote = "Parameter Value acknowledged"

        blockSGCM.Attributes("UPTIM").PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalAttributeIgnored
        blockSGCM.Attributes("UPTIM").PmGenAttributeReportNote = "Attribute ignored"

        Return strError
    End Function

    ''' <summary>
    ''' For each LCM number from 1 to 32 whose flag is set, creates an LcmDevice node under the bus
    ''' network with its panel set to that number. Each device gets PollAlways and PollOnDemand
    ''' child containers. All three elements are stored in the station manager's LcmDeviceNodes
    ''' table for later steps.
    ''' </summary>
    Public Shared Function GenerateLcmDevices(ByVal genParams As VeltaLiaCompilerAsdGcmToUnc.BuildGcmAsdLogicInUncStationParameters, _
                                              ByVal xmlLcmBusNetwork As XmlElement, _
                                              ByVal boolGenerateLcmFlags() As Boolean) As String

        Dim strError As String = String.Empty

        '----------------------------------
        '  Xml Slot For LCMs
        '----------------------------------
        Dim cursorLcmNodes As SwCursor = genParams.Unc.StationManager.ParentContainerCursors.GetCursor(xmlLcmBusNetwork)

        ' Index 0 of the flag array is never read.
        For lcmNumber As Integer = 1 To 32

            If (boolGenerateLcmFlags(lcmNumber) = False) Then Continue For

            '---------------------------------
            '  Create the LCM Objects
            '---------------------------------
            Dim ndParmLcm As New VeltaLiaNiagaraXmlFile.Node.NodeParams("LCM_" + lcmNumber.ToString, "tridiumx.ibsLcm.devices.LcmDevice", cursorLcmNodes.XInt, cursorLcmNodes.YInt, 1500, 1500, "ibsLcm", "")
            Dim xmlLcmProperties As XmlElement = Nothing
            ' The device's property element comes back by reference, so the panel number can be
            ' set on it.
            Dim xmlLcmDevice As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlLcmBusNetwork, ndParmLcm, xmlLcmProperties)
            cursorLcmNodes.MoveNext()
            ' The panel property carries the LCM number. For example, LCM_7 gets panel 7.
            Aldenor.Xml.SwXml.SetChildNodeText(xmlLcmProperties, "panel", lcmNumber.ToString, True)

            ' Shared state: GenerateRlcmObjects reads XmlLcmPollAlways from this table using the
            ' same LCM number.
            genParams.Unc.StationManager.LcmDeviceNodes(lcmNumber).XmlLcmDevice = xmlLcmDevice

            '  Create PollAlways
            Dim ndParmPollAlways As New VeltaLiaNiagaraXmlFile.Node.NodeParams("PollAlways", "tridium.containers.PollAlwaysContainer", 48, 48, 1500, 1500, "coreRuntime", "")
            ' Both child containers use fixed positions inside each device, PollAlways at (48, 48)
            ' and PollOnDemand at (48, 112), rather than a cursor.
            Dim xmlPollAlways As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlLcmDevice, ndParmPollAlways)
            genParams.Unc.StationManager.LcmDeviceNodes(lcmNumber).XmlLcmPollAlways = xmlPollAlways

            '  Create PollOnDemand
            Dim ndParmPollOnDemand As New VeltaLiaNiagaraXmlFile.Node.NodeParams("PollOnDemand", "tridium.containers.PollOnDemandContainer", 48, 112, 1500, 1500, "coreRuntime", "")
            Dim xmlPollOnDemand As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlLcmDevice, ndParmPollOnDemand)
            genParams.Unc.StationManager.LcmDeviceNodes(lcmNumber).XmlLcmPollOnDemand = xmlPollOnDemand

        Next lcmNumber

        ' Always returns an empty string.
        Return strError
    End Function

    ''' <summary>
    ''' Creates one RLCM mailbox node per RLCM block inside its LCM's PollAlways container and
    ''' stores the node on the block. It depends on GenerateLcmDevices having run with that LCM
    ''' number flagged.
    ''' </summary>
    Public Shared Function GenerateRlcmObjects(ByVal genParams As VeltaLiaCompilerAsdGcmToUnc.BuildGcmAsdLogicInUncStationParameters, _
                                               ByVal listRLCM As VeltaLiaAsdBlockList) As String

        Dim strError As String = String.Empty

        For Each rlcmNode As VeltaLiaAsdBlockNode In listRLCM

            Dim lcmNumber As Integer = rlcmNode.GetAttributeValueInteger("LCM")
            ' Non-positive LCM numbers are skipped. They were also never flagged, so no device
            ' exists for them.
            If (lcmNumber <= 0) Then Continue For

            ' Every positive RLCM number was flagged before GenerateLcmDevices ran, so this entry
            ' has a container set in the same compile.
            Dim xmlPollAlways As XmlElement = genParams.Unc.StationManager.LcmDeviceNodes(lcmNumber).XmlLcmPollAlways
            ' Uses the logic-container cursor set, one cursor per PollAlways element. Several
            ' RLCMs on the same LCM therefore stack in sequence inside it.
            Dim cursorSI As SwCursor = genParams.Unc.StationManager.LogicContainerCursors.GetCursor(xmlPollAlways)

            Dim typeName As String = String.Empty
            Dim dataType As String = rlcmNode.GetAttributeValue("DATYP")

            Dim nodeAddress As Integer
            ' The poll data type picks the mailbox type and the slot source. An analog RLCM with
            ' AVNUM 5 becomes an RLCMAnalog node with slotNumber 5, and a digital one uses DVNUM.
            ' Other types, or a non-positive slot, create nothing, and PmGenRlcmObject is left
            ' unset.
            Select Case rlcmNode.RlcmPollDataType
                Case VeltaLiaEngineeringPointDataType.AnalogIOEngineeringValue
                    nodeAddress = rlcmNode.GetAttributeValueInteger("AVNUM")
                    If (nodeAddress <= 0) Then Continue For

                    typeName = "tridiumx.ibsLcm.mailboxes.RLCMAnalog"

                Case VeltaLiaEngineeringPointDataType.DigitalStatus
                    nodeAddress = rlcmNode.GetAttributeValueInteger("DVNUM")
                    If (nodeAddress <= 0) Then Continue For

                    typeName = "tridiumx.ibsLcm.mailboxes.RLCMBoolean"

                Case Else
                    Continue For
            End Select

            ' The name follows the same GCM-name, block-type-and-name pattern as the SGCM
            ' container.
            Dim nodeName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(genParams.Gcm.GcmName.ToString + "_" + rlcmNode.BlockTypeAndName, "X_")

            Dim paramsSpecificNodeSi As New VeltaLiaNiagaraXmlFile.Node.NodeParams(nodeName, typeName, cursorSI.XInt, cursorSI.YInt, "ibsLcm", "")
            Dim xmlRlcmProperties As XmlElement = Nothing
            Dim xmlRlcmNode As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlPollAlways, paramsSpecificNodeSi, xmlRlcmProperties)

            cursorSI.MoveNext()

            '  Set Slot Number
            Aldenor.Xml.SwXml.SetChildNodeText(xmlRlcmProperties, "slotNumber", nodeAddress.ToString, True)
            ' Keeps a reference to the created XML node on the block so that later steps can reach
            ' it.
            rlcmNode.PmGenRlcmObject = xmlRlcmNode

        Next rlcmNode
        Return strError
    End Function

#End Region

End Class
End Namespace
