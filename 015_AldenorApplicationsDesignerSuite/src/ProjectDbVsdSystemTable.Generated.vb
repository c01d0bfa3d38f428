Imports Aldenor.Data

''' <summary>
''' Loads rows through a SwDbCommand into a SwLookupTable and builds ProjectDbVsdSystem objects from
''' them on request.
''' </summary>
Public Class ProjectDbVsdSystemTableGeneratedBase

    ' The underlying database connection used to open connections to the database
    Private mvarDbConnection As SwDbConnection
    Public Overridable Property DbConnection() As SwDbConnection
        Get
            Return mvarDbConnection
        End Get
        Set(ByVal Value As SwDbConnection)
            mvarDbConnection = value
        End Set
    End Property


    ' The SwLookupTable reflecting the table's data (which was loaded using some command)
    Private mltLookupTable As SwLookupTable
    Public Overridable Property LookupTable() As SwLookupTable
        Get
            Return mltLookupTable
        End Get
        Set(ByVal Value As SwLookupTable)
            mltLookupTable = Value
            ' Clearing the cached collection makes the next GetCollection build objects from the
            ' new rows instead of returning the old ones.
            mcollItems = Nothing
        End Set
    End Property


    Public Sub New(ByVal swDbConn As SwDbConnection)
        MyBase.new()
        Me.DbConnection = swDbConn
    End Sub

    Public Sub New(ByVal strDbFileName As String)
        Me.New(New SwDbConnection(strDbFileName))
    End Sub


    ' Attempts to open the underlying database connection
    Public Overridable Function DbOpen(ByRef boolWasAlreadyOpen As Boolean, ByRef strError As String) As SwDbCommand

        If mvarDbConnection Is Nothing Then
            strError = "Connection not specified"
            boolWasAlreadyOpen = False
            Return Nothing

        Else
            Dim swCmd As SwDbCommand

            ' Open an SwDbCommand and return success
            boolWasAlreadyOpen = False
            ' The flag is reset first, so it reads False unless Open reports the connection was
            ' already open.
            swCmd = Me.DbConnection.Open(boolWasAlreadyOpen, strError)
            If Not strError = "" Then Return Nothing

            Return swCmd
        End If

    End Function

    ' Attempts to close the underlying database connection (only if it was not already open)
    Public Overridable Sub DbClose(ByVal boolWasAlreadyOpen As Boolean)
        ' Needs a connection. Pass the flag from DbOpen so a connection the caller already had
        ' open stays open.
        mvarDbConnection.Close(boolWasAlreadyOpen)
    End Sub

    ' Loads or refreshes the table from the database
    Public Overridable Function LoadFromDatabase() As String
        ' Reload the lookup table with the original command and flags (zero by default)
        Return Me.LoadFromDatabase("", mintLoadFromDatabaseFlags)
    End Function

    Public Enum LoadFromDatabaseFlags
        None = 0
        PreloadAllObjects = 1
        LoadAndPoolObjectOnDemand = 2
    End Enum

    ' Holds the flags argument used when LoadFromDatabase was called initially
    Private mintLoadFromDatabaseFlags As ProjectDbVsdSystemTableGeneratedBase.LoadFromDatabaseFlags

    ''' <summary>
    ''' An empty strCmd repeats this instance's last successful command. On failure the lookup
    ''' table, the remembered command and the flags are left unchanged.
    ''' </summary>
    Public Overridable Function LoadFromDatabase(ByVal strCmd As String, Optional ByVal intFlags As ProjectDbVsdSystemTableGeneratedBase.LoadFromDatabaseFlags = ProjectDbVsdSystemTableGeneratedBase.LoadFromDatabaseFlags.None) As String

        Dim dtTable As DataTable
        Dim boolWasAlreadyOpen As Boolean
        Dim strError As String = String.Empty
        ' A Static local in an instance method is kept per instance, so each table remembers its
        ' own command.
        Static m_strLoadFromDatabaseCmd As String

        Dim swCmd As SwDbCommand = Me.DbOpen(boolWasAlreadyOpen, strError)
        If swCmd Is Nothing Then Return "Unable to open database: " & strError

        ' Use a default strCmd if not specified
        If strCmd = "" Then
            ' Reuse the original command
            strCmd = m_strLoadFromDatabaseCmd
        End If

        ' Load into a DataTable object and check whether an error occurred
        dtTable = swCmd.ExecuteDataTable(strCmd, "Items", strError)

        If Not strError = "" Then
            strError = "Unable to load items from database: " & strError

        Else
            ' Assign the lookup table and remember values
            Me.LookupTable = New SwLookupTable(dtTable)
            ' Stored only after success, so a failing command is never replayed by the
            ' parameterless overload.
            m_strLoadFromDatabaseCmd = strCmd
            mintLoadFromDatabaseFlags = intFlags

            ' Done
            strError = ""

        End If

        ' Runs after both success and a load error. An open failure returns earlier, with nothing
        ' to close.
        Me.DbClose(boolWasAlreadyOpen)

        Return strError

    End Function


    ' ================================================
    ' Object Collection operations (loaded on demand)
    ' ================================================
    Private mcollItems As ProjectDbVsdSystemCollection

    ' Returns a collection of all objects in the database
    Public Overridable Function GetCollection(ByVal boolForceReload As Boolean) As ProjectDbVsdSystemCollection

        ' Return already populated collection unless reload was forced
        If Not mcollItems Is Nothing AndAlso Not boolForceReload Then Return mcollItems

        ' Prepare a blank collection
        Dim coll As New ProjectDbVsdSystemCollection

        ' Initialize an object for each data row and add to collection
        Dim dr As DataRow
        ' LookupTable must already be loaded. Each item is keyed by its primary key as text, so
        ' Item("42") finds VsdSystemID 42.
        For Each dr In Me.LookupTable.DataTable.Rows
            Dim objItem As ProjectDbVsdSystem = ProjectDbVsdSystemGeneratedBase.LoadFromDatabase(dr)
            coll.Add(objItem, objItem.PrimaryKeyValue.ToString)
        Next

        ' Remember the populated collection and return
        mcollItems = coll
        Return coll
    End Function

    ' Resets the object pool (discard changes if ForceReload is called)
    Public Overridable Function InvalidateCollection() As Boolean
        ' The next GetCollection rebuilds from the current lookup table, dropping changes made to
        ' the cached objects.
        mcollItems = Nothing
    End Function


End Class
