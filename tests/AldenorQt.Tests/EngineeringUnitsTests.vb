' Checks the engineering units table and the parsing of linkable point format strings. NewTable
' fills a table with two rows, and the format tests put that table in GlobalTable for their
' duration, since parsing an analog format string looks its units up there. The saved table is put
' back in Finally so later tests see the original.
Imports Aldenor.Qt.Compiler.VeltaLiaCompilerLinkablePoints
Imports Aldenor.Qt.Types
Imports Xunit

Public Class EngineeringUnitsTests
  ''' <summary>
  ''' Builds a table whose entries come only from the two rows added below; the file path given is
  ''' never created, and the error text from the constructor is not checked.
  ''' </summary>
  Private Shared Function NewTable() As VeltaLiaEngineeringUnitsTable
    Dim strError As String = String.Empty
    Dim table As New VeltaLiaEngineeringUnitsTable(IO.Path.Combine(IO.Path.GetTempPath(), "no such units table.xls"), "Units Table", strError)
    Dim dt As New DataTable
    For Each strColumn As String In {"UnitsIndex", "Description", "NiagaraEngUnitsEnum", "GcmUnits", "SignalUnits", "Precision"}
      dt.Columns.Add(strColumn)
    Next
    ' The GcmUnits column holds several spellings separated by commas, and Precision gives the
    ' digits reported for those units.
    dt.Rows.Add("64", "degrees Fahrenheit", "fahrenheit", "DEG F,DEGF", "DegF", "1")
    dt.Rows.Add("98", "percent", "percent", "%,PCT", "%", "0")
    For Each dr As DataRow In dt.Rows
      table.Entries.Add(New VeltaLiaEngineeringUnitsTableEntry(dr))
    Next
    Return table
  End Function

  <Fact>
  Public Sub UnitsAreFoundByEachSpelling()
    Dim table As VeltaLiaEngineeringUnitsTable = NewTable()
    Dim intPrecision As Integer = -1
    Dim strError As String = String.Empty
    ' "degf" matches the spelling DEGF without regard to case and reports precision 1 from the row
    ' for index 64.
    Assert.Equal(64, table.FindByGcmUnits("degf", intPrecision, strError).UnitsIndex)
    Assert.Equal(1, intPrecision)
    Assert.Equal("", strError)
    Assert.Null(table.FindByGcmUnits("PSI", intPrecision, strError))
    ' An unknown spelling gives Nothing and an error that names it.
    Assert.Equal("Unknown GCM units 'PSI'", strError)
    Dim boolNonStandard As Boolean
    Assert.Equal(98, table.FindBySignalUnits("%", boolNonStandard).UnitsIndex)
    Assert.False(boolNonStandard)
    Assert.Null(table.FindBySignalUnits("Volts", boolNonStandard))
    ' Units not in the table give Nothing and set the non-standard flag.
    Assert.True(boolNonStandard)
    ' The display string joins the index and the description with " - ".
    Assert.Equal("64 - degrees Fahrenheit", table.FindByIndex(64).DisplayString)
  End Sub

  <Fact>
  Public Sub PointFormatStringsSetTheDataType()
    Dim saved As VeltaLiaEngineeringUnitsTable = VeltaLiaEngineeringUnitsTable.GlobalTable
    VeltaLiaEngineeringUnitsTable.GlobalTable = NewTable()
    Try
      ' "Analog.64.1" names units index 64 and precision 1, shown as that row's third column with
      ' the precision in brackets.
      Dim fmt As LinkablePointFormatInfo = LinkablePointFormatInfo.FromLpFormatString("Analog.64.1")
      Assert.Equal(VeltaLiaEngineeringPointDataType.Analog, fmt.DataType)
      Assert.Equal("fahrenheit (1)", fmt.ToString)
      ' For a binary format the On and Off texts are shown as "Open / Closed".
      fmt = LinkablePointFormatInfo.FromLpFormatString("B.On=Open;Off=Closed")
      Assert.Equal(VeltaLiaEngineeringPointDataType.Binary, fmt.DataType)
      Assert.Equal("Open / Closed", fmt.ToString)
      ' Both "," and ";" separate the states, the entry "*" marks Fault as the default, and the
      ' default is not among the 3 values counted; the second value, Low, holds 10.
      fmt = LinkablePointFormatInfo.FromLpFormatString("M.Off=0,Low=10;High=30,Fault=*")
      Assert.Equal(VeltaLiaEngineeringPointDataType.Multistate, fmt.DataType)
      Assert.Equal(3, fmt.MultistateValues.Count)
      Assert.Equal(10, fmt.MultistateValues(1).IntegerValue)
      Assert.Equal("Fault", fmt.MultistateValues.DefaultEntry.DisplayValue)
      ' A clone must count as equivalent to the format it came from.
      Assert.True(fmt.IsEquivalentTo(fmt.Clone))
      Dim strError As String = String.Empty
      ' The single-letter form is read as Analog but lacks the precision part, so it is refused
      ' and the data type is left Unknown.
      fmt = LinkablePointFormatInfo.FromLpFormatString("A.64", strError)
      Assert.StartsWith("Invalid Analog format string 'A.64'", strError)
      Assert.Equal(VeltaLiaEngineeringPointDataType.Unknown, fmt.DataType)
    Finally
      VeltaLiaEngineeringUnitsTable.GlobalTable = saved
    End Try
  End Sub
End Class
