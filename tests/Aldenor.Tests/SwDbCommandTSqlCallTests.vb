' ConvertSql with the SQL Server to MariaDB flag turns EXEC or Execute calls into CALL with
' parenthesized arguments and DATEADD into TIMESTAMPADD, leaving quoted literals untouched.
Imports Aldenor.Data
Imports Xunit

Public Class SwDbCommandTSqlCallTests
  ''' <summary>T-SQL procedure calls and DATEADD in MariaDB's forms; literals keep their commas and keywords.</summary>
  <Fact>
  Public Sub ExecuteBecomesCallAndDateAddTimestampAdd()
    Const Maria As SqlSyntaxFlags = SqlSyntaxFlags.ConvertSqlServerToMariaDb
    Assert.Equal("CALL AddNewFile(7,1, 'a, b.txt', -1 , 'Normal',True,'', '')", SwDbCommand.ConvertSql("Execute AddNewFile 7,1, 'a, b.txt', -1 , 'Normal',True,'', ''", Maria))
    ' Leading whitespace before EXEC is dropped, and a call without arguments still gets an empty
    ' pair of parentheses.
    Assert.Equal("CALL DeleteProject(4)", SwDbCommand.ConvertSql(" EXEC DeleteProject 4", Maria))
    Assert.Equal("CALL sys.sp_refresh()", SwDbCommand.ConvertSql("EXEC sys.sp_refresh", Maria))
    Assert.Equal("UPDATE T SET N = TIMESTAMPADD(minute, I, GetDate()), S = 'DATEADD(x'", SwDbCommand.ConvertSql("UPDATE T SET N = DATEADD(minute, I, GetDate()), S = 'DATEADD(x'", Maria))
  End Sub
End Class
