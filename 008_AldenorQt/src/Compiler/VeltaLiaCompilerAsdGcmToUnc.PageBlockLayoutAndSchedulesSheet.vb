' Lays out ASD blocks on a device page and builds the GCM schedules input sheet.
' RecolumnAsdDevicePageBlocks rebalances a PmAsdBlockLayoutTable in place by moving entries
' between neighbouring columns and then merging short columns. RelocateAsdPageBlocks reads the
' resulting column assignment and writes X/Y positions into the Niagara XML of each block and its
' ancillary objects, so any recolumning has to be done before it to affect the positions.
' GenerateGcmSchedulesInputSheet is separate from the layout code: it writes one Excel row per
' schedule block between PreGenerateInputSheet and PostGenerateInputSheet calls on one
' VeltaLiaCompilerInputSheet.
Option Strict On

Imports System.Windows.Forms
Imports Aldenor.Office
Imports Aldenor.Office.SwExcel
Imports Aldenor.Office.SwExcel.ManualReports
Imports Aldenor.Qt.Campus
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.AsdNodes
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Schedules
Imports Aldenor.Qt.Node.VirtualPoints
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Types
Imports Aldenor.Utilities
Imports Aldenor.Xml

Namespace Compiler

    Partial Public Class VeltaLiaCompilerAsdGcmToUnc

#Region "Constructors"
#End Region

#Region "Private Methods"

