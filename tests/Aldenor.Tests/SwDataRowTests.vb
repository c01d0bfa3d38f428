' Checks the SwDataRow readers on a one-row table that CreateDataTable builds from "name:type"
' specs, along with the bit-filter, CSV and column-check helpers.
Imports Aldenor.Data
Imports Xunit

Public Class SwDataRowTests
  Private Function Row() As DataRow
    Dim dt As DataTable = SwDataTable.CreateDataTable({"Name:String", "Qty:Integer", "Flag:String", "Price:Double"}, ":")
    dt.Rows.Add("Valve", DBNull.Value, "Yes", 2.5)
    Return dt.Rows(0)
  End Function

  <Fact>
  Public Sub ReadsFallBackForNullsMissingColumnsAndBadValues()
    Dim dr As DataRow = Row()
    Assert.Equal(GetType(Integer), dr.Table.Columns("Qty").DataType)
    ' There are two fallbacks. The first is used for a null or unconvertible value (the DBNull Qty
    ' gives 7, the text Name gives -1), and the second for a missing column (NoSuch gives 9).
    Assert.Equal(7, SwDataRow.GetIntegerValue(dr, "Qty", 7, 9))
    Assert.Equal(9, SwDataRow.GetIntegerValue(dr, "NoSuch", 7, 9))
    Assert.Equal(-1, SwDataRow.GetIntegerValue(dr, "Name", -1, 0))
    Assert.True(SwDataRow.GetBooleanValue(dr, "Flag"))
    Assert.Equal(2.5, SwDataRow.GetDoubleValue(dr, "Price"))
    Assert.Equal("Valve", SwDataRow.GetStringValue(dr, "name"))
  End Sub

  <Fact>
  Public Sub BitFilterAndCsv()
    Dim dt As DataTable = SwDataTable.CreateDataTable({"Flags:Integer", "Text:String"}, ":")
    dt.Rows.Add(5, "a,b") : dt.Rows.Add(2, "c")
    ' Only 5, binary 101, has the 4 bit set, while 2 is binary 010, so one row matches.
    Assert.Equal(1, dt.Select(SwDataRow.ExpressionGetBit("Flags", "4")).Length)
    Assert.Equal("Flags,Text" & vbCrLf & "5,""a,b""" & vbCrLf & "2,c" & vbCrLf, SwDataTable.ToCsvString(dt))
    ' HasColumns returns the names that are absent, joined with ", ".
    Assert.Equal("Qty, Cost", SwDataTable.HasColumns(dt, "Flags", "Qty", "Cost"))
  End Sub
End Class
