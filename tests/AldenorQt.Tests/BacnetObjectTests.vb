' Checks that cloning a BacnetObject carries over an edited Description both for a point read from
' a DataRow and for one built from a name, type and number. The clone of the row-based point
' refers to the very same DataRow, while the clone of the coded point has none.
Imports Aldenor.Qt.PmToBeMoved
Imports Xunit

Public Class BacnetObjectTests
  <Fact>
  Public Sub CloneKeepsTheFieldsAsEdited_WithOrWithoutARow()
    Dim dt As New DataTable
    For Each strColumn As String In {"Name", "Description", "ObjectType", "InstanceNumber"}
      dt.Columns.Add(strColumn)
    Next
    dt.Rows.Add("AI1", "Supply temp", "AnalogInput", "3")

    ' The point reads its fields from the row; Description is then changed on the object only.
    Dim pt As New BacnetObject(dt.Rows(0), String.Empty)
    pt.Description = "Return temp"
    Dim ptClone As BacnetObject = pt.Clone()
    Assert.Equal("Return temp", ptClone.Description)
    ' Assert.Same requires the clone to share the original DataRow, not a copy of it.
    Assert.Same(dt.Rows(0), ptClone.DataRow)

    ' A point built in code has no backing row, so its clone's DataRow must stay Nothing.
    Dim ptCoded As New BacnetObject("AV1", BacnetObjectType.AnalogValue, 7)
    ptCoded.Description = "Setpoint"
    Dim ptCodedClone As BacnetObject = ptCoded.Clone()
    Assert.Equal("AV1", ptCodedClone.Name)
    Assert.Equal("Setpoint", ptCodedClone.Description)
    Assert.Null(ptCodedClone.DataRow)
  End Sub
End Class
