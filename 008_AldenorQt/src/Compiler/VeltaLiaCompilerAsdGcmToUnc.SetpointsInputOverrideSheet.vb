' Builds an Excel input sheet that lists one override setpoint row for each GCM input attribute
' reached through the point blocks on a signal system's screens. The column layout is defined
' first, and VeltaLiaCompilerInputSheet pre-generates the worksheet from it. If an existing file
' is reported, generation stops there. Otherwise a units sheet is added, and each child screen's
' ssf file is loaded and its point blocks are resolved through the project tree, the block
' attribute table, the owning GCM and its block attribute. Each resolved attribute is written once
' as a row with a units lookup formula, and the sheet is then post-generated. Problems with single
' points go to mlWarnings; fatal errors come back as the returned string.
Option Strict On
Option Explicit On

Imports Aldenor.Data
Imports System.IO
Imports Aldenor.Office.SwExcel
Imports Aldenor.Office.SwExcel.ManualReports
Imports System.Collections.Generic
Imports Aldenor.Txt.Mccdll
Imports Aldenor.Txt.Section
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Devices.Signal
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Niagara.Kits
Imports Aldenor.Qt.Node.Devices.Gcm.Control
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Excel = Microsoft.Office.Interop.Excel

Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc

    ''' <summary>
    ''' Setpoints Category
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class Setpoints


