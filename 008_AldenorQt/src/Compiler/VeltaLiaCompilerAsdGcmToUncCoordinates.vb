' Builds a "Setpoints" Excel input sheet for a signal system node, with one row for each GCM block
' attribute that its screens reference as a parameter. It first defines the columns, then lets
' VeltaLiaCompilerInputSheet create or reopen the worksheet, and adds a units lookup sheet to the
' same workbook. It walks every child screen's SSF point blocks and resolves each through the
' project tree, the block attribute table and the owning GCM. It writes a row only for Analog or
' Digital parameters not already emitted, and finishes with PostGenerateInputSheet. Hard failures
' return as an error string, while skipped points are reported through mlWarnings.
Imports Aldenor.Office.SwExcel.Cell
Imports Aldenor.Office.SwVisio.XMasterEntry
Imports Aldenor.Office.SwExcel
Imports Aldenor.Office.SwExcel.ManualReports

Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Types

Imports Aldenor.Types

Namespace Compiler

Partial Public Class VeltaLiaCompilerAsdGcmToUnc

    Partial Public Class Setpoints

        ''' <summary>
        ''' Returns an empty string both on success and when PreGenerate only added columns, so
        ''' callers must check boolInputSheetGenerated to tell these apart; any other return value
        ''' is an error message.
        ''' </summary>
        Public Shared Function GenerateSignalGcmParameterSetpointsInputSheet(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtSignal As Qt.Node.Devices.Signal.VeltaLiaSignalSystemNode, ByVal strFileName As String, ByVal boolOverwriteExisting As Boolean, ByRef boolInputSheetGenerated As Boolean, ByRef mlWarnings As Aldenor.Types.SwMessageCollection) As String
            If mlWarnings Is Nothing Then mlWarnings = New SwMessageCollection
            ' Warnings from an earlier call are discarded even when the caller passes in an
            ' existing collection.
            mlWarnings.Clear()
            ' Set up front so that every early return below reports that no sheet was produced.
            boolInputSheetGenerated = False

            'Generate Column Definitions for InputSheet
            Dim colDefs As New Office.SwExcel.ManualReports.ColumnDefinitionList
            ' The 28 definitions here line up by position with rowVals(0) to rowVals(27), because
            ' each row is written from column 1; adding, removing or reordering a column means
            ' changing the rowVals indices too.
            With colDefs
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("SetpointName", "L", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("SetpointType", "C", -1, -1, False, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("SetpointLabel", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("DataType", "C", -1, -1, False, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("GenerateSetpoint", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("DisplayOrder", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("GcmName", "C", -1, -1, False, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("GcmBlockType", "C", -1, -1, False, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("GcmBlockName", "C", -1, -1, False, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("GcmAttributeName", "C", -1, -1, False, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("CurrentValuePointer", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("CurrentValueAnalog", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("CurrentValueDigital", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("DefaultValuePointer", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("DefaultValueAnalog", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("DefaultValueDigital", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("(SignalUnits)", "C", -1, -1, False, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("UnitsIndex", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("(UnitsDescription)", "C", -1, -1, False, 5))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("Precision", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("ActiveText", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("InactiveText", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("MinOverrideValue", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("MaxOverrideValue", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("GenerateLog", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("AllowUserSet", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("AllowUserOverride", "C", -1, 35, True, -1))
                .Add(New Office.SwExcel.ManualReports.ColumnDefinition("(Exceptions)", "L", -1, -1, False, -1))
            End With

            'Pre-Generate: Generate a new InputSheet or an existing InputSheet and read the Column Headings into the ColumnDefinitionList
            Dim inpSheet As New VeltaLiaCompilerInputSheet
            Dim boolColumnsAdded As Boolean
            Dim strError As String = String.Empty
            ' colDefs is passed in so that ColumnNumber is filled from the actual sheet, which the
            ' UnitsIndex lookup below relies on.
            Dim sht As Microsoft.Office.Interop.Excel.Worksheet = inpSheet.PreGenerateInputSheet(qtSignal, strFileName, colDefs, boolOverwriteExisting, boolColumnsAdded, strError)
            If strError <> String.Empty Then Return strError
            If boolColumnsAdded Then Return String.Empty 'If columns are added then do NOT generate the InputSheet

            Dim book As Microsoft.Office.Interop.Excel.Workbook = Office.SwExcel.Worksheet.GetWorksheetParent(sht)

            ' The formula built below reads from a sheet named 'Units Table', so this call must
            ' run before any row is written.
            Dim intUnitsTableEndingRow As Integer = CreateUnitsSheet(pmcParams.UnitsTable, book, sht)

            'Get required column numbers for dynamic cell formulas
            Dim intColUnitsIndex As Integer = colDefs.FindByHeading("UnitsIndex").ColumnNumber

            Dim ddx As Qt.Node.Devices.Signal.VeltaLiaSignalSystemManager = qtSignal.SignalSystemManager
            ' Row 1 holds the headings and intRow is incremented before each write, so data starts
            ' at row 2; with no setpoints it stays 1 when handed to PostGenerate.
            Dim intRow As Integer = 1
            ' Used as DisplayOrder; it also advances for known-exception rows whose DisplayOrder
            ' is left blank, so the visible numbering can skip values.
            Dim intSetpointCount As Integer = 0

            ' Holds one key per device, block type, block name and attribute, so an attribute that
            ' appears on several screens produces only one row.
            Dim hashSetpointsGenerated As New List(Of String)

            For Each scr As Qt.Node.Screens.VeltaLiaScreenNode In qtSignal.GetScreenContainer.GetChildScreens
                scr.SignalSystemNode = qtSignal
                ' A load failure on any single screen aborts the whole sheet rather than skipping
                ' that screen.
                strError = scr.LoadSignalSsfFile(qtSignal.SourceScreenWidth.Value, 800)
                If strError <> String.Empty Then Return strError
                For Each blk As Qt.Node.Devices.Signal.VeltaLiaSignalSsfBlock In scr.SignalSsfFile.Blocks
                    If Not blk.BlockIsPoint Then Continue For
                    ' Lookups in this loop write into strError but it is not returned afterwards;
                    ' a Nothing result simply skips the block.
                    Dim pii As Qt.Node.Devices.Signal.VeltaLiaSignalProjectTree.PointInfo = ddx.ProjectTree.FindPointInfoByDescriptor(blk.PointDescriptor, strError)
                    If pii Is Nothing Then Continue For 'Could Not Find Project Tree Point Info for Point Descriptor

                    Dim pmcP As PmCompilerAsdBlockAttributeTableEntry = pmcParams.GcmBlockAttributeTable.GetEntry(pii.BlockType, pii.BlockAttribute, strError)
                    If pmcP Is Nothing Then Continue For
                    ' Only attributes whose table type is "P" become setpoints; every other type
                    ' is skipped without a warning.
                    If pmcP.AttributeType <> "P" Then Continue For 'Not a Parameter

                    Dim gcm As Qt.Node.Devices.Gcm.VeltaLiaGcmDeviceNode = VeltaLiaCompilerAsdGcmToUnc.Signal.FindGcmByPoint(pmcParams, pii, strError)
                    If gcm Is Nothing Then
                        mlWarnings.AddMessage("Cannot find GCM for point '" & pii.PointPhysicalFullName & "' for point descriptor '" & pii.PointDescriptor & "'.  The Input Attribute Override Setpoint will not be generated.", SwMessageType.SwWarningMessage, 0, 0)
                        Continue For
                    End If
                    Dim deviceName As String = gcm.DeviceName
                    ' For example, device GCM1, block type AI, block name 12 and attribute HI give
                    ' "GCM1:AI:12:HI".
                    Dim strBuildOrderKey As String = deviceName & ":" & pii.BlockType & ":" & pii.BlockName & ":" & pii.BlockAttribute
                    If hashSetpointsGenerated.Contains(strBuildOrderKey) Then Continue For

                    'Check for valid Asd Block Attribute
                    Dim theAsdAttr As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode = gcm.BlockManager("").GetAsdBlockAttribute(pii.BlockType, pii.BlockName, pii.BlockAttribute, strError)
                    If theAsdAttr Is Nothing Then
                        mlWarnings.AddMessage("Cannot find GCM Block Attribute for point '" & pii.PointPhysicalFullName & "'.  The Gcm Parameter Setpoint will not be generated.", SwMessageType.SwWarningMessage, 0, 0)
                        Continue For
                    End If

                    ' The key is recorded only once the attribute is found, but before the data
                    ' type check, so an unsupported type warns once per key and later duplicates
                    ' are skipped silently.
                    hashSetpointsGenerated.Add(strBuildOrderKey)

                    Dim boolGenerateSetpoint As Boolean = True 'Default to true
                    Dim strSetpointDataType As String = String.Empty

                    ' Only Analog and Digital fall through to row generation; every other type
                    ' leaves this iteration.
                    Select Case pmcP.EngineeringPointDataType
                        Case VeltaLiaEngineeringPointDataType.Analog
                            strSetpointDataType = "Analog"
                        Case VeltaLiaEngineeringPointDataType.Digital
                            strSetpointDataType = "Digital"
                        Case VeltaLiaEngineeringPointDataType.UtcTime
                            mlWarnings.AddMessage("Cannot link to Parameter '" & pmcP.BlockType & ":" & pmcP.AttributeName & "' for point descriptor '" & pii.PointDescriptor & "'.  The TIME data type is not supported for setpoints in Niagara.", SwMessageType.SwWarningMessage, 0, 0)
                            Continue For
                        Case Else
                            ' Known attribute exceptions with an unresolved type are dropped with
                            ' no warning.
                            If Not pmcP.PmGenIsKnownAttributeException Then
                                mlWarnings.AddMessage("Unable to determine Data Type for Parameter '" & pmcP.BlockType & ":" & pmcP.AttributeName & "' for point descriptor '" & pii.PointDescriptor & "'.  The Parameter Setpoint will not be generated.  Please contact Aldenor for more detail on resolving this issue.", SwMessageType.SwWarningMessage, 0, 0)
                            End If
                            Continue For
                    End Select

                    Dim strSetpointMin As String = String.Empty
                    Dim strSetpointMax As String = String.Empty
                    ' Min and max override values are filled only for analog rows; digital rows
                    ' leave both cells blank.
                    If strSetpointDataType = "Analog" Then
                        strSetpointMin = pmcP.Min.ToString
                        strSetpointMax = pmcP.Max.ToString
                    End If

                    ' Both counters advance only after every skip check has passed, so written
                    ' rows stay contiguous.
                    intRow = intRow + 1
                    intSetpointCount = intSetpointCount + 1
                    Dim strCurrentPointerValue As String = String.Empty
                    Dim strCurrentAnalogValue As String = String.Empty
                    Dim strCurrentDigitalValue As String = String.Empty
                    Dim strDefaultPointerValue As String = String.Empty
                    Dim strDefaultAnalogValue As String = String.Empty
                    Dim strDefaultDigitalValue As String = String.Empty

                    Dim strCurrentNDX4Value As String = theAsdAttr.AttributeValue.Value
                    ' A pointer value goes only into the pointer column, and the analog and
                    ' digital current values stay blank.
                    If theAsdAttr.ValueIsPointer Then
                        strCurrentPointerValue = theAsdAttr.AttributeValue.Value
                    ElseIf strCurrentNDX4Value = "EMPTY" OrElse strCurrentNDX4Value = "NOT ACTIVE" Then  'NDX4 Fields use “EMPTY” for null string E.g. DOW “      EMPTY          EMPTY     EMPTY   EMPTY”
                        'Leave as an empty Setpoint Value
                        strCurrentAnalogValue = String.Empty
                        strCurrentDigitalValue = String.Empty
                    ElseIf strSetpointDataType = "Analog" Then
                        ' Keeps the text before the first space, so "72.5 DEGF" becomes "72.5".
                        strCurrentAnalogValue = SwString.StrLeftBeforeString(strCurrentNDX4Value, " ", strCurrentNDX4Value)
                    Else
                        strCurrentDigitalValue = strCurrentNDX4Value
                    End If

                    ' Defaults copy the current analog or digital values, while the default
                    ' pointer is always blank.
                    strDefaultPointerValue = String.Empty
                    strDefaultAnalogValue = strCurrentAnalogValue
                    strDefaultDigitalValue = strCurrentDigitalValue

                    Dim ut As VeltaLiaEngineeringUnitsTableEntry = Nothing
                    Dim strSetpointUnitsIndex As String = String.Empty
                    Dim intPrecision As Integer = 0
                    Dim strSetpointUnitsComment As String = String.Empty
                    Dim strUnitsIndexFormula As String = String.Empty

                    Dim strActiveText As String = String.Empty
                    Dim strInactiveText As String = String.Empty

                    If strSetpointDataType = "Analog" Then
                        Dim boolUnknownSignalUnits As Boolean = False
                        ' Unmatched units fall back to the UNITS_NO_UNITS entry, and the unknown
                        ' flag puts a note in the (Exceptions) column.
                        ut = VeltaLiaEngineeringUnitsTable.GlobalTable.FindBySignalUnits(pii.PointEnglishUnits, boolUnknownSignalUnits)
                        If ut Is Nothing Then ut = VeltaLiaEngineeringUnitsTable.GlobalTable.FindByIndex(VeltaLiaEngineeringUnitsTableEntry.UNITS_NO_UNITS)
                        If Not ut Is Nothing Then strSetpointUnitsIndex = ut.UnitsIndex.ToString
                        intPrecision = pii.PointPrecision
                        strSetpointUnitsComment = SwString.IIf(boolUnknownSignalUnits, "Unknown English Units '" & pii.PointEnglishUnits & "'", String.Empty)
                        ' The VLOOKUP reads this row's UnitsIndex cell and returns column 2 of the
                        ' units table with an exact match; it is written one column to the right,
                        ' which is (UnitsDescription) when the sheet keeps the defined order.
                        strUnitsIndexFormula = "=VLOOKUP(" & Office.SwExcel.Cell.GetR1C1(intRow, intColUnitsIndex) & ",'Units Table'!A:B,2,FALSE)"
                    Else
                        ' Digital rows take their on and off texts from the point, and leave
                        ' units, precision and the formula empty.
                        strActiveText = pii.PointDigitalOn
                        strInactiveText = pii.PointDigitalOff
                    End If

                    ' Known exceptions still get a row, but they are not marked for generation,
                    ' and the exception message replaces any units note.
                    If pmcP.PmGenIsKnownAttributeException Then
                        boolGenerateSetpoint = False 'Make sure not marked as a setpoint
                        strSetpointUnitsComment = pmcP.PmGenAttributeExceptionMessage
                    End If

                    ' Indices 0 to 27 give 28 values, one per column definition.
                    Dim rowVals(27) As String
                    rowVals(0) = Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.CleanNodeName(deviceName & "_" & pii.BlockType & "_" & pii.BlockName & "_" & pii.BlockAttribute, "X_")
                    rowVals(1) = "GcmParameter" 'Setpoint Type
                    rowVals(2) = "" 'Setpoint Label
                    rowVals(3) = strSetpointDataType 'DataType
                    rowVals(4) = SwString.IIf(boolGenerateSetpoint, "X", "") 'GenerateSetpoint
                    rowVals(5) = SwString.IIf(boolGenerateSetpoint, intSetpointCount.ToString, "") 'DisplayOrder
                    rowVals(6) = deviceName 'GcmName
                    rowVals(7) = pii.BlockType
                    ' Written as the formula ="name" so Excel shows the block name as text instead
                    ' of turning it into a number.
                    rowVals(8) = "=""" & pii.BlockName & """"
                    rowVals(9) = pii.BlockAttribute
                    rowVals(10) = strCurrentPointerValue
                    rowVals(11) = strCurrentAnalogValue
                    rowVals(12) = strCurrentDigitalValue
                    rowVals(13) = strDefaultPointerValue
                    rowVals(14) = strDefaultAnalogValue
                    rowVals(15) = strDefaultDigitalValue
                    rowVals(16) = pii.PointEnglishUnits 'SignalUnits
                    rowVals(17) = strSetpointUnitsIndex 'UnitsIndex
                    rowVals(18) = "" 'UnitsDescription
                    rowVals(19) = intPrecision.ToString
                    rowVals(20) = strActiveText
                    rowVals(21) = strInactiveText
                    rowVals(22) = strSetpointMin
                    rowVals(23) = strSetpointMax
                    ' GenerateLog, AllowUserSet and AllowUserOverride all start as "Default".
                    rowVals(24) = "Default"
                    rowVals(25) = "Default"
                    rowVals(26) = "Default"
                    ' Goes to the (Exceptions) column and holds either the unknown-units note or
                    ' the attribute exception message.
                    rowVals(27) = strSetpointUnitsComment

                    Cell.SetCellRowValues(sht, intRow, 1, rowVals)
                    ' For digital rows the formula string is empty, so that cell receives an empty
                    ' value.
                    Cell.SetCellFormula(sht, intRow, intColUnitsIndex + 1, strUnitsIndexFormula)
                Next
            Next
            ' Makes the setpoints sheet the selected one again after the units sheet was added.
            sht.Select()

            'Post-Generate the InputSheet
            Dim strRet2 As String = inpSheet.PostGenerateInputSheet("Setpoints", intRow)
            If strRet2 <> String.Empty Then Return strRet2

            ' Reached only when every screen loaded and post-generation returned no error.
            boolInputSheetGenerated = True
            Return String.Empty
        End Function

    End Class

End Class

End Namespace
