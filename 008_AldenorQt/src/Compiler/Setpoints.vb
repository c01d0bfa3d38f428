' Writes Excel "Setpoints" input sheets for a GCM device, one row per block of a given type. APT
' blocks are written as analog setpoints and DPT blocks as digital ones. Each generator defines
' its columns, asks VeltaLiaCompilerInputSheet.PreGenerateInputSheet for a worksheet, and stops
' early on error or if the sheet already exists. Otherwise it loads the GCM block manager, walks
' the matching blocks and fills rows from row 2 down, then hands the last row number to
' PostGenerateInputSheet. The APT generator also adds a "Units Table" sheet, which its VLOOKUP
' formulas read to show a description next to each units index.
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Office.SwExcel
Imports Aldenor.Office.SwExcel.ManualReports
Imports Aldenor.Qt.Types

Namespace Compiler
    Partial Public Class VeltaLiaCompilerAsdGcmToUnc

#Region "Subclass: Setpoints"
        Partial Public Class Setpoints

#Region "Generate 'Setpoints' input sheet for APT blocks"

            ''' <summary>
            ''' Returns an error text, or String.Empty on success or when the sheet already exists.
            ''' boolInputSheetGenerated is True only when new rows were written and
            ''' PostGenerateInputSheet returned String.Empty. The order of the column definitions
            ''' fixes the column order, and it must match the order of the values in strRowValues
            ''' below.
            ''' </summary>
            Public Shared Function GenerateGcmAptSetpointsInputSheet(ByVal pmcParams As VeltaLiaCompilerParameters, _
                                                                     ByVal qtGcm As VeltaLiaGcmDeviceNode, _
                                                                     ByVal strFileName As String, _
                                                                     ByVal boolOverwriteExisting As Boolean, _
                                                                     ByRef boolInputSheetGenerated As Boolean) _
                                                                     As String
                Dim strError As String = String.Empty
                Dim boolInputSheetAlreadyExists As Boolean
                ' Cleared first so every early return reports that nothing was generated.
                boolInputSheetGenerated = False

                ' Define the columns for the Points input sheet
                Dim colsSetpoints As New ColumnDefinitionList
                ' Of the 21 columns, the 21 values written per row map one-to-one in this order.
                ' For example, UnitsIndex is the 15th definition and (UnitsDescription) the 16th.
                colsSetpoints.Add(New ColumnDefinition("SetpointName", "L", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("SetpointType", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("SetpointLabel", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("DataType", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("GenerateSetpoint", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("DisplayOrder", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("GcmName", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("GcmBlockType", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("GcmBlockName", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("CurrentValuePointer", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("CurrentValueAnalog", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("DefaultValuePointer", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("DefaultValueAnalog", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("(GcmUnits)", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("UnitsIndex", "C", -1, 35, True, -1))
                ' The units description column directly follows UnitsIndex. The VLOOKUP formula is
                ' written into it by adding 1 to the UnitsIndex column number.
                colsSetpoints.Add(New ColumnDefinition("(UnitsDescription)", "C", -1, -1, False, ColumnDefinition.HeaderFormat.Include))
                colsSetpoints.Add(New ColumnDefinition("Precision", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("GenerateLog", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("AllowUserSet", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("AllowUserOverride", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("(Exceptions)", "L", -1, -1, False, -1))

                ' Generate Input Sheet (or open if if has already been generated)
                Dim csGen As New VeltaLiaCompilerInputSheet
                Dim xlsNew As Microsoft.Office.Interop.Excel.Workbook
                ' strError and boolInputSheetAlreadyExists are returned ByRef. The error is
                ' checked before the exists flag, so an error takes precedence.
                Dim xlsSheet As Microsoft.Office.Interop.Excel.Worksheet = _
                                            csGen.PreGenerateInputSheet(qtGcm, _
                                                                strFileName, _
                                                                colsSetpoints, _
                                                                boolOverwriteExisting, _
                                                                boolInputSheetAlreadyExists, _
                                                                strError)

                ' Input sheet already exists: return that fact to the caller
                If strError <> String.Empty Then
                    ' Failures from PreGenerateInputSheet are passed through to the caller
                    ' unchanged.
                    Return strError
                End If
                ' An existing sheet is not an error: the empty string is returned with
                ' boolInputSheetGenerated left False.
                If boolInputSheetAlreadyExists Then
                    Return String.Empty
                End If
                ' The workbook is needed so CreateUnitsSheet can add its sheet beside the
                ' setpoints sheet.
                xlsNew = Worksheet.GetWorksheetParent(xlsSheet)

                Dim rowNum As Integer
                Dim intNumberOfPoints As Integer

                ' Make sure that the block manager of the gcm is itself initialized
                qtGcm.BlockManager("").EnsureAllIsLoaded()

                ' Create the units sheet
                Dim intNumberOfUnits As Integer = CreateUnitsSheet(pmcParams.UnitsTable, _
                                                                    xlsNew, _
                                                                    xlsSheet)
                ' Looked up by heading so the formula column follows the definition list even if
                ' columns are reordered.
                Dim intUnitsIndexColumn As Integer = colsSetpoints.FindByHeading("UnitsIndex").ColumnNumber

                ' Point each point in turn and add it to the input sheet:
                rowNum = 1 : intNumberOfPoints = 0
                ' Row 1 is the header, so rowNum is incremented before writing and the first block
                ' lands on row 2. intNumberOfPoints counts the blocks, so it is one less than
                ' rowNum.
                For Each qtAsd As VeltaLiaAsdBlockNode In qtGcm.BlockManager("").BlockList.FindByBlockType("APT")
                    intNumberOfPoints += 1
                    rowNum += 1

                    ' Initialize data for the block
                    Dim strCurrentValuePointer As String = String.Empty
                    Dim strCurrentValueAnalog As String = String.Empty
                    Dim strDefaultValuePointer As String = String.Empty
                    Dim strDefaultValueAnalog As String = String.Empty

                    ' Get the current value
                    Dim strAttributeValue As String = qtAsd.Attributes.GetAttributeValue("AINP", "")
                    ' A pointer value goes to the pointer column and leaves the analog column
                    ' empty. Only a literal value is parsed as a number.
                    If VeltaLiaAsdBlockAttributeNode.ValueIsPointer(strAttributeValue, VeltaLiaAsdBlockFormat.Gcm) Then
                        strCurrentValuePointer = strAttributeValue
                    Else
                        ' "EMPTY" and "NOT ACTIVE" mean there is no literal value to take.
                        If strAttributeValue = "EMPTY" _
                                    OrElse strAttributeValue = "NOT ACTIVE" Then
                            strCurrentValueAnalog = String.Empty
                        Else
                            ' Keeps only the text before the first space, which drops any trailing
                            ' units. For example, "72.5 DEGF" gives "72.5".
                            strCurrentValueAnalog = SwString.StrLeftBeforeString(strAttributeValue, " ", strAttributeValue)
                        End If
                    End If
                    ' When the current value is a pointer or missing, the analog column still gets
                    ' a number: -999999999 in the current culture's format. The default value
                    ' below gets no such fill and can stay blank.
                    If strCurrentValueAnalog = String.Empty Then strCurrentValueAnalog = (-999999999.0).ToString()

                    ' Get the default value
                    Dim strAttributeDftValue As String = qtAsd.Attributes.GetAttributeValue("DFTAV", "")
                    ' Same pointer/literal split as the current value, applied to the DFTAV
                    ' attribute.
                    If VeltaLiaAsdBlockAttributeNode.ValueIsPointer(strAttributeDftValue, VeltaLiaAsdBlockFormat.Gcm) Then
                        strDefaultValuePointer = strAttributeDftValue
                    Else
                        If strAttributeDftValue = "EMPTY" _
                                    OrElse strAttributeDftValue = "NOT ACTIVE" Then
                            strDefaultValueAnalog = String.Empty
                        Else
                            ' For example, "55 DEGF" gives "55".
                            strDefaultValueAnalog = SwString.StrLeftBeforeString(strAttributeDftValue, " ", strAttributeDftValue)
                        End If
                    End If

                    ' Look up the units string for the point
                    Dim strFormat As String = String.Empty
                    ' FindByGcmUnits fills intFormat and strFormat. These are written to the
                    ' Precision and (Exceptions) columns.
                    Dim intFormat As Integer = 0

                    ' Get GCM units
                    Dim strUnitsGcm As String = qtAsd.GetUnitsValue()

                    ' Try and figure out the niagara name for these units
                    Dim unitsNia As VeltaLiaEngineeringUnitsTableEntry = pmcParams.UnitsTable.FindByGcmUnits(strUnitsGcm, intFormat, strFormat)

                    ' Generate a 'VLOOKUP' formula to derive the unit number
                    Dim strUnitsIndexFormula As String = "=VLOOKUP(" _
                                                            & Cell.GetR1C1(rowNum, intUnitsIndexColumn) _
                                                            & ",'Units Table'!A:B,2,FALSE)"

                    ' True when the block has a graph page root block. This puts "X" in the
                    ' GenerateSetpoint column and fills DisplayOrder with the running point count.
                    ' Otherwise both cells stay blank.
                    Dim boolCreateLog As Boolean = (Not qtAsd.GraphPageRootBlock Is Nothing)

                    ' Insert a row for the current setpoint
                    Dim strRowValues As String() = ({VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtGcm.GcmName & "_" & qtAsd.BlockType.Value & "_" & qtAsd.BlockName.Value, "X_"), _
                                                    "GcmSetpoint", _
                                                    "", _
                                                    "Analog", _
                                                    SwString.IIf(boolCreateLog, "X", ""), _
                                                    SwString.IIf(boolCreateLog, intNumberOfPoints.ToString, ""), _
                                                    qtGcm.GcmName, _
                                                    qtAsd.BlockType.Value, _
                                                    qtAsd.BlockName.Value, _
                                                    strCurrentValuePointer, _
                                                    strCurrentValueAnalog, _
                                                    strDefaultValuePointer, _
                                                    strDefaultValueAnalog, _
                                                    strUnitsGcm, _
                                                    unitsNia.UnitsIndex.ToString, _
                                                    "", _
                                                    intFormat.ToString, _
                                                    "Default", "Default", "Default", _
                                                    strFormat})
                    ' Writes all 21 values starting in column 1, leaving the (UnitsDescription)
                    ' cell empty. Then the VLOOKUP formula is placed in that cell. It reads this
                    ' row's UnitsIndex cell, matches it against column A of 'Units Table' and
                    ' returns column B. For example, if UnitsIndex is column 15, the first point's
                    ' formula goes in row 2, column 16.
                    Cell.SetCellRowValues(xlsSheet, rowNum, 1, strRowValues)

                    ' Set the UNITS LOOKUP formula after everything else has been set, so that we dont confuse Excel
                    ' (Trying to insert a formula before the point type has been set doesnt work, since Excel no longer sees it as a formula,
                    '   and leaves it as plain text)
                    Cell.SetCellFormula(xlsSheet, rowNum, intUnitsIndexColumn + 1, strUnitsIndexFormula)

                Next

                ' Done writing points to input sheet.  Rename worksheet and save
                xlsSheet.Select()

                Dim strFileLinked As String
                ' rowNum is the last row written, or 1 (header only) when the GCM has no APT
                ' blocks.
                strFileLinked = csGen.PostGenerateInputSheet("Setpoints", _
                                                             rowNum)
                ' A non-empty result from PostGenerateInputSheet is returned as the error text,
                ' and boolInputSheetGenerated stays False.
                If strFileLinked <> String.Empty Then Return strFileLinked

                ' Remember that we generated the input sheet
                boolInputSheetGenerated = True

                Return String.Empty

            End Function

            ''' <summary>
            ''' Adds a worksheet after xlInsertAfter with one row per units table entry, starting at
            ''' row 1 with no header. Column A holds UnitsIndex and column B the display string.
            ''' This A:B layout and the sheet name "Units Table" are what the VLOOKUP formulas in
            ''' the setpoints sheet depend on. Returns the number of rows written, which is 0 for an
            ''' empty table.
            ''' </summary>
            Private Shared Function CreateUnitsSheet(ByVal tblUnits As VeltaLiaEngineeringUnitsTable, _
                                                     ByVal xlBook As Microsoft.Office.Interop.Excel.Workbook, _
                                                     ByVal xlInsertAfter As Microsoft.Office.Interop.Excel.Worksheet) _
                                                     As Integer

                Dim xlUnits As Microsoft.Office.Interop.Excel.Worksheet _
                = CType(xlBook.Worksheets.Add(, xlInsertAfter), Microsoft.Office.Interop.Excel.Worksheet)

                Dim intRowNum As Integer = 0
                For Each untEntry As VeltaLiaEngineeringUnitsTableEntry In tblUnits.Entries
                    intRowNum += 1
                    ' The index is written to column A because VLOOKUP with FALSE needs an exact
                    ' match on the first column of A:B.
                    Cell.SetCellValue(xlUnits, intRowNum, 1, untEntry.UnitsIndex, False)
                    Cell.SetCellValue(xlUnits, intRowNum, 2, untEntry.DisplayString())
                Next

                ' Format worksheet
                Range.CenterColumn(xlUnits, 1)
                Range.AutoFitColumn(xlUnits, 2, -1)

                ' Page setup
                Worksheet.SetWorksheetName(xlUnits, "Units Table")

                ' Equals tblUnits.Entries count, because each entry takes exactly one row.
                Return intRowNum

            End Function
