' ConvertSql is checked one dialect rule at a time for each SqlSyntaxFlags value, SplitSql for
' statement splitting, and then SwDbConnection end to end: creating an Access file, running Access
' SQL through it, reading typed values back with SwDataRow and reporting open failures through the
' ByRef error string. Most assertions pair an input statement with its expected rewrite, so each
' one is a worked example of a conversion rule. The connection tests set the shared
' UseOdbcStandIns flag before building a connection.
Imports Aldenor.Data
Imports Xunit

Public Class SwDbCommandTests
  ''' <summary>
  ''' Lite converts Access SQL to SQLite and Maria converts SQL Server SQL to MariaDB; most tests
  ''' below pass one of these two.
  ''' </summary>
  Private Const Lite As SqlSyntaxFlags = SqlSyntaxFlags.ConvertAccessToSqlite
  Private Const Maria As SqlSyntaxFlags = SqlSyntaxFlags.ConvertSqlServerToMariaDb

  <Fact>
  Public Sub DeleteStarLosesTheStar()
    Assert.Equal("DELETE FROM [Parts] WHERE A = 1", SwDbCommand.ConvertSql("DELETE * FROM [Parts] WHERE A = 1", Lite))
    ' The table-qualified form Parts.* is removed as well as a bare star.
    Assert.Equal("DELETE FROM Parts", SwDbCommand.ConvertSql("DELETE Parts.* FROM Parts", Maria))
  End Sub

  <Fact>
  Public Sub AccessDatesBecomeQuotedIsoDates()
    ' An Access #month/day/year time# literal becomes a quoted year-month-day string with a
    ' 24-hour time, while the same text inside single quotes is left alone.
    Assert.Equal("SELECT * FROM T WHERE D >= '2024-12-31 10:30:00'", SwDbCommand.ConvertSql("SELECT * FROM T WHERE D >= #12/31/2024 10:30:00#", Lite))
    ' A date-only literal gains a 00:00:00 time, and the date flag works on its own without the
    ' rest of the Access conversion.
    Assert.Equal("UPDATE T SET D = '2024-01-05 00:00:00'", SwDbCommand.ConvertSql("UPDATE T SET D = #1/5/2024#", SqlSyntaxFlags.ConvertAccessDatesToSqlDates))
    Assert.Equal("SELECT '#1/5/2024#' FROM T", SwDbCommand.ConvertSql("SELECT '#1/5/2024#' FROM T", Lite))
  End Sub

  <Fact>
  Public Sub TopBecomesLimit()
    ' TOP n moves to the end as LIMIT n, also when written TOP(0) and when it follows DISTINCT,
    ' where LIMIT lands after ORDER BY.
    Assert.Equal("SELECT * FROM qryParts WHERE MfgID = 5 LIMIT 1", SwDbCommand.ConvertSql("SELECT TOP 1 * FROM qryParts WHERE MfgID = 5", Lite))
    Assert.Equal("SELECT * FROM [Pz_Parts] LIMIT 0", SwDbCommand.ConvertSql("SELECT TOP(0) * FROM [Pz_Parts]", Maria))
    Assert.Equal("SELECT DISTINCT A FROM T ORDER BY A LIMIT 10", SwDbCommand.ConvertSql("SELECT DISTINCT TOP 10 A FROM T ORDER BY A", Maria))
  End Sub

  <Fact>
  Public Sub StringJoinsBecomePipes()
    ' Ampersands become || only outside bracketed names and quoted strings, so [B & C] and 'R&D'
    ' keep theirs.
    Assert.Equal("SELECT [A] || ' - ' || [B & C] FROM T WHERE N = 'R&D'", SwDbCommand.ConvertSql("SELECT [A] & ' - ' & [B & C] FROM T WHERE N = 'R&D'", Lite))
    ' Under the MariaDB flag a + next to a string literal becomes ||, while a + between a column
    ' and a number stays arithmetic; an & with a number is not a string join and is kept.
    Assert.Equal("SELECT 'a' || Name, A + 1 FROM T", SwDbCommand.ConvertSql("SELECT 'a' + Name, A + 1 FROM T", Maria))
    Assert.Equal("SELECT A & 4 FROM T", SwDbCommand.ConvertSql("SELECT A & 4 FROM T", Maria))
  End Sub

  <Fact>
  Public Sub IdentityAndFunctionsFollowTheEngine()
    ' How @@IDENTITY is rewritten depends on the flag: last_insert_rowid() for SQLite,
    ' LAST_INSERT_ID() for the Access-to-MySQL flag, and unchanged under the MariaDB flag.
    Assert.Equal("INSERT INTO T (A) VALUES (1);SELECT last_insert_rowid()", SwDbCommand.ConvertSql("INSERT INTO T (A) VALUES (1);SELECT @@IDENTITY", Lite))
    Assert.Equal("SELECT @@IDENTITY", SwDbCommand.ConvertSql("SELECT @@IDENTITY", Maria))
    Assert.Equal("SELECT LAST_INSERT_ID()", SwDbCommand.ConvertSql("SELECT @@IDENTITY", SqlSyntaxFlags.ConvertAccessToMySql))
    ' IIf and ISNULL become IF and IFNULL only for MariaDB; the SQLite conversion keeps IIf.
    Assert.Equal("SELECT IF(A > 1, 'x', 'y'), IFNULL(B, 0) FROM T", SwDbCommand.ConvertSql("SELECT IIf(A > 1, 'x', 'y'), ISNULL(B, 0) FROM T", Maria))
    Assert.Equal("SELECT IIf(A > 1, 'x', 'y') FROM T", SwDbCommand.ConvertSql("SELECT IIf(A > 1, 'x', 'y') FROM T", Lite))
    ' Right(x, 3) becomes substr with a negated start, -( 3), which counts three characters back
    ' from the end; VAL becomes a CAST to REAL.
    Assert.Equal("SELECT F FROM V WHERE substr(V.FileName, -( 3)) = 'vsd' ORDER BY CAST(V.PageNumber AS REAL)",
                 SwDbCommand.ConvertSql("SELECT F FROM V WHERE Right(V.FileName, 3) = 'vsd' ORDER BY VAL(V.PageNumber)", Lite))
  End Sub

  <Fact>
  Public Sub SelectIntoCreatesATable()
    ' With an IN clause the target is another file: it is attached under the alias InFile, the
    ' table is created there from the SELECT, and the file is detached, giving three statements
    ' joined by semicolons.
    Assert.Equal("ATTACH DATABASE 'out.mdb' AS InFile;CREATE TABLE InFile.PartsCopy AS SELECT * FROM Parts;DETACH DATABASE InFile",
                 SwDbCommand.ConvertSql("SELECT * INTO PartsCopy IN 'out.mdb' FROM Parts", Lite))
    ' Without IN, SELECT ... INTO becomes CREATE TABLE ... AS SELECT, and bracketed names pass
    ' through for MariaDB.
    Assert.Equal("CREATE TABLE [Log2] AS SELECT A, B FROM [Log]", SwDbCommand.ConvertSql("SELECT A, B INTO [Log2] FROM [Log]", Maria))
  End Sub

  <Fact>
  Public Sub AccessDdlAndSavedQueries()
    ' AUTOINCREMENT grows into INTEGER PRIMARY KEY AUTOINCREMENT for SQLite and MEMO becomes TEXT,
    ' while the MySQL flag turns COUNTER into INT AUTO_INCREMENT PRIMARY KEY, MEMO into LONGTEXT
    ' and brackets into backticks.
    Assert.Equal("CREATE TABLE [V] (PVID INTEGER PRIMARY KEY AUTOINCREMENT, N TEXT, X INTEGER)",
                 SwDbCommand.ConvertSql("CREATE TABLE [V] (PVID AUTOINCREMENT, N MEMO, X INTEGER)", Lite))
    Assert.Equal("CREATE TABLE `V` (ID INT AUTO_INCREMENT PRIMARY KEY, N LONGTEXT)",
                 SwDbCommand.ConvertSql("CREATE TABLE [V] (ID COUNTER, N MEMO)", SqlSyntaxFlags.ConvertAccessToMySql))
    ' Saved Access queries, declared as procedures, become views, both on create and on drop.
    Assert.Equal("CREATE VIEW qryVsdParts AS SELECT * FROM VsdParts", SwDbCommand.ConvertSql("CREATE PROCEDURE qryVsdParts AS SELECT * FROM VsdParts", Lite))
    Assert.Equal("DROP VIEW qryVsdParts", SwDbCommand.ConvertSql("DROP PROCEDURE qryVsdParts", Lite))
  End Sub

  <Fact>
  Public Sub NoAsKeywordKeepsCastAndNoFlagsKeepsAll()
    ' NoAsKeyword drops only the alias AS; the AS inside CAST(... AS INT) belongs to the function
    ' and stays.
    Assert.Equal("SELECT A X, CAST(B AS INT) Y FROM T", SwDbCommand.ConvertSql("SELECT A AS X, CAST(B AS INT) AS Y FROM T", SqlSyntaxFlags.NoAsKeyword))
    ' With no flags the statement, including DELETE * and the # date, comes back unchanged.
    Assert.Equal("DELETE * FROM T WHERE D = #1/5/2024#", SwDbCommand.ConvertSql("DELETE * FROM T WHERE D = #1/5/2024#", SqlSyntaxFlags.None))
  End Sub

  <Fact>
  Public Sub SplitSqlKeepsSemicolonsInLiterals()
    ' Semicolons split statements only outside quotes; the trailing semicolon leaves no empty
    ' entry and the space before the second statement is trimmed.
    Assert.Equal(New List(Of String) From {"INSERT INTO T VALUES ('a;b')", "SELECT 1"}, SwDbCommand.SplitSql("INSERT INTO T VALUES ('a;b'); SELECT 1;"))
  End Sub

  <Fact>
  Public Sub AccessFileRowWrittenAndReadBackThroughSqliteStandIn()
    ' UseOdbcStandIns is a shared setting, so it is set before the SwDbConnection is constructed.
    SwDbConnection.UseOdbcStandIns = True
    Dim strFile As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "aldenor-test-" & Guid.NewGuid.ToString("N") & ".mdb")
    Dim conn As New SwDbConnection(strFile)
    Dim strError As String = ""
    ' CreateNew, like Compact further down, returns an empty string on success.
    Assert.Equal("", conn.CreateNew())
    conn.ExecuteNonQuery("CREATE TABLE [Parts] (PartID AUTOINCREMENT, [Part Name] VARCHAR(50), Made DATETIME, Flag BIT)", strError)
    Assert.Equal("", strError)
    ' The insert mixes Access forms (& join, # date, True) with a trailing SELECT @@IDENTITY in
    ' one batch, so the scalar is the new PartID, 1 in a fresh file.
    Dim intID As Integer = conn.ExecuteScalarInteger("INSERT INTO [Parts] ([Part Name], Made, Flag) VALUES ('Val' & 've', #12/31/2024 10:30:00#, True); SELECT @@IDENTITY", strError)
    Assert.Equal("", strError)
    Assert.Equal(1, intID)
    Dim dr As DataRow = conn.ExecuteDataRow("SELECT TOP 1 * FROM [Parts] WHERE Made > #1/1/2024#", strError)
    Assert.Equal("", strError)
    Assert.Equal("Valve", SwDataRow.GetStringValue(dr, "Part Name"))
    ' The Access date literal stored by the insert comes back through GetDateValue as the same
    ' DateTime.
    Assert.Equal(New Date(2024, 12, 31, 10, 30, 0), SwDataRow.GetDateValue(dr, "Made"))
    Assert.True(SwDataRow.GetBooleanValue(dr, "Flag"))
    ' For a column that does not exist, the fourth argument is returned instead of an exception.
    Assert.Equal("missing", SwDataRow.GetStringValue(dr, "NoSuchColumn", "", "missing"))
    ' ExecuteNonQuery returns the affected row count, 1 here, after DELETE * is converted.
    Assert.Equal(1, conn.ExecuteNonQuery("DELETE * FROM [Parts] WHERE PartID = 1", strError))
    Assert.Equal("", conn.Compact())
    System.IO.File.Delete(strFile)
  End Sub

  <Fact>
  Public Sub DatabaseListReadsPastAnXmlComment()
    Dim xmlDoc As New System.Xml.XmlDocument
    ' The XML comment node ahead of the database element must be skipped rather than read as an
    ' entry, leaving one connection.
    xmlDoc.LoadXml("<databases><!-- parts --><database tag=""Parts"" filename=""/tmp/parts.mdb"" /></databases>")
    Dim strError As String = ""
    Dim coll As SwDbConnectionCollection = SwDbConnectionCollection.LoadXml(xmlDoc.DocumentElement, strError)
    Assert.Equal("", strError)
    Assert.Equal(1, coll.Count)
  End Sub

  <Fact>
  Public Sub MissingAccessFileIsAnError()
    SwDbConnection.UseOdbcStandIns = True
    Dim strError As String = ""
    Dim conn As New SwDbConnection("/nonexistent/folder/none.mdb")
    ' Open returns Nothing and fills strError when the file's folder does not exist;
    ' ExecuteLookupTable fails the same way, so strError is cleared first to show it is set again.
    Assert.Null(conn.Open(strError))
    Assert.StartsWith("Unable to open database connection", strError)
    strError = ""
    Assert.Null(conn.ExecuteLookupTable("Parts", strError))
    Assert.NotEqual("", strError)
  End Sub

  <Fact>
  Public Sub ServerRowWrittenAndReadBackThroughMariaDbStandIn()
    SwDbConnection.UseOdbcStandIns = True
    ' A SQL Server connection string; the statements below use T-SQL forms and bracketed names,
    ' and CREATE TABLE IF NOT EXISTS tolerates a table left by an earlier run.
    Dim conn As New SwDbConnection(SwDbNetProvider.Sql, "Data Source=dbserver;Initial Catalog=aldenortest;Integrated Security=SSPI")
    Dim strError As String = ""
    conn.ExecuteNonQuery("CREATE TABLE IF NOT EXISTS [TestRows] (ID INT AUTO_INCREMENT PRIMARY KEY, [Name] VARCHAR(50))", strError)
    Assert.Equal("", strError)
    Dim intID As Integer = conn.ExecuteScalarInteger("INSERT INTO [TestRows] ([Name]) VALUES ('Dam' + 'per'); SELECT @@IDENTITY", strError)
    Assert.Equal("", strError)
    ' Because rows can remain from earlier runs, only a positive ID is required, and the DELETE
    ' below checks for at least one row.
    Assert.True(intID > 0)
    Dim dr As DataRow = conn.ExecuteDataRow("SELECT TOP 1 [Name], GetDate() AS Now1 FROM [TestRows] ORDER BY ID DESC", strError)
    Assert.Equal("", strError)
    Assert.Equal("Damper", SwDataRow.GetStringValue(dr, "Name"))
    Assert.True(conn.ExecuteNonQuery("DELETE FROM [TestRows] WHERE [Name] = 'Damper'", strError) >= 1)
    Dim cmd As SwDbCommand = conn.Open(strError)
    ' TableExists finds the table though the name is given in lower case; the command returned by
    ' Open keeps its connection until CloseConnection.
    Assert.True(cmd.TableExists("testrows"))
    cmd.CloseConnection()
  End Sub
End Class
