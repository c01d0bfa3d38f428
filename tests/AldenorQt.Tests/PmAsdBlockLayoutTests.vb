' Exercises the block layout bookkeeping. A table holds columns keyed by signed column numbers,
' each column holds entries by row, and two comparers order entries for moves left or right. Every
' entry is built with no Visio shape, so only positions and ordering are tested.
Imports Aldenor.Qt.PmToBeMoved
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

Public Class PmAsdBlockLayoutTests
  Private Shared Function NewEntry() As PmAsdBlockLayoutEntry
    ' CType types Nothing as a Visio shape so the constructor overload that takes a shape is
    ' chosen.
    Return New PmAsdBlockLayoutEntry(CType(Nothing, Visio.Shape), 0)
  End Function

  <Fact>
  Public Sub LayoutTableTracksBothColumnLimits_AndListsAnEmptyOrGappedTable()
    Dim tbl As New PmAsdBlockLayoutTable
    ' A table with no entries still lists one empty string.
    Assert.Equal(New String() {""}, tbl.ToStringList(12).ToArray)

    tbl.Add(NewEntry(), 0, 0)
    Assert.Equal(0, tbl.ColumnMin)
    Assert.Equal(0, tbl.ColumnMax)
    ' Column -1 is not there when column -2 is added, and is still missing when the table is listed.
    tbl.Add(NewEntry(), -2, 1)
    tbl.Add(NewEntry(), 2, 0)
    Assert.Equal(-2, tbl.ColumnMin)
    Assert.Equal(2, tbl.ColumnMax)

    ' Each cell is 12 characters wide. The header covers columns -2 to 2, five cells, so column 2
    ' starts at character 48 and every data row is 60 characters long. Empty cells read {no
    ' block}, including those in the never-added column -1.
    Dim list As List(Of String) = tbl.ToStringList(12)
    Assert.Equal(3, list.Count)
    Assert.Equal("-2", list(0).Substring(0, 12).Trim)
    Assert.Equal("-1", list(0).Substring(12, 12).Trim)
    Assert.Equal("2", list(0).Substring(48, 12).Trim)
    Assert.Equal("{no block}", list(1).Substring(24, 12).Trim)
    Assert.Equal("{no block}", list(2).Substring(0, 12).Trim)
    Assert.All(list.Skip(1), Sub(strRow) Assert.Equal(60, strRow.Length))
  End Sub

  <Fact>
  Public Sub ColumnRespacesItsEntriesTopDownInRowOrder()
    Dim col As New PmAsdBlockLayoutColumn(0)
    Dim entryRow1 As PmAsdBlockLayoutEntry = NewEntry(),
      entryRow0 As PmAsdBlockLayoutEntry = NewEntry()
    col.Add(entryRow1, 1)
    col.Add(entryRow0, 0)
    ' RespaceVertically places entries by row number, not by the order they were added: row 0 must
    ' end up with the higher VirtualPinY.
    col.RespaceVertically()
    Assert.True(entryRow0.VirtualPinY > entryRow1.VirtualPinY, entryRow0.VirtualPinY & " / " & entryRow1.VirtualPinY)
  End Sub

  <Fact>
  Public Sub ComparersRankEqualExternalPointerListsAsEqual()
    Dim entryA As PmAsdBlockLayoutEntry = NewEntry(),
      entryB As PmAsdBlockLayoutEntry = NewEntry()
    ' Both comparers must return 0 for an entry against itself and for two entries with the same
    ' empty pointer lists, in either order.
    For Each cmp As IComparer(Of PmAsdBlockLayoutEntry) In New IComparer(Of PmAsdBlockLayoutEntry)() {New PmAsdBlockLayoutEntryMoveRightComparer, New PmAsdBlockLayoutEntryMoveLeftComparer}
      Assert.Equal(0, cmp.Compare(entryA, entryA))
      Assert.Equal(0, cmp.Compare(entryA, entryB))
      Assert.Equal(0, cmp.Compare(entryB, entryA))
    Next
  End Sub
End Class