#End Region

#Region "Generate 'Setpoints' input sheet for DPT blocks"

            ''' <summary>
            ''' Same flow and return rules as the APT generator, but for DPT blocks written as
            ''' digital setpoints. There is no units sheet or formula here. Instead, ON/OFF texts
            ''' are parsed from the block's units string, and any problems are gathered into the
            ''' (Exceptions) column as text instead of stopping generation. The 19 column
            ''' definitions map one-to-one to the 19 row values below.
            ''' </summary>
            Public Shared Function GenerateGcmDptSetpointsInputSheet(ByVal pmcParams As VeltaLiaCompilerParameters, _
                                                                     ByVal qtGcm As VeltaLiaGcmDeviceNode, _
                                                                     ByVal strFileName As String, _
                                                                     ByVal boolOverwriteExisting As Boolean, _
                                                                     ByRef boolInputSheetGenerated As Boolean) _
                                                                     As String
                Dim strError As String = String.Empty
                Dim boolInputSheetAlreadyExists As Boolean
                ' Cleared first so every early return reports that nothing was generated.
                boolInputSheetGenerated = False

                ' Define the columns for the Points input sheet
                Dim colsSetpoints As New ColumnDefinitionList
                colsSetpoints.Add(New ColumnDefinition("SetpointName", "L", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("SetpointType", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("SetpointLabel", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("DataType", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("GenerateSetpoint", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("DisplayOrder", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("GcmName", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("GcmBlockType", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("GcmBlockName", "C", -1, -1, False, -1))
                colsSetpoints.Add(New ColumnDefinition("CurrentValuePointer", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("CurrentValueDigital", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("DefaultValuePointer", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("DefaultValueDigital", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("ActiveText", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("InactiveText", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("GenerateLog", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("AllowUserSet", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("AllowUserOverride", "C", -1, 35, True, -1))
                colsSetpoints.Add(New ColumnDefinition("(Exceptions)", "L", -1, -1, False, -1))

                ' Generate Input Sheet (or open if if has already been generated)
                Dim csGen As New VeltaLiaCompilerInputSheet
                Dim xlsNew As Microsoft.Office.Interop.Excel.Workbook
                Dim xlsSheet As Microsoft.Office.Interop.Excel.Worksheet = _
                                            csGen.PreGenerateInputSheet(qtGcm, _
                                                                strFileName, _
                                                                colsSetpoints, _
                                                                boolOverwriteExisting, _
                                                                boolInputSheetAlreadyExists, _
                                                                strError)

                ' Input sheet already exists: return that fact to the caller
                If strError <> String.Empty Then
                    Return strError
                End If
                If boolInputSheetAlreadyExists Then
                    Return String.Empty
                End If
                xlsNew = Worksheet.GetWorksheetParent(xlsSheet)


                ' Make sure that the block manager of the gcm is itself initialized
                qtGcm.BlockManager("").EnsureAllIsLoaded()

                ' Point each point in turn and add it to the input sheet:
                Dim rowNum As Integer = 1
                Dim intNumberOfPoints As Integer = 0
                ' Row 1 is the header, so the first DPT block goes to row 2. Unlike the APT sheet,
                ' DisplayOrder is always filled with the running count.
                For Each qtAsd As VeltaLiaAsdBlockNode In qtGcm.BlockManager("").BlockList.FindByBlockType("DPT")
                    intNumberOfPoints += 1
                    rowNum += 1

                    ' Initialize data for the block
                    Dim strCurrentValuePointer As String = String.Empty
                    Dim strCurrentValueDigital As String = String.Empty
                    Dim strDefaultValuePointer As String = String.Empty
                    Dim strDefaultValueDigital As String = String.Empty
                    Dim strActiveText As String = String.Empty
                    Dim strInactiveText As String = String.Empty
                    Dim strErrors As String = String.Empty

                    ' Get the current value of the block
                    Dim strAttributeValue As String = qtAsd.Attributes.GetAttributeValue("DINP", "")
                    ' "EMPTY" and "NOT ACTIVE" are turned into the empty string before the pointer
                    ' test, so they end up as a blank digital value.
                    If strAttributeValue = "EMPTY" _
                                OrElse strAttributeValue = "NOT ACTIVE" Then
                        strAttributeValue = String.Empty
                    End If
                    If VeltaLiaAsdBlockAttributeNode.ValueIsPointer(strAttributeValue, VeltaLiaAsdBlockFormat.Gcm) Then
                        strCurrentValuePointer = strAttributeValue
                    Else
                        ' Only "ON", "OFF" or blank are accepted as a literal current value. Any
                        ' other text adds an exception message and leaves the digital column
                        ' blank.
                        If strAttributeValue <> "ON" _
                                    AndAlso strAttributeValue <> "OFF" _
                                    AndAlso strAttributeValue <> String.Empty Then
                            strErrors = strErrors & "Current Value is neither ON nor OFF; "
                        Else
                            strCurrentValueDigital = strAttributeValue
                        End If
                    End If

                    ' Get the default value of the block
                    Dim strAttributeDftValue As String = qtAsd.Attributes.GetAttributeValue("DFTDV", "")
                    If strAttributeDftValue = "EMPTY" _
                                OrElse strAttributeDftValue = "NOT ACTIVE" Then
                        strAttributeDftValue = String.Empty
                    End If
                    If VeltaLiaAsdBlockAttributeNode.ValueIsPointer(strAttributeDftValue, VeltaLiaAsdBlockFormat.Gcm) Then
                        strDefaultValuePointer = strAttributeDftValue
                    Else
                        ' A bad default is still written to the digital column, unlike a bad
                        ' current value, and the exception message is recorded as well.
                        If strAttributeDftValue <> "ON" _
                                    AndAlso strAttributeDftValue <> "OFF" _
                                    AndAlso strAttributeDftValue <> String.Empty Then
                            strDefaultValueDigital = strAttributeDftValue
                            strErrors = strErrors & "Default is neither ON nor OFF; "
                        Else
                            strDefaultValueDigital = strAttributeDftValue
                        End If
                    End If

                    ' Get the active and inactive texts for this point
                    ' Start by trying to separate this string
                    Dim strGcmUnits As String = qtAsd.GetUnitsValue()
                    Dim reg As System.Text.RegularExpressions.Regex
                    Dim regUnits As System.Text.RegularExpressions.Match
                    ' Expects exactly "on:<text> off:<text>" with no spaces inside either text.
                    ' For example, "on:Open off:Closed" gives "Open" and "Closed", and "on: off:"
                    ' matches with both texts empty. "on:Run Fast off:Stop" does not match.
                    reg = New System.Text.RegularExpressions.Regex("^on:(?<OnText>\S*) off:(?<OffText>\S*)$")
                    regUnits = reg.Match(strGcmUnits)
                    ' When the units string does not match, both texts stay blank and the row is
                    ' still written with the message in (Exceptions).
                    If Not regUnits.Success Then
                        strErrors = strErrors & "Format for DPT Units is bad; "
                    Else
                        strActiveText = regUnits.Groups("OnText").Value
                        strInactiveText = regUnits.Groups("OffText").Value
                    End If

                    ' Insert a row for the current setpoint
                    Dim strRowValues As String() = _
                                    ({VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtGcm.GcmName & "_" & qtAsd.BlockType.Value & "_" & qtAsd.BlockName.Value, "X_"), _
                                    "GcmSetpoint", _
                                    "", _
                                    "Digital", _
                                    SwString.IIf(Not qtAsd.GraphPageRootBlock Is Nothing, "X", ""), _
                                    intNumberOfPoints.ToString, _
                                    qtGcm.GcmName, _
                                    qtAsd.BlockType.Value, _
                                    qtAsd.BlockName.Value, _
                                    strCurrentValuePointer, _
                                    strCurrentValueDigital, _
                                    strDefaultValuePointer, _
                                    strDefaultValueDigital, _
                                    strActiveText, _
                                    strInactiveText, _
                                    "Default", "Default", "Default", _
                                    strErrors})
                    ' The row is written even when strErrors is not empty, so every DPT block
                    ' appears on the sheet and its problems show in the last column.
                    Cell.SetCellRowValues(xlsSheet, rowNum, 1, strRowValues)

                Next

                ' Done writing points to input sheet.  Rename worksheet and save
                Dim strFileLinked As String
                ' rowNum is the last row written, or 1 (header only) when the GCM has no DPT
                ' blocks.
                strFileLinked = csGen.PostGenerateInputSheet("Setpoints", _
                                                             rowNum)
                If strFileLinked <> String.Empty Then Return strFileLinked

                ' Remember that we generated the input sheet
                boolInputSheetGenerated = True

                ' Reached only after the rows are written and PostGenerateInputSheet returned
                ' String.Empty, which is why boolInputSheetGenerated was set just above.
                Return String.Empty

            End Function

#End Region

        End Class
#End Region

    End Class
End Namespace
