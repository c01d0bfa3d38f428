' Builds and upgrades an application database by running SQL script files kept under the
' application's "Database Scripts" folder. InstallDb runs four steps in order: database, user,
' tables and stored procedures, raising one progress event per step. After the user step it
' reconnects with the new login and catalog, so the last two steps run inside the new database.
' UpgradeDatabase compares the stored database version with a target and walks each version
' folder's Scripts.xml PreviousVersion chain backwards, applying the oldest pending version first.
' Every script goes through ExecuteSql, which splits it on GO lines. Server info messages are
' routed into whichever message collection the last public entry point supplied.
Imports Aldenor.Data
Imports System.IO
Imports System.Xml
Imports Aldenor.Types
Imports Aldenor.IO
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class VeltaLiaDatabaseInstaller

    ''' <summary>
    ''' Raised once at the start of each install step, four times in a complete InstallDb run.
    ''' </summary>
    Public Event IncrementProgress(ByVal sender As Object, ByVal e As VeltaLiaDbInstallerEventArgs)

    Private mvarDatabaseName As String
    ''' <summary>
    ''' Replaced by the caller's collection in InstallDb and UpgradeDatabase. Conn_InfoMessage and
    ''' the step methods write into whichever collection is current.
    ''' </summary>
    Private mvarMessages As New SwMessageCollection

    ''' <summary>
    ''' Connected to a connection's InfoMessage event while scripts run, so server informational
    ''' output is logged as Info at Medium access.
    ''' </summary>
    Private Sub Conn_InfoMessage(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlInfoMessageEventArgs)
        mvarMessages.AddMessage(e.Message, SwMessageType.Info, SwAccessLevel.Medium, 0)
    End Sub

    Private Sub RaiseIncrementProgress(ByVal strStatus As String)
        RaiseEvent IncrementProgress(Me, New VeltaLiaDbInstallerEventArgs(strStatus))
    End Sub

    ''' <summary>
    ''' Matches the four RaiseIncrementProgress calls in InstallDb, so a caller can size a progress
    ''' bar. Change both together.
    ''' </summary>
    Public Function GetNumberInstallSteps() As Integer
        Return 4
    End Function

    Public Function InstallDb(ByVal strConnectionString As String, ByVal strDatabaseName As String, _
              ByVal strUsername As String, ByVal strPassword As String, ByVal msgCollection As SwMessageCollection) As String

        Dim strError As String = String.Empty
        ' Assigned before the handler is attached, so info messages from the first batch already
        ' land in the caller's collection.
        mvarMessages = msgCollection

        Dim conn As SwDbConnection = Server.VeltaLiaDatabase.GetConnection(strConnectionString)
        AddHandler conn.InfoMessage, AddressOf Conn_InfoMessage
        ' Must be set before CreateDatabase, CreateUser and CreateSprocs run, because they read it
        ' for the $DatabaseName placeholder.
        mvarDatabaseName = strDatabaseName

        'We need to create the various objects here.
        'Database, Username, Tables, Sprocs
        mvarMessages.AddMessage("Creating Database", SwMessageType.Info, SwAccessLevel.Restricted, 0)
        RaiseIncrementProgress("Creating Database")
        strError = CreateDatabase(conn)
        ' Each step returns its error as soon as it is non-empty, so later steps never run. An
        ' empty return means all four steps succeeded.
        If strError <> String.Empty Then Return strError

        RaiseIncrementProgress("Creating User")
        mvarMessages.AddMessage("Creating User", SwMessageType.Info, SwAccessLevel.Restricted, 0)
        strError = CreateUser(conn, strUsername, strPassword)
        If strError <> String.Empty Then Return strError

        ' Detached from the first connection before conn is reassigned, so that connection stops
        ' feeding the message collection.
        RemoveHandler conn.InfoMessage, AddressOf Conn_InfoMessage

        'As we have just created the user, we now need to reconnect so that the user is logged on to the database
        Dim connBuilder As New SqlConnectionStringBuilder
        ' Only the data source is kept from the original connection. The catalog becomes the new
        ' database and the credentials become the just-created login, so CreateTables needs no
        ' database placeholder.
        connBuilder.DataSource = conn.ConnectionStringDataSource
        connBuilder.InitialCatalog = strDatabaseName
        connBuilder.UserID = strUsername
        connBuilder.Password = strPassword
        Dim strNewConn As String = connBuilder.ConnectionString

        conn = Server.VeltaLiaDatabase.GetConnection(strNewConn)
        AddHandler conn.InfoMessage, AddressOf Conn_InfoMessage

        RaiseIncrementProgress("Creating Tables")
        mvarMessages.AddMessage("Creating Tables", SwMessageType.Info, SwAccessLevel.Restricted, 0)
        strError = CreateTables(conn)
        If strError <> String.Empty Then Return strError

        RaiseIncrementProgress("Creating Stored Procedures")
        mvarMessages.AddMessage("Creating Stored Procedures", SwMessageType.Info, SwAccessLevel.Restricted, 0)
        strError = CreateSprocs(conn)
        If strError <> String.Empty Then Return strError

        Return strError
    End Function

    Private Function CreateDatabase(ByVal conn As SwDbConnection) As String

        Dim strError As String = String.Empty

        Dim strFilename As String = "CreateDatabase.sql"
        Dim strScriptPath As String = SwFile.ApplicationPathWithTrailingSlash & "Database Scripts\1.0.0\" & strFilename
        Dim strScript As String = GetDatabaseScriptText(strScriptPath, strError)
        ' The underlying read error is dropped, and the caller sees only the file name.
        If strError <> String.Empty Then Return "Unable to read the file: " & strFilename

        ' Doubling "]" lets the name sit inside a bracket-delimited identifier, so a name such as
        ' a]b becomes a]]b.
        strScript = strScript.Replace("$DatabaseName", mvarDatabaseName.Replace("]", "]]"))

        strError = ExecuteSql(conn, strScript)
        If strError <> String.Empty Then Return "Unable to create database: " & strError

        Return strError
    End Function

    Private Function CreateUser(ByVal conn As SwDbConnection, ByVal strUsername As String, ByVal strPassword As String) As String

        Dim strError As String = String.Empty

        Dim strFilename As String = "CreateUser.sql"
        Dim strScriptPath As String = SwFile.ApplicationPathWithTrailingSlash & "Database Scripts\1.0.0\" & strFilename
        Dim strScript As String = GetDatabaseScriptText(strScriptPath, strError)
        If strError <> String.Empty Then Return "Unable to read the file: " & strFilename

        strScript = strScript.Replace("$DatabaseName", mvarDatabaseName.Replace("]", "]]"))
        ' Doubling single quotes lets the value sit inside a T-SQL string literal, so ab'c becomes
        ' ab''c. The password is treated the same way below.
        strScript = strScript.Replace("$UserName", strUsername.Replace("'", "''"))
        strScript = strScript.Replace("$Password", strPassword.Replace("'", "''"))

        strError = ExecuteSql(conn, strScript)
        If strError <> String.Empty Then Return "Unable to create user: " & strError

        Return strError
    End Function

    Private Function CreateTables(ByVal conn As SwDbConnection) As String

        Dim strError As String = String.Empty

        Dim strFilename As String = "CreateTables.sql"
        Dim strScriptPath As String = SwFile.ApplicationPathWithTrailingSlash & "Database Scripts\1.0.0\" & strFilename
        Dim strScript As String = GetDatabaseScriptText(strScriptPath, strError)
        If strError <> String.Empty Then Return "Unable to read the file: " & strFilename

        strError = ExecuteSql(conn, strScript)
        If strError <> String.Empty Then Return "Unable to create tables: " & strError

        Return strError
    End Function

    Private Function CreateSprocs(ByVal conn As SwDbConnection) As String
        Dim strError As String = String.Empty

        Dim strFilename As String = "CreateSprocs.sql"
        Dim strScriptPath As String = SwFile.ApplicationPathWithTrailingSlash & "Database Scripts\1.0.0\" & strFilename
        Dim strScript As String = GetDatabaseScriptText(strScriptPath, strError)
        If strError <> String.Empty Then Return "Unable to read the file: " & strFilename

        ' Here the database name is inserted exactly as given, without the "]" doubling used for
        ' the other scripts.
        strScript = strScript.Replace("$DatabaseName", mvarDatabaseName)

        strError = ExecuteSql(conn, strScript)
        If strError <> String.Empty Then Return "Unable to create stored procedures: " & strError

        Return strError
    End Function

    Public Function UpgradeDatabase(ByVal strConn As String, ByVal strVersionNumber As String, ByVal msgCollection As SwMessageCollection) As String

        Dim strError As String = String.Empty
        mvarMessages = msgCollection

        Dim conn As SwDbConnection = Server.VeltaLiaDatabase.GetConnection(strConn)
        AddHandler conn.InfoMessage, AddressOf Conn_InfoMessage

        ' The version is read through a separate call using the connection string, not through
        ' conn.
        Dim verDatabase As System.Version = GetDatabaseVersion(strConn)

        strError = ExecuteUpgrade(conn, strVersionNumber, verDatabase)

        RemoveHandler conn.InfoMessage, AddressOf Conn_InfoMessage

        Return strError
    End Function

    Private Function ExecuteUpgrade(ByVal conn As SwDbConnection, ByVal strVersionNumber As String, ByVal verDatabase As System.Version) As String

        Dim strError As String = String.Empty

        ' Runs only when the database is strictly older than the target. An equal or newer
        ' database returns an empty string without touching any files. An unparsable
        ' strVersionNumber makes the Version constructor throw, and this method does not catch it.
        If verDatabase.CompareTo(New System.Version(strVersionNumber)) < 0 Then
            Dim strScriptPath As String = SwFile.ApplicationPathWithTrailingSlash & "Database Scripts\" & strVersionNumber & "\"
            If Not SwDirectory.DirectoryExists(strScriptPath) Then
                strError = "The directory " & strScriptPath & " cannot be found."
                Return strError
            End If

            Dim strScriptXml As String = strScriptPath & "Scripts.xml"
            If Not SwFile.FileExists(strScriptXml) Then
                strError = "Unable to find the file " & strScriptXml
                Return strError
            End If

            Dim doc As New XmlDocument
            doc.Load(strScriptXml)
            Dim prevVersion As System.Version
            ' This node drives the recursion. Say the database is 1.0.0 and the target 1.2.0 has
            ' PreviousVersion 1.1.0. Because 1.1.0 is newer than 1.0.0, the 1.1.0 folder is
            ' applied first. Its PreviousVersion of 1.0.0 is not newer, so the chain stops there,
            ' and then the 1.2.0 scripts run.
            Dim xPreviousVersion As XmlNode = doc.SelectSingleNode("Scripts/PreviousVersion")
            If xPreviousVersion IsNot Nothing Then
                prevVersion = New System.Version(xPreviousVersion.InnerText)
                If prevVersion.CompareTo(verDatabase) > 0 Then
                    ' ToString(3) gives the major.minor.build form used as folder names. An error
                    ' from the earlier version returns before any of this version's scripts run.
                    strError = ExecuteUpgrade(conn, prevVersion.ToString(3), verDatabase)
                    If strError <> String.Empty Then Return strError
                End If
            End If

            mvarMessages.AddMessage("Upgrading database to version " & strVersionNumber, SwMessageType.Info, SwAccessLevel.Restricted, 0)

            ' Scripts run in document order. A missing file is logged as a warning and skipped. A
            ' read or execution error is logged, stops the loop and is returned, leaving any later
            ' scripts unrun.
            Dim xScripts As XmlNodeList = doc.SelectNodes("Scripts/ScriptName")
            For Each xScript As XmlNode In xScripts
                Dim strScript As String = strScriptPath & xScript.InnerText
                If SwFile.FileExists(strScript) Then
                    Dim strSql As String = GetDatabaseScriptText(strScript, strError)
                    If strError <> String.Empty Then
                        mvarMessages.AddMessage("Unable to read the file " & strScript & ": " & strError, SwMessageType.Info, SwAccessLevel.Restricted, 0)
                        Exit For
                    End If

                    strError = ExecuteSql(conn, strSql)
                    If strError <> String.Empty Then
                        mvarMessages.AddMessage("Error executing the script " & strScript & ": " & strError, SwMessageType.Info, SwAccessLevel.Restricted, 0)
                        Exit For
                    End If
                Else
                    mvarMessages.AddMessage("Unable to find file " & strScript, SwMessageType.Warning, SwAccessLevel.Medium, 0)
                End If
            Next 'xScript
        End If

        Return strError
    End Function

    Public Function UninstallDb(ByVal strConnectionString As String, ByVal strDatabaseName As String) As String
        Dim conn As SwDbConnection = Server.VeltaLiaDatabase.GetConnection(strConnectionString)

        ' The name is bracket-quoted with "]" doubled. No info-message handler is attached, so
        ' server messages from the drop are not logged.
        Dim strSql As String = "DROP DATABASE [" & Replace(strDatabaseName, "]", "]]") & "]"

        Dim strError As String = String.Empty

        conn.ExecuteNonQuery(strSql, strError)

        Return strError
    End Function

    Private Function ExecuteSql(ByVal conn As SwDbConnection, ByVal strSql As String) As String
        Dim strError As String = String.Empty

        ' Multiline makes ^ and $ match at each line, so only lines holding nothing but GO (any
        ' case, with surrounding whitespace) act as separators. A script "CREATE TABLE A ...", GO,
        ' "CREATE TABLE B ..." therefore becomes two batches sent one by one.
        Dim strSqlStatements() As String = Regex.Split(strSql, "^\s*GO\s*$", _
                                  RegexOptions.Multiline Or RegexOptions.IgnoreCase)

        For Each strStatement As String In strSqlStatements
            ' Only pieces that are exactly empty are skipped, such as those left by consecutive
            ' separators or a separator at the very start or end.
            If strStatement <> String.Empty Then
                ' Failure is reported through strError. The loop stops at the first failing batch,
                ' and batches already sent stay applied because no transaction is used here.
                conn.ExecuteNonQuery(strStatement, strError)

                If strError <> String.Empty Then
                    Exit For
                End If
            End If
        Next

        Return strError
    End Function

    ''' <summary>
    ''' Only the database version is returned. The second version filled by GetDatabaseVersionInfo
    ''' is discarded.
    ''' </summary>
    Public Function GetDatabaseVersion(ByVal strConn As String) As Version
        Dim verDb As New Version
        Dim verDsClasses As New Version
        Server.VeltaLiaDatabase.GetDatabaseVersionInfo(strConn, verDb, verDsClasses)

        Return verDb
    End Function

    ''' <summary>
    ''' Callers detect failure by a non-empty strError, not by the returned text.
    ''' </summary>
    Public Function GetDatabaseScriptText(ByVal strScriptPath As String, Optional ByRef strError As String = "") As String

        Return SwFile.FileReadAll(strScriptPath, strError)

    End Function


End Class
