' Builds an Excel input sheet that lists output-override setpoints for a signal system. It walks
' every point block on every child screen and keeps only points that pass all of these checks:
' they resolve to point info, their block attribute has type "O", they are flagged in the
' monitor-points lookup table, and they map to a GCM device and block attribute. Each surviving
' GCM/block/attribute combination gets one row. The sheet is opened with PreGenerateInputSheet,
' gets a units sheet from CreateUnitsSheet, and is finished with PostGenerateInputSheet. Rejected
' points add warnings to mlWarnings, and the returned string carries any fatal error.
Imports Aldenor.Data
Imports Aldenor.Office.SwExcel.ManualReports
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Signal
Imports Aldenor.Qt.Node.Screens
Imports Aldenor.Qt.Types
Imports Aldenor.Types
Imports Excel = Microsoft.Office.Interop.Excel
Imports Aldenor.Office.SwExcel

Namespace Compiler
    Partial Public Class VeltaLiaCompilerAsdGcmToUnc
        Partial Public Class Setpoints
            ''' <summary>
            ''' Returns an error message, or String.Empty on success or when PreGenerateInputSheet
            ''' asks to skip. boolInputSheetGenerated becomes True only when the last line is
            ''' reached.
            ''' </summary>
            Public Shared Function GenerateSignalGcmOutputOverrideSetpointsInputSheet(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtSignal As VeltaLiaSignalSystemNode, ByVal strFileName As String, ByVal boolOverwriteExisting As Boolean, ByRef boolInputSheetGenerated As Boolean, ByRef mlWarnings As SwMessageCollection) As String
                Dim boolSkip As Boolean
                Dim strResult As String = String.Empty

                ' Creates the warning collection if the caller passed Nothing, then clears it, so
                ' the caller sees only the warnings from this run.
                If (mlWarnings Is Nothing) Then
                    mlWarnings = New SwMessageCollection
                End If

                mlWarnings.Clear()
                ' Reset first so that every early Return leaves the flag False.
                boolInputSheetGenerated = False

                'Add Column Headings
                Dim cols As New ColumnDefinitionList
                ' There are 28 columns, and their order must match the 28-element data array built
                ' per row below; adding or moving a heading means changing that array at the same
                ' position.
                cols.Add(New ColumnDefinition("SetpointName", "L", -1, 35, True))
                cols.Add(New ColumnDefinition("SetpointType"))
                cols.Add(New ColumnDefinition("SetpointLabel", , , 35, True))
                cols.Add(New ColumnDefinition("DataType"))
                cols.Add(New ColumnDefinition("GenerateSetpoint", , , 35, True))
                cols.Add(New ColumnDefinition("DisplayOrder", , , 35, True))

                cols.Add(New ColumnDefinition("GcmName"))
                cols.Add(New ColumnDefinition("GcmBlockType"))
                cols.Add(New ColumnDefinition("GcmBlockName"))
                cols.Add(New ColumnDefinition("GcmAttributeName"))
                cols.Add(New ColumnDefinition("CurrentValuePointer", , , 35, True))
                cols.Add(New ColumnDefinition("CurrentValueAnalog", , , 35, True))
                cols.Add(New ColumnDefinition("CurrentValueDigital", , , 35, True))
                cols.Add(New ColumnDefinition("DefaultValuePointer", , , 35, True))
                cols.Add(New ColumnDefinition("DefaultValueAnalog", , , 35, True))
                cols.Add(New ColumnDefinition("DefaultValueDigital", , , 35, True))
                cols.Add(New ColumnDefinition("(SignalUnits)"))
                cols.Add(New ColumnDefinition("UnitsIndex", , , 35, True))
                ' Left blank in each row's data; a VLOOKUP formula is written into this cell
                ' afterwards, one column to the right of UnitsIndex.
                cols.Add(New ColumnDefinition("(UnitsDescription)", , , , , 5))
                cols.Add(New ColumnDefinition("Precision", , , 35, True))
                cols.Add(New ColumnDefinition("ActiveText", , , 35, True))
                cols.Add(New ColumnDefinition("InactiveText", , , 35, True))
                cols.Add(New ColumnDefinition("MinOverrideValue", , , 35, True))
                cols.Add(New ColumnDefinition("MaxOverrideValue", , , 35, True))
                cols.Add(New ColumnDefinition("GenerateLog", , , 35, True))
                cols.Add(New ColumnDefinition("AllowUserSet", , , 35, True))
                cols.Add(New ColumnDefinition("AllowUserOverride", , , 35, True))


                ' Exceptions
                cols.Add(New ColumnDefinition("(Exceptions)", "L"))

                Dim y As New VeltaLiaCompilerInputSheet
                Dim wksInp As Excel.Worksheet
                ' A non-empty strResult aborts with that message. boolSkip returns an empty string
                ' while leaving boolInputSheetGenerated False.
                wksInp = y.PreGenerateInputSheet(qtSignal, strFileName, cols, boolOverwriteExisting, boolSkip, strResult)
                If strResult <> String.Empty Then
                    Return strResult
                ElseIf boolSkip Then
                    Return String.Empty
                End If

                Dim wb As Excel.Workbook
                Dim intSheetRow As Integer

                wb = Worksheet.GetWorksheetParent(wksInp)

                ' Builds the units sheet from pmcParams.UnitsTable in the same workbook as the
                ' input sheet; the per-row VLOOKUP formulas read 'Units Table'!A:B.
                intSheetRow = CreateUnitsSheet(pmcParams.UnitsTable, wb, wksInp)

                ' Used both as the cell the VLOOKUP reads and, plus one, as the column that
                ' receives the formula.
                Dim ctUnitsIndex As Integer = cols.FindByHeading("UnitsIndex").ColumnNumber

                Dim mgr As VeltaLiaSignalSystemManager = qtSignal.SignalSystemManager
                Dim tblGenMonitor As SwLookupTable = qtSignal.SignalSystemManager.PmGenMonitorPointsLookupTable

                ' intRow is incremented before each write, so data starts on row 2. gcmCount
                ' numbers the written rows for DisplayOrder. tools holds the de-duplication keys.
                Dim intRow As Integer = 1
                Dim gcmCount As Integer = 0
                Dim tools As New List(Of String)
                Dim strToolName As String

                Dim s As VeltaLiaScreenNode
                For Each s In qtSignal.GetScreenContainer.GetChildScreens()
                    ' The screen is given its signal system before its SSF file is loaded.
                    s.SignalSystemNode = qtSignal

                    ' A load failure on any screen aborts the whole sheet and returns that error;
                    ' rows already written are not finished by PostGenerateInputSheet.
                    strResult = s.LoadSignalSsfFile(qtSignal.SourceScreenWidth.Value, 800)

                    If strResult <> String.Empty Then
                        Return strResult
                    End If

                    Dim blk As VeltaLiaSignalSsfBlock
                    For Each blk In s.SignalSsfFile.Blocks
                        ' Only point blocks can become setpoints; other blocks are ignored without
                        ' a warning.
                        If Not blk.BlockIsPoint Then
                            Continue For
                        End If

                        Dim pt As Aldenor.Qt.Node.Devices.Signal.VeltaLiaSignalProjectTree.PointInfo
                        ' An unresolved descriptor skips the block silently; the message left in
                        ' strResult is not checked here.
                        pt = mgr.ProjectTree.FindPointInfoByDescriptor(blk.PointDescriptor, strResult)
                        If pt Is Nothing Then
                            Continue For
                        End If

                        Dim entAttr As PmCompilerAsdBlockAttributeTableEntry = Nothing
                        ' The attribute entry is keyed by block type and attribute name; a missing
                        ' entry, or one whose AttributeType is not "O", is skipped without a
                        ' warning.
                        entAttr = pmcParams.GcmBlockAttributeTable.GetEntry(pt.BlockType, pt.BlockAttribute, strResult)
                        If entAttr Is Nothing Then
                            Continue For
                        End If
                        If Not entAttr.AttributeType = "O" Then
                            Continue For
                        End If

                        Dim rowMon As DataRow
                        ' The point must have a row in the generated monitor-points table, and
                        ' that row's GenerateOutputOverrideSetpoint value must parse as True.
                        rowMon = tblGenMonitor.FindRow("PointDescriptor", blk.PointDescriptor, String.Empty)
                        If rowMon Is Nothing Then
                            Continue For
                        End If

                        Dim boolIsOverride As Boolean = SwBoolean.Parse(SwDataRow.GetStringValue(rowMon, "GenerateOutputOverrideSetpoint", "", ""))
                        If Not boolIsOverride Then
                            Continue For
                        End If

                        Dim gcm As VeltaLiaGcmDeviceNode
                        gcm = Signal.FindGcmByPoint(pmcParams, pt, strResult)
                        If gcm Is Nothing Then
                            mlWarnings.AddMessage("Cannot find GCM for point '" & pt.PointPhysicalFullName & "' for point descriptor '" & pt.PointDescriptor & "'.  The Input Attribute Override Setpoint will not be generated.", SwMessageType.Warning, 0, 0)
                            Continue For
                        End If

                        strToolName = gcm.DeviceName
                        ' Example key: GCM "G1", block type "AO", block name "5", attribute "VAL"
                        ' give "G1:AO:5:VAL". A point on another screen that yields the same key
                        ' is skipped, so each attribute appears once.
                        Dim strTool As String = strToolName & ":" & pt.BlockType & ":" & pt.BlockName & ":" & pt.BlockAttribute
                        ' The key is recorded only after the exception and attribute checks pass.
                        ' A rejected point that appears again is checked again and can repeat its
                        ' warning.
                        If tools.Contains(strTool) Then
                            Continue For
                        End If

                        If entAttr.PmGenIsKnownAttributeException Then
                            mlWarnings.AddMessage("Cannot link to Output Attribute '" & entAttr.BlockType & ":" & entAttr.AttributeName & "' for point descriptor '" & pt.PointDescriptor & "': " & entAttr.PmGenAttributeExceptionMessage, SwMessageType.Warning, 0, 0)

                            Continue For
                        End If

                        Dim attrGcm As VeltaLiaAsdBlockAttributeNode
                        ' Looks up the attribute node on the GCM's block manager; when it is
                        ' missing, the point is warned about and skipped.
                        attrGcm = gcm.BlockManager("").GetAsdBlockAttribute(pt.BlockType, pt.BlockName, pt.BlockAttribute, strResult)
                        If attrGcm Is Nothing Then
                            mlWarnings.AddMessage("Cannot find GCM Block Attribute for point '" & pt.PointPhysicalFullName & "'.  The Output Attribute Override Setpoint will not be generated.", SwMessageType.Warning, 0, 0)
                            Continue For
                        End If

                        tools.Add(strTool)

                        'Process the point here
                        Dim boolActive As Boolean = True

                        Dim strDataType As String = String.Empty

                        ' Only Analog and Digital produce rows. Continue For inside Select Case
                        ' moves to the next block in the inner loop.
                        Select Case entAttr.EngineeringPointDataType()
                            Case VeltaLiaEngineeringPointDataType.Analog
                                strDataType = "Analog"

                            Case VeltaLiaEngineeringPointDataType.Digital
                                strDataType = "Digital"

                            Case VeltaLiaEngineeringPointDataType.Time
                                mlWarnings.AddMessage("Cannot link to Output Attribute '" & entAttr.BlockType & ":" & entAttr.AttributeName & "' for point descriptor '" & pt.PointDescriptor & "'.  The TIME data type is not supported for setpoints in Niagara.", SwMessageType.Warning, 0, 0)
                                Continue For

                            Case Else
                                mlWarnings.AddMessage("Unable to determine Data Type for Output Attribute '" & entAttr.BlockType & ":" & entAttr.AttributeName & "' for point descriptor '" & pt.PointDescriptor & "'.  The Output Attribute Override Setpoint will not be generated.  Please contact Aldenor for more detail on resolving this issue.", SwMessageType.Warning, 0, 0)
                                Continue For
                        End Select

                        ' Both counters advance only after every filter has passed. Rows therefore
                        ' stay contiguous, and DisplayOrder values 1, 2, 3 land on rows 2, 3, 4.
                        intRow += 1
                        gcmCount += 1

                        Dim strCtrlPntSigRange As String = String.Empty
                        Dim strCtrlPntEngUnits As String = String.Empty
                        Dim strCtrlPntRawCounts As String = String.Empty

                        Dim strGcmInputPntSigRange As String = String.Empty
                        Dim strGcmInputPntEngUnits As String = String.Empty
                        Dim strGcmInputPntRawCounts As String = String.Empty

                        Dim lupEng As VeltaLiaEngineeringUnitsTableEntry = Nothing
                        Dim strUnitsIndex As String = String.Empty
                        Dim intPrecision As Integer = 0

                        Dim strError As String = String.Empty
                        Dim strFormula As String = String.Empty

                        Dim strInputDigitalActiveText As String
                        Dim strInputDigitalInactiveText As String

                        strInputDigitalActiveText = String.Empty
                        strInputDigitalInactiveText = String.Empty

                        If strDataType = "Analog" Then
                            boolSkip = False
                            ' boolSkip is reused here as the out flag of FindBySignalUnits; the
                            ' strError line below reads it as the unknown-units flag. An unmatched
                            ' unit falls back to the UNITS_NO_UNITS entry, so UnitsIndex is still
                            ' filled when that entry exists.
                            lupEng = VeltaLiaEngineeringUnitsTable.GlobalTable.FindBySignalUnits(pt.PointEnglishUnits, boolSkip)
                            If lupEng Is Nothing Then
                                lupEng = VeltaLiaEngineeringUnitsTable.GlobalTable.FindByIndex(VeltaLiaEngineeringUnitsTableEntry.UNITS_NO_UNITS)
                            End If

                            If Not lupEng Is Nothing Then
                                strUnitsIndex = lupEng.UnitsIndex.ToString
                            End If

                            intPrecision = pt.PointPrecision

                            strError = SwString.IIf(boolSkip, "Unknown English Units '" & pt.PointEnglishUnits & "'", String.Empty)

                            ' Example: on row 5 this builds a VLOOKUP of the UnitsIndex cell of
                            ' row 5 against column 2 of 'Units Table'. Digital rows keep
                            ' strFormula empty, so an empty value is written to that cell.
                            strFormula = "=VLOOKUP(" & Cell.GetR1C1(intRow, ctUnitsIndex) & ",'Units Table'!A:B,2,FALSE)"

                        Else
                            ' Digital rows take the point's on/off texts. Precision stays 0 and
                            ' the units fields stay empty.
                            strInputDigitalActiveText = pt.PointDigitalOn
                            strInputDigitalInactiveText = pt.PointDigitalOff
                        End If

                        Dim strInputAnalogMin As String = String.Empty
                        Dim strInputAnalogMax As String = String.Empty

                        If strDataType = "Analog" Then
                            Dim minVal As Double
                            Dim maxVal As Double
                            ' The override limits come from the attribute table entry, not from
                            ' the point, and are written as text.
                            minVal = entAttr.Min
                            strInputAnalogMin = minVal.ToString
                            maxVal = entAttr.Max
                            strInputAnalogMax = maxVal.ToString
                        End If

                        ' A known attribute exception marks the row inactive, which blanks
                        ' GenerateSetpoint and DisplayOrder, and replaces any units error text.
                        If entAttr.PmGenIsKnownAttributeException Then
                            boolActive = False

                            strError = entAttr.PmGenAttributeExceptionMessage

                        End If

                        ' The name joins device, block type, block name and attribute with
                        ' underscores and passes the result through CleanNodeName with "X_".
                        ' BlockName is written as an ="..." formula so Excel keeps it as text. The
                        ' Current/Default value columns receive the six str*Pnt* variables, which
                        ' stay empty.
                        Dim data() As String = _
                                   { _
                                   VeltaLiaNiagaraXmlFile.Node.CleanNodeName(gcm.DeviceName & "_" & _
                                    pt.BlockType & "_" & pt.BlockName & "_" & pt.BlockAttribute, "X_"), _
                                   "GcmOutputOverride", _
                                   "", _
                                   strDataType, _
                                   SwString.IIf(boolActive, "X", ""), _
                                   SwString.IIf(boolActive, gcmCount.ToString, ""), _
                                   gcm.DeviceName, _
                                   pt.BlockType, _
                                   "=""" & pt.BlockName & """", _
                                   pt.BlockAttribute, _
                                   strCtrlPntSigRange, _
                                   strCtrlPntEngUnits, _
                                   strCtrlPntRawCounts, _
                                   strGcmInputPntSigRange, _
                                   strGcmInputPntEngUnits, _
                                   strGcmInputPntRawCounts, _
                                   pt.PointEnglishUnits, _
                                   strUnitsIndex, _
                                   "", _
                                   intPrecision.ToString, _
                                   strInputDigitalActiveText, _
                                   strInputDigitalInactiveText, _
                                   strInputAnalogMin, _
                                   strInputAnalogMax, _
                                   "", _
                                   "", _
                                   "Default", _
                                   strError _
                                  }
                        ' Writes the array across the row starting at column 1, so array position
                        ' n lands in column n.
                        Cell.SetCellRowValues(wksInp, intRow, 1, data)
                        ' Targets the (UnitsDescription) column just right of UnitsIndex.
                        Cell.SetCellFormula(wksInp, intRow, ctUnitsIndex + 1, strFormula)
                    Next

                Next

                CType(wksInp, Excel._Worksheet).Select()

                ' Receives the last row written; it stays 1 when no point qualified.
                strResult = y.PostGenerateInputSheet("Setpoints", intRow)
                If strResult <> String.Empty Then
                    Return strResult

                End If

                ' Reached only when every step before it returned no error.
                boolInputSheetGenerated = True
                Return String.Empty

            End Function

        End Class
    End Class
End Namespace
