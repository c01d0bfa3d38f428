' Builds and edits a grid of layout entries that places ASD blocks and external pointer list
' shapes on a Visio page. The grid is keyed by a signed column number and a row. Columns sit in a
' Collection, and the table tracks the smallest and largest column number used. Adding entries
' (rather than bare blocks) also sets each shape's pin X and Y from the column's XPos and the page
' parameters. The shared builder walks the block graph out from a page root, putting each block in
' the column equal to minus its root distance. Later passes move, merge, delete or respace columns
' and print the grid as text.
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Visio = Microsoft.Office.Interop.Visio
Namespace PmToBeMoved
Public Class PmAsdBlockLayoutTable

    ''' <summary>
    ''' Columns are kept in a 1-based VB Collection in insertion order, so lookups go by each
    ''' column's ColumnNumber rather than by position, and numbers may be negative.
    ''' </summary>
    Private Property Columns As Collection
    ''' <summary>
    ''' These start values let the first column added, if numbered between -100 and 100, replace
    ''' both bounds; with no columns ColumnMin stays above ColumnMax, so loops from min to max run
    ''' zero times.
    ''' </summary>
    Private mvarColumnMin As Integer = 100,
      mvarColumnMax As Integer = -100

    ''' <summary>
    ''' Linear scan comparing ColumnNumber; it returns Nothing when no column has that number, and
    ''' the Add and AddToColumnBottom callers use that to decide whether to create one.
    ''' </summary>
    Public Overloads Function GetColumn(ByVal intColumn As Integer) As PmAsdBlockLayoutColumn
        For Each col As PmAsdBlockLayoutColumn In Columns
            If col.ColumnNumber = intColumn Then Return col
        Next
        Return Nothing
    End Function

    Public Sub New()
        Columns = New Collection
    End Sub

    ''' <summary>
    ''' Creates the column on first use and widens the tracked bounds; no pin coordinates are set
    ''' here, so the block's position is left to the column.
    ''' </summary>
    Public Overloads Sub Add(block As VeltaLiaAsdBlockNode, ByVal intColumn As Integer, ByVal intRow As Integer)
        Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn)
        If col Is Nothing Then
            col = New PmAsdBlockLayoutColumn(intColumn)
            Columns.Add(col)
            If intColumn < mvarColumnMin Then
                mvarColumnMin = intColumn
            End If
            If intColumn > mvarColumnMax Then
                mvarColumnMax = intColumn
            End If
        End If
        col.Add(block, intRow)
    End Sub

    ''' <summary>
    ''' When the new column extends the table on either side and its two inner neighbours exist, its
    ''' XPos is extrapolated at the same spacing: with column 0 at XPos 5 and column 1 at 8, a new
    ''' column -1 gets 5 - (8 - 5) = 2. Otherwise XPos keeps whatever the column constructor gave
    ''' it.
    ''' </summary>
    Public Overloads Sub Add(entry As PmAsdBlockLayoutEntry, ByVal intColumn As Integer, ByVal intRow As Integer)
        Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn)
        If col Is Nothing Then
            col = New PmAsdBlockLayoutColumn(intColumn)
            Columns.Add(col)
            If intColumn < Me.ColumnMin Then
                If intColumn <= ColumnMax - 2 AndAlso Not GetColumn(intColumn + 1) Is Nothing AndAlso Not GetColumn(intColumn + 2) Is Nothing Then
                    col.XPos = GetColumn(intColumn + 1).XPos - (GetColumn(intColumn + 2).XPos - GetColumn(intColumn + 1).XPos)
                End If
                ColumnMin = intColumn
            End If
            If intColumn > ColumnMax Then
                If intColumn >= ColumnMin + 2 AndAlso Not GetColumn(intColumn - 1) Is Nothing AndAlso Not GetColumn(intColumn - 2) Is Nothing Then
                    col.XPos = GetColumn(intColumn - 1).XPos + (GetColumn(intColumn - 1).XPos - GetColumn(intColumn - 2).XPos)
                End If
                ColumnMax = intColumn
            End If
        End If
        col.Add(entry, intRow)
    End Sub

    ''' <summary>
    ''' A column that does not exist yet is created with the block in row 0; otherwise the block
    ''' goes one row below the column's current RowMax.
    ''' </summary>
    Public Sub AddToColumnBottom(ByVal block As VeltaLiaAsdBlockNode, ByVal intColumn As Integer)
        Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn)
        If col Is Nothing Then
            Me.Add(block, intColumn, 0)
        Else
            col.Add(block, col.RowMax + 1)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the block overload, this one also places the shape. X comes from the column's XPos; Y
    ''' is the page top for a new column, or one BlockVerticalSpacing below the bottom of the entry
    ''' that was last in the column.
    ''' </summary>
    Public Sub AddToColumnBottom(ByVal entry As PmAsdBlockLayoutEntry, ByVal intColumn As Integer)
        Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn)
        If col Is Nothing Then
            Me.Add(entry, intColumn, 0)
            entry.SetPinX(GetColumn(intColumn).XPos)
            entry.SetPinY(PmVisioPageParameters.PinYTop)
        Else
            ' Read before adding, so this is the previous bottom entry; if the column has no item
            ' at RowMax, the new entry falls back to one unit below the page height.
            Dim lastEntry As PmAsdBlockLayoutEntry = col.Item(col.RowMax)
            col.Add(entry, col.RowMax + 1)
            entry.SetPinX(GetColumn(intColumn).XPos)
            If Not lastEntry Is Nothing Then
                entry.SetPinY(lastEntry.ShapeBottom - PmVisioPageParameters.BlockVerticalSpacing)
            Else
                entry.SetPinY(PmVisioPageParameters.PageHeight - 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new entry is built here only when the column is missing, and it is appended there with its
    ''' geometry set. For an existing column, the column's own Insert builds the entry at the
    ''' requested row and its result is returned.
    ''' </summary>
    Public Function InsertInColumn(ByVal shpExternalPointerList As Visio.Shape, ByVal intColumn As Integer, ByVal intRowInsertAs As Integer, _
                                        attr As VeltaLiaAsdBlockAttributeNode) As PmAsdBlockLayoutEntry
        Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn)
        If col Is Nothing Then
            Dim entry As PmAsdBlockLayoutEntry = New PmAsdBlockLayoutEntry(shpExternalPointerList, 0)
            entry.ExternalPointerListAttribute = attr
            AddToColumnBottom(entry, intColumn)
            Return entry
        Else
            Dim retEntry As PmAsdBlockLayoutEntry = col.Insert(shpExternalPointerList, intRowInsertAs, attr)
            Return retEntry
        End If
    End Function

    Public Function Item(ByVal intColumn As Integer, ByVal intRow As Integer) As PmAsdBlockLayoutEntry
        'Returns the PmAsdBlockLayoutEntry at row intRow of column intColumn
        Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn)
        If col Is Nothing Then
            Return Nothing
        Else
            Return col.Item(intRow)
        End If
    End Function

    Public Function ColumnCount() As Integer
        Return Me.Columns.Count
    End Function

    Public Property ColumnMin() As Integer
        Get
            Return mvarColumnMin
        End Get
        Set(value As Integer)
            mvarColumnMin = value
        End Set
    End Property

    Public Property ColumnMax() As Integer
        Get
            Return mvarColumnMax
        End Get
        Set(value As Integer)
            mvarColumnMax = value
        End Set
    End Property

    Public Function RowCount(ByVal intColumn As Integer) As Integer
        Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn)
        If col Is Nothing Then
            Return 0
        Else
            Return col.Count
        End If
    End Function

    Public Function RowMin(ByVal intColumn As Integer) As Integer
        Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn)
        If col Is Nothing Then
            Return 0
        Else
            Return col.RowMin
        End If
    End Function

    ''' <summary>
    ''' Smallest RowMin across all columns; returns Integer.MaxValue when the table has no columns.
    ''' </summary>
    Public Function RowMin() As Integer
        Dim retVal As Integer = Integer.MaxValue
        For Each col As PmAsdBlockLayoutColumn In Columns
            retVal = Math.Min(retVal, col.RowMin)
        Next
        Return retVal
    End Function

    Public Function RowMax(ByVal intColumn As Integer) As Integer
        Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn)
        If col Is Nothing Then
            Return 0
        Else
            Return col.RowMax
        End If
    End Function

    ''' <summary>
    ''' Largest RowMax across all columns; returns Integer.MinValue when the table is empty, which
    ''' ToStringList clamps.
    ''' </summary>
    Public Function RowMax() As Integer
        Dim retVal As Integer = Integer.MinValue
        For Each col As PmAsdBlockLayoutColumn In Columns
            retVal = Math.Max(retVal, col.RowMax)
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' Returns the first match in Collection order, or Nothing if no column holds the block.
    ''' </summary>
    Public Function FindEntryByBlock(ByVal block As VeltaLiaAsdBlockNode) As PmAsdBlockLayoutEntry
        For Each col As PmAsdBlockLayoutColumn In Columns
            Dim entry As PmAsdBlockLayoutEntry = col.FindEntryByBlock(block)
            If Not entry Is Nothing Then Return entry
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Delegates to every entry of every column, in Collection order.
    ''' </summary>
    Public Sub StoreRouterYPos()
        For Each col As PmAsdBlockLayoutColumn In Columns
            For Each entry As PmAsdBlockLayoutEntry In col.Entries
                entry.StoreRouterYPos()
            Next
        Next
    End Sub

    ''' <summary>
    ''' The old column must exist. Appending through the entry overload recomputes the entry's pin X
    ''' and Y for its new column.
    ''' </summary>
    Public Sub MoveEntry(ByVal entry As PmAsdBlockLayoutEntry, ByVal intOldColumn As Integer, ByVal intNewColumn As Integer)
        Dim colFrom As PmAsdBlockLayoutColumn = GetColumn(intOldColumn)
        colFrom.Remove(entry)
        AddToColumnBottom(entry, intNewColumn)
    End Sub

    Public Sub MoveEntriesToVirtualPosition()
        For Each col As PmAsdBlockLayoutColumn In Columns
            For Each entry As PmAsdBlockLayoutEntry In col.Entries
                entry.MoveToVirtualPosition()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Walks every number between the bounds and skips numbers that have no column.
    ''' </summary>
    Public Sub RespaceVertically()
        For intColumn As Integer = ColumnMin To ColumnMax
            RespaceVertically(intColumn)
        Next
    End Sub

    Public Sub RespaceVertically(ByVal intColumn As Integer)
        Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn)
        If col Is Nothing Then Exit Sub
        col.RespaceVertically()
    End Sub

    ''' <summary>
    ''' Always takes the first remaining entry, because MoveEntry removes it from colFrom, so the
    ''' loop ends when colFrom is empty. Entries keep their relative order at the bottom of the
    ''' target, and the emptied column is then deleted, which renumbers the others.
    ''' </summary>
    Public Sub MergeColumns(ByVal intColumnMergeInto As Integer, ByVal intColumnMergeFrom As Integer)
        Dim colFrom As PmAsdBlockLayoutColumn = GetColumn(intColumnMergeFrom)
        Dim colInto As PmAsdBlockLayoutColumn = GetColumn(intColumnMergeInto)
        While colFrom.Entries.Count > 0
            MoveEntry(colFrom.Entries.Item(0), colFrom.ColumnNumber, colInto.ColumnNumber)
        End While
        DeleteColumn(intColumnMergeFrom)
    End Sub

    ''' <summary>
    ''' Closes the gap by shifting columns further from 0 one step towards it, so column 0 keeps its
    ''' number: deleting column 1 from -2..3 turns 2 and 3 into 1 and 2, and ColumnMax becomes 2.
    ''' Deleting column 0 renumbers nothing and leaves both bounds as they are.
    ''' </summary>
    Public Sub DeleteColumn(ByVal intColumnToDelete As Integer)
        Dim colDel As PmAsdBlockLayoutColumn = GetColumn(intColumnToDelete)
        If colDel.ColumnNumber > 0 Then
            For Each curCol As PmAsdBlockLayoutColumn In Columns
                'Renumber columns with larger column numbers

                If curCol.ColumnNumber > colDel.ColumnNumber Then
                    curCol.ColumnNumber -= 1
                End If
            Next
            ColumnMax -= 1
        ElseIf colDel.ColumnNumber < 0 Then
            For Each curCol As PmAsdBlockLayoutColumn In Columns
                'Renumber columns with smaller column numbers

                If curCol.ColumnNumber < colDel.ColumnNumber Then
                    curCol.ColumnNumber += 1
                End If
            Next
            ColumnMin += 1
        End If

        ' The Collection is 1-based and has no keys here, so the column is found by reference and
        ' removed by its position.
        For intColumn As Integer = 1 To Columns.Count
            If Columns(intColumn) Is colDel Then
                Columns.Remove(intColumn)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shared builder for one block list. Every non-root block has LayoutFlag cleared and is put in
    ''' queue, which ends up holding only the blocks the graph walk never reaches.
    ''' </summary>
    Public Shared Function CreateGcmBlockLayoutTable(ByVal listBlocks As VeltaLiaAsdBlockList, ByVal blockPageRoot As VeltaLiaAsdBlockNode, ByRef strError As String) As PmAsdBlockLayoutTable
        'Arrange blocks in parent-child relation.
        'Children need to be on the level layer deeper than the parent.
        'Take each block in turn, putting the child on the next column (intColumn -1 for one 
        'layer deeper, intColumn + 1 for a layer up).
        Dim GcmLayout As New PmAsdBlockLayoutTable,
            queue As New VeltaLiaAsdBlockList(listBlocks.BlockFormat),
            queueSameLevel As VeltaLiaAsdBlockQueue,
            queueNextLevel As VeltaLiaAsdBlockQueue

        For Each block As VeltaLiaAsdBlockNode In listBlocks
            If Not block Is blockPageRoot Then
                block.LayoutFlag = False
                queue.Add(block)
            End If
        Next
        ' Without a page root no graph walk is done: fewer than 25 blocks go into column 0,
        ' otherwise a near-square grid is built.
        If blockPageRoot Is Nothing Then
            If listBlocks.Count < 25 Then
                'Column layout for a few blocks
                For Each block As VeltaLiaAsdBlockNode In listBlocks
                    GcmLayout.AddToColumnBottom(block, 0)
                Next
                Return GcmLayout
            Else
                'Matrix layout for many blocks
                Dim intColumns As Integer = CInt(Math.Ceiling(Math.Sqrt(listBlocks.Count)))
                For intBlock As Integer = 0 To listBlocks.Count - 1
                    Dim intColumn As Integer = intBlock \ intColumns
                    GcmLayout.AddToColumnBottom(listBlocks.Item(intBlock), intColumn)
                Next
                Return GcmLayout
            End If
        End If

        ' The root is fixed at column 0, row 0 and marked as laid out, so no later step places it
        ' again.
        GcmLayout.Add(blockPageRoot, 0, 0)
        blockPageRoot.LayoutFlag = True
        queueSameLevel = New VeltaLiaAsdBlockQueue
        queueNextLevel = New VeltaLiaAsdBlockQueue
        queueSameLevel.Enqueue(blockPageRoot)
        ' Alternates two phases until both queues are empty. The inner loop follows input
        ' attributes down to children; then a single block from queueNextLevel is checked for
        ' parents, which are fed back into queueSameLevel.
        Do While queueSameLevel.Count > 0 Or queueNextLevel.Count > 0

            Do While queueSameLevel.Count > 0
                'Process queue on the same level, putting children on next level
                Dim blockSameLevel As VeltaLiaAsdBlockNode = queueSameLevel.Dequeue
                For Each attrOut As VeltaLiaAsdBlockAttributeNode In blockSameLevel.Attributes
                    If attrOut.AttributeType.Value = "I" Then
                        Dim blockChild As VeltaLiaAsdBlockNode = attrOut.ValueAsPointedToBlock(listBlocks, "")
                        If Not blockChild Is Nothing Then
                            If Not blockChild.LayoutFlag AndAlso blockChild.GraphPageRootDistance = blockSameLevel.GraphPageRootDistance + 1 Then
                                'Siamo in coda perchè quelli di sopra sono gia stati calcolati ma i figli no.
                                Dim intChildColumn As Integer = -1 * blockChild.GraphPageRootDistance
                                GcmLayout.AddToColumnBottom(blockChild, intChildColumn)
                                blockChild.LayoutFlag = True
                                queue.Remove(blockChild)
                                ' Enqueuing on the same queue expands the child's own children
                                ' within this inner loop, before any parent search runs.
                                queueSameLevel.Enqueue(blockChild)
                            End If
                        End If

                    End If
                Next
                ' Each processed block is handed to the parent phase afterwards.
                queueNextLevel.Enqueue(blockSameLevel)
            Loop

            If queueNextLevel.Count > 0 Then
                'Process queue on the next level, putting parents on the same level
                Dim blockNextLevel As VeltaLiaAsdBlockNode = queueNextLevel.Dequeue
                For Each attrOut As VeltaLiaAsdBlockAttributeNode In blockNextLevel.Attributes
                    ' For each output attribute, reverse graph links ending at that attribute
                    ' identify source blocks. A source is placed only if it is unplaced, shares
                    ' this block's page root and is one step closer to the root.
                    If attrOut.AttributeType.Value = "O" Then
                        For Each graphLink As PmGraphLink In blockNextLevel.GraphLinksRev
                            If graphLink.DestAttribute Is attrOut AndAlso _
                                Not graphLink.SourceBlock.LayoutFlag AndAlso _
                                graphLink.SourceBlock.GraphPageRootBlock Is blockNextLevel.GraphPageRootBlock AndAlso _
                                graphLink.SourceBlock.GraphPageRootDistance = blockNextLevel.GraphPageRootDistance - 1 Then
                                Dim intParentColumn As Integer = -1 * graphLink.SourceBlock.GraphPageRootDistance
                                GcmLayout.AddToColumnBottom(graphLink.SourceBlock, intParentColumn)
                                graphLink.SourceBlock.LayoutFlag = True
                                queue.Remove(graphLink.SourceBlock)
                                ' Placed parents go back to queueSameLevel, so their children are
                                ' expanded on the next pass of the outer loop.
                                queueSameLevel.Enqueue(graphLink.SourceBlock)
                            End If
                        Next

                    End If
                Next
            Else
                'la coda del livello superiore sempre vuota. Notivo: l'ultimo livello non ha comunque figli. E' ok
            End If
        Loop

        If queue.Count > 0 Then
            ' Blocks the walk never reached are stacked at the bottom of the leftmost column.
            For Each block As VeltaLiaAsdBlockNode In queue
                'Elementi non cablati
                GcmLayout.AddToColumnBottom(block, GcmLayout.ColumnMin)
            Next
        End If
        Return GcmLayout
    End Function

    ''' <summary>
    ''' Builds the table for the first index, then builds each later index on its own and appends it
    ''' with MergeLayoutTable. A non-empty strError after any build stops the loop and returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function CreateGcmBlockLayoutTable(ByVal collBlocks() As VeltaLiaAsdBlockList, ByVal blockPageRoot() As VeltaLiaAsdBlockNode, _
        ByVal intIndexStart As Integer, ByVal intIndexEnd As Integer, ByRef strError As String) As PmAsdBlockLayoutTable
        Dim GcmLayout As PmAsdBlockLayoutTable = CreateGcmBlockLayoutTable(collBlocks(intIndexStart), blockPageRoot(intIndexStart), strError)
        If strError <> "" Then
            Return Nothing
        End If

        Dim intIndex As Integer

        For intIndex = intIndexStart + 1 To intIndexEnd
            Dim nextBlockLayout As PmAsdBlockLayoutTable = CreateGcmBlockLayoutTable(collBlocks(intIndex), blockPageRoot(intIndex), strError)
            If strError <> "" Then
                Return Nothing
            End If
            GcmLayout.MergeLayoutTable(nextBlockLayout)
        Next
        Return GcmLayout
    End Function

    ''' <summary>
    ''' Copies column by column and row by row from RowMin to RowMax, appending each block to the
    ''' bottom of the same column number here, so the copied rows land below the existing entries.
    ''' Only the block is carried over, not the entry's geometry.
    ''' </summary>
    Public Function MergeLayoutTable(ByVal tblLayout2 As PmAsdBlockLayoutTable) As String
        'To merge two PmAsdBlockLayoutTable

        Dim strError As String = String.Empty
        For intColumn2List As Integer = tblLayout2.ColumnMin To tblLayout2.ColumnMax
            Dim col2 As PmAsdBlockLayoutColumn = tblLayout2.GetColumn(intColumn2List)
            For intRow2List As Integer = col2.RowMin To col2.RowMax
                Me.AddToColumnBottom(col2.Item(intRow2List).Block, intColumn2List)
            Next
        Next

        Return strError
    End Function

    ''' <summary>
    ''' Builds one header line of centred column numbers, followed by one line per row from 0 to
    ''' RowMax, with each cell padded to intColumnWidth.
    ''' </summary>
    Public Function ToStringList(ByVal intColumnWidth As Integer) As List(Of String)
        ' Clamping RowMax to -1 gives an empty row array when there are no columns. The elements
        ' start as Nothing, which VB concatenation treats as empty.
        Dim retVal As List(Of String),
            strHeaderRow As String = String.Empty,
            strDataRow As String() = New String(Math.Max(RowMax(), -1)) {},
            strWhiteColumn As String = Aldenor.Types.SwString.StrRepeat(" ", intColumnWidth)

        For intColumn As Integer = ColumnMin To ColumnMax
            ' bIsCellEmpty is rebuilt for each column; a row's flag is set True once an entry of
            ' this column fills that row.
            Dim col As PmAsdBlockLayoutColumn = GetColumn(intColumn),
                bIsCellEmpty(RowMax()) As Boolean

            strHeaderRow &= Aldenor.Types.SwString.StrPadCenter(intColumn.ToString, intColumnWidth, " ")
            If Not col Is Nothing Then
                For Each entry As PmAsdBlockLayoutEntry In col.Entries
                    If Not entry.Block Is Nothing Then
                        strDataRow(entry.RowNumber) &= Aldenor.Types.SwString.StrPadLeft(entry.Block.BlockTypeAndName, intColumnWidth, " ")
                    Else
                        strDataRow(entry.RowNumber) &= Aldenor.Types.SwString.StrPadLeft("{no block}", intColumnWidth, " ")
                    End If
                    bIsCellEmpty(entry.RowNumber) = True
                Next
            End If

            ' Rows that got no entry from this column are padded with blanks, so later columns
            ' stay aligned.
            For intRow = 0 To RowMax()
                If Not bIsCellEmpty(intRow) Then
                    strDataRow(intRow) &= strWhiteColumn
                End If
            Next

        Next

        retVal = New List(Of String)
        retVal.Add(strHeaderRow)
        retVal.AddRange(strDataRow)
        Return retVal
    End Function

    ''' <summary>
    ''' Joins the lines from ToStringList, each followed by a line terminator.
    ''' </summary>
    Public Overloads Function ToString(ByVal intColumnWidth As Integer) As String
        Dim sb As New System.Text.StringBuilder
        For Each strLine As String In ToStringList(intColumnWidth)
            sb.AppendLine(strLine)
        Next
        Return sb.ToString
    End Function

End Class

End Namespace