#Region "   Input Sheets"

        ''' <summary>
        ''' Returns an empty string on success or an error message. boolInputSheetGenerated becomes
        ''' True only after post-generation succeeds, so an existing file or any early error leaves
        ''' it False.
        ''' </summary>
        Public Shared Function GenerateSignalGcmInputOverrideSetpointsInputSheet(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtSignal As VeltaLiaSignalSystemNode, ByVal strFileName As String, ByVal boolOverwriteExisting As Boolean, ByRef boolInputSheetGenerated As Boolean, ByRef mlWarnings As Aldenor.Types.SwMessageCollection) As String
            Dim strError As String = String.Empty

            ' The collection is created if absent and cleared, so the caller sees only warnings
            ' from this run.
            If mlWarnings Is Nothing Then mlWarnings = New Aldenor.Types.SwMessageCollection()
            mlWarnings.Clear()

            ' Reset first so that every early return below reports that no sheet was generated.
            boolInputSheetGenerated = False

            Dim wsPreGenData As Excel.Worksheet
            Dim boolSsfFileExists As Boolean

            '************************************************************************
            ' If no workbook exists, create new file.
            '************************************************************************
            Dim colDefs As New ColumnDefinitionList
            ' Column order must match the strData array built for each row, because
            ' SetCellRowValues writes those 28 values by position starting at column 1; adding,
            ' removing or moving a column here needs the same change there.
            colDefs.Add(New ColumnDefinition("SetpointName", "L", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("SetpointType", "C", -1, -1, False, -1))
            colDefs.Add(New ColumnDefinition("SetpointLabel", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("DataType", "C", -1, -1, False, -1))
            colDefs.Add(New ColumnDefinition("GenerateSetpoint", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("DisplayOrder", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("GcmName", "C", -1, -1, False, -1))
            colDefs.Add(New ColumnDefinition("GcmBlockType", "C", -1, -1, False, -1))
            colDefs.Add(New ColumnDefinition("GcmBlockName", "C", -1, -1, False, -1))
            colDefs.Add(New ColumnDefinition("GcmAttributeName", "C", -1, -1, False, -1))
            colDefs.Add(New ColumnDefinition("CurrentValuePointer", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("CurrentValueAnalog", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("CurrentValueDigital", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("DefaultValuePointer", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("DefaultValueAnalog", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("DefaultValueDigital", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("(SignalUnits)", "C", -1, -1, False, -1))
            ' The formula for each row is written to the UnitsIndex column number plus one, so
            ' (UnitsDescription) must stay directly after UnitsIndex.
            colDefs.Add(New ColumnDefinition("UnitsIndex", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("(UnitsDescription)", "C", -1, -1, False, 5))
            colDefs.Add(New ColumnDefinition("Precision", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("ActiveText", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("InactiveText", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("MinOverrideValue", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("MaxOverrideValue", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("GenerateLog", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("AllowUserSet", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("AllowUserOverride", "C", -1, 35, True, -1))
            colDefs.Add(New ColumnDefinition("(Exceptions)", "L", -1, -1, False, -1))

            Dim ic As New VeltaLiaCompilerInputSheet
            ' Failures are reported only through strError, which is checked at once;
            ' boolSsfFileExists is also set by this call.
            wsPreGenData = ic.PreGenerateInputSheet(qtSignal, strFileName, colDefs, boolOverwriteExisting, boolSsfFileExists, strError)
            If strError <> String.Empty Then
                Return strError
            End If

            ' An existing file ends the method with no error while boolInputSheetGenerated stays
            ' False, so no rows or units sheet are written.
            If boolSsfFileExists Then
                Return String.Empty
            End If

            '************************************************************************
            ' Create Units Table
            '************************************************************************
            Dim wbInput As Excel.Workbook = Worksheet.GetWorksheetParent(wsPreGenData)
            ' Each row's VLOOKUP formula reads 'Units Table' columns A:B, so the units sheet is
            ' created in the same workbook before any rows are written.
            Dim intRowCountOffset As Integer = CreateUnitsSheet(pmcParams.UnitsTable, wbInput, wsPreGenData)

            '************************************************************************
            ' Determine column numbers
            '************************************************************************
            Dim intUnitsIndexColNum As Integer = colDefs.FindByHeading("UnitsIndex").ColumnNumber

            Dim smgr As VeltaLiaSignalSystemManager = qtSignal.SignalSystemManager

            ' Row 1 is left to the pre-generated sheet, so the first data row is 2. intGenByColumn
            ' counts written rows and becomes DisplayOrder. Both are incremented together, so
            ' DisplayOrder is always the row number minus one; for example, the third written row
            ' lands on row 4 with DisplayOrder 3.
            Dim intRowNum As Integer = 1
            Dim intGenByColumn As Integer = 0
            ' Holds the GCM point keys already written, so an attribute shown on several screens
            ' gives only one row.
            Dim lstItems As New List(Of String)
            For Each qtScreen As Node.Screens.VeltaLiaScreenNode In qtSignal.GetScreenContainer.GetChildScreens
                ' The screen is pointed at this signal system before its ssf file is loaded.
                qtScreen.SignalSystemNode = qtSignal
                strError = qtScreen.LoadSignalSsfFile(qtSignal.SourceScreenWidth.Value, 800)
                ' A load failure on any screen aborts the whole method and leaves rows from
                ' earlier screens in the worksheet without post-generation.
                If strError <> String.Empty Then
                    Return strError
                End If

                For Each ssfBlock As Devices.Signal.VeltaLiaSignalSsfBlock In qtScreen.SignalSsfFile.Blocks

                    '************************************************************************
                    ' If this is not the block on screen representing a point, skip this ssf block.
                    '************************************************************************
                    If Not ssfBlock.BlockIsPoint Then Continue For

                    ' Descriptors that do not resolve are skipped without a warning.
                    Dim pInfo As Devices.Signal.VeltaLiaSignalProjectTree.PointInfo = smgr.ProjectTree.FindPointInfoByDescriptor(ssfBlock.PointDescriptor, strError)
                    If pInfo Is Nothing Then
                        Continue For
                    End If

                    '************************************************************************
                    ' debug
                    '************************************************************************
                    If Global.System.Diagnostics.Debugger.IsAttached AndAlso pInfo.PointDescriptor = "01:01:G01:TSTAT_1CWENAB_SP" Then Stop

                    '************************************************************************
                    ' Get input definition from table
                    '************************************************************************
                    Dim bai As PmCompilerAsdBlockAttributeTableEntry = pmcParams.GcmBlockAttributeTable.GetEntry(pInfo.BlockType, pInfo.BlockAttribute, strError)
                    ' A missing table entry is also skipped silently.
                    If bai Is Nothing Then
                        ' This should not happen because the signal build checks that we have a GCM.
                        Continue For
                    End If

                    ' Only attributes typed "I" in the table produce setpoints; all other types
                    ' are skipped without a warning.
                    If bai.AttributeType <> "I" Then
                        Continue For
                    End If

                    '************************************************************************
                    ' Find the GCM that this point is linked to.
                    '************************************************************************
                    Dim qtGcm As VeltaLiaGcmDeviceNode = Signal.FindGcmByPoint(pmcParams, pInfo, strError)
                    ' An unresolved GCM is reported as a warning and the point is skipped.
                    If qtGcm Is Nothing Then
                        mlWarnings.AddMessage("Cannot find GCM for point '" & pInfo.PointPhysicalFullName() & "' for point descriptor '" & pInfo.PointDescriptor & "'.  The Input Attribute Override Setpoint will not be generated.", Aldenor.Types.SwMessageType.Warning, 0, 0)
                        Continue For
                    End If

                    '*****************************************************************************************************
                    ' Do not generate multiple entries for the same thing.  Check if this point has already been added.
                    '*****************************************************************************************************
                    Dim strGcmPtKey As String = qtGcm.DeviceName & ":" & pInfo.BlockType & ":" & pInfo.BlockName & ":" & pInfo.BlockAttribute
                    ' The key joins device name, block type, block name and attribute, so the same
                    ' attribute on two GCMs gives two rows. A key is recorded only when the block
                    ' attribute is found, so points rejected before that, such as exceptions, are
                    ' checked again on later screens and can warn again.
                    If lstItems.Contains(strGcmPtKey) Then
                        '*****************************************************************************************************
                        ' This point has already been processed (on another screen).
                        '*****************************************************************************************************
                        Continue For
                    End If

                    ' Attributes listed as known exceptions are warned about and never reach the
                    ' row-writing code.
                    If bai.PmGenIsKnownAttributeException Then
                        '************************************************************************
                        ' Block/attribute combo is listed as an exception.
                        '************************************************************************
                        mlWarnings.AddMessage("Cannot link to Input Attribute '" & bai.BlockType & ":" & bai.AttributeName() & "' for point descriptor '" & pInfo.PointDescriptor & "': " & bai.PmGenAttributeExceptionMessage, Aldenor.Types.SwMessageType.Warning, 0, 0)
                        Continue For
                    End If


                    '************************************************************************
                    ' Find GCM Block Attribute Definition for Input
                    '************************************************************************
                    Dim qtBlkAttr As Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode = qtGcm.BlockManager("").GetAsdBlockAttribute(pInfo.BlockType, pInfo.BlockName, pInfo.BlockAttribute, strError)
                    ' A missing block attribute is reported and skipped before the key is
                    ' recorded.
                    If qtBlkAttr Is Nothing Then
                        ' This should not happen because the signal build checks that we have a GCM.
                        mlWarnings.AddMessage("Cannot find GCM Block Attribute for point '" & pInfo.PointPhysicalFullName() & "'.  The Input Attribute Override Setpoint will not be generated.", Aldenor.Types.SwMessageType.Warning, 0, 0)
                        Continue For
                    End If

                    ' The key is recorded before the data type check, so a Time or unknown-type
                    ' attribute warns once and is then skipped without a warning on later screens.
                    lstItems.Add(strGcmPtKey)
                    Dim isGenerating As Boolean = True

                    '************************************************************************
                    ' Determine Setpoint type
                    '************************************************************************
                    Dim strDataType As String = String.Empty
                    ' Only Analog and Digital continue. Other types warn and skip before the row
                    ' counters change, so no blank row is left behind.
                    Select Case CType(bai.EngineeringPointDataType, Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType)
                        Case Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType.Analog
                            strDataType = "Analog"

                        Case Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType.Digital
                            strDataType = "Digital"

                        Case Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType.Time
                            mlWarnings.AddMessage("Cannot link to Input Attribute '" & bai.BlockType & ":" & bai.AttributeName() & "' for point descriptor '" & pInfo.PointDescriptor & "'.  The TIME data type is not supported for setpoints in Niagara.", Aldenor.Types.SwMessageType.Warning, 0, 0)
                            Continue For

                        Case Else
                            mlWarnings.AddMessage("Unable to determine Data Type for Input Attribute '" & bai.BlockType & ":" & bai.AttributeName() & "' for point descriptor '" & pInfo.PointDescriptor & "'.  The Input Attribute Override Setpoint will not be generated.  Please contact Aldenor for more detail on resolving this issue.", Aldenor.Types.SwMessageType.Warning, 0, 0)
                            Continue For
                    End Select

                    ' Counters advance only after the point is accepted, which keeps the written
                    ' rows contiguous.
                    intRowNum += 1
                    intGenByColumn += 1

                    Dim strCurrentValuePointer As String = String.Empty
                    Dim strCurrentValueAnalog As String = String.Empty
                    Dim strCurrentValueDigital As String = String.Empty
                    Dim strDefaultValuePointer As String = String.Empty
                    Dim strDefaultValueAnalog As String = String.Empty
                    Dim strDefaultValueDigital As String = String.Empty
                    ' Classifies the current value in order: a pointer is copied to the pointer
                    ' column; "EMPTY" or "NOT ACTIVE" leaves both value columns blank; an analog
                    ' value keeps the part before a space; anything else is taken as a digital
                    ' value.
                    Dim strValue As String = qtBlkAttr.AttributeValue.Value
                    If qtBlkAttr.ValueIsPointer Then
                        strCurrentValuePointer = qtBlkAttr.AttributeValue.Value
                    ElseIf strValue = "EMPTY" OrElse strValue = "NOT ACTIVE" Then
                        '**********************************************************************
                        ' ASD I/O Points
                        '**********************************************************************
                        strCurrentValueAnalog = String.Empty
                        strCurrentValueDigital = String.Empty
                    ElseIf strDataType = "Analog" Then
                        ' For example, a value like "72.5 DEGF" becomes "72.5". The whole value is
                        ' passed as the third argument for the case where no space is found.
                        strCurrentValueAnalog = Aldenor.Types.SwString.StrLeftBeforeString(strValue, " ", strValue)
                    Else
                        strCurrentValueDigital = strValue
                    End If
                    ' Defaults copy the current analog and digital values, but the default pointer
                    ' stays blank, so a pointer attribute gets no default.
                    strDefaultValuePointer = String.Empty
                    strDefaultValueAnalog = strCurrentValueAnalog
                    strDefaultValueDigital = strCurrentValueDigital

                    Dim ut As Aldenor.Qt.Types.VeltaLiaEngineeringUnitsTableEntry = Nothing

                    Dim strUnitsIndex As String = String.Empty
                    Dim intPrecision As Integer = 0
                    Dim strExceptionMessage As String = String.Empty
                    Dim strUnitsFormula As String = String.Empty
                    Dim strDigitalActiveText As String = String.Empty
                    Dim strDigitalInactiveText As String = String.Empty
                    If strDataType = "Analog" Then
                        Dim boolUnknownUnits As Boolean = False
                        ' Signal units are matched to the global engineering units table. When no
                        ' match is found, the no-units entry is used; if that is also missing,
                        ' UnitsIndex stays blank.
                        ut = Aldenor.Qt.Types.VeltaLiaEngineeringUnitsTable.GlobalTable.FindBySignalUnits(pInfo.PointEnglishUnits, boolUnknownUnits)
                        If ut Is Nothing Then
                            ut = Aldenor.Qt.Types.VeltaLiaEngineeringUnitsTable.GlobalTable.FindByIndex(Aldenor.Qt.Types.VeltaLiaEngineeringUnitsTableEntry.UNITS_NO_UNITS)
                        End If

                        If Not ut Is Nothing Then
                            strUnitsIndex = ut.UnitsIndex.ToString
                        End If
                        ' Precision is taken only for analog points; digital rows write "0".
                        intPrecision = pInfo.PointPrecision
                        ' The unknown-units flag still produces an exception message, even though
                        ' a fallback units entry may have been chosen.
                        strExceptionMessage = Aldenor.Types.SwString.IIf(boolUnknownUnits, "Unknown English Units '" & pInfo.PointEnglishUnits & "'", String.Empty)

                        ' The R1C1 reference points at this row's UnitsIndex cell, and the formula
                        ' returns column 2 of the units sheet for that index. Digital rows leave
                        ' this formula empty.
                        strUnitsFormula = "=VLOOKUP(" & Cell.GetR1C1(intRowNum, intUnitsIndexColNum) & ",'Units Table'!A:B,2,FALSE)"
                    Else
                        ' Digital rows carry the point's on and off texts as active and inactive
                        ' text instead of units.
                        strDigitalActiveText = pInfo.PointDigitalOn
                        strDigitalInactiveText = pInfo.PointDigitalOff
                    End If

                    Dim strMinOverrideValue As String = String.Empty
                    Dim strMaxOverrideValue As String = String.Empty
                    If strDataType = "Analog" Then
                        ' Override limits come from the attribute table and are filled only for
                        ' analog points.
                        strMinOverrideValue = bai.Min.ToString
                        strMaxOverrideValue = bai.Max.ToString
                    End If

                    If bai.PmGenIsKnownAttributeException Then
                        isGenerating = False
                        strExceptionMessage = bai.PmGenAttributeExceptionMessage
                    End If

                    '************************************************************************
                    ' Set values on each row.
                    '************************************************************************
                    Dim strData() As String = New String() {Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtGcm.DeviceName & "_" & pInfo.BlockType & "_" & pInfo.BlockName & "_" & pInfo.BlockAttribute, "X_"), _
                        "GcmInputOverride", _
                        "", _
                        strDataType, _
                        Aldenor.Types.SwString.IIf(isGenerating, "X", ""), _
                        Aldenor.Types.SwString.IIf(isGenerating, intGenByColumn.ToString, ""), _
                        qtGcm.DeviceName, _
                        pInfo.BlockType, _
                        "=""" & pInfo.BlockName & """", _
                        pInfo.BlockAttribute, _
                        strCurrentValuePointer, _
                        strCurrentValueAnalog, _
                        strCurrentValueDigital, _
                        strDefaultValuePointer, _
                        strDefaultValueAnalog, _
                        strDefaultValueDigital, _
                        pInfo.PointEnglishUnits, _
                        strUnitsIndex, _
                        "", _
                        intPrecision.ToString, _
                        strDigitalActiveText, _
                        strDigitalInactiveText, _
                        strMinOverrideValue, _
                        strMaxOverrideValue, _
                        "Default", _
                        "Default", _
                        "Default", _
                        strExceptionMessage}

                    ' Values go in positionally from column 1. The block name is written as the
                    ' formula ="name" so that Excel keeps it as text rather than converting a
                    ' numeric-looking name.
                    Cell.SetCellRowValues(wsPreGenData, intRowNum, 1, strData)
                    ' This runs after the row values so the formula replaces the empty string
                    ' placed in the (UnitsDescription) column.
                    Cell.SetCellFormula(wsPreGenData, intRowNum, intUnitsIndexColNum + 1, strUnitsFormula)
                Next
            Next

            ' Makes the data sheet active again after the units sheet was added to the workbook.
            wsPreGenData.Select()

            '************************************************************************
            ' Post Generation
            '************************************************************************
            strError = ic.PostGenerateInputSheet("Setpoints", intRowNum)
            ' PostGenerateInputSheet receives the last written row number, which is still 1 when
            ' no point produced a row.
            If strError <> String.Empty Then Return strError

            ' Set only here, after post-generation succeeds; every earlier return leaves it False.
            boolInputSheetGenerated = True

            ' strError is empty at this point, so success returns an empty string.
            Return strError
        End Function

#End Region

    End Class
End Class
End Namespace
