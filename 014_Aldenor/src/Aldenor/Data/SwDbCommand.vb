Imports System.Data.Common
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Aldenor.Data

  ''' <summary>
  ''' The command of an open SwDbConnection (SwDbConnection.Open). SQL runs here, rewritten by the
  ''' connection's SqlSyntaxFlags and, on the ODBC stand-ins, for SQLite or MariaDB.
  ''' </summary>
  Public Class SwDbCommand

    Public Property Connection As SwDbConnection
    Public Property OleDbCmd As System.Data.OleDb.OleDbCommand
    Public Property OdbcCmd As System.Data.Odbc.OdbcCommand
    Public Property SqlCmd As System.Data.SqlClient.SqlCommand

    Public Sub New(conn As SwDbConnection)
      Connection = conn
    End Sub

    Public ReadOnly Property DbCmd As DbCommand
      Get
        If OdbcCmd IsNot Nothing Then Return OdbcCmd
        If SqlCmd IsNot Nothing Then Return SqlCmd
        Return OleDbCmd
      End Get
    End Property

    ''' <summary>
    ''' The syntax SQL is converted with: the connection's flags, plus the engine of an ODBC stand-in.
    ''' </summary>
    Public ReadOnly Property SyntaxFlags As SqlSyntaxFlags
      Get
        Dim flags As SqlSyntaxFlags = Connection.SqlSyntaxFlags
        If OdbcCmd IsNot Nothing AndAlso Connection.OdbcStandInConnectionString() <> "" Then
          Select Case SwDbNetProviderInfo.GetBaseNetProvider(Connection.NetProvider)
            Case SwDbBaseNetProvider.OleDb : flags = flags Or SqlSyntaxFlags.ConvertAccessToSqlite
            Case SwDbBaseNetProvider.Sql : flags = flags Or SqlSyntaxFlags.ConvertSqlServerToMariaDb
          End Select
        End If
        Return flags
      End Get
    End Property

    ''' <summary>
    ''' Binds the values, in order, to the command's "?" placeholders; Nothing is sent as NULL.
    ''' </summary>
    Public Sub SetParameters(values As IEnumerable)
      DbCmd.Parameters.Clear()
      For Each value As Object In values
        Dim p As DbParameter = DbCmd.CreateParameter()
        p.Value = If(value, DBNull.Value)
        ' The SQLite ODBC driver refuses a Decimal parameter; it stores the number as REAL anyway.
        If TypeOf value Is Decimal AndAlso (SyntaxFlags And SqlSyntaxFlags.ConvertAccessToSqlite) <> 0 Then p.Value = CDbl(value)
        DbCmd.Parameters.Add(p)
      Next
    End Sub

    Public Sub CloseConnection()
      Connection.Close()
    End Sub

    Public Function ExecuteNonQuery(strSql As String, Optional ByRef strError As String = "") As Integer
      Return Execute(strSql, strError, Function(cmd) cmd.ExecuteNonQuery())
    End Function

    Public Function ExecuteDataTable(strSql As String, strTableName As String, Optional ByRef strError As String = "") As DataTable
      Return Execute(strSql, strError, Function(cmd)
                                         Dim dt As New DataTable(strTableName)
                                         NewAdapter(cmd).Fill(dt)
                                         Return dt
                                       End Function)
    End Function

    ''' <summary>
    ''' The first row, or Nothing (with strError empty) when the query returns none.
    ''' </summary>
    Public Function ExecuteDataRow(strSql As String, strTableName As String, Optional ByRef strError As String = "") As DataRow
      Dim dt As DataTable = ExecuteDataTable(strSql, strTableName, strError)
      If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
      Return dt.Rows(0)
    End Function

    ''' <summary>
    ''' The first column of the first row; Nothing for no row, a null value or an error.
    ''' </summary>
    Public Function ExecuteScalar(strSql As String, Optional ByRef strError As String = "") As Object
      Dim obj As Object = Execute(strSql, strError, Function(cmd) cmd.ExecuteScalar())
      If TypeOf obj Is DBNull Then Return Nothing
      Return obj
    End Function

    Private Function ExecuteScalarAs(Of T)(strSql As String, ByRef strError As String, tDefault As T) As T
      Dim obj As Object = ExecuteScalar(strSql, strError)
      If obj Is Nothing OrElse strError <> "" Then Return tDefault
      Try
        If GetType(T) Is GetType(Guid) AndAlso TypeOf obj Is String Then obj = New Guid(CStr(obj))
        If GetType(T) Is GetType(Date) AndAlso TypeOf obj Is String Then obj = Date.Parse(CStr(obj), CultureInfo.InvariantCulture)
        Return CType(obj, T)
      Catch ex As Exception
        strError = ex.Message
        Return tDefault
      End Try
    End Function

    Public Function ExecuteScalarBoolean(strSql As String, ByRef strError As String, Optional boolDefault As Boolean = False) As Boolean
      Return ExecuteScalarAs(strSql, strError, boolDefault)
    End Function

    Public Function ExecuteScalarInteger(strSql As String, ByRef strError As String, Optional intDefault As Integer = 0) As Integer
      Return ExecuteScalarAs(strSql, strError, intDefault)
    End Function

    Public Function ExecuteScalarLong(strSql As String, ByRef strError As String, Optional lngDefault As Long = 0) As Long
      Return ExecuteScalarAs(strSql, strError, lngDefault)
    End Function

    Public Function ExecuteScalarDouble(strSql As String, ByRef strError As String, Optional dblDefault As Double = 0) As Double
      Return ExecuteScalarAs(strSql, strError, dblDefault)
    End Function

    Public Function ExecuteScalarString(strSql As String, ByRef strError As String, Optional strDefault As String = "") As String
      Return ExecuteScalarAs(strSql, strError, strDefault)
    End Function

    Public Function ExecuteScalarDate(strSql As String, ByRef strError As String, Optional dtDefault As Date = Nothing) As Date
      Return ExecuteScalarAs(strSql, strError, dtDefault)
    End Function

    Public Function ExecuteScalarGuid(strSql As String, ByRef strError As String) As Guid
      Return ExecuteScalarAs(strSql, strError, Guid.Empty)
    End Function

    ''' <summary>
    ''' A saved query (Jet's CREATE PROCEDURE; a view on the SQLite stand-in).
    ''' </summary>
    Public Function CreateProcedure(strName As String, strSql As String, ByRef strError As String) As Integer
      Return ExecuteNonQuery("CREATE PROCEDURE " & strName & " AS " & strSql, strError)
    End Function

    Public Function DropProcedure(strName As String, ByRef strError As String) As Integer
      Return ExecuteNonQuery("DROP PROCEDURE " & strName, strError)
    End Function

    ''' <summary>
    ''' The names of the database's tables (no views, no system tables), or Nothing on error.
    ''' </summary>
    Public Function GetTableCatalog(Optional ByRef strError As String = "") As String()
      strError = String.Empty
      ' Mono's ODBC has no schema tables: the stand-ins list their tables by SQL.
      If (SyntaxFlags And SqlSyntaxFlags.ConvertAccessToSqlite) <> 0 Then
        Dim dtLite As DataTable = ExecuteDataTable("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!'", "Tables", strError)
        Return If(dtLite Is Nothing, Nothing, SwDataTable.GetStringColumn(dtLite, "name").ToArray)
      ElseIf (SyntaxFlags And SqlSyntaxFlags.ConvertSqlServerToMariaDb) <> 0 Then
        Dim dtMaria As DataTable = ExecuteDataTable("SELECT table_name AS name FROM information_schema.tables WHERE table_schema = DATABASE() AND table_type = 'BASE TABLE'", "Tables", strError)
        Return If(dtMaria Is Nothing, Nothing, SwDataTable.GetStringColumn(dtMaria, "name").ToArray)
      End If
      Try
        Dim listNames As New List(Of String)
        For Each dr As DataRow In DbCmd.Connection.GetSchema("Tables").Rows
          Dim strType As String = dr("TABLE_TYPE").ToString.ToUpper
          If strType = "TABLE" OrElse strType = "BASE TABLE" Then listNames.Add(dr("TABLE_NAME").ToString)
        Next
        Return listNames.ToArray
      Catch ex As Exception
        strError = ex.Message
        Return Nothing
      End Try
    End Function

    Public Function TableExists(strTableName As String) As Boolean
      Dim astrNames() As String = GetTableCatalog()
      If astrNames Is Nothing Then Return False
      Return Array.Exists(astrNames, Function(s) String.Compare(s, strTableName, True) = 0)
    End Function

    ''' <summary>
    ''' Runs strSql as converted; on a stand-in each of its statements in turn, so that the last one
    ''' gives the result.
    ''' </summary>
    Private Function Execute(Of T)(strSql As String, ByRef strError As String, fnLast As Func(Of DbCommand, T)) As T
      strError = String.Empty
      Try
        Dim cmd As DbCommand = DbCmd
        Dim flags As SqlSyntaxFlags = SyntaxFlags
        Dim listStatements As New List(Of String)
        If (flags And (SqlSyntaxFlags.ConvertAccessToSqlite Or SqlSyntaxFlags.ConvertSqlServerToMariaDb)) = 0 Then
          listStatements.Add(ConvertSql(strSql, flags))
        ElseIf (flags And SqlSyntaxFlags.ConvertSqlServerToMariaDb) <> 0 AndAlso BackupToDisk(strSql) Then
          Return Nothing
        ElseIf Regex.IsMatch(ConvertSql(strSql, flags), "^\s*CREATE\s+(OR\s+REPLACE\s+)?(PROCEDURE|FUNCTION|TRIGGER)\b", RegexOptions.IgnoreCase) Then
          ' A routine's body keeps its ";" (one batch, one statement).
          listStatements.Add(ConvertSql(strSql, flags).Trim)
        Else
          listStatements = SplitSql(ConvertSql(strSql, flags))
          If listStatements.Count = 0 Then Return Nothing
          If (flags And SqlSyntaxFlags.ConvertSqlServerToMariaDb) <> 0 Then listStatements = listStatements.Select(Function(st) WithBitLiterals(cmd, WithOmittedArguments(cmd, WithoutIdentityColumn(cmd, st)))).ToList
        End If
        For intIndex As Integer = 0 To listStatements.Count - 2
          cmd.CommandText = listStatements(intIndex)
          cmd.ExecuteNonQuery()
        Next
        cmd.CommandText = listStatements(listStatements.Count - 1)
        Return fnLast(cmd)
      Catch ex As Exception
        strError = ex.Message
        Return Nothing
      End Try
    End Function

    ''' <summary>
    ''' A T-SQL call may leave out the trailing parameters that have defaults; a MariaDB procedure takes each of its
    ''' parameters, so a CALL with fewer arguments gets NULL for each one left out (the procedure reads NULL as the default).
    ''' </summary>
    Private Shared Function WithOmittedArguments(cmd As DbCommand, strStatement As String) As String
      Dim m As Match = Regex.Match(strStatement, "^\s*CALL\s+(\w+)\((.*)\)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
      If Not m.Success Then Return strStatement
      ' Top-level commas count the arguments: literals and bracketed calls are emptied first.
      Dim strArgs As String = Regex.Replace(m.Groups(2).Value, "'(?:[^']|'')*'", "''")
      While Regex.IsMatch(strArgs, "\([^()]*\)")
        strArgs = Regex.Replace(strArgs, "\([^()]*\)", "")
      End While
      Dim intArgs As Integer = If(strArgs.Trim = "", 0, strArgs.Split(","c).Length)
      Dim intParams As Integer = CInt(SchemaValue(cmd, "SELECT COUNT(*) FROM information_schema.PARAMETERS WHERE SPECIFIC_SCHEMA = DATABASE() AND SPECIFIC_NAME = ? AND ROUTINE_TYPE = 'PROCEDURE'", m.Groups(1).Value))
      If intArgs >= intParams Then Return strStatement
      Return "CALL " & m.Groups(1).Value & "(" & m.Groups(2).Value & If(intArgs = 0, "", ", ") & String.Join(", ", Enumerable.Repeat("NULL", intParams - intArgs)) & ")"
    End Function

    ''' <summary>
    ''' T-SQL's INSERT INTO t VALUES (…) without a column list leaves out t's identity column; on MariaDB the statement
    ''' names t's other columns.
    ''' </summary>
    Private Shared Function WithoutIdentityColumn(cmd As DbCommand, strStatement As String) As String
      Dim m As Match = Regex.Match(strStatement, "^\s*INSERT\s+INTO\s+(\w+)\s+(?=VALUES\b)", RegexOptions.IgnoreCase)
      If Not m.Success Then Return strStatement
      Dim objColumns As Object = SchemaValue(cmd, "SELECT GROUP_CONCAT(COLUMN_NAME ORDER BY ORDINAL_POSITION) FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = ? AND EXTRA NOT LIKE '%auto_increment%'", m.Groups(1).Value)
      If TypeOf objColumns Is DBNull OrElse objColumns Is Nothing Then Return strStatement
      Return m.Value & "(" & CStr(objColumns) & ") " & strStatement.Substring(m.Length)
    End Function

    ' The first value of an information_schema query on cmd's connection, with strName bound to its "?".
    Private Shared Function SchemaValue(cmd As DbCommand, strSql As String, strName As String) As Object
      Using cmdSchema As DbCommand = cmd.Connection.CreateCommand()
        cmdSchema.Transaction = cmd.Transaction
        cmdSchema.CommandText = strSql
        Dim p As DbParameter = cmdSchema.CreateParameter()
        p.Value = strName
        cmdSchema.Parameters.Add(p)
        Return cmdSchema.ExecuteScalar()
      End Using
    End Function

    ''' <summary>
    ''' SQL Server stores the literal 'True' or 'False' in a BIT column as 1 or 0, and compares a BIT column with it so; MariaDB
    ''' takes a string's bytes for a BIT (so 'False' is 1) and compares it as a number (0). Such a literal inserted into, set
    ''' into or compared with a BIT column of the database becomes TRUE or FALSE.
    ''' </summary>
    Private Shared Function WithBitLiterals(cmd As DbCommand, strStatement As String) As String
      Const O As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
      If Not Regex.IsMatch(strStatement, "'(true|false)'", O) Then Return strStatement
      Dim setBits As New HashSet(Of String)(Convert.ToString(SchemaValue(cmd, "SELECT GROUP_CONCAT(DISTINCT COLUMN_NAME) FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND DATA_TYPE = ?", "bit")).Split(","c), StringComparer.OrdinalIgnoreCase)
      Dim listParts As New List(Of String)
      Dim s As String = Protect(strStatement, listParts, False)
      ' A column (name or [name] placeholder) and a literal's placeholder number: the literal, as TRUE/FALSE for a BIT column.
      Dim fnValue = Function(strColumn As String, strLit As String) As String
                      Dim m As Match = Regex.Match(strColumn.Trim, "^\x03(\d+)\x04$")
                      Dim strName As String = If(m.Success, listParts(CInt(m.Groups(1).Value)).Trim("["c, "]"c), strColumn.Trim)
                      Dim strValue As String = listParts(CInt(strLit))
                      If setBits.Contains(strName) AndAlso Regex.IsMatch(strValue, "^'(true|false)'$", O) Then Return strValue.Trim("'"c).ToUpper
                      Return LitOpen & strLit & LitClose
                    End Function
      Dim mIns As Match = Regex.Match(s, "^(\s*INSERT\s+INTO\s+\S+\s*\(([^()]*)\)\s*VALUES\s*\()(.*)\)\s*$", O)
      If mIns.Success Then
        ' The values at the top level of the list, each beside its column.
        Dim arrColumns() As String = mIns.Groups(2).Value.Split(","c)
        Dim strValues As String = mIns.Groups(3).Value
        Dim listValues As New List(Of String)
        Dim intDepth As Integer = 0, intStart As Integer = 0
        For i As Integer = 0 To strValues.Length
          If i = strValues.Length OrElse (strValues(i) = ","c AndAlso intDepth = 0) Then
            listValues.Add(strValues.Substring(intStart, i - intStart))
            intStart = i + 1
          ElseIf strValues(i) = "("c Then
            intDepth += 1
          ElseIf strValues(i) = ")"c Then
            intDepth -= 1
          End If
        Next
        If listValues.Count = arrColumns.Length Then s = mIns.Groups(1).Value & String.Join(",", listValues.Select(Function(v, i) Regex.Replace(v, "^(\s*)\x01(\d+)\x02(?=\s*$)", Function(mv) mv.Groups(1).Value & fnValue(arrColumns(i), mv.Groups(2).Value)))) & ")"
      End If
      s = Regex.Replace(s, "(\w+|\x03\d+\x04)(\s*(?:=|<>|!=)\s*)\x01(\d+)\x02", Function(m) m.Groups(1).Value & m.Groups(2).Value & fnValue(m.Groups(1).Value, m.Groups(3).Value))
      Return Regex.Replace(s, "[\x01\x03](\d+)[\x02\x04]", Function(m) listParts(CInt(m.Groups(1).Value)))
    End Function

    ''' <summary>
    ''' T-SQL's BACKUP DATABASE [name] TO DISK = N'file' on the MariaDB stand-in: mariadb-dump writes the database
    ''' to the file. False when strSql is no such statement; a failed dump throws.
    ''' </summary>
    Private Function BackupToDisk(strSql As String) As Boolean
      Dim m As Match = Regex.Match(strSql, "^\s*BACKUP\s+DATABASE\s+\[((?:[^\]]|\]\])+)\]\s+TO\s+DISK\s*=\s*N?'((?:[^']|'')+)'", RegexOptions.IgnoreCase)
      If Not m.Success Then Return False
      Dim csb As New System.Data.Odbc.OdbcConnectionStringBuilder(Connection.OdbcStandInConnectionString())
      Dim fnValue = Function(strKey As String) If(csb.ContainsKey(strKey), CStr(csb(strKey)), "")
      Dim psi As New ProcessStartInfo("mariadb-dump") With {.UseShellExecute = False, .RedirectStandardError = True}
      psi.Arguments = String.Format("--host=""{0}"" --user=""{1}"" --routines --result-file=""{2}"" -- ""{3}""", fnValue("Server"), fnValue("User"),
                                    m.Groups(2).Value.Replace("''", "'").Replace("\", "/"), m.Groups(1).Value.Replace("]]", "]"))
      If fnValue("Password") <> "" Then psi.EnvironmentVariables("MYSQL_PWD") = fnValue("Password")
      Using proc As Process = Process.Start(psi)
        Dim strErr As String = proc.StandardError.ReadToEnd()
        proc.WaitForExit()
        If proc.ExitCode <> 0 Then Throw New InvalidOperationException(strErr.Trim)
      End Using
      Return True
    End Function

    ''' <summary>
    ''' A workbook opened as a Jet Excel database on the stand-in: a SQLite file made from it in the temp folder (made
    ''' again when the workbook changes), each sheet a table [name$] whose first row names the columns, empty cells NULL,
    ''' as Jet reads them. A real workbook (.xls, .xlsx) is read through the FlexCel stand-in, else the Excel stand-in's
    ''' own file through the Excel stand-in. Returns the SQLite file.
    ''' </summary>
    Public Shared Function WorkbookAsSqlite(strWorkbook As String) As String
      Dim fi As New System.IO.FileInfo((strWorkbook & "").Replace("\", "/"))
      If Not fi.Exists Then Return fi.FullName
      Dim strDb As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "Aldenor Workbooks", fi.FullName.GetHashCode().ToString("X8") & "-" & fi.LastWriteTimeUtc.Ticks & ".db")
      If System.IO.File.Exists(strDb) Then Return strDb
      System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(strDb))
      Dim listSheets As New List(Of KeyValuePair(Of String, Object(,)))
      Try
        Dim xls As New FlexCel.XlsAdapter.XlsFile(fi.FullName, False)
        For intSheet As Integer = 1 To xls.SheetCount
          xls.ActiveSheet = intSheet
          Dim aobjCells(xls.RowCount, xls.ColCount) As Object
          For intRow As Integer = 1 To xls.RowCount
            For intCol As Integer = 1 To xls.ColCount
              Dim objValue As Object = xls.GetCellValue(intRow, intCol)
              If Not TypeOf objValue Is FlexCel.Core.TFormula Then aobjCells(intRow, intCol) = objValue
            Next
          Next
          listSheets.Add(New KeyValuePair(Of String, Object(,))(xls.SheetName, aobjCells))
        Next
      Catch ex As Exception
        Dim strError As String = String.Empty
        Dim xlBook As Microsoft.Office.Interop.Excel.Workbook = Global.Aldenor.Office.SwExcel.Application.OpenWorkbook(fi.FullName, True, strError)
        If xlBook Is Nothing Then Throw New System.IO.IOException(strError)
        For Each strSheet As String In Global.Aldenor.Office.SwExcel.Workbook.GetWorksheetList(xlBook)
          Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet = Global.Aldenor.Office.SwExcel.Workbook.GetWorksheetByName(xlBook, strSheet)
          Dim intLeft, intRight, intTop, intBottom As Integer
          Global.Aldenor.Office.SwExcel.Worksheet.GetUsedArea(xlSheet, intLeft, intRight, intTop, intBottom)
          Dim aobjCells(intBottom, intRight) As Object
          For intRow As Integer = 1 To intBottom
            For intCol As Integer = 1 To intRight
              aobjCells(intRow, intCol) = Global.Aldenor.Office.SwExcel.Cell.GetCellAsRange(xlSheet, intRow, intCol).Value
            Next
          Next
          listSheets.Add(New KeyValuePair(Of String, Object(,))(strSheet, aobjCells))
        Next
        Global.Aldenor.Office.SwExcel.Application.ShutdownApplication(xlBook.Application)
      End Try
      Dim strTemp As String = strDb & "." & Guid.NewGuid.ToString("N")
      Using conn As New System.Data.Odbc.OdbcConnection("Driver=SQLite3;Database=" & strTemp), cmd As System.Data.Odbc.OdbcCommand = conn.CreateCommand()
        conn.Open()
        For Each kvSheet As KeyValuePair(Of String, Object(,)) In listSheets
          Dim aobjCells As Object(,) = kvSheet.Value
          If aobjCells.GetLength(1) < 2 Then Continue For
          Dim listColumns As New List(Of String)
          For intCol As Integer = 1 To aobjCells.GetLength(1) - 1
            listColumns.Add("[" & CStr(If(aobjCells(1, intCol), "F" & intCol)).Replace("]", "]]") & "]")
          Next
          Dim strTable As String = "[" & kvSheet.Key.Replace("]", "]]") & "$]"
          cmd.CommandText = "CREATE TABLE " & strTable & " (" & String.Join(", ", listColumns) & ")"
          cmd.ExecuteNonQuery()
          cmd.CommandText = "INSERT INTO " & strTable & " VALUES (" & String.Join(", ", listColumns.Select(Function(c) "?")) & ")"
          For intRow As Integer = 2 To aobjCells.GetLength(0) - 1
            cmd.Parameters.Clear()
            For intCol As Integer = 1 To listColumns.Count
              cmd.Parameters.AddWithValue("p" & intCol, If(aobjCells(intRow, intCol), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
          Next
        Next
      End Using
      System.IO.File.Move(strTemp, strDb)
      Return strDb
    End Function

    Private Shared Function NewAdapter(cmd As DbCommand) As DbDataAdapter
      If TypeOf cmd Is System.Data.Odbc.OdbcCommand Then Return New System.Data.Odbc.OdbcDataAdapter(CType(cmd, System.Data.Odbc.OdbcCommand))
      If TypeOf cmd Is System.Data.SqlClient.SqlCommand Then Return New System.Data.SqlClient.SqlDataAdapter(CType(cmd, System.Data.SqlClient.SqlCommand))
      Return New System.Data.OleDb.OleDbDataAdapter(CType(cmd, System.Data.OleDb.OleDbCommand))
    End Function

#Region "SQL conversion"

    ' Placeholders for what conversion must not touch: string literals and [bracketed names].
    Private Const LitOpen As Char = ChrW(1), LitClose As Char = ChrW(2), NameOpen As Char = ChrW(3), NameClose As Char = ChrW(4)

    ''' <summary>
    ''' Rewrites Access (and, for MariaDB, T-SQL) forms that the target engine rejects. Statements
    ''' stay joined by ";". The flags say the target: ConvertAccessToSqlite, ConvertSqlServerToMariaDb,
    ''' ConvertAccessToMySql; ConvertAccessDatesToSqlDates turns #dates# into quoted dates, and
    ''' NoAsKeyword drops AS before column aliases.
    ''' </summary>
    Public Shared Function ConvertSql(strSql As String, flags As SqlSyntaxFlags) As String
      Dim boolLite As Boolean = (flags And SqlSyntaxFlags.ConvertAccessToSqlite) <> 0
      Dim boolMaria As Boolean = (flags And SqlSyntaxFlags.ConvertSqlServerToMariaDb) <> 0
      Dim boolMySql As Boolean = (flags And SqlSyntaxFlags.ConvertAccessToMySql) <> 0
      Dim boolMy As Boolean = boolMaria OrElse boolMySql
      Dim boolDates As Boolean = boolLite OrElse boolMy OrElse (flags And SqlSyntaxFlags.ConvertAccessDatesToSqlDates) <> 0
      Dim boolNoAs As Boolean = (flags And SqlSyntaxFlags.NoAsKeyword) <> 0
      If strSql Is Nothing OrElse Not (boolLite OrElse boolMy OrElse boolDates OrElse boolNoAs) Then Return strSql

      Dim listParts As New List(Of String)
      Dim s As String = Protect(strSql, listParts, boolDates)
      Const O As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
      Const Lit As String = "\x01\d+\x02"
      Dim listOut As New List(Of String)
      For Each strStatement As String In s.Split(";"c)
        Dim t As String = strStatement
        If boolLite OrElse boolMy Then
          t = Regex.Replace(t, "\bDELETE\s+(\S+\.)?\*\s+FROM\b", "DELETE FROM", O)
          ' Access DELETE t.col FROM t: the named column deletes whole rows, as DELETE FROM t.
          t = Regex.Replace(t, "^(\s*)DELETE\s+[^\s.]+\.[^\s*]+\s+FROM\b", "$1DELETE FROM", O)
          ' Access ALTER TABLE t ALTER COLUMN c type: MariaDB's MODIFY COLUMN; SQLite keeps any length in any
          ' column, so there only the column's presence is checked.
          Dim mAlt As Match = Regex.Match(t, "^\s*ALTER\s+TABLE\s+(\S+)\s+ALTER\s+COLUMN\s+(\S+)\s+(.+)$", O)
          If mAlt.Success Then t = If(boolLite, "SELECT " & mAlt.Groups(2).Value & " FROM " & mAlt.Groups(1).Value & " LIMIT 0",
                                      "ALTER TABLE " & mAlt.Groups(1).Value & " MODIFY COLUMN " & mAlt.Groups(2).Value & " " & mAlt.Groups(3).Value)
          Dim m As Match = Regex.Match(t, "^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s*\(?\s*(\d+)\s*\)?\s*(.*?)\s*$", O)
          If m.Success Then t = m.Groups(1).Value & m.Groups(3).Value & " LIMIT " & m.Groups(2).Value
          m = Regex.Match(t, "^\s*SELECT\s+(.+?)\s+INTO\s+(\S+)(?:\s+IN\s+(" & Lit & "))?\s+(FROM\s.*)$", O)
          If m.Success Then
            If m.Groups(3).Success AndAlso boolLite Then
              t = "ATTACH DATABASE " & m.Groups(3).Value.Replace("\", "/") & " AS InFile;CREATE TABLE InFile." & m.Groups(2).Value &
                  " AS SELECT " & m.Groups(1).Value & " " & m.Groups(4).Value & ";DETACH DATABASE InFile"
            ElseIf Not m.Groups(3).Success Then
              t = "CREATE TABLE " & m.Groups(2).Value & " AS SELECT " & m.Groups(1).Value & " " & m.Groups(4).Value
            End If
          End If
          t = Regex.Replace(t, "(" & Lit & ")\s*\+", "$1 ||", O)
          t = Regex.Replace(t, "\+\s*(" & Lit & ")", "|| $1", O)
          If Regex.IsMatch(t, "^\s*(CREATE|ALTER)\s+TABLE\b", O) Then
            t = Regex.Replace(t, "\s(AUTOINCREMENT|COUNTER)(\s*\(\s*\d+\s*,\s*\d+\s*\))?(?=\s*[,)])",
                              If(boolLite, " INTEGER PRIMARY KEY AUTOINCREMENT", " INT AUTO_INCREMENT PRIMARY KEY"), O)
            t = Regex.Replace(t, "\sMEMO(?=\s*[,)])", If(boolLite, " TEXT", " LONGTEXT"), O)
          End If
        End If
        If boolLite Then
          t = Regex.Replace(t, "&", "||")
          t = Regex.Replace(t, "@@IDENTITY\b", "last_insert_rowid()", O)
          t = Regex.Replace(t, "\bRight\s*\(([^(),]+),([^(),]+)\)", "substr($1, -($2))", O)
          t = Regex.Replace(t, "\bVal\s*\(([^()]+)\)", "CAST($1 AS REAL)", O)
          t = Regex.Replace(t, "^(\s*CREATE\s+)PROCEDURE\b", "$1VIEW", O)
          t = Regex.Replace(t, "^(\s*DROP\s+)PROCEDURE\b", "$1VIEW", O)
          ' Access UPDATE t SET t.x = e: SQLite takes no table name before a column it sets.
          Dim mSet As Match = Regex.Match(t, "^(\s*UPDATE\s+([^\s.]+)\s+SET\s)(.*)$", O)
          If mSet.Success Then t = mSet.Groups(1).Value & Regex.Replace(mSet.Groups(3).Value, "(^|,)(\s*)" & Regex.Escape(mSet.Groups(2).Value) & "\.", "$1$2", O)
          ' Access UPDATE a INNER JOIN b ON c SET a.x = e WHERE w: SQLite's UPDATE a SET x = e FROM b WHERE (c) AND (w).
          Dim mUpd As Match = Regex.Match(t, "^\s*UPDATE\s+(\S+)\s+INNER\s+JOIN\s+(.+?)\s+ON\s+(.+?)\s+SET\s+(.+?)(?:\s+WHERE\s+(.+?))?\s*$", O)
          If mUpd.Success Then
            Dim strTarget As String = Regex.Match(mUpd.Groups(4).Value, "^\s*([^\s.]+)\.").Groups(1).Value
            t = "UPDATE " & strTarget & " SET " & Regex.Replace(mUpd.Groups(4).Value, "(^|,)\s*" & Regex.Escape(strTarget) & "\.", "$1 ", O).Trim &
                " FROM " & If(String.Compare(strTarget, mUpd.Groups(1).Value, True) = 0, mUpd.Groups(2).Value, mUpd.Groups(1).Value) &
                " WHERE (" & mUpd.Groups(3).Value & ")" & If(mUpd.Groups(5).Success, " AND (" & mUpd.Groups(5).Value & ")", "")
          End If
        End If
        ' Access's catalogue MSysObjects: SQLite's own, tables as Type 1 (Flags 0) and views as Type 5, names sorted as Access does.
        If boolLite Then t = Regex.Replace(t, "\bMSysObjects\b", "(" & MSysObjectsLite & ") AS MSysObjects", O)
        If boolMy Then t = Regex.Replace(t, "\bIIf\s*\(", "IF(", O)
        If boolMaria Then t = Regex.Replace(t, "\bISNULL\s*\(", "IFNULL(", O)
        If boolMaria Then t = SysCatalogToMariaDb(t)
        ' T-SQL DATEADD(unit, n, date): MariaDB's TIMESTAMPADD takes the same arguments.
        If boolMaria Then t = Regex.Replace(t, "\bDATEADD\s*\(", "TIMESTAMPADD(", O)
        ' T-SQL EXEC[UTE] proc a, b: MariaDB's CALL proc(a, b).
        If boolMaria Then t = Regex.Replace(t, "^\s*EXEC(?:UTE)?\s+([^\s(]+)\s*(.*?)\s*$", "CALL $1($2)", O)
        If boolMySql Then t = Regex.Replace(t, "@@IDENTITY\b", "LAST_INSERT_ID()", O)
        If boolNoAs AndAlso Regex.IsMatch(t, "^\s*SELECT\b", O) Then t = DropAsKeyword(t)
        listOut.Add(t)
      Next
      s = String.Join(";", listOut)

      ' SQL Server's schema dbo is the database itself on MariaDB.
      If boolMaria Then s = Regex.Replace(s, "\bTABLE_SCHEMA\s*=\s*\x01(\d+)\x02", Function(mm) If(listParts(CInt(mm.Groups(1).Value)).ToLower = "'dbo'", "TABLE_SCHEMA = DATABASE()", mm.Value), O)
      ' Put back the literals and names; MySQL takes `names`.
      Return Regex.Replace(s, "[\x01\x03](\d+)[\x02\x04]",
                           Function(mm)
                             Dim strPart As String = listParts(CInt(mm.Groups(1).Value))
                             If boolMySql AndAlso mm.Value(0) = NameOpen Then Return "`" & strPart.Substring(1, strPart.Length - 2) & "`"
                             Return strPart
                           End Function)
    End Function

    Private Const MSysObjectsLite As String = "SELECT name COLLATE NOCASE AS Name, CASE type WHEN 'view' THEN 5 ELSE 1 END AS Type, 0 AS Flags FROM sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite!_%' ESCAPE '!'"

    ' SQL Server's catalog views, as MariaDB's information_schema gives them (the columns the code reads).
    Private Shared ReadOnly SysCatalogViews As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
      {"tables", "SELECT TABLE_NAME AS name, TABLE_NAME AS object_id FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_TYPE = 'BASE TABLE'"},
      {"views", "SELECT TABLE_NAME AS name, TABLE_NAME AS object_id FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_TYPE = 'VIEW'"},
      {"columns", "SELECT TABLE_NAME AS object_id, COLUMN_NAME AS name, ORDINAL_POSITION AS column_id, DATA_TYPE AS system_type_id, CHARACTER_MAXIMUM_LENGTH AS max_length, IS_NULLABLE = 'YES' AS is_nullable FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE()"},
      {"types", "SELECT DISTINCT DATA_TYPE AS user_type_id, DATA_TYPE AS name FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE()"},
      {"extended_properties", "SELECT TABLE_NAME AS major_id, ORDINAL_POSITION AS minor_id, 'MS_Description' AS name, COLUMN_COMMENT AS value FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND COLUMN_COMMENT <> ''"}}

    ' sys.tables.name becomes sys_tables.name, and sys.tables [AS x] a derived table named sys_tables (or x); a "*" after
    ' other columns (which MariaDB refuses) is the first catalog view's.
    Private Shared Function SysCatalogToMariaDb(t As String) As String
      Const O As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
      If Not Regex.IsMatch(t, "\bsys\.(tables|views|columns|types|extended_properties)\b", O) Then Return t
      t = Regex.Replace(t, ",\s*\*(\s+FROM\s+sys\.(\w+))", ", sys_$2.*$1", O)
      t = Regex.Replace(t, "\bsys\.(tables|views|columns|types|extended_properties)\.", "sys_$1.", O)
      Return Regex.Replace(t, "\bsys\.(tables|views|columns|types|extended_properties)\b(?:\s+AS\s+(\w+))?",
                           Function(m) "(" & SysCatalogViews(m.Groups(1).Value) & ") AS " & If(m.Groups(2).Success, m.Groups(2).Value, "sys_" & m.Groups(1).Value.ToLower), O)
    End Function

    ''' <summary>
    ''' Replaces 'literals', "literals" and [names] by numbered placeholders kept in listParts; with
    ''' boolDates, an Access #date# becomes a 'yyyy-MM-dd HH:mm:ss' literal.
    ''' </summary>
    Private Shared Function Protect(strSql As String, listParts As List(Of String), boolDates As Boolean) As String
      Dim sb As New StringBuilder
      Dim i As Integer = 0
      While i < strSql.Length
        Dim c As Char = strSql(i)
        Dim intEnd As Integer = -1
        Dim boolName As Boolean = False
        Select Case c
          Case "'"c, """"c
            intEnd = i
            Do
              intEnd = strSql.IndexOf(c, intEnd + 1)
              If intEnd < 0 OrElse intEnd + 1 >= strSql.Length OrElse strSql(intEnd + 1) <> c Then Exit Do
              intEnd += 1
            Loop
          Case "["c
            intEnd = strSql.IndexOf("]"c, i)
            boolName = True
          Case "-"c
            ' A -- comment is dropped up to its line's end (it may hold quotes and ";").
            If i + 2 <= strSql.Length AndAlso strSql.Substring(i).StartsWith("--") AndAlso (i + 2 = strSql.Length OrElse Char.IsWhiteSpace(strSql(i + 2))) Then
              Dim intEol As Integer = strSql.IndexOf(vbLf, i)
              i = If(intEol < 0, strSql.Length, intEol)
              Continue While
            End If
          Case "#"c
            Dim intClose As Integer = strSql.IndexOf("#"c, i + 1)
            Dim dt As Date
            If boolDates AndAlso intClose > 0 AndAlso Date.TryParse(strSql.Substring(i + 1, intClose - i - 1), CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
              sb.Append(LitOpen & listParts.Count & LitClose)
              listParts.Add("'" & dt.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'")
              i = intClose + 1
              Continue While
            End If
        End Select
        If intEnd < 0 Then
          sb.Append(c)
          i += 1
        Else
          sb.Append(If(boolName, NameOpen, LitOpen) & listParts.Count & If(boolName, NameClose, LitClose))
          listParts.Add(strSql.Substring(i, intEnd - i + 1))
          i = intEnd + 1
        End If
      End While
      Return sb.ToString
    End Function

    ''' <summary>
    ''' The statements of strSql: split at each ";" outside literals and names; empty ones dropped.
    ''' </summary>
    Public Shared Function SplitSql(strSql As String) As List(Of String)
      Dim listParts As New List(Of String)
      Dim listStatements As New List(Of String)
      For Each strStatement As String In Protect(strSql, listParts, False).Split(";"c)
        If strStatement.Trim = "" Then Continue For
        listStatements.Add(Regex.Replace(strStatement, "[\x01\x03](\d+)[\x02\x04]", Function(m) listParts(CInt(m.Groups(1).Value))).Trim)
      Next
      Return listStatements
    End Function

    ' Drops " AS " before an alias outside parentheses (CAST(x AS y) keeps it).
    Private Shared Function DropAsKeyword(strStatement As String) As String
      Dim sb As New StringBuilder
      Dim intDepth As Integer = 0
      Dim i As Integer = 0
      While i < strStatement.Length
        Dim c As Char = strStatement(i)
        If c = "("c Then intDepth += 1
        If c = ")"c Then intDepth -= 1
        Dim m As Match = Regex.Match(strStatement.Substring(i), "^\s+AS\s+", RegexOptions.IgnoreCase)
        If intDepth = 0 AndAlso m.Success AndAlso i > 0 Then
          sb.Append(" ")
          i += m.Length
        Else
          sb.Append(c)
          i += 1
        End If
      End While
      Return sb.ToString
    End Function

#End Region

  End Class

End Namespace
