' SwExpression's evaluator is checked for operator priority, literals, string, date and list
' functions, and for reporting failures as Error-typed SwVariant values instead of exceptions.
' Eval gives each call a fresh symbol table with Qty = 5 and Name = "Widget"; the list test builds
' its own parameters with a lookup table. Identifier helpers are checked to list and swap names
' without touching the rest of the text, and SwVariant casting and keyed collections close the
' file.
Imports Aldenor.Data.Expressions
Imports Aldenor.Types
Imports Xunit

Public Class SwExpressionTests

  Private Shared Function Eval(strExpression As String) As SwVariant
    Dim evalParams As New SwExpressionEvaluateParameters
    evalParams.SymbolTableVariantCollection.Add(New SwVariant(5), "Qty")
    evalParams.SymbolTableVariantCollection.Add(New SwVariant("Widget"), "Name")
    Return SwExpression.Evaluate(strExpression, evalParams)
  End Function

  <Fact>
  Public Sub ArithmeticFollowsOperatorPriority()
    ' Multiplication binds before addition, subtraction groups left to right ((7 - 2) - 1 = 4),
    ' and ^ binds before unary minus, so -2 ^ 2 is -(2 ^ 2) = -4.
    Assert.Equal(7, Eval("1 + 2 * 3").ValInteger)
    Assert.Equal(9, Eval("(1 + 2) * 3").ValInteger)
    Assert.Equal(4, Eval("7 - 2 - 1").ValInteger)
    Assert.Equal(-4.0, Eval("-2 ^ 2").ValDouble)
    ' Division yields 2.5 from the Integer 5, while * and + on integers keep the Integer type.
    Assert.Equal(2.5, Eval("Qty / 2").ValDouble)
    Assert.Equal(SwVariantType.Integer, Eval("Qty * 2 + 1").VariantType)
    Assert.True(Eval("Qty > 3 AND NOT Qty = 4").ValBoolean)
  End Sub

  <Fact>
  Public Sub StringFunctionsAndLiterals()
    ' LEFT and MID count from 1: LEFT of "Widget" for 3 is "Wid" and MID from 4 for 3 is "get".
    Assert.Equal("WID-get", Eval("UCASE(LEFT(Name, 3)) & '-' & LCASE(MID(Name, 4, 3))").ValString)
    ' Double and single quotes both delimit strings, so an apostrophe inside double quotes is
    ' plain text.
    Assert.Equal("it's", Eval("""it's""").ValString)
    Assert.Equal("ab", Eval("'a' + ""b""").ValString)
    ' + joins two strings but adds when one side is a number, turning '5' into 5.
    Assert.Equal(6, Eval("'5' + 1").ValInteger)
    Assert.Equal("big", Eval("IF(Qty > 3, 'big', 'small')").ValString)
    Assert.Equal("One Thousand Two Hundred Five", Eval("INTTOWORDS(1205)").ValString)
  End Sub

  <Fact>
  Public Sub DateLiteralsAndFunctions()
    ' Adding a number to a date adds days; in a leap year 19 of the 30 days finish February and
    ' the other 11 reach into March.
    Assert.Equal(New DateTime(2020, 3, 11), Eval("#2020-02-10# + 30").ValDateTime)
    ' 31 days of January plus 29 of a leap February give 60.
    Assert.Equal(60, Eval("DAYSBETWEEN(#2020-01-01#, #2020-03-01#)").ValInteger)
    Assert.Equal(New DateTime(2024, 2, 29), Eval("MONTHEND(2024, 2)").ValDateTime)
  End Sub

  <Fact>
  Public Sub OutOfRangeDatePartsGiveAnErrorValue()
    ' Month 13 gives an Error value rather than rolling over into the next year.
    Assert.Equal(SwVariantType.Error, Eval("DATE(2020, 13, 1)").VariantType)
    Assert.Equal(SwVariantType.Error, Eval("MONTHSTART(2020, 13)").VariantType)
    Assert.Equal(SwVariantType.Error, Eval("MONTHEND(2020, 13)").VariantType)
  End Sub

  <Fact>
  Public Sub ListFunctionsJoinEveryEntry()
    ' Entries are joined by the third argument, and the last is preceded by that separator, a
    ' space and the fourth argument; the repeated 'a' shows duplicates are kept.
    Assert.Equal("a,b, and c", Eval("SPLITLIST('a;b;c', ';', ',', 'and ')").ValString)
    Assert.Equal("a,b, and a", Eval("SPLITLIST('a;b;a', ';', ',', 'and ')").ValString)

    Dim dt As New System.Data.DataTable
    dt.Columns.Add("Part", GetType(String))
    dt.Columns.Add("Price", GetType(Integer))
    dt.Rows.Add("Valve", 1)
    dt.Rows.Add("Damper", 2)
    Dim evalParams As New SwExpressionEvaluateParameters
    evalParams.LookupTables.Add(New Aldenor.Data.SwLookupTable(dt), "Parts")
    Assert.Equal("Valve;Damper", SwExpression.Evaluate("COLUMNASSTRING(Parts, 'Part', ';')", evalParams).ValString)
    ' The column argument is evaluated per row as an expression, so 'Price * 2' gives 2 and 4.
    Assert.Equal("2;4", SwExpression.Evaluate("COLUMNASSTRING(Parts, 'Price * 2', ';')", evalParams).ValString)
  End Sub

  <Fact>
  Public Sub ErrorsComeBackAsErrorValues()
    ' Division by zero, unknown names, unbalanced parentheses, bad conversions and unterminated
    ' strings all come back as values, with the message in ValString.
    Assert.Equal(SwVariantType.Error, Eval("1 / 0").VariantType)
    Assert.Contains("Can't find value for 'Missing'", Eval("Missing + 1").ValString)
    Assert.Contains("Expecting closing parenthesis", Eval("(1 + 2").ValString)
    Assert.Contains("Invalid parameter #1", Eval("CDBL('abc')").ValString)
    Assert.Equal(SwVariantType.Error, Eval("'unterminated").VariantType)
  End Sub

  <Fact>
  Public Sub IdentifiersAreListedAndSwappedByPosition()
    Dim strError As String = String.Empty
    ' Names are listed once each in order of first appearance, so the second Qty adds nothing.
    Assert.Equal(New List(Of String) From {"Qty", "Price"}, SwExpression.GetIdentifierNames("Qty * Price + Qty", strError))
    ' Swapping replaces each name at its own position in one pass, so a becomes bb and bb becomes
    ' a without the first change feeding the second.
    Assert.Equal("bb + a * bb", SwExpression.SwapIdentifiers("a + bb * a", "a", "bb", strError))
    Assert.Equal(String.Empty, strError)
  End Sub

  <Fact>
  Public Sub IdentifiersAreReplacedInPlaceAfterAnEqualsSignOrLeadingSpace()
    Dim strError As String = String.Empty
    ' A leading equals sign or leading spaces are kept as they are around the replaced names.
    Assert.Equal("=bb + a", SwExpression.SwapIdentifiers("=a + bb", "a", "bb", strError))
    Assert.Equal("  Price * Qty", SwExpression.SwapIdentifiers("  Qty * Price", "Qty", "Price", strError))
    Assert.Equal("= NewName + 1", SwExpression.MapIdentifiers("= OldName + 1", New List(Of String) From {"OldName"}, New List(Of String) From {"NewName"}, strError))
    Assert.Equal(String.Empty, strError)
  End Sub

  <Fact>
  Public Sub ConcatenationBindsLooserThanAddition()
    ' & binds looser than +, so Qty + 1 is worked out to 6 before joining on either side.
    Assert.Equal("Total 6", Eval("'Total ' & Qty + 1").ValString)
    Assert.Equal("6 items", Eval("Qty + 1 & ' items'").ValString)
  End Sub

  <Fact>
  Public Sub VariantCastsAndCollections()
    Dim strError As String = String.Empty
    ' A failed cast returns an Error value and fills strError; the third argument of CastTo caps a
    ' string at that length.
    Assert.Equal(SwVariantType.Error, New SwVariant("abc").CastTo(SwVariantType.Double, strError).VariantType)
    Assert.NotEqual(String.Empty, strError)
    Assert.Equal("ab", New SwVariant("abcdef").CastTo(SwVariantType.String, strError, 2).ValString)
    ' Single quotes inside the text are doubled and the whole is wrapped in quotes.
    Assert.Equal("'O''Neil'", New SwVariant("O'Neil").ToSqlString)
    Dim coll As New SwVariantCollection
    coll.Add(New SwVariant(1), "Key")
    ' Keys are matched without regard to case, so adding "key" after "Key" throws, and a removed
    ' key reads as Nothing.
    Assert.Equal(1, coll("KEY").ValInteger)
    Assert.Throws(Of ArgumentException)(Sub() coll.Add(New SwVariant(2), "key"))
    coll.Remove("key")
    Assert.Null(coll("Key"))
  End Sub

End Class
