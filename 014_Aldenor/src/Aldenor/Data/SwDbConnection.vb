Option Strict Off

Imports Aldenor.Types
Imports Aldenor.Windows
Imports Aldenor.IO
Imports Aldenor.Xml
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports JRO
Imports System.IO
Imports System.Reflection

Namespace Aldenor.Data
''' <summary>
''' One instance carries both its settings and the live connection objects; GetDbConnection, State
''' and Close act only on the connection object that matches the current BaseNetProvider.
''' </summary>
Public Class SwDbConnection

  Public Property DisplayName As String = ""
  ''' <summary>
  ''' Read only by SqlConnectionString: a value above zero adds "Max Pool Size", and zero or less
  ''' leaves the pool setting out of the string.
  ''' </summary>
  Public Property ConnectionPoolSize As Integer = 0

  ''' <summary>
  ''' Open assigns the connection field that matches the base provider; the other two keep whatever
  ''' they held before.
  ''' </summary>
  Private mvarOleDbConn As System.Data.OleDb.OleDbConnection
  Public Property OleDbConn() As System.Data.OleDb.OleDbConnection
    Get
      Return mvarOleDbConn
    End Get
    Set(ByVal Value As System.Data.OleDb.OleDbConnection)
      mvarOleDbConn = Value
    End Set
  End Property

  Private mvarOdbcConn As System.Data.Odbc.OdbcConnection
  Public Property OdbcConn() As System.Data.Odbc.OdbcConnection
    Get
      Return mvarOdbcConn
    End Get
    Set(ByVal Value As System.Data.Odbc.OdbcConnection)
      mvarOdbcConn = Value
    End Set
  End Property

  Private mvarSqlConn As System.Data.SqlClient.SqlConnection
  Public Property SqlConn() As System.Data.SqlClient.SqlConnection
    Get
      Return mvarSqlConn
    End Get
    Set(ByVal Value As System.Data.SqlClient.SqlConnection)
      mvarSqlConn = Value
    End Set
  End Property

  ''' <summary>
  ''' FileName and Dsn setters only infer a provider while this is None, so set NetProvider first
  ''' when a specific provider is wanted.
  ''' </summary>
  Public Property NetProvider() As SwDbNetProvider
    Get
      Return mvarNetProvider
    End Get
    Set(ByVal Value As SwDbNetProvider)
      mvarNetProvider = Value
    End Set
  End Property

  Public ReadOnly Property BaseNetProvider() As SwDbBaseNetProvider
    Get
      If OdbcStandInConnectionString() <> "" Then Return SwDbBaseNetProvider.Odbc
      Return SwDbNetProviderInfo.GetBaseNetProvider(NetProvider)
    End Get

  End Property

  ''' <summary>
  ''' Shared by every instance and read by OleDbProvider for the Access, xls and text providers; it
  ''' has no effect on xlsx, which always gets ACE.
  ''' </summary>
  Public Shared UseAceDriverOverJet As Boolean = False

  ' Where the Windows engines are absent (Mono), Access/Jet files open as SQLite files and SQL Server
  ' as MariaDB on StandInServer, both through ODBC; no OLE DB object is made there.
  Public Shared UseOdbcStandIns As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
  ''' <summary>
  ''' These three values come from the environment once, at type initialization; later changes to
  ''' the environment are not seen unless the fields are assigned again.
  ''' </summary>
  Public Shared StandInServer As String = If(Environment.GetEnvironmentVariable("ALDENOR_SQL_SERVER"), "127.0.0.1")
  Public Shared StandInUser As String = If(Environment.GetEnvironmentVariable("ALDENOR_SQL_USER"), "aldenor")
  Public Shared StandInPassword As String = If(Environment.GetEnvironmentVariable("ALDENOR_SQL_PASSWORD"), "")

  Public Function OdbcStandInConnectionString() As String
    If Not UseOdbcStandIns Then Return String.Empty
    Select Case SwDbNetProviderInfo.GetBaseNetProvider(NetProvider)
      Case SwDbBaseNetProvider.OleDb
        ' Appending "" turns a Nothing file name into an empty string before the real-case lookup.
        If NetProvider = SwDbNetProvider.AccessOleDb Then Return "Driver=SQLite3;Database=" & SwFile.FileSpecRealCase(FileName & "") & ";NoCreat=1"
        If NetProvider = SwDbNetProvider.ExcelOleDb OrElse NetProvider = SwDbNetProvider.ExcelXlsxOleDb Then Return "Driver=SQLite3;Database=" & SwDbCommand.WorkbookAsSqlite(FileName) & ";NoCreat=1"
      Case SwDbBaseNetProvider.Sql
        ' A string this function gave already (read back from ConnectionString and set again) stays as it is.
        If (mvarConnectionStringHardcoded & "").StartsWith("Driver=MariaDB", StringComparison.OrdinalIgnoreCase) Then Return mvarConnectionStringHardcoded
        ' SqlConnectionString is called only when nothing is hardcoded, so the property getters it
        ' reads never fall back to ExtractConnStringElement, which would come back into this
        ' function through ConnectionString.
        Dim csb As New System.Data.SqlClient.SqlConnectionStringBuilder(If(mvarConnectionStringHardcoded <> "", mvarConnectionStringHardcoded, SqlConnectionString()))
        ' The configured server is dropped and StandInServer is always used. When the SQL settings
        ' carry a User ID, both user and password come from them; otherwise both come from the
        ' StandIn fields. Example: "Data Source=srv;Initial Catalog=Sales;Integrated
        ' Security=SSPI" gives Database=Sales with User=StandInUser.
        Return String.Format("Driver=MariaDB Unicode;Server={0};Database={1};User={2};Password={3};InitStmt=SET sql_mode='MSSQL,NO_BACKSLASH_ESCAPES'",
                             StandInServer, csb.InitialCatalog, If(csb.UserID <> "", csb.UserID, StandInUser), If(csb.UserID <> "", csb.Password, StandInPassword))
    End Select
    Return String.Empty
  End Function

  ''' <summary>
  ''' Resolution runs in three stages: fixed Jet/ACE choices, then the provider table, then a
  ''' fallback switch. The error text from GetProviderInfoArray is not passed on; a Nothing array
  ''' just skips to the fallback.
  ''' </summary>
  Public Shared Function OleDbProvider(netProvider As SwDbNetProvider) As String
    Dim strError As String = ""
    Dim SwDbNetProviderInfoArray() As SwDbNetProviderInfo = SwDbNetProviderInfo.GetProviderInfoArray(strError)

    ' The Jet/ACE choice for file-based providers is made before the provider table, so
    ' UseAceDriverOverJet always wins for these three, and xlsx always uses ACE. CsvOleDb is not
    ' in this list and goes through the table.
    Select Case netProvider
      Case SwDbNetProvider.ExcelXlsxOleDb
        Return "Microsoft.ACE.OLEDB.12.0"
      Case SwDbNetProvider.AccessOleDb, SwDbNetProvider.ExcelOleDb, SwDbNetProvider.TextOleDb
        If UseAceDriverOverJet Then
          Return "Microsoft.ACE.OLEDB.12.0"
        Else
          Return "Microsoft.Jet.OLEDB.4.0"
        End If
    End Select

    If SwDbNetProviderInfoArray IsNot Nothing Then
      ' Indexes the table by the enum's numeric value; an empty slot drops through to the fallback
      ' below.
      Dim providerInfo As SwDbNetProviderInfo = SwDbNetProviderInfoArray(netProvider)
      If providerInfo IsNot Nothing Then Return providerInfo.OleDbProvider
    End If

    ' Reached only when the table is missing or has no entry: CsvOleDb gets Jet here, while
    ' DbfOleDb and unlisted providers return empty, which leaves OleDbConnectionString with a bare
    ' "Provider=".
    Select Case netProvider
      Case SwDbNetProvider.AccessOleDb, SwDbNetProvider.ExcelOleDb, SwDbNetProvider.TextOleDb, SwDbNetProvider.CsvOleDb
        Return "Microsoft.Jet.OLEDB.4.0"
      Case SwDbNetProvider.SqlOleDb
        Return "SqlOleDb"
      Case SwDbNetProvider.IbmAs400OleDb
        Return "IBMDA400.DataSource.1"
      Case SwDbNetProvider.ExcelXlsxOleDb
        Return "Microsoft.ACE.OLEDB.12.0"
      Case SwDbNetProvider.DbfOleDb

    End Select
    Return String.Empty

  End Function

  ''' <summary>
  ''' Builds the provider caption plus a detail in parentheses. An Odbc connection with Dsn "Sales"
  ''' gives "&lt;caption&gt; (DSN=Sales)", and a SqlClient connection prefers DataSource, then
  ''' ServerIpAddress without its port. When no detail is found, the caption stands alone. A
  ''' provider missing from the table returns DataSource without any caption.
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim providerInfo As SwDbNetProviderInfo = SwDbNetProviderInfo.GetProviderInfo(NetProvider)
    If providerInfo Is Nothing Then Return DataSource

    Dim strText As String = providerInfo.Caption
    Dim s As String = String.Empty

    Select Case providerInfo.BaseNetProvider

      Case SwDbBaseNetProvider.Odbc
        s = "DSN=" & Dsn

      Case SwDbBaseNetProvider.OleDb
        Select Case providerInfo.NetProvider
          Case SwDbNetProvider.AccessOleDb
            s = SwFile.FileSpecFileName(FileName)
          Case Else
            s = DataSource

        End Select
      Case SwDbBaseNetProvider.Sql
        If DataSource <> "" Then
          s = DataSource
        ElseIf ServerIpAddress <> "" Then
          s = ServerIpAddress

        End If
      Case Else
        s = DataSource

    End Select

    If s <> "" Then strText &= " (" & s & ")"
    Return strText

  End Function

  ''' <summary>
  ''' Only Access answers True, even though TableNameQualified also brackets SqlClient and Excel
  ''' names.
  ''' </summary>
  Public Function UseBracketsOnIdentifiers() As Boolean

    If mvarNetProvider = SwDbNetProvider.AccessOleDb Then Return True
    Return False
  End Function


  Private mvarTag As String
  Private mvarUserID As String
  Private mvarPassword As String
  Private mvarDataSource As String
  Private mvarDatabase As String
  Private mvarNetProvider As SwDbNetProvider
  Private mvarOptionFlags As Integer
  Private mvarConnectionStringExtra As String
  ''' <summary>
  ''' Filled only by the ConnectionString setter and by Clone; when non-empty it replaces the string
  ''' built from fields and is where the UserID, Password, DataSource and Database getters look when
  ''' their own field is empty.
  ''' </summary>
  Private mvarConnectionStringHardcoded As String = ""
  ''' <summary>
  ''' -1 means unset: no Connection Timeout is added to strings and Open sets no command timeout.
  ''' </summary>
  Private mvarConnectionTimeout As Integer = -1
  Private mvarDsn As String
  Private mvarFileName As String
  Private mvarMdwFile As String
  Private mvarOleDbCustomProvider As String
  Private mvarServerIpAddress As String
  ''' <summary>
  ''' A negative value means use the default; the PortNumber getter substitutes a per-provider port,
  ''' and SaveToXmlString writes the attribute only when this is zero or more.
  ''' </summary>
  Private mvarPortNumber As Integer
  Private mvarIntegratedSecurity As Boolean
  ''' <summary>
  ''' When non-empty, the FileName and MdwFile getters look the stored name up through
  ''' PathListFindFile and fall back to the stored name when the lookup returns empty.
  ''' </summary>
  Private mvarPathList As String

  Public Property Tag() As String
    Get
      Tag = mvarTag
    End Get
    Set(ByVal strTag As String)
      mvarTag = strTag
    End Set
  End Property

  Public Property PathList() As String
    Get
      PathList = mvarPathList
    End Get
    Set(ByVal Value As String)
      mvarPathList = Value
    End Set
  End Property

  Private mvarSqlSyntaxFlags As SqlSyntaxFlags
  ''' <summary>
  ''' ConvertFromAccess works as a request that is resolved on read: the provider table's SqlSyntax
  ''' picks a concrete flag, which is stored so later reads return it directly. When nothing
  ''' matches, ConvertFromAccess is kept and tried again on the next read.
  ''' </summary>
  Public Property SqlSyntaxFlags() As SqlSyntaxFlags
    Get
      ' The test is equality, so ConvertFromAccess combined with any other flag is returned
      ' unchanged.
      If mvarSqlSyntaxFlags = SqlSyntaxFlags.ConvertFromAccess Then
        Dim providerInfo As SwDbNetProviderInfo = SwDbNetProviderInfo.GetProviderInfo(NetProvider)

        If providerInfo IsNot Nothing Then

          Select Case providerInfo.SqlSyntax
            Case SwDbNetProviderSqlSyntax.MicrosoftAccess
              mvarSqlSyntaxFlags = SqlSyntaxFlags.None
              Return mvarSqlSyntaxFlags
            Case SwDbNetProviderSqlSyntax.MySql
              mvarSqlSyntaxFlags = SqlSyntaxFlags.ConvertAccessToMySql
              Return mvarSqlSyntaxFlags
            Case SwDbNetProviderSqlSyntax.MicrosoftSqlServer
              mvarSqlSyntaxFlags = SqlSyntaxFlags.ConvertAccessDatesToSqlDates
              Return mvarSqlSyntaxFlags
          End Select

        End If

        ' The driver name is only available once Open has created OdbcConn, so a read before Open
        ' leaves the request pending.
        If NetProvider = SwDbNetProvider.Odbc Then
          If OdbcConn IsNot Nothing Then
            If OdbcConn.Driver.ToLower.StartsWith("myodbc") Then mvarSqlSyntaxFlags = SqlSyntaxFlags.ConvertAccessToMySql
          End If
        End If

      End If
      Return mvarSqlSyntaxFlags
    End Get
    Set(ByVal Value As SqlSyntaxFlags)
      mvarSqlSyntaxFlags = Value
    End Set
  End Property

  ''' <summary>
  ''' NetProvider starts at None so the FileName and Dsn setters can infer it; -1 for port and
  ''' timeout means "use the default".
  ''' </summary>
  Public Sub New()

    Me.NetProvider = SwDbNetProvider.None
    Me.PortNumber = -1
    Me.ConnectionTimeout = -1

  End Sub

  ''' <summary>
  ''' The FileName setter picks the provider from the extension because NetProvider is still None
  ''' here.
  ''' </summary>
  Public Sub New(strFileName As String)
    Me.New()
    Me.FileName = strFileName

  End Sub

  ''' <summary>
  ''' NetProvider is set before the string is stored, so the hardcoded text is read as belonging to
  ''' that provider; an empty string leaves everything to be built from the fields.
  ''' </summary>
  Public Sub New(netProvider As SwDbNetProvider, Optional strConnectionString As String = "")
    Me.New()
    Me.NetProvider = netProvider
    If strConnectionString <> String.Empty Then Me.ConnectionString = strConnectionString

  End Sub

  ''' <summary>
  ''' With boolIntegratedSecurity False, UserID and Password must be set afterwards for a SQL login.
  ''' </summary>
  Public Sub New(strSqlServerName As String, strSqlDatabaseName As String, boolIntegratedSecurity As Boolean)
    Me.New()
    Me.NetProvider = SwDbNetProvider.Sql
    Me.DataSource = strSqlServerName
    Me.Database = strSqlDatabaseName
    Me.IntegratedSecurity = boolIntegratedSecurity

  End Sub

  ''' <summary>
  ''' Copies settings only. The live connection objects, cached commands, DisplayName and
  ''' ConnectionPoolSize are not carried over. Values come through the getters, so a UserID parsed
  ''' from the hardcoded string lands in the clone's own field. NetProvider is assigned before
  ''' FileName and Dsn, so the clone's setters don't infer it again.
  ''' </summary>
  Public Function Clone() As SwDbConnection
    Dim swDbConnectionClone As New SwDbConnection
    swDbConnectionClone.Tag = Me.Tag
    swDbConnectionClone.UserID = Me.UserID
    swDbConnectionClone.Password = Me.Password
    swDbConnectionClone.DataSource = Me.DataSource
    swDbConnectionClone.Database = Me.Database
    swDbConnectionClone.NetProvider = Me.NetProvider
    swDbConnectionClone.ConnectionStringExtra = Me.ConnectionStringExtra
    swDbConnectionClone.ConnectionTimeout = Me.ConnectionTimeout
    swDbConnectionClone.mvarConnectionStringHardcoded = Me.mvarConnectionStringHardcoded
    swDbConnectionClone.Dsn = Me.Dsn
    swDbConnectionClone.FileName = Me.FileName
    swDbConnectionClone.MdwFile = Me.MdwFile
    swDbConnectionClone.OleDbCustomProvider = Me.OleDbCustomProvider
    swDbConnectionClone.ServerIpAddress = Me.ServerIpAddress
    swDbConnectionClone.PortNumber = Me.PortNumber
    swDbConnectionClone.IntegratedSecurity = Me.IntegratedSecurity
    swDbConnectionClone.PathList = Me.PathList
    ' Reading the property resolves ConvertFromAccess first, so the clone receives the concrete
    ' flag when one can be found.
    swDbConnectionClone.SqlSyntaxFlags = Me.SqlSyntaxFlags

    Return swDbConnectionClone

  End Function

  ''' <summary>
  ''' Raised only for SqlClient connections; Open's Sql branch attaches the forwarding handler to
  ''' each new SqlConn.
  ''' </summary>
  Public Event InfoMessage(sender As Object, e As System.Data.SqlClient.SqlInfoMessageEventArgs)
  Private Sub SqlConn_InfoMessage(sender As Object, e As System.Data.SqlClient.SqlInfoMessageEventArgs)
    RaiseEvent InfoMessage(sender, e)

  End Sub

  ''' <summary>
  ''' The command created by the last successful Open; the two-argument Open returns it while the
  ''' connection is open, and Close(False) clears it.
  ''' </summary>
  Private mvarDbCommand As SwDbCommand

  ''' <summary>
  ''' Disposes only the SqlClient objects; ODBC and OLE DB connections and the cached references are
  ''' left in place.
  ''' </summary>
  Public Sub DisposeSqlCompletely()
    If mvarDbCommand IsNot Nothing Then
      If mvarDbCommand.SqlCmd IsNot Nothing Then mvarDbCommand.SqlCmd.Dispose()
    End If
    If SqlConn IsNot Nothing Then SqlConn.Dispose()

  End Sub

  ''' <summary>
  ''' Example: with no UserID set and a hardcoded "Data Source=srv;User ID=sa;Password=x", this
  ''' returns "sa".
  ''' </summary>
  Public Property UserID() As String
    Get
      If mvarUserID = String.Empty AndAlso mvarConnectionStringHardcoded <> String.Empty Then
        Return ExtractConnStringElement("User ID")
      End If

      Return mvarUserID
    End Get
    Set(ByVal strUserID As String)
      mvarUserID = strUserID
    End Set
  End Property

  Public Property Password() As String
    Get
      If mvarPassword = String.Empty AndAlso mvarConnectionStringHardcoded <> String.Empty Then
        Return ExtractConnStringElement("Password")
      End If
      Return mvarPassword
    End Get
    Set(ByVal strPassword As String)
      mvarPassword = strPassword
    End Set
  End Property

  Public Property Dsn() As String
    Get
      Dsn = mvarDsn
    End Get
    Set(ByVal strDsn As String)
      mvarDsn = strDsn
      ' Setting a non-empty DSN while the provider is still None selects plain Odbc.
      If strDsn <> "" AndAlso NetProvider = SwDbNetProvider.None Then NetProvider = SwDbNetProvider.Odbc
    End Set
  End Property

  '--- OLE-DB ---
  Public Property FileName() As String
    Get
      ' The stored name is resolved through PathList on every read; the setter keeps the
      ' unresolved name.
      If Me.PathList <> "" Then
        Dim strFullName As String = SwFile.PathListFindFile(mvarFileName, mvarPathList, False)
        If strFullName = "" Then Return mvarFileName
        Return strFullName
      End If
      Return mvarFileName
    End Get
    Set(ByVal strFileName As String)
      mvarFileName = strFileName

      ' Inference happens only while the provider is None. The ".XLS" test can't catch
      ' "Book.XLSX", because that name doesn't end in ".XLS", so xlsx and xlsm reach their own
      ' branch. Example: "Orders.xlsm" becomes ExcelXlsxOleDb, and an unlisted extension leaves
      ' None.
      If Me.NetProvider = SwDbNetProvider.None Then
        If mvarFileName IsNot Nothing Then
          If mvarFileName.ToUpper.EndsWith(".MDB") Then
            NetProvider = SwDbNetProvider.AccessOleDb

          ElseIf mvarFileName.ToUpper.EndsWith(".DS2") Then
            NetProvider = SwDbNetProvider.AccessOleDb

          ElseIf mvarFileName.ToUpper.EndsWith(".XLS") Then
            NetProvider = SwDbNetProvider.ExcelOleDb

          ElseIf mvarFileName.ToUpper.EndsWith(".XLSX") Then
            NetProvider = SwDbNetProvider.ExcelXlsxOleDb

          ElseIf mvarFileName.ToUpper.EndsWith(".XLSM") Then
            NetProvider = SwDbNetProvider.ExcelXlsxOleDb

          ElseIf mvarFileName.ToUpper.EndsWith(".DBF") Then
            NetProvider = SwDbNetProvider.DbfOleDb

          ElseIf mvarFileName.ToUpper.EndsWith(".TXT") Then
            NetProvider = SwDbNetProvider.TextOleDb

          ElseIf mvarFileName.ToUpper.EndsWith(".CSV") Then
            NetProvider = SwDbNetProvider.CsvOleDb
          End If
        End If
      End If

    End Set
  End Property

  Public Property MdwFile() As String
    Get
      If Me.PathList <> "" Then
        Dim strFullName As String = SwFile.PathListFindFile(mvarMdwFile, mvarPathList, False)
        If strFullName = "" Then Return mvarMdwFile
        Return strFullName
      End If
      Return mvarMdwFile
    End Get
    Set(ByVal strFileName As String)
      mvarMdwFile = strFileName
    End Set
  End Property

  '--- SQL/OleDb ---
  Public Property DataSource() As String
    Get
      ' Falls back to the "Data Source" key of the full ConnectionString only when a hardcoded
      ' string exists.
      If mvarDataSource = String.Empty AndAlso mvarConnectionStringHardcoded <> String.Empty Then
        Return ExtractConnStringElement("Data Source")
      End If
      Return mvarDataSource
    End Get
    Set(ByVal strDataSource As String)
      mvarDataSource = strDataSource
    End Set
  End Property

  Public Property Database() As String
    Get
      ' Tries the "Database" key first, then "Initial Catalog". "Server=s;Initial Catalog=Sales"
      ' therefore yields "Sales".
      If mvarDatabase = String.Empty AndAlso mvarConnectionStringHardcoded <> String.Empty Then
        Dim strDatabase As String = ExtractConnStringElement("Database")
        If strDatabase <> String.Empty Then Return strDatabase
        strDatabase = ExtractConnStringElement("Initial Catalog")
        If strDatabase <> String.Empty Then Return strDatabase
      End If
      Return mvarDatabase
    End Get
    Set(ByVal strDatabase As String)
      mvarDatabase = strDatabase
    End Set
  End Property

  '--- Other options ---
  Public Property ConnectionStringExtra() As String
    Get
      ConnectionStringExtra = mvarConnectionStringExtra
    End Get
    Set(ByVal strExtra As String)
      mvarConnectionStringExtra = strExtra
    End Set
  End Property

  ''' <summary>
  ''' Used both as the Connection Timeout in SqlClient strings and as the command timeout that Open
  ''' sets for every provider.
  ''' </summary>
  Public Property ConnectionTimeout() As Integer
    Get
      ConnectionTimeout = mvarConnectionTimeout
    End Get
    Set(ByVal intConnectionTimeout As Integer)
      mvarConnectionTimeout = intConnectionTimeout
    End Set
  End Property

  Public Property OleDbCustomProvider() As String
    Get
      OleDbCustomProvider = mvarOleDbCustomProvider
    End Get
    Set(ByVal strOleDbCustomProvider As String)
      mvarOleDbCustomProvider = strOleDbCustomProvider
    End Set
  End Property

  Public Property ServerIpAddress() As String
    Get
      ServerIpAddress = mvarServerIpAddress
    End Get
    Set(ByVal strServerIpAddress As String)
      mvarServerIpAddress = strServerIpAddress
    End Set
  End Property

  Public Property PortNumber() As Integer
    Get
      ' Example: left at -1 with NetProvider Sql, this gives 1433; an explicit 0 is returned as 0,
      ' and an unset value for other providers also gives 0.
      If mvarPortNumber >= 0 Then Return mvarPortNumber

      Select Case NetProvider
        Case SwDbNetProvider.Sql : Return 1433
        Case SwDbNetProvider.MySqlOleDb : Return 3306
      End Select

      Return 0
    End Get
    Set(ByVal intPortNumber As Integer)
      mvarPortNumber = intPortNumber
    End Set
  End Property

  Public Property IntegratedSecurity As Boolean
    Get
      IntegratedSecurity = mvarIntegratedSecurity
    End Get
    Set(ByVal boolIntegratedSecurity As Boolean)
      mvarIntegratedSecurity = boolIntegratedSecurity
    End Set
  End Property

  Public Property ConnectionString() As String
    Get
      Dim strConnectionString As String = OdbcStandInConnectionString()
      If strConnectionString <> "" Then Return strConnectionString

      If mvarConnectionStringHardcoded <> String.Empty Then
        strConnectionString = mvarConnectionStringHardcoded

        ' The timeout is added to a hardcoded SqlClient string only if the lower-cased text lacks
        ' "connection timeout=" written exactly so. With a timeout of 30, "Data Source=s;Initial
        ' Catalog=d" gains ";Connection Timeout=30".
        If BaseNetProvider = SwDbBaseNetProvider.Sql Then
          If ConnectionTimeout <> -1 Then
            If Not mvarConnectionStringHardcoded.ToLower.Contains("connection timeout=") Then
              strConnectionString &= ";Connection Timeout=" & ConnectionTimeout.ToString
            End If
          End If
        End If

      Else
        Select Case BaseNetProvider
          Case SwDbBaseNetProvider.None : strConnectionString = String.Empty
          Case SwDbBaseNetProvider.Odbc : strConnectionString = OdbcConnectionString()
          Case SwDbBaseNetProvider.OleDb : strConnectionString = OleDbConnectionString()
          Case SwDbBaseNetProvider.Sql : strConnectionString = SqlConnectionString()
          Case SwDbBaseNetProvider.MySqlByteFx : strConnectionString = String.Empty ' Not implemented yet
        End Select

      End If

      ' Extras are joined with ";" after a non-empty string, or stand alone when nothing else was
      ' built.
      If ConnectionStringExtra <> "" Then
        If strConnectionString <> "" Then strConnectionString &= ";"
        strConnectionString &= ConnectionStringExtra
      End If

      Return strConnectionString
    End Get
    Set(strConnectionString As String)
      mvarConnectionStringHardcoded = strConnectionString
    End Set
  End Property

  Public Function ExtractConnStringElement(strElement As String) As String
    Dim params As SwParameterCollection = SwParameterCollection.FromString(ConnectionString, ";", "=", False)
    Return params.GetParameterString(strElement, "")

  End Function

  Public ReadOnly Property ConnectionStringDataSource() As String
    Get
      Dim strCS As String = ConnectionString

      ' The match is case-sensitive and takes the first occurrence up to the next ";", quotes
      ' included: "Provider=X;Data Source='C:\a.mdb'" yields "'C:\a.mdb'".
      Dim m As Match = Regex.Match(strCS, "Data Source=(?<DataSource>[^;]+)")
      If m.Success Then Return m.Groups.Item("DataSource").Value
      Return String.Empty
    End Get
  End Property

  ''' <summary>
  ''' An empty DSN gives an empty string, and ConnectionString then holds only the extras.
  ''' </summary>
  Private Function OdbcConnectionString() As String
    Dim strConnectionString As String

    If Dsn <> "" Then
      strConnectionString = "DSN=" & mvarDsn
    Else
      strConnectionString = String.Empty
    End If

    Return strConnectionString

  End Function

  ''' <summary>
  ''' OleDbCustomProvider, when set, overrides the provider OleDbProvider would choose. The Data
  ''' Source form depends on the provider, and user and password are appended last for every case
  ''' except text.
  ''' </summary>
  Private Function OleDbConnectionString() As String
    Dim strConnectionString As String

    Dim strProvider As String = OleDbCustomProvider
    If strProvider = "" Then strProvider = OleDbProvider(Me.NetProvider)
    strConnectionString = "Provider=" & strProvider

    Select Case Me.NetProvider
      Case SwDbNetProvider.AccessOleDb
        ' A path containing an apostrophe is wrapped in double quotes instead of single ones:
        ' "C:\O'Neil\db.mdb" gives Data Source="C:\O'Neil\db.mdb".
        If FileName.Contains("'") Then
          strConnectionString &= ";Data Source=""" & FileName & """"
        Else
          strConnectionString &= ";Data Source='" & FileName & "'"
        End If
        If MdwFile <> "" Then strConnectionString &= ";Jet OLEDB:System database=" & MdwFile
      Case SwDbNetProvider.ExcelOleDb
        strConnectionString &= ";Data Source=" & FileName & ";Extended Properties=""Excel 8.0;IMEX=1;MAXSCANROWS=0;"""
      Case SwDbNetProvider.ExcelXlsxOleDb
        strConnectionString &= ";Data Source=" & FileName & ";Extended Properties=""Excel 12.0 Xml;HDR=YES"";"
      Case SwDbNetProvider.DbfOleDb
        strConnectionString &= ";Data Source=" & FileName
      Case SwDbNetProvider.TextOleDb
        ' The text provider returns an empty string at once, without provider or credentials.
        Return String.Empty
      Case SwDbNetProvider.CsvOleDb
        ' The CSV form points Data Source at the path part that FileSpecPath gives, since the Jet
        ' text driver opens a folder as the database and files as its tables.
        strConnectionString &= ";Data Source=""" & SwFile.FileSpecPath(FileName, True) & """" & ";Extended Properties=""Text;header=Yes;"""
      Case SwDbNetProvider.SqlOleDb
        strConnectionString &= ";Data Source=" & DataSource
        strConnectionString &= ";Initial Catalog=" & Database
      Case SwDbNetProvider.IbmAs400OleDb
        strConnectionString &= ";Data Source=" & DataSource
      Case Else
        strConnectionString &= ";Data Source=" & DataSource
        If Database <> "" Then strConnectionString &= ";Initial Catalog=" & Database
    End Select

    ' Without a UserID, a password becomes "Jet OLEDB:Database Password", which opens a
    ' password-protected Access file. This applies to every OLE DB provider that reaches here.
    If UserID <> "" Then strConnectionString &= ";User ID=" & UserID
    If Password <> "" Then
      If UserID <> "" Then
        strConnectionString &= ";Password=" & Password
      Else
        strConnectionString &= ";Jet OLEDB:Database Password=" & Password
      End If
    End If

    Return strConnectionString

  End Function

  ''' <summary>
  ''' DataSource wins over ServerIpAddress. With only ServerIpAddress set and PortNumber unset for
  ''' Sql, the string starts with Data Source set to that value plus ",1433" and adds the DBMSSOCN
  ''' (TCP/IP) network library. With neither set, Data Source stays empty.
  ''' </summary>
  Private Function SqlConnectionString() As String

    Dim strConnectionString As String

    If DataSource <> "" Then
      strConnectionString = "Data Source=" & DataSource
    ElseIf ServerIpAddress <> "" Then
      strConnectionString = "Data Source=" & ServerIpAddress & "," & PortNumber
      strConnectionString &= ";Network Library=DBMSSOCN"
    Else
      strConnectionString = "Data Source="
    End If
    strConnectionString &= ";Initial Catalog=" & Database

    ' Integrated security omits UserID and Password even when they are set.
    If Not IntegratedSecurity Then
      If UserID <> "" Then strConnectionString &= ";User ID=" & UserID
      If Password <> "" Then strConnectionString &= ";Password=" & Password
    Else
      strConnectionString &= ";Integrated Security=SSPI"
    End If

    If ConnectionTimeout <> -1 Then strConnectionString &= ";Connection Timeout=" & ConnectionTimeout.ToString
    If ConnectionPoolSize > 0 Then strConnectionString &= ";Max Pool Size=" & ConnectionPoolSize.ToString
    Return strConnectionString

  End Function

  Private Function SqlCEConnectionString() As String

    Dim strConnectionString As String = String.Format("Data Source={0}; Persist Security Info=False; ", DataSource)

    If (Not String.IsNullOrEmpty(Password)) Then
      strConnectionString &= String.Format(" SSCE:Database Password='{0}'", Password)
    End If

    Return strConnectionString

  End Function

  ''' <summary>
  ''' Access and SqlClient names get brackets; Excel names get brackets and a trailing "$", the
  ''' sheet-name form the Jet/ACE Excel drivers use. Other providers get the name unchanged.
  ''' </summary>
  Public Function TableNameQualified(strTableName As String) As String

    Select Case NetProvider

      Case SwDbNetProvider.AccessOleDb : Return "[" & strTableName & "]"
      Case SwDbNetProvider.ExcelOleDb, SwDbNetProvider.ExcelXlsxOleDb : Return "[" & strTableName & "$]"
      Case SwDbNetProvider.Sql : Return "[" & strTableName & "]"

    End Select

    Return strTableName

  End Function

  ''' <summary>
  ''' Decided by the file extension rather than the provider: only ".xls" yields "$", so xlsx
  ''' workbooks get no suffix here.
  ''' </summary>
  Public Function TableNameSuffix() As String

    Select Case SwFile.FileSpecFileExt(FileName).ToLower
      Case "mdb" : Return String.Empty
      Case "xls" : Return "$"
    End Select

    Return String.Empty

  End Function

  ''' <summary>
  ''' The provider is set first, so the dsn and filename attributes can't override it. When the
  ''' provider is None, a non-empty dsn selects Odbc before filename is applied, and filename
  ''' inference then leaves it alone. Missing timeout and port attributes become -1, the "default"
  ''' marker. There are no attributes for a hardcoded string, PathList or ConnectionPoolSize, so
  ''' those are not restored.
  ''' </summary>
  Public Shared Function LoadXml(xmlConn As System.Xml.XmlElement, ByRef strError As String) As SwDbConnection
    Dim dbConn As New SwDbConnection

    Dim providerInfo As SwDbNetProviderInfo = SwDbNetProviderInfo.GetProviderInfo(SwXml.GetAttributeValue(xmlConn, "netprovider", "None"))
    If providerInfo IsNot Nothing Then dbConn.NetProvider = providerInfo.NetProvider

    dbConn.Tag = SwXml.GetAttributeValue(xmlConn, "tag", "")
    dbConn.UserID = SwXml.GetAttributeValue(xmlConn, "userid", "")
    dbConn.Password = SwXml.GetAttributeValue(xmlConn, "password", "")

    dbConn.Dsn = SwXml.GetAttributeValue(xmlConn, "dsn", "")
    dbConn.FileName = SwXml.GetAttributeValue(xmlConn, "filename", "")
    dbConn.MdwFile = SwXml.GetAttributeValue(xmlConn, "mdwfile", "")
    dbConn.DataSource = SwXml.GetAttributeValue(xmlConn, "datasource", "")
    dbConn.Database = SwXml.GetAttributeValue(xmlConn, "database", "")
    dbConn.ConnectionStringExtra = SwXml.GetAttributeValue(xmlConn, "connectionstringextra", "")
    dbConn.ConnectionTimeout = SwXml.GetAttributeInteger(xmlConn, "connectiontimeout", -1, False)
    dbConn.ServerIpAddress = SwXml.GetAttributeValue(xmlConn, "serveripaddress", "")
    dbConn.PortNumber = SwXml.GetAttributeInteger(xmlConn, "portnumber", -1, False)
    dbConn.IntegratedSecurity = SwXml.GetAttributeBoolean(xmlConn, "integratedsecurity", False)

    dbConn.OleDbCustomProvider = SwXml.GetAttributeValue(xmlConn, "oledbcustomprovider", "")
    Return dbConn

  End Function

  ''' <summary>
  ''' Values are read through the getters. FileName is written as resolved through PathList, and
  ''' DataSource, UserID, Password and Database may come from a hardcoded string. LoadXml reads back
  ''' the same attribute names.
  ''' </summary>
  Public Function SaveToXmlString(strElementTag As String) As String

    Dim sb As New System.Text.StringBuilder
    sb.Append("<" & strElementTag & " ")
    sb.Append(SwXml.EmitAttribute("tag", Tag, False))
    sb.Append(SwXml.EmitAttribute("netprovider", NetProvider.ToString, True))
    sb.Append(SwXml.EmitAttribute("userid", UserID, False))
    sb.Append(SwXml.EmitAttribute("password", Password, False))
    sb.Append(SwXml.EmitAttribute("dsn", Dsn, False))
    sb.Append(SwXml.EmitAttribute("filename", FileName, False))
    sb.Append(SwXml.EmitAttribute("mdwfile", MdwFile, False))
    sb.Append(SwXml.EmitAttribute("datasource", DataSource, False))
    sb.Append(SwXml.EmitAttribute("database", Database, False))
    sb.Append(SwXml.EmitAttribute("connectionstringextra", ConnectionStringExtra, False))
    sb.Append(SwXml.EmitAttribute("connectiontimeout", ConnectionTimeout.ToString, False))
    sb.Append(SwXml.EmitAttribute("serveripaddress", ServerIpAddress, False))
    ' Checking the field rather than the property keeps a default port (1433, 3306) from being
    ' written as if it were chosen.
    If mvarPortNumber >= 0 Then sb.Append(SwXml.EmitAttributeInteger("portnumber", PortNumber))
    sb.Append(SwXml.EmitAttributeBoolean("integratedsecurity", IntegratedSecurity))
    sb.Append(SwXml.EmitAttribute("oledbcustomprovider", OleDbCustomProvider, False))

    sb.Append(" />")

    Return sb.ToString

  End Function

  ''' <summary>
  ''' Wraps the instance method with a Nothing check that reports an error instead of throwing.
  ''' </summary>
  Public Shared Function OleDbOpen(swDbConn As SwDbConnection, ByRef strError As String, Optional ByRef boolOpened As Boolean = False) As OleDbCommand
    If swDbConn Is Nothing Then
      strError = "Database not specified"
      Return Nothing
    End If

    Return swDbConn.OleDbOpen(strError, boolOpened)
  End Function

  ''' <summary>
  ''' Builds the string from OleDbConnectionString directly, so a hardcoded string and
  ''' ConnectionStringExtra are not used. The command is kept only in mvarOleDbCmd for OleDbClose,
  ''' not in OleDbConn or mvarDbCommand. On failure it returns Nothing and leaves boolOpened as the
  ''' caller passed it.
  ''' </summary>
  Public Function OleDbOpen(Optional ByRef strError As String = "", Optional ByRef boolOpened As Boolean = False) As OleDbCommand

    Dim dbConn As OleDbConnection
    Dim cmdCommand As OleDbCommand = Nothing
    If UseOdbcStandIns Then
      strError = "OLE DB is not available on this platform"
      Return Nothing
    End If

    Try
      dbConn = New OleDbConnection(OleDbConnectionString())
      dbConn.Open()
      cmdCommand = New OleDbCommand
      cmdCommand.Connection = dbConn
      mvarOleDbCmd = cmdCommand
      boolOpened = True
    Catch ex As Exception
      strError = ex.Message

    End Try

    Return cmdCommand

  End Function

  Private mvarOleDbCmd As OleDbCommand
  ''' <summary>
  ''' A second call does nothing because the command reference is cleared after closing.
  ''' </summary>
  Public Sub OleDbClose()
    If mvarOleDbCmd IsNot Nothing Then
      SwOleDb.CloseDatabase(mvarOleDbCmd)
      mvarOleDbCmd = Nothing

    End If

  End Sub

  ''' <summary>
  ''' Uses its own short-lived OleDbConnection, independent of Open; the adapter's Fill opens and
  ''' closes it. An empty strCmd reads the whole table.
  ''' </summary>
  Public Function GetDataTable(strTableName As String, Optional strCmd As String = "", Optional ByRef strError As String = "") As DataTable

    Dim dbConn As OleDbConnection = Nothing
    Dim dadt As OleDbDataAdapter = Nothing
    Dim dt As DataTable = Nothing

    If OdbcStandInConnectionString() <> "" Then Return ExecuteDataTable(If(strCmd = "", "SELECT * FROM [" & strTableName & "]", strCmd), strTableName, strError)
    If BaseNetProvider <> SwDbBaseNetProvider.OleDb OrElse UseOdbcStandIns Then
      strError = "The SwDbConnection.GetDataTable() method only works for OleDb connections.  Use ExecuteDataTable() instead."
      Return Nothing
    End If

    If strCmd = "" Then strCmd = "SELECT * FROM [" & strTableName & "]"

    Try
      dbConn = New OleDbConnection(ConnectionString)
      dadt = New OleDbDataAdapter(strCmd, dbConn)
      dt = New DataTable(strTableName)
      dadt.Fill(dt)

    Catch ex As Exception
      strError = ex.Message

    End Try

    ' Cleanup runs even after a failed Fill, and an error here also counts as failure.
    Try
      dadt.Dispose()
      dbConn.Close()
      dbConn.Dispose()

    Catch ex As Exception
      strError = ex.Message

    End Try

    ' Any message from either block discards the table, so a partly filled table is never
    ' returned.
    If strError <> "" Then dt = Nothing
    Return dt

  End Function

  ''' <summary>
  ''' Only Access files can be created. Without a template, the embedded Blank.mdb resource is
  ''' written to the stored, unresolved file name. With a template, the file is copied to the
  ''' resolved FileName, and boolOverwrite only applies to that copy. An empty return means success.
  ''' </summary>
  Public Function CreateNew(Optional strMdbTemplateFullPath As String = "",
                            Optional ByRef boolOverwrite As Boolean = True) As String

    Dim strError As String = String.Empty
    Select Case NetProvider
      Case SwDbNetProvider.AccessOleDb
        If mvarFileName = "" Then Return "Destination File Name not specified"

        If strMdbTemplateFullPath = "" Then
          Dim stream As System.IO.Stream = SwReflection.GetAssemblyResourceAsStream(Assembly.GetExecutingAssembly(), "Blank.mdb", strError)
          If strError <> "" Then Exit Select
          If stream Is Nothing Then
            strError = "Cannot find Blank.mdb"
            Exit Select
          End If
          strError = SwFile.BinaryFileSave(mvarFileName, stream)
          stream.Dispose()
          If strError <> "" Then Exit Select
        Else
          Try
            System.IO.File.Copy(strMdbTemplateFullPath, FileName, boolOverwrite)
          Catch ex As Exception
            Return ex.Message
          End Try
          Return String.Empty
        End If
      Case Else
        Return "Cannot create database of type '" & NetProvider.ToString & "'."

    End Select

    Return strError

  End Function

  ''' <summary>
  ''' Compacts an Access file and reports its size before and after. A DSN is first turned into a
  ''' file name, and this object is switched to Access file settings for good.
  ''' </summary>
  Public Function Compact(Optional ByRef intFileSizeStart As Integer = 0,
                          Optional ByRef intFileSizeEnd As Integer = 0) As String

    Dim strError As String = ""
    Dim dbConnCompact As SwDbConnection

    If Dsn <> "" Then
      Dim strFileName As String = SwOleDb.GetFilenameFromDSN(Dsn, strError)
      If strError <> "" Then Return "Unable to determine file name of DSN '" & Dsn & "': " & strError
      ' The check ignores case and accepts only ".mdb".
      If Not strFileName.ToLower.EndsWith(".mdb") Then Return "DSN does not seem to point to an Access database"

      Dsn = ""
      FileName = strFileName
      NetProvider = SwDbNetProvider.AccessOleDb
    Else
      If NetProvider <> SwDbNetProvider.AccessOleDb Then Return "Database is not an Acccess database"
    End If

    If UseOdbcStandIns Then
      intFileSizeStart = SwFile.FileSize(SwFile.FileSpecRealCase(FileName))
      ExecuteNonQuery("VACUUM", strError)
      intFileSizeEnd = SwFile.FileSize(SwFile.FileSpecRealCase(FileName))
      Return strError
    End If

    dbConnCompact = New SwDbConnection
    dbConnCompact.NetProvider = SwDbNetProvider.AccessOleDb
    dbConnCompact.PathList = PathList
    dbConnCompact.MdwFile = MdwFile
    dbConnCompact.UserID = UserID
    dbConnCompact.Password = Password

    ' Example: "C:\db\Shop.mdb" compacts into "C:\db\Shop.mdb-Temp.mdb", which is then copied back
    ' over the original and deleted.
    dbConnCompact.FileName = FileName & "-Temp.mdb"

    Try
      Dim jedb As New JetEngine

      intFileSizeStart = SwFile.FileSize(FileName)

      ' An old temp file is removed first, since JRO's CompactDatabase won't write onto an
      ' existing file.
      If System.IO.File.Exists(dbConnCompact.FileName) Then System.IO.File.Delete(dbConnCompact.FileName)
      jedb.CompactDatabase(ConnectionString, dbConnCompact.ConnectionString)

      System.IO.File.Copy(dbConnCompact.FileName, FileName, True)
      System.IO.File.Delete(dbConnCompact.FileName)

      intFileSizeEnd = SwFile.FileSize(FileName)

    Catch ex As Exception
      strError = ex.Message

    End Try

    Return strError

  End Function

  ''' <summary>
  ''' Creates one connection and command for the base provider. Every error path leaves through Exit
  ''' Try or the Catch, which skips caching the command, so mvarDbCommand keeps its previous value.
  ''' Errors are prefixed with "Unable to open database connection: " and Nothing is returned.
  ''' </summary>
  Public Function Open(Optional ByRef strError As String = "") As SwDbCommand
    strError = String.Empty
    Dim dbCommand As New SwDbCommand(Me)
    Try
      Select Case BaseNetProvider

        Case SwDbBaseNetProvider.None
          strError = "No .NET Provider specified in SwDbConnection object"
          Exit Try

        Case SwDbBaseNetProvider.Odbc
          ' For ODBC the timeout is set on the connection object before Open as well as on the
          ' command.
          OdbcConn = New System.Data.Odbc.OdbcConnection(ConnectionString)
          If ConnectionTimeout <> -1 Then OdbcConn.ConnectionTimeout = ConnectionTimeout
          OdbcConn.Open()
          dbCommand.OdbcCmd = New System.Data.Odbc.OdbcCommand
          dbCommand.OdbcCmd.Connection = OdbcConn
          If ConnectionTimeout <> -1 Then dbCommand.OdbcCmd.CommandTimeout = ConnectionTimeout

        Case SwDbBaseNetProvider.OleDb
          If UseOdbcStandIns Then
            strError = "OLE DB is not available on this platform"
            Exit Try
          End If
          OleDbConn = New System.Data.OleDb.OleDbConnection(ConnectionString)
          Try
            OleDbConn.Open()
          Catch ex As Exception
            strError = ex.Message
            ' When the provider's message names an empty file, the configured FileName is put in
            ' its place.
            If strError.Contains("to the file ''. It is") Then
              strError = Replace(strError, "file ''", String.Format("file '{0}'", FileName))
            End If
          End Try
          If strError <> "" Then Exit Try

          dbCommand.OleDbCmd = New System.Data.OleDb.OleDbCommand
          dbCommand.OleDbCmd.Connection = OleDbConn
          If ConnectionTimeout <> -1 Then dbCommand.OleDbCmd.CommandTimeout = ConnectionTimeout

        Case SwDbBaseNetProvider.Sql

          SqlConn = New System.Data.SqlClient.SqlConnection(ConnectionString)
          SqlConn.Open()
          ' The handler is attached to the new SqlConnection made in this call, so handlers don't
          ' stack on one object.
          AddHandler SqlConn.InfoMessage, AddressOf SqlConn_InfoMessage
          dbCommand.SqlCmd = New System.Data.SqlClient.SqlCommand
          dbCommand.SqlCmd.Connection = SqlConn
          If ConnectionTimeout <> -1 Then dbCommand.SqlCmd.CommandTimeout = ConnectionTimeout

        Case SwDbBaseNetProvider.MySqlByteFx
          strError = "The ByteFx MySql Provider is not yet supported"
          Exit Try

        Case Else
          strError = "Unrecognized Provider: " & BaseNetProvider.ToString
          Exit Try

      End Select

      mvarDbCommand = dbCommand

    Catch ex As Exception
      strError = ex.Message

    End Try

    If strError <> "" Then
      strError = "Unable to open database connection: " & strError
      Return Nothing
    End If

    Return dbCommand

  End Function

  ''' <summary>
  ''' Returns the cached command when the current connection reports Open; boolWasAlreadyOpen then
  ''' tells Close(Boolean) to leave the connection for the outer caller. Otherwise it opens anew.
  ''' </summary>
  Public Overridable Function Open(ByRef boolWasAlreadyOpen As Boolean,
                                   ByRef strError As String) As SwDbCommand
    strError = String.Empty
    Dim strState As String = ""
    If Me.State(strState) = ConnectionState.Open Then
      If mvarDbCommand IsNot Nothing Then
        boolWasAlreadyOpen = True
        Return mvarDbCommand
      End If
    End If

    boolWasAlreadyOpen = False

    Dim dbCommand As SwDbCommand = Open(strError)
    If strError <> "" Then Return Nothing

    mvarDbCommand = dbCommand
    Return dbCommand

  End Function

  ''' <summary>
  ''' Returns the field for the current base provider, which is Nothing before the first Open;
  ''' unlisted providers such as MySqlByteFx give Nothing.
  ''' </summary>
  Public Function GetDbConnection() As System.Data.IDbConnection
    Select Case BaseNetProvider
      Case SwDbBaseNetProvider.None : Return Nothing
      Case SwDbBaseNetProvider.Odbc : Return Me.OdbcConn
      Case SwDbBaseNetProvider.OleDb : Return Me.OleDbConn
      Case SwDbBaseNetProvider.Sql : Return Me.SqlConn
      Case Else
        Return Nothing
    End Select

  End Function

  ''' <summary>
  ''' Never throws: no connection or an error while reading the state both report Closed.
  ''' </summary>
  Public Function State(Optional ByRef strError As String = "") As System.Data.ConnectionState
    Try
      Dim idbConn As System.Data.IDbConnection = GetDbConnection()
      If idbConn Is Nothing Then Return ConnectionState.Closed
      Return idbConn.State

    Catch ex As Exception
      strError = ex.Message
      Return ConnectionState.Closed

    End Try
  End Function

  ''' <summary>
  ''' Swallows every exception and doesn't clear mvarDbCommand; the two-argument Open then sees
  ''' Closed and opens anew.
  ''' </summary>
  Public Sub Close()
    Try
      Dim idbConn As System.Data.IDbConnection = GetDbConnection()
      If idbConn Is Nothing Then Exit Sub
      idbConn.Close()

    Catch
    End Try

  End Sub

  ''' <summary>
  ''' Pairs with the two-argument Open: a connection that was already open is left for the code that
  ''' opened it.
  ''' </summary>
  Public Sub Close(boolWasAlreadyOpen As Boolean)
    If boolWasAlreadyOpen Then Exit Sub
    mvarDbCommand = Nothing
    Close()

  End Sub

  ''' <summary>
  ''' Uses the one-argument Open, so it always opens a new connection, replaces the connection field
  ''' and mvarDbCommand, and closes that connection at the end. If the open fails, it returns 0.
  ''' </summary>
  Public Function ExecuteNonQuery(strCmd As String,
                                  Optional ByRef strError As String = "") As Integer
    strError = String.Empty
    Dim dbCommand As SwDbCommand = Open(strError)
    If strError = "" Then
      ExecuteNonQuery = dbCommand.ExecuteNonQuery(strCmd, strError)
    End If
    Close()

  End Function

  ''' <summary>
  ''' Statements are joined with ";" into batches and run one batch per connection. The first
  ''' failing batch stops the loop, and earlier batches stay applied. An empty list or a limit of 0
  ''' runs nothing.
  ''' </summary>
  Public Sub ExecuteNonQuery(listCommands As List(Of String),
                             Optional ByRef strError As String = "",
                             Optional intMaxCommandsAtOnce As Integer = 5000)

    Dim intIndex As Integer = 0
    Do
      ' Example with 12000 commands and a limit of 5000: batches cover 0–4999, 5000–9999 and
      ' 10000–11999; then intIndex2 becomes 11999 while intIndex is 12000, giving a count of 0 and
      ' ending the loop.
      Dim intIndex2 As Integer = Math.Min(intIndex + intMaxCommandsAtOnce - 1, listCommands.Count - 1)
      Dim intCount As Integer = intIndex2 - intIndex + 1
      If intCount = 0 Then Exit Do

      ExecuteNonQuery(SwList.Join(listCommands.GetRange(intIndex, intCount), ";", "", ""), strError)
      If strError <> String.Empty Then Exit Do
      intIndex = intIndex2 + 1
    Loop

  End Sub

  Public Function ShowSelectDialog() As SwDbConnection
    Return ShowSelectDialog(Me)
  End Function

  ''' <summary>
  ''' The dialog starts from conn, and its NewConnection is returned whichever way the dialog
  ''' closed.
  ''' </summary>
  Public Shared Function ShowSelectDialog(conn As SwDbConnection) As SwDbConnection
    Dim dlgSelectDbConn As New frmSwDbConnectionSelect
    dlgSelectDbConn.Initialize(conn)
    Dim ans As System.Windows.Forms.DialogResult = dlgSelectDbConn.ShowDialog()
    Dim connection As SwDbConnection = dlgSelectDbConn.NewConnection
    dlgSelectDbConn.Close()
    Return connection
  End Function

  Public Function ExecuteDataTable(strCmd As String,
                                   ByRef strError As String) As DataTable
    Return ExecuteDataTable(strCmd, "Data", strError)

  End Function

  ''' <summary>
  ''' Every Execute* helper below follows this shape: two-argument Open, run through SwDbCommand,
  ''' then Close(boolWasAlreadyOpen), so a connection the caller opened stays open.
  ''' </summary>
  Public Function ExecuteDataTable(strCmd As String,
                                   strTableName As String,
                                   ByRef strError As String) As DataTable
    strError = String.Empty
    Dim boolWasAlreadyOpen As Boolean
    Dim dbCommand As SwDbCommand = Open(boolWasAlreadyOpen, strError)
    If strError <> "" Then Return Nothing

    Dim dt As DataTable = dbCommand.ExecuteDataTable(strCmd, strTableName, strError)

    Close(boolWasAlreadyOpen)
    Return dt

  End Function

  Public Function ExecuteDataRow(strCmd As String,
                                 ByRef strError As String) As DataRow
    Return ExecuteDataRow(strCmd, "Data", strError)

  End Function

  Public Function ExecuteDataRow(strCmd As String,
                                 strTableName As String,
                                 ByRef strError As String) As DataRow
    strError = String.Empty
    Dim boolWasAlreadyOpen As Boolean
    Dim dbCommand As SwDbCommand = Open(boolWasAlreadyOpen, strError)
    If strError <> "" Then Return Nothing

    Dim drRow As DataRow = dbCommand.ExecuteDataRow(strCmd, strTableName, strError)

    Close(boolWasAlreadyOpen)
    Return drRow

  End Function

  ''' <summary>
  ''' When opening fails, this and the Integer, Long, Double and Date helpers return the type's
  ''' Nothing value (False, 0, 0, 0.0, Date.MinValue) rather than the caller's default; only
  ''' ExecuteScalarString returns its default.
  ''' </summary>
  Public Function ExecuteScalarBoolean(strCmd As String,
                                       ByRef strError As String,
                                       Optional boolDefault As Boolean = Nothing) As Boolean
    strError = String.Empty
    Dim boolWasAlreadyOpen As Boolean
    Dim dbCommand As SwDbCommand = Open(boolWasAlreadyOpen, strError)
    If strError <> "" Then Return Nothing

    Dim boolAnswer As Boolean = dbCommand.ExecuteScalarBoolean(strCmd, strError, boolDefault)

    Close(boolWasAlreadyOpen)
    Return boolAnswer

  End Function

  Public Function ExecuteScalarInteger(strCmd As String,
                                       ByRef strError As String,
                                       Optional intDefault As Integer = Nothing) As Integer
    strError = String.Empty
    Dim boolWasAlreadyOpen As Boolean
    Dim dbCommand As SwDbCommand = Open(boolWasAlreadyOpen, strError)
    If strError <> "" Then Return Nothing

    Dim intAnswer As Integer = dbCommand.ExecuteScalarInteger(strCmd, strError, intDefault)

    Close(boolWasAlreadyOpen)
    Return intAnswer

  End Function

  Public Function ExecuteScalarLong(strCmd As String,
                                    ByRef strError As String,
                                    Optional lngDefault As Long = Nothing) As Long
    strError = String.Empty
    Dim boolWasAlreadyOpen As Boolean
    Dim dbCommand As SwDbCommand = Open(boolWasAlreadyOpen, strError)
    If strError <> "" Then Return Nothing

    Dim lngAnswer As Long = dbCommand.ExecuteScalarLong(strCmd, strError, lngDefault)

    Close(boolWasAlreadyOpen)
    Return lngAnswer

  End Function

  Public Function ExecuteScalarDouble(strCmd As String,
                                      ByRef strError As String,
                                      Optional dblDefault As Double = Nothing) As Double
    strError = String.Empty
    Dim boolWasAlreadyOpen As Boolean
    Dim dbCommand As SwDbCommand = Open(boolWasAlreadyOpen, strError)
    If strError <> "" Then Return Nothing

    Dim dblAnswer As Double = dbCommand.ExecuteScalarDouble(strCmd, strError, dblDefault)

    Close(boolWasAlreadyOpen)
    Return dblAnswer

  End Function

  Public Function ExecuteScalarString(strCmd As String,
                                      ByRef strError As String,
                                      Optional strDefault As String = "") As String
    strError = String.Empty
    Dim boolWasAlreadyOpen As Boolean
    Dim dbCommand As SwDbCommand = Open(boolWasAlreadyOpen, strError)
    If strError <> "" Then Return strDefault

    Dim strAnswer As String = dbCommand.ExecuteScalarString(strCmd, strError, strDefault)

    Close(boolWasAlreadyOpen)
    Return strAnswer

  End Function

  Public Function ExecuteScalarDate(strCmd As String,
                                    ByRef strError As String,
                                    Optional dtDefault As Date = Nothing) As Date

    strError = String.Empty
    Dim boolWasAlreadyOpen As Boolean
    Dim dbCommand As SwDbCommand = Open(boolWasAlreadyOpen, strError)
    If strError <> "" Then Return Nothing

    Dim dtAnswer As Date = dbCommand.ExecuteScalarDate(strCmd, strError, dtDefault)

    Close(boolWasAlreadyOpen)
    Return dtAnswer

  End Function

  ''' <summary>
  ''' The first column's DataType must equal T exactly. An SQL Server int column (Int32) works for
  ''' Integer, but a bigint column (Int64) gives "The first column is not of type Int32".
  ''' </summary>
  Public Function ExecuteList(Of T)(strCmd As String, ByRef strError As String) As List(Of T)

    Dim dtResults As DataTable = ExecuteDataTable(strCmd, strError)
    If dtResults Is Nothing Then Return Nothing

    If dtResults.Columns(0).DataType IsNot GetType(T) Then
      strError = "The first column is not of type " & GetType(T).Name
      Return Nothing
    End If

    Dim listFields As New List(Of T)
    For Each drRow As DataRow In dtResults.Rows

      ' DBNull values are skipped, so the list can be shorter than the row count.
      If Information.IsDBNull(drRow(0)) Then Continue For
      listFields.Add(CType(drRow(0), T))

    Next

    Return listFields

  End Function

  Public Function ExecuteStringList(strCmd As String, ByRef strError As String) As List(Of String)
    Return ExecuteList(Of String)(strCmd, strError)

  End Function

  Public Function ExecuteIntegerList(strCmd As String, ByRef strError As String) As List(Of Integer)
    Return ExecuteList(Of Integer)(strCmd, strError)

  End Function

  ''' <summary>
  ''' Text that doesn't begin with "SELECT" (any case, no leading spaces) is wrapped: "Customers"
  ''' becomes "SELECT * FROM Customers", while "select id from x" runs unchanged.
  ''' </summary>
  Public Function ExecuteLookupTable(strTableOrQueryName As String, ByRef strError As String) As SwLookupTable
    Dim strSql As String = strTableOrQueryName
    If Not strSql.ToUpper.StartsWith("SELECT") Then
      strSql = String.Format("SELECT * FROM {0}", strTableOrQueryName)
    End If

    Dim dt As DataTable = ExecuteDataTable(strSql, "Data", strError)
    If dt Is Nothing Then Return Nothing

    Return New SwLookupTable(dt)

  End Function

End Class
End Namespace