#Region "Layout ASD Device Page Utility Methods"

        ' *************************************************************************
        '   RecolumnDevicePageBlocks()
        '
        '   This method is generally used to make the page more square (and less 
        '   of a column)

        '   This method assumes that the blocks are already in their respective
        '   columns after calling AsdPageBlockLayoutTable.LoadBlocksIntoColumns()
        '
        '   This first pass at this is done for a bit more of a left-to-right 
        '   layout of the blocks in the column.
        ' *************************************************************************
        Private Shared Sub RecolumnAsdDevicePageBlocks(tblLayout As PmAsdBlockLayoutTable,
                                                       ml As SwMessageCollection,
                                                       intWarningLevel As Integer)
            Dim i As Integer
            Dim intColumnCount As Integer

            intColumnCount = tblLayout.ColumnCount()
            ' boolComplete is set at the end of the loop body, so the body runs a single time. The
            ' Exit Do below leaves both the inner While and this loop, and GC.Collect still runs
            ' afterwards.
            Dim boolComplete As Boolean = False
            Do While boolComplete = False
                ' Move top-heavy blocks to next column
                i = 0
                ' Forward pass from column 0 to the right. ColumnMax is re-read on every
                ' iteration, so if moves extend the table to the right, the added columns are
                ' visited as well.
                While i <= tblLayout.ColumnMax
                    ' Guard against runaway growth: once the table holds more than 50 columns, an
                    ' error message is added and the rest of the method's passes are abandoned.
                    If tblLayout.ColumnCount() > 50 Then
                        ml.AddMessage("The system was unable to create the layout.  Please contact Aldenor Technologies.",
                                      SwMessageType.Error, 0, 0)
                        boolComplete = True
                        Exit Do
                    End If

                    Dim col As PmAsdBlockLayoutColumn = tblLayout.GetColumn(i)
                    Dim intColumnHeight As Integer = col.TotalPmGenNodeHeight(48)
                    ' This equals intColumnHeight - 1500, the amount by which the column exceeds a
                    ' 1500 height limit. For example, a height of 1800 gives 300, and a height of
                    ' 1400 gives -100, which needs no adjustment.
                    Dim intColumnHeightWithoutMoves As Integer = -(25 * 60 - intColumnHeight)

                    If intColumnHeightWithoutMoves > 0 Then
                        If intWarningLevel >= 3 Then
                            ml.Add(New SwMessage("Need to adjust column " & i & " (height = " & intColumnHeight.ToString() & ")",
                                                 SwMessageType.Warning, 0), SwMessageLevel.First)
                        End If
                        ' A column holding a single entry is left alone, because moving its only
                        ' block would just shift the overflow to the neighbouring column.
                        If col.Entries.Count = 1 Then
                            ' intColumnHeight will alway be > 1500 (when col count>1) but the block height 
                            '   itself is around 1450
                        Else
                            ' The moves below walk this sorted copy rather than col.Entries
                            ' itself, so sorting does not reorder the column's own list.
                            Dim lstCopy As New PmAsdBlockLayoutEntryList
                            For Each xEntry As PmAsdBlockLayoutEntry In col.Entries
                                lstCopy.Add(xEntry)
                            Next
                            ' The comparer decides which entries are taken first, and therefore
                            ' which blocks leave the column.
                            lstCopy.Sort(New PmAsdBlockLayoutEntryMoveRightComparer)

                            Dim intStartBlockToMove As Integer = 0
                            Dim intIncHtSoFar As Integer = 0
                            ' The Last block in the list will never be moved to the next column
                            For j As Integer = 0 To lstCopy.Count - 1
                                ' Adds each block's height plus a 48 gap until the running total
                                ' covers the overflow. With an overflow of 300 and heights of 200
                                ' and 150, the totals are 248 and then 446, so 2 blocks move. If
                                ' the total never reaches the overflow, the count stays 0 and
                                ' nothing moves.
                                intIncHtSoFar += (lstCopy(j).Block.PmGenNodeHeight + 48)
                                If intIncHtSoFar >= intColumnHeightWithoutMoves Then
                                    intStartBlockToMove = j + 1
                                    Exit For
                                End If
                            Next

                            If intWarningLevel >= 3 Then
                                ml.Add(New SwMessage("Need to move " & intStartBlockToMove.ToString() & " blocks to the right",
                                                     SwMessageType.Warning, 0), SwMessageLevel.Second)
                            End If

                            ' The first intStartBlockToMove entries of the sorted copy go to
                            ' column i+1. That column is checked later in this same pass, so any
                            ' overflow cascades further right.
                            For j As Integer = 0 To intStartBlockToMove - 1
                                Dim xEntry As PmAsdBlockLayoutEntry = CType(lstCopy(j), PmAsdBlockLayoutEntry)
                                If intWarningLevel >= 3 Then
                                    ml.Add(New SwMessage("Moving #" & (j + 1).ToString() & " (" & xEntry.ToString() & ") from col " & i &
                                                         " to " & (i + 1).ToString(), SwMessageType.Warning, 0), SwMessageLevel.Third)
                                End If
                                tblLayout.MoveEntry(xEntry, i, i + 1)
                            Next
                        End If
                    End If

                    i += 1
                End While

                ' Move bottom-heavy blocks to prev column
                i = -1  ' Since the first column will be HD by nature of its being the first placed block
                ' Backward pass from column -1 toward ColumnMin, which is re-read on every
                ' iteration so that overflow pushed into new columns to the left keeps cascading.
                ' Column 0 is only handled by the forward pass.
                Do While i >= tblLayout.ColumnMin
                    Dim col As PmAsdBlockLayoutColumn = tblLayout.GetColumn(i)
                    Dim intColumnHeight As Integer = col.TotalPmGenNodeHeight(48)
                    ' As in the forward pass, this is the height above 1500; only a positive value
                    ' triggers moves.
                    Dim intColumnHeightWithoutMoves As Integer = -(25 * 60 - intColumnHeight)

                    If intColumnHeightWithoutMoves > 0 Then
                        If intWarningLevel >= 3 Then
                            ml.Add(New SwMessage("Need to adjust column " & i & " (height = " & intColumnHeight.ToString() & ")",
                                                 SwMessageType.Warning, 0), SwMessageLevel.First)
                        End If
                        If col.Entries.Count = 1 Then
                            ' intColumnHeight will alway be > 1500 (when col count>1) but the block height 
                            '   itself is around 1450
                        Else
                            Dim lstCopy As New PmAsdBlockLayoutEntryList
                            For Each xEntry As PmAsdBlockLayoutEntry In col.Entries
                                lstCopy.Add(xEntry)
                            Next
                            ' The left comparer chooses which entries leave first when moving
                            ' toward lower column numbers.
                            lstCopy.Sort(New PmAsdBlockLayoutEntryMoveLeftComparer)

                            Dim intStartBlockToMove As Integer = 0
                            Dim intIncHtSoFar As Integer = 0
                            ' This is the same accumulation as the forward pass: block height plus
                            ' 48 until the overflow is covered.
                            For j As Integer = 0 To lstCopy.Count - 1
                                intIncHtSoFar += (lstCopy(j).Block.PmGenNodeHeight + 48)
                                If intIncHtSoFar >= intColumnHeightWithoutMoves Then
                                    intStartBlockToMove = j + 1
                                    Exit For
                                End If
                            Next

                            If intWarningLevel >= 3 Then
                                ml.Add(New SwMessage("Need to move " & intStartBlockToMove.ToString() & " blocks to the left",
                                                     SwMessageType.Warning, 0), SwMessageLevel.Second)
                            End If

                            For j As Integer = 0 To intStartBlockToMove - 1
                                Dim xEntry As PmAsdBlockLayoutEntry = CType(lstCopy(j), PmAsdBlockLayoutEntry)
                                If intWarningLevel >= 3 Then
                                    ml.Add(New SwMessage("Moving #" & (j + 1).ToString() & " (" & xEntry.ToString() & ") from col " & i &
                                                         " to " & (i - 1).ToString(), SwMessageType.Warning, 0), SwMessageLevel.Third)
                                End If
                                ' Entries pushed into column i-1 are examined on the next
                                ' iteration, since i decreases toward ColumnMin.
                                tblLayout.MoveEntry(xEntry, i, i - 1)
                            Next
                        End If
                    End If
                    i -= 1
                Loop

                ' Combine columns (pull left) if needed (in the interest of vertical space)
                If tblLayout.ColumnCount() > 8 Then
                    ' Merging happens only when the layout is wider than 8 columns. It trades
                    ' horizontal spread for vertical fill.
                    If intWarningLevel >= 2 Then
                        ml.AddMessage("Merging Back Columns", SwMessageType.Warning, SwMessageLevel.First, 0)
                    End If
                    Dim j As Integer = 0
                    ' j advances only when no merge happens, so column j keeps absorbing its right
                    ' neighbour until the next neighbour no longer fits.
                    Do While j < tblLayout.ColumnMax
                        Dim colFirst As PmAsdBlockLayoutColumn = tblLayout.GetColumn(j)
                        Dim colSecond As PmAsdBlockLayoutColumn = tblLayout.GetColumn(j + 1)
                        ' GetColumn can return Nothing here, and in that case the merge scan
                        ' stops.
                        If colFirst Is Nothing OrElse colSecond Is Nothing Then
                            Exit Do
                        End If
                        ' Free space is the 1500 limit minus the column's current height and one
                        ' extra 48 gap for the block being added. With a first column of 900, the
                        ' free space is 552, so a second column of 500 merges but one of 560 does
                        ' not.
                        Dim intFirstColumnFreeSpace As Integer = 1500 - colFirst.TotalPmGenNodeHeight(48) - 48
                        Dim intSecondColumnHeight As Integer = colSecond.TotalPmGenNodeHeight(48)

                        If intSecondColumnHeight < intFirstColumnFreeSpace Then
                            If intWarningLevel >= 4 Then
                                System.Diagnostics.Debug.WriteLine("Merging (moving right) " & (j + 1) & " into " & j)
                            End If
                            ' Per the debug text, column j+1 is folded into column j. j is not
                            ' advanced, so the new right neighbour is tested against the enlarged
                            ' column.
                            tblLayout.MergeColumns(j, j + 1)
                            If intWarningLevel >= 4 Then
                                System.Diagnostics.Debug.WriteLine(tblLayout.ToString(20))
                            End If
                        Else
                            ' Moves on once the neighbour does not fit, which ends the scan at
                            ' ColumnMax.
                            j += 1
                        End If
                    Loop

                    ' Combine columns (pull right) if needed (in the interest of vertical space)
                    j = 0
                    ' Mirror of the scan above, moving from column 0 toward ColumnMin and folding
                    ' column j-1 into column j.
                    Do While j > tblLayout.ColumnMin
                        Dim colFirst As PmAsdBlockLayoutColumn = tblLayout.GetColumn(j)
                        Dim colSecond As PmAsdBlockLayoutColumn = tblLayout.GetColumn(j - 1)
                        If colFirst Is Nothing OrElse colSecond Is Nothing Then
                            Exit Do
                        End If
                        ' The free-space test is the same as in the rightward scan: 1500 minus the
                        ' height minus 48 must exceed the neighbour's height.
                        Dim intFirstColumnFreeSpace As Integer = 1500 - colFirst.TotalPmGenNodeHeight(48) - 48
                        Dim intSecondColumnHeight As Integer = colSecond.TotalPmGenNodeHeight(48)

                        If intSecondColumnHeight < intFirstColumnFreeSpace Then
                            If intWarningLevel >= 4 Then
                                System.Diagnostics.Debug.WriteLine("Merged (moving left) " & (j - 1) & " into " & j)
                            End If
                            tblLayout.MergeColumns(j, j - 1)
                            If intWarningLevel >= 4 Then
                                System.Diagnostics.Debug.WriteLine(tblLayout.ToString(20))
                            End If
                        Else
                            ' j moves left only when no merge happened, just as in the rightward
                            ' scan.
                            j -= 1
                        End If
                    Loop
                End If

                ' Reports the final column range after the moves and merges, for diagnostics at
                ' warning level 3 and above.
                If intWarningLevel >= 3 Then
                    ml.AddMessage("Column Range: " & tblLayout.ColumnMin.ToString() & " to " & tblLayout.ColumnMax.ToString(),
                                  SwMessageType.Warning, SwMessageLevel.First, 0)
                End If

                boolComplete = True
            Loop
            ' A full garbage collection is forced after the layout passes.
            GC.Collect()
        End Sub

