' Loads device connection rows into an SwLookupTable and builds a cached
' ProjectDbVsdDeviceConnectionCollection from them, keyed by primary key. LoadFromDatabase opens
' through DbOpen, fills a DataTable, replaces LookupTable and closes through DbClose. It passes
' back whether the connection was already open. GetCollection reads LookupTable.DataTable, so it
' needs a successful load first. Assigning LookupTable drops the cached collection, so the next
' GetCollection call rebuilds it.
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Utility

Public Class ProjectDbVsdDeviceConnectionTableGeneratedBase
	Private mvarDbConnection As SwDbConnection
	Private mltLookupTable As SwLookupTable
	Private mcollItems As ProjectDbVsdDeviceConnectionCollection

	Public Enum LoadFromDatabaseFlags
		None = 0

		PreloadAllObjects = 1
		LoadAndPoolObjectOnDemand = 2
	End Enum

	Private mintLoadFromDatabaseFlags As LoadFromDatabaseFlags 'default

	Public Overridable Property DbConnection() As SwDbConnection
		Get
			Return mvarDbConnection
		End Get
		Set(Value As SwDbConnection)
			mvarDbConnection = Value
		End Set
	End Property

	Public Overridable Property LookupTable() As SwLookupTable
		Get
			Return mltLookupTable
		End Get
		Set(Value As SwLookupTable)
			mltLookupTable = Value
			' A new lookup table makes the cached objects stale, so the cache is cleared here.
			mcollItems = Nothing
		End Set
	End Property

	Public Sub New(swDbConn As SwDbConnection)
		DbConnection = swDbConn
	End Sub

	Public Sub New(strDbFileName As String)
		Me.New(New SwDbConnection(strDbFileName))
	End Sub

	Public Overridable Function DbOpen(ByRef boolWasAlreadyOpen As Boolean, ByRef strError As String) As SwDbCommand

		If mvarDbConnection Is Nothing Then
			strError = "Connection not specified"
			boolWasAlreadyOpen = False
			Return Nothing
		End If

		' Reset first, then set by Open. DbClose later hands the same flag to Close.
		boolWasAlreadyOpen = False

		DbOpen = DbConnection.Open(boolWasAlreadyOpen, strError)
		If Not strError = "" Then Return Nothing

	End Function

	Public Overridable Sub DbClose(boolWasAlreadyOpen As Boolean)

		mvarDbConnection.Close(boolWasAlreadyOpen)

	End Sub

	Public Overridable Function LoadFromDatabase() As String
		Return LoadFromDatabase("", mintLoadFromDatabaseFlags)
	End Function

	Public Overridable Function LoadFromDatabase(strCmd As String, Optional intFlags As LoadFromDatabaseFlags = LoadFromDatabaseFlags.None) As String
		' Static in an instance method, so each instance keeps the last query that loaded without
		' error. LoadFromDatabase() with no command reruns that query, and before any load the
		' query is empty.
		Static strLoadFromDatabaseSql As String = String.Empty
		Dim boolAlreadyOpen As Boolean
		Dim dtTable As DataTable
		Dim strError As String

		Dim DbSwCmd As SwDbCommand

		strError = String.Empty
		DbSwCmd = DbOpen(boolAlreadyOpen, strError)
		If DbSwCmd Is Nothing Then
			Return "Unable to open database: " & strError
		End If

		If strCmd = "" Then strCmd = strLoadFromDatabaseSql

		dtTable = DbSwCmd.ExecuteDataTable(strCmd, "Items", strError)
		If Not strError = "" Then
			strError = "Unable to load items from database: " & strError
		Else
			LookupTable = New SwLookupTable(dtTable)
			strLoadFromDatabaseSql = strCmd
			' The query and flags are remembered only when the load succeeded, so a failed command
			' does not replace the one used for later reloads.
			mintLoadFromDatabaseFlags = intFlags

			strError = ""
		End If

		DbClose(boolAlreadyOpen)

		Return strError

	End Function

	Public Overridable Function GetCollection(boolForceReload As Boolean) As ProjectDbVsdDeviceConnectionCollection
		Dim objItem As ProjectDbVsdDeviceConnection
		Dim dr As DataRow

		' The cached collection is returned until LookupTable is reassigned,
		' InvalidateCollection is called or boolForceReload is True.
		If Not boolForceReload AndAlso Not mcollItems Is Nothing Then Return mcollItems

		GetCollection = New ProjectDbVsdDeviceConnectionCollection

		For Each dr In LookupTable.DataTable.Rows
			objItem = ProjectDbVsdDeviceConnection.LoadFromDatabase(dr)
			' Each object is keyed by its primary key as text, for example ID 42 under "42". When
			' two rows share an ID, Add returns an error for the second one, so only the first row
			' with that ID ends up in the collection.
			GetCollection.Add(objItem, objItem.PrimaryKeyValue.ToString())
		Next

		mcollItems = GetCollection

	End Function

	''' <summary>
	''' Clears only the cache, so the next GetCollection rebuilds it from the current LookupTable
	''' without querying the database.
	''' </summary>
	Public Overridable Function InvalidateCollection() As Boolean
		mcollItems = Nothing
	End Function
End Class
