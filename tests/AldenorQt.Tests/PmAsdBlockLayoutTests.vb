Imports Aldenor.Qt.PmToBeMoved
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

Public Class PmAsdBlockLayoutTests
  Private Shared Function NewEntry() As PmAsdBlockLayoutEntry
    Return New PmAsdBlockLayoutEntry(CType(Nothing, Visio.Shape), 0)
  End Function

  <Fact>
  Public Sub ComparersRankEqualExternalPointerListsAsEqual()
    Dim entryA As PmAsdBlockLayoutEntry = NewEntry(),
      entryB As PmAsdBlockLayoutEntry = NewEntry()
    For Each cmp As IComparer(Of PmAsdBlockLayoutEntry) In New IComparer(Of PmAsdBlockLayoutEntry)() {New PmAsdBlockLayoutEntryMoveRightComparer, New PmAsdBlockLayoutEntryMoveLeftComparer}
      Assert.Equal(0, cmp.Compare(entryA, entryA))
      Assert.Equal(0, cmp.Compare(entryA, entryB))
      Assert.Equal(0, cmp.Compare(entryB, entryA))
    Next
  End Sub

  <Fact>
  Public Sub ColumnRespacesItsEntriesTopDownInRowOrder()
    Dim col As New PmAsdBlockLayoutColumn(0)
    Dim entryRow1 As PmAsdBlockLayoutEntry = NewEntry(),
      entryRow0 As PmAsdBlockLayoutEntry = NewEntry()
    col.Add(entryRow1, 1)
    col.Add(entryRow0, 0)
    col.RespaceVertically()
    Assert.True(entryRow0.VirtualPinY > entryRow1.VirtualPinY, entryRow0.VirtualPinY & " / " & entryRow1.VirtualPinY)
  End Sub
End Class