#End Region

        ' *************************************************************************
        '   RelocateAsdPageBlocks()
        ' *************************************************************************
        Private Shared Function RelocateAsdPageBlocks(tblLayout As PmAsdBlockLayoutTable,
                                                      blockPageRoot As VeltaLiaAsdBlockNode) As String
            ' An empty return value signals success. A non-empty value is prefixed with the page
            ' root's type and name before it is returned.
            Dim strError As String = String.Empty
            Dim xEntryPageRoot As PmAsdBlockLayoutEntry
            Dim intColumnCounter As Integer
            Dim intEntryCounter As Integer
            Dim xColumn As PmAsdBlockLayoutColumn
            Dim intColumnHeightOfBlocks As Integer
            Dim intSpaceBeforeBlocksInColumn As Integer
            Dim intSpaceBetweenBlocksInColumn As Integer
            Dim intNewBlockX As Integer
            Dim intNewBlockY As Integer
            Dim intOtherPageBlockPositioning As Integer

            intOtherPageBlockPositioning = 0

            ' The page root's column number becomes a threshold: columns numbered above it get an
            ' extra 80 of X offset. If the root has no entry, the threshold stays 0.
            xEntryPageRoot = tblLayout.FindEntryByBlock(blockPageRoot)
            If xEntryPageRoot IsNot Nothing Then
                intOtherPageBlockPositioning = xEntryPageRoot.Column.ColumnNumber
            End If

            ' The horizontal width of 1420 is shared evenly among all columns and passed to
            ' SwMath.RoundDown with 16. For example, 4 columns gives 355 before that call.
            Dim intAvailableGraphicHorizontalSpace As Integer = SwMath.RoundDown(1420 / tblLayout.ColumnCount(), 16)

            intColumnCounter = 0
            For i As Integer = tblLayout.ColumnMin To tblLayout.ColumnMax
                ' The counter is incremented before the empty-column check, so empty columns still
                ' reserve their horizontal slot and leave a gap.
                intColumnCounter += 1
                xColumn = tblLayout.GetColumn(i)

                ' Skip any page block columns that have no DGN blocks 
                '   (although a PM block might remain)
                If xColumn.Entries.Count = 0 Then
                    ' Empty columns get no positions but still consume a counter step.
                    Continue For
                End If

                ' Note that the graphic space includes the PM Block space (no need for extra)
                ' This is true for pages for which there is a column to the left.  For the case where
                '    there is only one column (no columns to the left), we need to additionally add in
                '    some horizontal space
                If tblLayout.ColumnCount() = 1 Then
                    ' Let only 1-column layouts use the extra space to 
                    '   the right of the center of the page
                    intNewBlockX = 670
                Else
                    ' X is the slot index times the column width plus a 96 margin, plus 80 for
                    ' columns to the right of the root's column. With a width of 352, the third
                    ' slot right of the root gives 2*352+96+80 = 880. A single-column layout uses
                    ' a fixed 670 instead.
                    intNewBlockX = ((intColumnCounter - 1) * intAvailableGraphicHorizontalSpace + 96 +
                                    CInt(SwInteger.IIf(i > intOtherPageBlockPositioning, 80, 0)))
                End If

                ' Calculate the vertical space above, between and below each GM (i.e. subroot) block.
                intColumnHeightOfBlocks = xColumn.TotalPmGenNodeHeight(0)

                ' The space above, between, and below blocks cannot exceed the
                '   amount of the column height that is available minus what the
                '   space required for the blocks themselves.
                intSpaceBetweenBlocksInColumn = CInt((1388 - intColumnHeightOfBlocks) / (xColumn.Entries.Count + 1))
                ' The free height (1388 minus the block heights) is split into Entries.Count+1
                ' gaps and snapped to a multiple of 16. CInt rounds to the nearest value rather
                ' than down. For example, (1388-1000)/4 = 97 and CInt(97/16)*16 = 96. If the
                ' blocks exceed 1388, the gap is negative.
                intSpaceBetweenBlocksInColumn = CInt(intSpaceBetweenBlocksInColumn / 16) * 16

                ' Set the top of space 112 is the minimum amount of space that the top of
                '   the page will be below the top trim bar.  The top space before the
                '   block in the column can be more to vertically-center the column.
                intNewBlockY = 112 + intSpaceBetweenBlocksInColumn

                ' Blocks are placed in the column's entry order, each one below the previous.
                For Each xEntry As PmAsdBlockLayoutEntry In xColumn.Entries
                    Dim block As VeltaLiaAsdBlockNode = xEntry.Block

                    ' Only the page root, when it is a device block, is positioned through its
                    ' children or its shadow object rather than its own element.
                    If block Is blockPageRoot AndAlso block.IsDeviceBlock() Then
                        If block.BlockType.Value <> "SIM" Then
                            ' For non-SIM roots, the child blocks are moved as a group to the new
                            ' X/Y.
                            VeltaLiaNiagaraXmlFile.AsdDevices.MoveAsdChildBlocks(block.PmGenXmlElement,
                                                                             intNewBlockX, intNewBlockY)
                        Else
                            ' Move SIM (Strategy) blocks to the point that it allows the 
                            '   first-level block to be in the correct place (despite the ancillary
                            '   blocks of the first level block being possibly far above it.)
                            intNewBlockY -= block.PmGenAncillaryObjects.TopCursorYOffset
                            ' Make sure that the (main) block can see its type/name connector
                            Dim xElemMainProperties As System.Xml.XmlElement = VeltaLiaNiagaraXmlFile.Node.GetProperties(block.PmGenLonShadowObject)
                            ' For SIM roots, the Y has just been reduced by TopCursorYOffset, and
                            ' the main object goes there. This reduced Y also carries into the
                            ' next block's Y.
                            VeltaLiaNiagaraXmlFile.Node.SetPosition(xElemMainProperties, intNewBlockX, intNewBlockY)
                        End If
                        ' Ancillary objects keep their X/Y offsets relative to the block's new
                        ' position, so they move with it.
                        For Each xAncillaryObject As PmCompilerAncillaryObject In block.PmGenAncillaryObjects
                            Dim xElemProperties As System.Xml.XmlElement = VeltaLiaNiagaraXmlFile.Node.GetProperties(xAncillaryObject.XmlObject)
                            VeltaLiaNiagaraXmlFile.Node.SetPosition(xElemProperties,
                                                                intNewBlockX + xAncillaryObject.XOffset,
                                                                intNewBlockY + xAncillaryObject.YOffset)
                        Next
                    Else
                        ' Ordinary blocks have their own XML element positioned at X/Y, and their
                        ' ancillary objects are then offset from that point.
                        Dim xElemProperties As System.Xml.XmlElement = VeltaLiaNiagaraXmlFile.Node.GetProperties(block.PmGenXmlElement)
                        VeltaLiaNiagaraXmlFile.Node.SetPosition(xElemProperties, intNewBlockX, intNewBlockY)
                        For Each xAncillaryObject As PmCompilerAncillaryObject In block.PmGenAncillaryObjects
                            xElemProperties = VeltaLiaNiagaraXmlFile.Node.GetProperties(xAncillaryObject.XmlObject)
                            VeltaLiaNiagaraXmlFile.Node.SetPosition(xElemProperties,
                                                                intNewBlockX + xAncillaryObject.XOffset,
                                                                intNewBlockY + xAncillaryObject.YOffset)
                        Next
                    End If

                    ' Each later block in the column is shifted 16 right, giving a slight
                    ' stair-step. Y advances by one gap plus the block's own height.
                    intNewBlockX += 16
                    ' Note that we offset the typical 112 by the height of the ancillary
                    '  blocks (which can grow from the name/type property indicator and can
                    '  be negative!) because this way we have space below to fit a block
                    '  that would normally have been placed above ours.
                    intNewBlockY = (intNewBlockY +
                                    (intSpaceBetweenBlocksInColumn +
                                     block.PmGenNodeHeight))
                Next
            Next

            ' The error is prefixed with the root block's type and name only when something set
            ' it.
            If strError <> String.Empty Then
                strError = "Unable to layout ASD Device Page for '" & blockPageRoot.BlockTypeAndName() & "': " & strError
            End If
            Return strError
        End Function

