' Checks how ConvertSql rewrites SQL Server statements for MariaDB, on its own and when followed
' by SplitSql.
Imports Aldenor.Data
Imports Xunit

''' <summary>
''' The MariaDB stand-in's conversions for the Studio's server scripts and system queries.
''' </summary>
Public Class SwDbCommandServerScriptTests

  Private Const Maria As SqlSyntaxFlags = SqlSyntaxFlags.ConvertSqlServerToMariaDb

  <Fact>
  Public Sub CommentsAreDroppedWithTheQuotesAndSemicolonsTheyHold()
    ' The comment's apostrophe and semicolon must go with the comment, or they would open a string
    ' or split a statement. The "--" inside the quoted literal must stay.
    Assert.Equal({"SELECT 'a--b'", "SELECT 2"}, SwDbCommand.SplitSql(SwDbCommand.ConvertSql("-- the server's tables; all" & vbLf & "SELECT 'a--b';" & vbLf & "SELECT 2", Maria)).ToArray())
  End Sub

  <Fact>
  Public Sub CatalogViewsBecomeInformationSchemaTables()
    ' sys.tables becomes a derived table named sys_tables, so the bare * becomes sys_tables.*.
    ' Schema 'dbo' maps to DATABASE(), but the same literal compared with TABLE_NAME is left
    ' alone.
    Dim strSql As String = SwDbCommand.ConvertSql("SELECT name as TableName, * FROM sys.tables ORDER BY TableName", Maria)
    Assert.StartsWith("SELECT name as TableName, sys_tables.* FROM (SELECT TABLE_NAME AS name", strSql)
    Assert.EndsWith("AND TABLE_TYPE = 'BASE TABLE') AS sys_tables ORDER BY TableName", strSql)
    Assert.Equal("SELECT TABLE_TYPE FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = 'dbo'",
                 SwDbCommand.ConvertSql("SELECT TABLE_TYPE FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = 'dbo' AND TABLE_NAME = 'dbo'", Maria))
  End Sub
End Class
