' Exercises SwMessageCollection's indenting, counting, flag merging and log text, then SwCursor's
' stepping and wrapping across a grid of fixed-size cells.
Imports Aldenor.Types
Imports Xunit

Public Class SwMessageCollectionTests
  <Fact>
  Public Sub IndentsCountsAndMergedFlags()
    Dim ml As New SwMessageCollection
    ml.Add(New SwMessage("Start"))
    ml.IndentLevel += 1
    ml.Add(Nothing)
    ml.AddMessage("Careful", SwMessageType.Warning)
    Dim sub1 As New SwMessageCollection With {.Flags = SwMessageCollectionFlags.AbortScript}
    sub1.AddError("Broke")
    ' Merging a sub-list with SwAddIndent.Yes brings in its error count, ORs its AbortScript flag
    ' into ml's flags and nests its lines one level below the current indent.
    ml.AddList(sub1, SwAddIndent.Yes)
    Assert.Equal(1, ml.ErrorCount)
    Assert.Equal(1, ml.WarningCount)
    Assert.Equal("Broke", ml.GetFirstError.Message)
    Assert.True((ml.Flags And SwMessageCollectionFlags.AbortScript) <> 0)
    ' Each indent level adds four spaces: the Nothing entry becomes a blank line at level 1, the
    ' warning sits at level 1 and the merged error at level 2.
    Assert.Equal("Start|    |    Warning: Careful|        Error: Broke|", ml.GetMessageLog(False, "|"))
    ml.IndentLevel = 0
    ' With IndentLevel back at 0, SwMessageLevel.Second still places this message at indent 1.
    ml.Add(New SwMessage("Field"), SwMessageLevel.Second)
    Assert.Equal(1, ml.Last.IndentLevel)
  End Sub

  <Fact>
  Public Sub CursorWrapsToItsWrapColumn()
    ' Starting at X 64, one step of 96 gives X 160; the second step wraps X back to 16, the eighth
    ' argument, and moves Y down by 96, from 64 to 160.
    Dim c As New SwCursor(64, 64, 200, 1000, 96, 96, SwCursor.MoveDirections.XLTR__YTTB, 16, 0)
    c.MoveNext()
    Assert.Equal(160, c.XInt)
    c.MoveNext()
    Assert.Equal(16, c.XInt)
    Assert.Equal(160, c.YInt)
    ' In the vertical direction, two steps are expected to leave the cursor one column to the
    ' right (X 10) and back at the top (Y 0).
    Dim v As New SwCursor(0, 0, 100, 100, 10, 60, SwCursor.MoveDirections.Vertical)
    v.MoveNext()
    v.MoveNext()
    Assert.Equal(10, v.XInt)
    Assert.Equal(0, v.YInt)
  End Sub
End Class
