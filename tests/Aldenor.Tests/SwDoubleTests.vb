' Number parsing, arithmetic and formatting helpers are checked, mostly under a de-DE culture
' where the comma is the decimal mark and the dot groups thousands. Each culture change is made
' inside Try and undone in Finally so other tests keep their culture; InCommaCulture does this for
' SwGlobalization's culture and runs the formatting lambda in between. The file ends with a grid
' cell whose image lookup fails, checking that its background is still painted.
Imports System.Globalization
Imports Aldenor.Types
Imports Xunit

Public Class SwDoubleTests
  <Fact>
  Public Sub ParseUsesCurrentCultureOrUsRules()
    Dim saved As CultureInfo = CultureInfo.CurrentCulture
    Try
      CultureInfo.CurrentCulture = New CultureInfo("de-DE")
      ' With no third argument the current culture decides, so "1.234,5" reads as 1234.5; passing
      ' True applies US rules, where "1,234.5" gives the same number and parentheses mean a
      ' negative.
      Assert.Equal(1234.5, SwDouble.Parse("1.234,5"))
      Assert.Equal(1234.5, SwDouble.Parse("1,234.5", 0, True))
      Assert.Equal(-2.5, SwDouble.Parse("(2.5)", 0, True))
      ' Unparsable or blank text returns the second argument, the default.
      Assert.Equal(-1.0, SwDouble.Parse("abc", -1))
      Assert.Equal(7.0, SwDouble.Parse("  ", 7))
    Finally
      CultureInfo.CurrentCulture = saved
    End Try
  End Sub

  <Fact>
  Public Sub DivideAndCompare()
    ' Dividing by zero returns the third argument instead of an infinite result or an exception.
    Assert.Equal(7.0, SwDouble.Divide(1, 0, 7))
    Assert.Equal(0.5, SwDouble.Divide(1, 2))
    Assert.Equal(-1, SwDouble.Compare(1, 2))
    ' A gap of 0.01 counts as different and 0.0001 as close enough, so the tolerance lies between
    ' the two.
    Assert.True(SwDouble.AreNotEqualOrCloseEnough(1, 1.01))
    Assert.False(SwDouble.AreNotEqualOrCloseEnough(1, 1.0001))
    Assert.True(SwDouble.CanCastToIntegerWithoutLoss(3.0))
    Assert.False(SwDouble.CanCastToIntegerWithoutLoss(3.5))
  End Sub

  <Fact>
  Public Sub StandardDeviationAndBinary()
    ' The mean of these eight values is 5, the second argument; squared deviations sum to 32, 32 /
    ' 8 = 4 and its square root is 2, the population deviation.
    Assert.Equal(2.0, SwDouble.StandardDeviation(New List(Of Double) From {2, 4, 4, 4, 5, 5, 7, 9}, 5))
    ' FromBinary reads the eight bytes BitConverter produced back into the same Double.
    Assert.Equal(1.5, SwDouble.FromBinary(BitConverter.GetBytes(1.5)))
  End Sub

  <Fact>
  Public Sub SingleFromBinaryDecodesZero()
    Assert.Equal(0.0F, SwSingle.FromBinary(New Byte() {0, 0, 0, 0}))
  End Sub

  <Fact>
  Public Sub IntegerListRefusesTooWideAllRange()
    Dim strError As String = ""
    ' Asking for every value from 0 to 100000 through the "all" keyword gives an empty list with
    ' an error message rather than a list of that size.
    Assert.Empty(SwInteger.ParseIntegerList("all", 0, 100000, {"All"}, strError))
    Assert.NotEqual("", strError)
  End Sub

  <Fact>
  Public Sub XmlChildNodeTextAsIntegerReadsValue()
    Dim doc As New System.Xml.XmlDocument
    doc.LoadXml("<r><Qty>7</Qty></r>")
    Assert.Equal(7, Aldenor.Xml.SwXml.GetChildNodeTextAsInteger(doc.DocumentElement, "Qty", 1))
  End Sub

  <Fact>
  Public Sub LongParseUsesUsRulesWhenAsked()
    Dim saved As CultureInfo = CultureInfo.CurrentCulture
    Try
      CultureInfo.CurrentCulture = New CultureInfo("de-DE")
      ' The fourth argument True makes "1,234" a grouped thousand even though de-DE would read the
      ' comma as a decimal mark.
      Assert.Equal(1234L, SwLong.Parse("1,234", 0, "", True))
    Finally
      CultureInfo.CurrentCulture = saved
    End Try
  End Sub

  <Fact>
  Public Sub LongParseReportsAnOverflowAsAWarning()
    Dim strWarning As String = ""
    ' A value past Long's range returns the default 7 and fills the ByRef warning text.
    Assert.Equal(7L, SwLong.Parse("99999999999999999999", 7, strWarning))
    Assert.NotEqual("", strWarning)
  End Sub

  <Fact>
  Public Sub NumericUpDownTakesAFractionWrittenWithAnExponent()
    Using nud As New System.Windows.Forms.NumericUpDown With {.DecimalPlaces = 5, .Minimum = 0, .Maximum = 1}
      ' 0.00001 converts to text as 1E-05, so SetValue has to accept exponent notation for the
      ' control to hold it.
      Aldenor.Windows.Forms.SwNumericUpDown.SetValue(nud, 0.00001)
      Assert.Equal(0.00001D, nud.Value)
    End Using
  End Sub

  ''' <summary>fnFormat's result with SwGlobalization's culture set to de-DE (comma decimal, dot grouping), then set back.</summary>
  Private Shared Function InCommaCulture(fnFormat As Func(Of String)) As String
    Dim saved As CultureInfo = SwGlobalization.CurrentCulture
    Try
      SwGlobalization.CurrentCulture = New CultureInfo("de-DE")
      Return fnFormat()
    Finally
      Try
        SwGlobalization.CurrentCulture = saved
      Catch ex As ArgumentException
        ' The invariant culture has no region; the thread's cultures are set back before that throws.
      End Try
    End Try
  End Function

  <Fact>
  Public Sub ColumnNumberFormatKeepsItsDecimalsInACommaCulture()
    ' Two decimals stay in the column format and the comma culture supplies the separator: 1.25
    ' prints as "1,25".
    Assert.Equal("1,25", InCommaCulture(Function() (1.25).ToString(SwGlobalization.GetNumberFormatForColumn(1, 2))))
  End Sub

  <Fact>
  Public Sub SpreadsheetSeparatedFormatUsesPlaceholdersInACommaCulture()
    ' The format uses placeholders, not literal characters, so 1234.5 gets the culture's dot for
    ' grouping and comma for decimals: "1.234,50".
    Assert.Equal("1.234,50", InCommaCulture(Function() (1234.5).ToString(SwGlobalization.SeparatedNumericFlexCelFormatString(2))))
  End Sub

  <Fact>
  Public Sub ColumnPercentFormatKeepsItsDecimalsInACommaCulture()
    ' Contains is used because the culture decides where the percent sign goes; 0.0125 as a
    ' percent reads 1,25.
    Assert.Contains("1,25", InCommaCulture(Function() (0.0125).ToString(SwGlobalization.GetPercentFormatForColumn(1, 2))))
  End Sub

  <Fact>
  Public Sub ComboDialogCellPaintsTheCellWhenItsImageLookupFails()
    Using grid As New System.Windows.Forms.DataGridView With {.Size = New System.Drawing.Size(200, 100), .RowHeadersVisible = False, .ColumnHeadersVisible = False, .AllowUserToAddRows = False}
      grid.Columns.Add(New System.Windows.Forms.DataGridViewColumn(New ImageErrorCell) With {.Width = 150})
      grid.Rows.Add("x")
      ' Both colors are red so the check holds whether the cell draws as selected or not.
      grid.Rows(0).Cells(0).Style.BackColor = System.Drawing.Color.Red
      grid.Rows(0).Cells(0).Style.SelectionBackColor = System.Drawing.Color.Red
      Using bmp As New System.Drawing.Bitmap(200, 100)
        grid.DrawToBitmap(bmp, New System.Drawing.Rectangle(0, 0, 200, 100))
        ' Pixel (100, 10) lies inside the 150-wide cell of the only row, so red there shows the
        ' background was painted although GetDisplayImage returned Nothing.
        Assert.Equal(System.Drawing.Color.Red.ToArgb(), bmp.GetPixel(100, 10).ToArgb())
      End Using
    End Using
  End Sub

  ''' <summary>
  ''' GetDisplayImage always fails with a message; the button handler is left empty since the test
  ''' never clicks it.
  ''' </summary>
  Private Class ImageErrorCell
    Inherits SwDataGridViewComboDialogCell
    Protected Overrides Sub OnEditorButtonClicked(sender As Object, e As SwDataGridViewComboDialog.ValueEditedEventArgs)
    End Sub
    Protected Overrides Function GetDisplayImage(ByRef strError As String) As System.Drawing.Image
      strError = "Image not found"
      Return Nothing
    End Function
  End Class

End Class
