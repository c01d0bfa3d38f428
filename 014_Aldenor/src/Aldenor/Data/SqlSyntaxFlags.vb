Namespace Aldenor.Data

  ''' <summary>
  ''' How SQL given to a SwDbConnection is rewritten as SwDbCommand runs it (see SwDbCommand.ConvertSql).
  ''' </summary>
  <Flags()>
  Public Enum SqlSyntaxFlags
    None = 0
    ConvertFromAccess = 1
    ConvertAccessToMySql = 2
    ConvertAccessDatesToSqlDates = 4
    NoAsKeyword = 8
    IncludeSqlNumericFormat = 16
    IncludeNames = 32
    ConvertAccessToSqlite = 64
    ConvertSqlServerToMariaDb = 128
  End Enum

End Namespace
