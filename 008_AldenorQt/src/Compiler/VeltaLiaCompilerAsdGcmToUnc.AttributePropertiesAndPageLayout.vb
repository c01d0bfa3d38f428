' Assigns PmGen report codes and notes to ASD block attributes, writes an Excel input sheet
' listing the ASD devices under a GCM, and lays out the blocks of a Niagara page. The attribute
' pass consults the supersede tables first and the GCM block attribute table second, then branches
' on the table's action text. The layout path builds a layout table, stores a height on each
' movable block, then calls RecolumnAsdDevicePageBlocks and RelocateAsdPageBlocks in that order.
' Failures travel as strings, where an empty string means success, and are turned into one error
' message at the end.
Imports Excel = Microsoft.Office.Interop.Excel

Imports Aldenor.Types
Imports Aldenor.Office.SwExcel
Imports Aldenor.Office.SwExcel.ManualReports
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara

Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc

  ''' <summary>
  ''' Loops over every attribute of the block. A supersede entry can mark an attribute as ignored,
  ''' which skips the table lookup for it. Otherwise the table entry's action decides the report
  ''' code and note written back onto the attribute.
  ''' </summary>
  Public Shared Sub FillInAttributePmGenProperties(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal block As VeltaLiaAsdBlockNode, ByVal gcm As VeltaLiaGcmDeviceNode)

    ' Never assigned, so the table lookup always receives an empty block name.
    Dim blockName As String = String.Empty

    Dim gcmBlockTable As PmCompilerAsdBlockAttributeTable = pmcParams.GcmBlockAttributeTable

    For Each blockAttribute As VeltaLiaAsdBlockAttributeNode In block.Attributes

      'Check for Supersedes here.
      Dim gcmAttributeSupersedesEntry As Aldenor.Qt.PmToBeMoved.Supersedes.SupersedesTableEntry = _
          pmcParams.SupersedeTables.FindByGcmBlock(gcm.GcmName, block, blockAttribute.AttributeName.Value)

      If Not gcmAttributeSupersedesEntry Is Nothing Then
        ' Only IgnoreAttribute is acted on here; any other supersede action falls through to the
        ' normal table lookup below.
        Select Case gcmAttributeSupersedesEntry.Action("")
          Case PmToBeMoved.Supersedes.SupersedeAction.IgnoreAttribute
            blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ReviewNotGeneratingAttributeByRequest
            blockAttribute.PmGenAttributeReportNote = ("Attribute ignored by request from the Supersede Tables: " & gcmAttributeSupersedesEntry.Note)
            Continue For
        End Select
      End If

      Dim gcmAttributeLoader As PmCompilerAsdBlockAttributeTableEntry = _
          gcmBlockTable.GetEntry(block.BlockType.Value, blockAttribute.AttributeName.Value, blockName)

      ' An attribute missing from the table keeps whatever report code and note it already had.
      If gcmAttributeLoader Is Nothing Then
        'Attribute not found in Block Database
        Continue For
      Else
        ' For every action except "assert and emit", an attribute that already carries a non-None
        ' report code is left untouched. "assert and emit" always re-runs its assertion and can
        ' overwrite an earlier code with ErrorAssertionFailed.
        If gcmAttributeLoader.PmGenAction.ToLower() <> "assert and emit" Then
          If blockAttribute.PmGenAttributeReportCode <> VeltaLiaCompilerReportCodes.AsdAttributeReportCode.None Then
            'Full report set has already been filled in.
            Continue For
          End If
        End If

        ' Actions are compared in lower case, so table text such as "Assert And Emit" matches the
        ' "assert and emit" case.
        Select Case gcmAttributeLoader.PmGenAction.ToLower()
          Case "ignore"
            blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalAttributeIgnored
            blockAttribute.PmGenAttributeReportNote = "Attribute ignored"
          Case "assert"
            If blockAttribute.AttributeValue.Value <> gcmAttributeLoader.PmGenAssertValue Then
              blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorAssertionFailed
              blockAttribute.PmGenAttributeReportNote = ("Assertion Failed:  Expected '" & gcmAttributeLoader.PmGenAssertValue _
                  & "', found '" & blockAttribute.AttributeValue.Value & "'")
              ' A known exception replaces only the note; the code stays ErrorAssertionFailed.
              If gcmAttributeLoader.PmGenIsKnownAttributeException Then
                blockAttribute.PmGenAttributeReportNote = gcmAttributeLoader.PmGenAttributeExceptionMessage
              End If
            Else
              blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalAssertionPassed
              blockAttribute.PmGenAttributeReportNote = "Assertion Passed (equal to '" & gcmAttributeLoader.PmGenAssertValue & "')"
            End If
          Case "emit"
            ' 'emit' is accepted only for attributes of type "P".
            If blockAttribute.AttributeType.Value <> "P" Then
              blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorInvalidPmGenAction
              blockAttribute.PmGenAttributeReportNote = "PmGen action 'emit' only allowed in Parameters"
            Else
              ' The emitted report is written only when no note has been recorded yet, so an
              ' existing note survives.
              If blockAttribute.PmGenAttributeReportNote = String.Empty Then
                blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalParameterEmitedToBlock
                blockAttribute.PmGenAttributeReportNote = "Parameter emitted to generated block"
              End If
            End If
          Case "assert and emit"
            If blockAttribute.AttributeValue.Value <> gcmAttributeLoader.PmGenAssertValue Then
              blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorAssertionFailed
              blockAttribute.PmGenAttributeReportNote = ("Assertion Failed:  Expected '" & gcmAttributeLoader.PmGenAssertValue _
                  & "', found '" & blockAttribute.AttributeValue.Value & "'")
              If gcmAttributeLoader.PmGenIsKnownAttributeException Then
                blockAttribute.PmGenAttributeReportNote = gcmAttributeLoader.PmGenAttributeExceptionMessage
              End If
            Else
              ' Type is checked only after the assertion passes, so a failed assertion on a
              ' non-"P" attribute reports the assertion failure rather than the invalid action.
              If blockAttribute.AttributeType.Value <> "P" Then
                blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorInvalidPmGenAction
                blockAttribute.PmGenAttributeReportNote = "PmGen action 'assert and emit' only allowed in Parameters"
              Else
                ' Keeps any report already present on the attribute; "None" is the only state that
                ' gets the emitted/passed report.
                If blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.None Then
                  blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalParameterEmitedToBlock
                  blockAttribute.PmGenAttributeReportNote = "Parameter emitted to generated block (and assertion passed)"
                End If
              End If
            End If
          Case "fixed"
            ' 'fixed' is valid only for type "I" attributes, and their value must be a literal
            ' rather than a pointer.
            If blockAttribute.AttributeType.Value <> "I" Then
              blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorInvalidPmGenAction
              blockAttribute.PmGenAttributeReportNote = "PmGen action 'fixed' only allowed in Inputs"
            ElseIf blockAttribute.ValueIsPointer Then
              blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorAssertionFailed
              blockAttribute.PmGenAttributeReportNote = ("Expecting fixed value, found Pointer Value '" & blockAttribute.AttributeValue.Value & "'")
            Else
              blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalAssertionPassed
              blockAttribute.PmGenAttributeReportNote = "Assertion Passed (fixed value only)"
            End If
          Case "link"
            ' The link target is the block's swid, with the table's sub-swid appended after a
            ' slash when one is given. For example, block swid "B12" and sub-swid "Out" give
            ' "B12/Out".
            If gcmAttributeLoader.PmGenSubSwid <> String.Empty Then
              blockAttribute.PmGenLinkSwid = block.PmGenSwid & "/" & gcmAttributeLoader.PmGenSubSwid
            Else
              blockAttribute.PmGenLinkSwid = block.PmGenSwid
            End If
            ' Only possible when there is no sub-swid and the block's own swid is empty, since a
            ' non-empty sub-swid always adds "/".
            If blockAttribute.PmGenLinkSwid = String.Empty Then
              blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
              blockAttribute.PmGenAttributeReportNote = "Attribute has action 'link' but link-to swid not specified in Asd Block Database"
              Continue For
            End If
            blockAttribute.PmGenLinkProperty = gcmAttributeLoader.PmGenProperty
            If blockAttribute.PmGenLinkProperty = String.Empty Then
              blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorDataNotFound
              blockAttribute.PmGenAttributeReportNote = "Attribute has action 'link' but link-to property not specified in Asd Block Database"
              Continue For
            End If
            ' Inputs and parameters still get the link swid and property set, but their report
            ' code is left unchanged; only outputs are marked linkable.
            If blockAttribute.AttributeType.Value = "O" Then
              'Error above applies to both Inputs and Params, but here we only report
              'linkability of outputs.
              blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.NormalOutputLinkable
              blockAttribute.PmGenAttributeReportNote = "Output linkable at " & blockAttribute.PmGenLinkSwid & "." & blockAttribute.PmGenLinkProperty
            End If
          Case "not implemented"
            blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ReviewAttributeDefinedAsNotImplemented
            blockAttribute.PmGenAttributeReportNote = "Attribute 'not implemented'"
          ' Leaves the attribute's code and note as they were.
          Case "no action"
          Case Else
            blockAttribute.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorInvalidPmGenAction
            ' Quotes the action exactly as it appears in the table, not the lower-cased form.
            blockAttribute.PmGenAttributeReportNote = "Unrecognized PmGenAction '" & gcmAttributeLoader.PmGenAction _
                & "' for GCM Attribute '" & blockAttribute.AttributeFullName(False) & "' in Asd Block Database"
        End Select
      End If

    Next blockAttribute

  End Sub
  ''' <summary>
  ''' Returns an error string, or empty on success. The ByRef flag becomes True only after the sheet
  ''' is written and post-generation succeeds. Reusing an existing sheet returns empty with the flag
  ''' still False.
  ''' </summary>
  Public Shared Function GenerateGcmAsdDeviceExtInputSheet(ByVal qtGcm As VeltaLiaGcmDeviceNode, ByVal strFileName As String, ByVal boolOverwriteExisting As Boolean _
                                                           , ByRef boolInputSheetGenerated As Boolean, ByVal strGenerateToUncName As String) As String
    Dim boolReuseExistingSheet As Boolean
    Dim strError As String = String.Empty
    boolInputSheetGenerated = False

    ' Only the GCM's child ASD bus is searched for devices; without one, no sheet is created.
    Dim qtAsd As VeltaLiaBusNode = qtGcm.GetChildBuses.FindByBusType(VeltaLiaBusType.Asd, "")
    If qtAsd Is Nothing Then
      strError = "Could not find the ASD bus for Gcm Device '" & qtGcm.DeviceName & "'"
      Return strError
    End If

    ' Twelve columns whose order must match the twelve values built per device in strRowValues.
    Dim cdlSelectedDevice As New ColumnDefinitionList
    cdlSelectedDevice.Add(New ColumnDefinition("GcmName", "C", -1, -1, False, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("DeviceName", "C", -1, -1, False, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("Generate", "C", -1, 35, True, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("GenerateDeviceName", "C", -1, 35, True, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("GenerateToUncName", "C", -1, 35, True, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("GenerateToAsdServiceId", "C", -1, 35, True, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("UncDisplayOrder", "C", -1, 35, True, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("EsDisplayOrder", "C", -1, 35, True, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("(PartNumber)", "C", -1, -1, False, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("(AsdAddress)", "C", -1, -1, False, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("(GcmBlockType)", "C", -1, -1, False, -1))
    cdlSelectedDevice.Add(New ColumnDefinition("(GcmBlockName)", "C", -1, -1, False, -1))

    Dim qtciSelectedDevice As New VeltaLiaCompilerInputSheet
    Dim qtsSelectedDevice As Excel.Worksheet = qtciSelectedDevice.PreGenerateInputSheet(qtGcm, strFileName, cdlSelectedDevice, boolOverwriteExisting, boolReuseExistingSheet, strError)
    If strError <> String.Empty Then
      Return strError
    ElseIf boolReuseExistingSheet Then
      ' When an existing sheet is reused, no device rows are written.
      Return String.Empty
    End If

    Dim qtwksb As Excel.Workbook = Aldenor.Office.SwExcel.Worksheet.GetWorksheetParent(qtsSelectedDevice)
    qtGcm.BlockManager("").EnsureAllIsLoaded()
    ' Incremented before each write, so the first device lands on row 2. After the loop it holds
    ' the last written row, or 1 when no ASD devices were found.
    Dim iRow As Integer = 1

    Dim qtAsdDevice As VeltaLiaAsdDeviceNode
    Dim qtDevice As VeltaLiaDeviceNode

    Dim iBacnetDevicesFound As Integer = 0
    Dim boolAsdDeviceIsGeneratable As Boolean
    Dim strAsdDeviceAggFolder As String
    Dim strRowValues As String()
    For Each qtDevice In qtAsd.GetDescendentDevices(False)
      If Not qtDevice.IsAsdDevice Then
        Continue For
      End If
      qtAsdDevice = qtDevice.CastToAsdDevice()
      ' Counts every ASD device, generatable or not, so display orders can skip numbers. For
      ' example, if devices 1 and 3 are generatable and device 2 is not, their orders are 1 and 3.
      iBacnetDevicesFound += 1
      iRow += 1

      boolAsdDeviceIsGeneratable = VeltaLiaAsdDeviceNode.AsdDeviceIsGeneratableInUnc(qtAsdDevice.AsdDeviceType.Value)
      ' The aggregate folder name is the GCM block type, an underscore and the device name, passed
      ' through CleanNodeName with "X_".
      strAsdDeviceAggFolder = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtAsdDevice.GcmBlockType.Value & "_" & qtAsdDevice.DeviceName, "X_")

      ' Device and block names are written as ="..." formulas so Excel keeps them as text, for
      ' example preserving leading zeros. Non-generatable devices get blank Generate-related
      ' columns but still show their part number, address and block info.
      strRowValues = New String() {qtGcm.GcmName, "=""" & qtAsdDevice.DeviceName & """" _
             , SwString.IIf(boolAsdDeviceIsGeneratable, "X", "") _
             , SwString.IIf(boolAsdDeviceIsGeneratable, strAsdDeviceAggFolder, "") _
             , SwString.IIf(boolAsdDeviceIsGeneratable, strGenerateToUncName, "") _
             , SwString.IIf(boolAsdDeviceIsGeneratable, "0", "") _
             , SwString.IIf(boolAsdDeviceIsGeneratable, iBacnetDevicesFound.ToString(), "") _
             , SwString.IIf(boolAsdDeviceIsGeneratable, iBacnetDevicesFound.ToString(), "") _
             , qtAsdDevice.PartNumber.Value, qtAsdDevice.AsdAddress.Value.ToString(), qtAsdDevice.GcmBlockType.Value, "=""" & qtAsdDevice.GcmBlockName.Value & """"}
      Cell.SetCellRowValues(qtsSelectedDevice, iRow, 1, strRowValues)
    Next qtDevice

    ' The final row index tells post-generation how far the data extends.
    strError = qtciSelectedDevice.PostGenerateInputSheet("Asd Devices", iRow)
    If strError <> String.Empty Then
      Return strError
    End If
    boolInputSheetGenerated = True

    Return strError
  End Function

#If True Then

  ''' <summary>
  ''' Each step runs only if the previous one returned no error. Any failure becomes a single error
  ''' message in the returned collection, so an empty collection means the layout completed.
  ''' </summary>
  Public Shared Function LayoutAsdNiagaraPage(ByVal listPageBlocks As VeltaLiaAsdBlockList, ByVal blockPageRoot As VeltaLiaAsdBlockNode) As SwMessageCollection
    Dim strError As String = String.Empty

    Dim iBlockHeightDivisor As Integer = 0
    Dim msgs As New SwMessageCollection()

    Dim timestamp As DateTime = Now
    Dim pmTableLayout As PmAsdBlockLayoutTable = PmAsdBlockLayoutTable.CreateGcmBlockLayoutTable(listPageBlocks, blockPageRoot, strError)
    If strError <> "" Then
      strError = "Unable to create Layout Table: " & strError
      GoTo Failed
    End If

    strError = CalculateAsdNiagaraObjectHeights(pmTableLayout, blockPageRoot)
    If strError <> String.Empty Then
      GoTo Failed
    End If

    ' Its outcome is not checked here; anything it reports goes into msgs directly.
    RecolumnAsdDevicePageBlocks(pmTableLayout, msgs, iBlockHeightDivisor)

    strError = RelocateAsdPageBlocks(pmTableLayout, blockPageRoot)
    If strError <> String.Empty Then
      GoTo Failed
    End If


' Also reached on success, where strError is empty and nothing is added.
Failed:
    If strError <> "" Then
      msgs.AddMessage(strError, SwMessageType.Error, 0, 0)
    End If
    Return msgs

  End Function
  ''' <summary>
  ''' Works column by column. It first drops entries that have no block, were not generated, have no
  ''' XML element, or must not move. It then sets PmGenNodeHeight on each remaining block and
  ''' returns the first failure as an error string.
  ''' </summary>
  Private Shared Function CalculateAsdNiagaraObjectHeights(ByVal tblLayout As PmAsdBlockLayoutTable, ByVal blockDevice As VeltaLiaAsdBlockNode) As String
    Dim boolNodeHeightWasCalculated As Boolean
    Dim strError As String = String.Empty

    For iColumn As Integer = tblLayout.ColumnMin To tblLayout.ColumnMax
      Dim col As PmAsdBlockLayoutColumn = tblLayout.GetColumn(iColumn)
      Dim iRowSkew As Integer = 0

      ' Entries are gathered first and removed afterwards so the column is not modified while its
      ' entries are being enumerated.
      Dim listCorrections As New PmAsdBlockLayoutEntryList()
      For Each entry As PmAsdBlockLayoutEntry In col.Entries
        If entry.Block Is Nothing OrElse Not entry.Block.PmGenWasGenerated _
            OrElse entry.Block.PmGenXmlElement Is Nothing _
            OrElse entry.Block.PmGenDoNotMoveOnLayout Then
          listCorrections.Add(entry)
        End If
      Next entry
      For Each entry As PmAsdBlockLayoutEntry In listCorrections
        col.Remove(entry)
      Next entry

      For iRow As Integer = col.RowMin To col.RowMax
        Dim entry As PmAsdBlockLayoutEntry = col.Item(iRow)
        ' Rows between RowMin and RowMax can be empty after the removals above.
        If entry Is Nothing Then
          Continue For
        End If
        Dim block As VeltaLiaAsdBlockNode = entry.Block

        If Not block.PmGenWasGenerated OrElse block.PmGenXmlElement Is Nothing OrElse block.PmGenDoNotMoveOnLayout Then
          Continue For
        End If

        ' The page's own device block gets its height from a different source than ordinary
        ' blocks.
        If block Is blockDevice Then
          If block.BlockType.Value = "SIM" Then
            ' SIM height is the span between the ancillary top and bottom cursor offsets. For
            ' example, top -40 and bottom 60 give 40 + 60 = 100.
            block.PmGenNodeHeight = -1 * block.PmGenAncillaryObjects.TopCursorYOffset + block.PmGenAncillaryObjects.BottomCursorYOffset
            boolNodeHeightWasCalculated = True
          Else
            block.PmGenNodeHeight = VeltaLiaNiagaraXmlFile.AsdDevices.AggregateNodeHeight(block.BlockType.Value, boolNodeHeightWasCalculated)
          End If
        Else
          ' Ordinary blocks use the height of their XML node plus the total height of their
          ' ancillary objects.
          block.PmGenNodeHeight = VeltaLiaNiagaraXmlFile.Node.NodeHeight(block.PmGenXmlElement, boolNodeHeightWasCalculated)
          block.PmGenNodeHeight += block.PmGenAncillaryObjects.TotalHeight
        End If

        ' The first block whose height cannot be found stops all remaining columns.
        If Not boolNodeHeightWasCalculated Then
          strError = "Unable to determine height of block '" & block.BlockTypeAndName & "'"
          GoTo Failed
        End If
      Next iRow
    Next iColumn

Failed:
    Return strError
  End Function
#End If
End Class
End Namespace