#End Region

        ''' <summary>
        ''' Returns an error string that is empty on success. boolInputSheetGenerated is True only
        ''' when PostGenerateInputSheet succeeds; it stays False when PreGenerateInputSheet reports
        ''' the sheet as already complete.
        ''' </summary>
        Public Shared Function GenerateGcmSchedulesInputSheet(qtGcm As VeltaLiaGcmDeviceNode, strFileName As String,
                                                              boolOverwriteExisting As Boolean, ByRef boolInputSheetGenerated As Boolean,
                                                              boolIncludeDailyBlocks As Boolean) As String
            Dim strError As String = String.Empty
            Dim boolComplete As Boolean
            Dim intExcelRow As Integer
            Dim intWeekBlockCounter As Integer
            Dim xSchedule As VeltaLiaScheduleOssParameters
            Dim xAsdBlockList As VeltaLiaAsdBlockList
            Dim xAsdSchedule As VeltaLiaAsdBlockNode
            Dim strCellValues As String()
            Dim intColCounter As Integer
            Dim intExcelColumn As Integer

            ' The ByRef flag is cleared first, so every early exit leaves it False.
            boolInputSheetGenerated = False

            ' The first ten definitions must line up with the ten strCellValues below. The eight
            ' day columns from (Sun) to (Hol) are filled by day index 0 to 7.
            Dim coldefs As New ColumnDefinitionList
            coldefs.Add(New ColumnDefinition("ScheduleName", "L", -1, 35, True, -1))
            coldefs.Add(New ColumnDefinition("Generate", "C", -1, 35, True, -1))
            coldefs.Add(New ColumnDefinition("ScheduleType", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("DisplayName", "C", -1, 35, True, -1))
            coldefs.Add(New ColumnDefinition("DisplayLocation", "C", -1, 35, True, -1))
            coldefs.Add(New ColumnDefinition("UncDisplayOrder", "C", -1, 35, True, -1))
            coldefs.Add(New ColumnDefinition("EsDisplayOrder", "C", -1, 35, True, -1))
            coldefs.Add(New ColumnDefinition("GcmName", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("GcmBlockType", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("GcmBlockName", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("(Sun)", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("(Mon)", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("(Tues)", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("(Wed)", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("(Thu)", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("(Fri)", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("(Sat)", "C", -1, -1, False, -1))
            coldefs.Add(New ColumnDefinition("(Hol)", "C", -1, -1, False, -1))

            Dim inputsheet As New VeltaLiaCompilerInputSheet
            Dim xlsWb As Microsoft.Office.Interop.Excel.Workbook
            ' PreGenerateInputSheet returns the worksheet and reports through strError and
            ' boolComplete which of the three branches below is taken.
            Dim wksInput As Microsoft.Office.Interop.Excel.Worksheet = inputsheet.PreGenerateInputSheet(qtGcm, strFileName, coldefs,
                                                                                                        boolOverwriteExisting,
                                                                                                        boolComplete, strError)
            ' An error skips generation, and the error is returned as is. Completion returns an
            ' empty string with the flag still False.
            If strError <> String.Empty Then
            ElseIf boolComplete Then
                Return String.Empty
            Else
                xlsWb = SwExcel.Worksheet.GetWorksheetParent(wksInput)

                ' All blocks are loaded before the block list is filtered by type.
                qtGcm.BlockManager("").EnsureAllIsLoaded()

                ' Adding schedules BEFORE regular WEEK schedules to avoid having to recalculate the SWD
                '   schedules and losing them within the input sheet
                ' Add input cells for all schedules containing instance parameter
                intExcelRow = 1
                ' The counter numbers the schedules from 1 and is used for both display-order
                ' columns.
                intWeekBlockCounter = 0
                If boolIncludeDailyBlocks Then
                    ' DAILY blocks are added to the WEEK and OSS blocks only when
                    ' boolIncludeDailyBlocks is set.
                    xAsdBlockList = qtGcm.BlockManager("").BlockList.FindByBlockTypes("WEEK", "OSS", "DAILY")
                Else
                    xAsdBlockList = qtGcm.BlockManager("").BlockList.FindByBlockTypes("WEEK", "OSS")
                End If

                For Each xAsdSchedule In xAsdBlockList
                    intWeekBlockCounter += 1
                    ' Data rows start at row 2, because intExcelRow begins at 1 and is incremented
                    ' before each write.
                    intExcelRow += 1

                    ' Values in column order: the cleaned name from type and block name with an
                    ' "X_" prefix; "X" when the block has a graph page root; the constant "GCM";
                    ' the name written as the Excel formula ="name" so it stays text; an empty
                    ' location; the counter twice; and the GCM name, block type and name.
                    strCellValues = {VeltaLiaNiagaraXmlFile.Node.CleanNodeName(xAsdSchedule.BlockType.Value & "_" & xAsdSchedule.BlockName.Value, "X_"),
                                     SwString.IIf(xAsdSchedule.GraphPageRootBlock IsNot Nothing, "X", ""),
                                     "GCM",
                                     "=""" & xAsdSchedule.BlockName.Value & """",
                                     "",
                                     intWeekBlockCounter.ToString(),
                                     intWeekBlockCounter.ToString(),
                                     qtGcm.GcmName,
                                     xAsdSchedule.BlockType.Value,
                                     "=""" & xAsdSchedule.BlockName.Value & """"}
                    ' Writes the ten values starting at column 1 of the current row.
                    Call SwExcel.Cell.SetCellRowValues(wksInput, intExcelRow, 1, strCellValues)

                    xSchedule = New VeltaLiaScheduleOssParameters(xAsdSchedule)
                    For intColCounter = 0 To 7
                        ' The day columns follow the ten fixed values, so day index 0 (Sun) lands
                        ' in column 11 and index 7 (Hol) lands in column 18.
                        intExcelColumn = strCellValues.Length + intColCounter + 1
                        ' A specified day shows its occupied and vacant times as "hh:mm - hh:mm".
                        ' An unspecified day shows "OFF".
                        If xSchedule.DaySpecified(intColCounter) Then
                            SwExcel.Cell.SetCellValue(wksInput, intExcelRow, intExcelColumn,
                                                      SwDate.Format(xSchedule.OccTime(intColCounter), "hh:mm") & " - " &
                                                      SwDate.Format(xSchedule.VacTime(intColCounter), "hh:mm"))
                        Else
                            SwExcel.Cell.SetCellValue(wksInput, intExcelRow, intExcelColumn, "OFF")
                        End If
                    Next
                Next

                ' intExcelRow is the last row written. It stays 1 when no schedule blocks are
                ' found.
                strError = inputsheet.PostGenerateInputSheet("Schedules", intExcelRow)
                If strError <> String.Empty Then
                Else
                    ' The flag is set only when post-generation returns no error.
                    boolInputSheetGenerated = True
                End If
            End If

            Return strError
        End Function

#Region "Enums"
#End Region

    End Class

End Namespace
