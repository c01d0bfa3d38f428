' Manages one vertical column of Visio layout entries, each at a row number, with a shared X
' position and the range of rows in use held in RowMin and RowMax. Entries come in through the Add
' overloads and are found by row (Item) or by block. Insert and Remove renumber and shift the
' entries below the affected row so that rows stay contiguous and shape positions follow them.
' RespaceVertically spreads entries evenly over the usable page height. MoveToSubPage re-drops
' every shape onto another page. The row-walking methods expect every row from RowMin to RowMax to
' hold an entry.
Imports System.Linq
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio

Imports Aldenor
Imports Aldenor.Office
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks

Namespace PmToBeMoved
    Public Class PmAsdBlockLayoutColumn
        Public ColumnNumber As Integer = 0
        ''' <summary>
        ''' These start inverted so the first Add sets both bounds to its row; adding row 0 to an
        ''' empty column gives RowMin 0 and RowMax 0.
        ''' </summary>
        Public RowMin As Integer = 100
        Public RowMax As Integer = -100
        Public Entries As New PmAsdBlockLayoutEntryList
        Public SubPage As PmVisioDocument.LayoutVisioPageSubPage
        ''' <summary>
        ''' Backing field for XPos; writing it directly moves no shapes.
        ''' </summary>
        Public mvarXPos As Double

        Public Sub New(ByVal intColumnNumber As Integer)
            ColumnNumber = intColumnNumber
        End Sub

        Public Function Count() As Integer
            Return Entries.Count
        End Function

        ''' <summary>
        ''' Setting XPos moves the pin X of the entries present at that moment; entries added later
        ''' keep their own X unless set, as Insert does.
        ''' </summary>
        Public Property XPos() As Double
            Get
                Return mvarXPos
            End Get
            Set(ByVal Value As Double)
                mvarXPos = Value
                For Each Entry As PmAsdBlockLayoutEntry In Me.Entries
                    Entry.SetPinX(Value)
                Next
            End Set
        End Property    'XPos

        Sub Add(ByVal block As VeltaLiaAsdBlockNode, ByVal intRowNumber As Integer)
            Dim e As New PmAsdBlockLayoutEntry(block, intRowNumber)
            e.Column = Me
            Entries.Add(e)
            If intRowNumber < RowMin Then RowMin = intRowNumber
            If intRowNumber > RowMax Then RowMax = intRowNumber
        End Sub

        ''' <summary>
        ''' Reassigns the row and owning column of an existing entry; it does not take the entry out
        ''' of another column's list.
        ''' </summary>
        Sub Add(ByVal entry As PmAsdBlockLayoutEntry, ByVal intRowNumber As Integer)
            entry.RowNumber = intRowNumber
            entry.Column = Me
            Entries.Add(entry)
            If intRowNumber < RowMin Then RowMin = intRowNumber
            If intRowNumber > RowMax Then RowMax = intRowNumber
        End Sub

        Function Add(ByVal shpExternalPointerList As Visio.Shape, ByVal intRowNumber As Integer) As PmAsdBlockLayoutEntry
            Dim Entry As New PmAsdBlockLayoutEntry(shpExternalPointerList, intRowNumber)
            Entry.Column = Me
            Entries.Add(Entry)
            If intRowNumber < RowMin Then RowMin = intRowNumber
            If intRowNumber > RowMax Then RowMax = intRowNumber
            Return Entry
        End Function

        ''' <summary>
        ''' Linear search returning the first entry with this row, or Nothing when no entry has it.
        ''' </summary>
        Public Function Item(ByVal intRowNumber As Integer) As PmAsdBlockLayoutEntry
            For Each Entry As PmAsdBlockLayoutEntry In Entries
                If Entry.RowNumber = intRowNumber Then Return Entry
            Next
            Return Nothing
        End Function    'Item

        ''' <summary>
        ''' Compares blocks by reference, so only the same block instance matches.
        ''' </summary>
        Function FindEntryByBlock(ByVal block As VeltaLiaAsdBlockNode) As PmAsdBlockLayoutEntry
            For Each Entry As PmAsdBlockLayoutEntry In Entries
                If Entry.Block Is block Then Return Entry
            Next
            Return Nothing
        End Function    'FindEntryByBlock

        ''' <summary>
        ''' Walks rows top to bottom and returns the first row whose shape top lies below dblYPos;
        ''' with tops 10, 7, 4 for rows 0 to 2 and dblYPos 8, row 0 fails (8 &gt; 10 is false) and
        ''' row 1 is returned. If no row qualifies, the result stays RowMin.
        ''' </summary>
        Public Function FindInsertPoint(ByVal dblYPos As Double) As Integer
            FindInsertPoint = Me.RowMin
            For intRowNumber As Integer = Me.RowMin To Me.RowMax
                Dim Entry As PmAsdBlockLayoutEntry = Item(intRowNumber)
                If dblYPos > Entry.ShapeTop Then
                    FindInsertPoint = intRowNumber
                    Exit For
                End If
            Next

        End Function

        ''' <summary>
        ''' Opens a gap at intRowInsertAs as tall as the new shape plus the block spacing, then
        ''' places the new shape at the old top of that row and the column's X.
        ''' </summary>
        Public Function Insert(ByVal shpExternalPointerList As Visio.Shape, ByVal intRowInsertAs As Integer, ByVal attr As VeltaLiaAsdBlockAttributeNode) As PmAsdBlockLayoutEntry
            Dim dblShapeHeight As Double = SwVisioShape.GetCellDoubleValue(shpExternalPointerList, "Prop.ShapeHeight")
            Dim dblBlkHeight As Double = dblShapeHeight + PmVisioPageParameters.BlockVerticalSpacing
            ' The top is read before the shift, because the displaced entry moves down afterwards.
            Dim dblYPos As Double = Item(intRowInsertAs).ShapeTop
            'move all blocks down (from bottom up) to leave space for the block below
            Dim intRowNumber As Integer
            Dim Entry As PmAsdBlockLayoutEntry
            ' Going from the bottom up means each entry moves into a row number already vacated,
            ' so Item never sees two entries with the same row during the loop.
            For intRowNumber = RowMax To intRowInsertAs Step -1
                Entry = Item(intRowNumber)
                Entry.RowNumber += 1
                Entry.AdjustPinY(-dblBlkHeight)
            Next
            Entry = Add(shpExternalPointerList, intRowInsertAs)
            Entry.ExternalPointerListAttribute = attr
            Entry.SetPinX(XPos)
            Entry.SetPinY(dblYPos)
            ' Add leaves RowMax unchanged for a row inside the range, so the increment accounts
            ' for the last entry being pushed down one row.
            RowMax += 1
            Return Entry
        End Function

        ''' <summary>
        ''' Lowest Y of the last row's shape; an empty column reports one unit above the usable page
        ''' height.
        ''' </summary>
        Public Function Bottom() As Double
            Dim PrevEntry As PmAsdBlockLayoutEntry = Item(RowMax)
            If PrevEntry Is Nothing Then
                Return 1 + PmVisioPageParameters.PageHeightUsable
            Else
                Return PrevEntry.ShapeTop - PrevEntry.ShapeHeight
            End If
        End Function

        ''' <summary>
        ''' Closes the gap by moving every later entry up by the distance between the removed
        ''' entry's top and the next entry's top, and renumbering each one a row earlier.
        ''' </summary>
        Sub Remove(ByVal entry As PmAsdBlockLayoutEntry)
            If entry.RowNumber < RowMax Then
                Dim NextBlock As PmAsdBlockLayoutEntry = Item(entry.RowNumber + 1)
                Dim dblDy As Double = entry.ShapeTop - NextBlock.ShapeTop
                For intRowNumber As Integer = entry.RowNumber + 1 To RowMax
                    Dim b As PmAsdBlockLayoutEntry = Item(intRowNumber)
                    b.AdjustPinY(dblDy)
                    b.RowNumber -= 1
                Next
            End If
            If Entries.Contains(entry) Then
                Entries.Remove(entry)
                entry.Column = Nothing
            End If
            ' RowMax is decremented after the shift whether or not the entry was in the list.
            RowMax -= 1
        End Sub    'Remove

        Public Function TotalShapeHeight() As Double
            Dim dblTotalShapeHeight As Double
            For Each Entry As PmAsdBlockLayoutEntry In Entries
                dblTotalShapeHeight += Entry.ShapeHeight
            Next
            Return dblTotalShapeHeight
        End Function

        ''' <summary>
        ''' Sums PmGenNodeHeight over entries that have a block, plus one spacing between each pair;
        ''' three blocks of 40 with spacing 10 give 120 + 2·10 = 140.
        ''' </summary>
        Public Function TotalPmGenNodeHeight(ByVal intVericalBlockSpacing As Integer) As Integer
            Dim intNumBlockDrawed As Integer
            Dim intTotalGenNodeHeight As Integer
            For Each Entry As PmAsdBlockLayoutEntry In Entries
                If Entry.Block IsNot Nothing Then
                    intTotalGenNodeHeight += Entry.Block.PmGenNodeHeight   'accumulate blocks shape height
                    intNumBlockDrawed += 1  'accumulate number of blocks
                End If
            Next
            Return intTotalGenNodeHeight + (intNumBlockDrawed - 1) * intVericalBlockSpacing 'return total blocks total and space in between
        End Function


        Sub RespaceVertically()
            Dim dblUsableHeigt As Double = PmVisioPageParameters.PageHeightUsable
            Dim dblTotalBlockHeights As Double = TotalShapeHeight() 'total shape height, resizable row height not yet taken into account
            Dim dblTotalSpaceAvailAble As Double = dblUsableHeigt - dblTotalBlockHeights
            ' Count + 1 gaps: one above the first entry, one between each pair, one below the
            ' last.
            Dim dblNumberOfBlocksAndSpacers As Double = Entries.Count + 1.0#
            ' With usable height 10, shape heights totalling 6 and 3 entries, each gap is 4 / 4 =
            ' 1.
            Dim dblSpaceBetweenBlocks As Double = dblTotalSpaceAvailAble / dblNumberOfBlocksAndSpacers  'divide up spaces for all rows
            Dim dblTopY As Double = PmVisioPageParameters.PinYTop - dblSpaceBetweenBlocks
            ' Entries are placed in row order regardless of their order in the list.
            For Each Entry As PmAsdBlockLayoutEntry In Entries.Cast(Of PmAsdBlockLayoutEntry)().OrderBy(Function(x) x.RowNumber)
                ' Rounds the position down to a multiple of 0.05, so 7.37 becomes 7.35.
                dblTopY = Math.Floor(dblTopY * 20) / 20
                Entry.SetPinY(dblTopY)
                dblTopY -= Entry.ShapeHeight + dblSpaceBetweenBlocks
            Next
        End Sub 'RespaceVertically

        Public Function AllEntriesAreExtPtrBlocks() As Boolean
            For Each Entry As PmAsdBlockLayoutEntry In Entries         'look to see if all entries are external pointer boxes (no blocks present) 
                If Not Entry.EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock Then Return False
            Next
            Return True
        End Function

        '* This routine needs to move the shape directly, then pass it down, so that
        '* the ShapeBlock, etc can be attached.
        Public Sub MoveToSubPage(ByVal visSubPage As Visio.Page)
            For Each Entry As PmAsdBlockLayoutEntry In Entries
                Dim shp As New SwVisioShape(Entry.Shape)
                Dim dblX As Double = shp.PinX
                Dim dblY As Double = shp.PinY
                ' Drops a copy at the same pin on the sub page, then deletes the original, so the
                ' entry ends up referring only to the new shape.
                Dim shpNew As Visio.Shape = visSubPage.Drop(Entry.Shape, dblX, dblY)
                Entry.Shape.Delete()
                Entry.Shape = shpNew
                ' The Y is applied again through the entry so its own positioning runs on the new
                ' shape.
                Entry.SetPinY(dblY)
                'moving the shape does not attach shapesheet references correctly to the subshape; we must refind them based on name
                If Not Entry.Block Is Nothing Then
                    For Each linkattr As VeltaLiaAsdBlockAttributeNode In Entry.Block.Attributes
                        ' Each attribute's subshape is found again by matching its name against
                        ' the Prop.AttributeName cell of the new shape's subshapes.
                        linkattr.VisShape = SwVisioShape.FindSubShapeByCellValue(shpNew, "Prop.AttributeName", linkattr.AttributeName.Value)
                    Next
                End If
            Next
        End Sub

    End Class

End Namespace
