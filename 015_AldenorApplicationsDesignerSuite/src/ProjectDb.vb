' Keeps an .mdb project database of Visio drawings and Excel schedules in step with the files on
' disk and with a separate parts catalog database. Files are located through a snapshot tree of
' the project folders and recorded in VsdFiles. Each file is then scanned, and its system list,
' pages and shapes become VsdSystems, VsdPages and VsdParts rows, enriched from the parts database
' through a shared cache. Every database method brackets its work with DbOpen and DbClose, which
' share one cached command, so nested calls reuse an open connection and only the outermost caller
' closes it. EnsureDatabaseIsCurrent upgrades the schema step by step, and the shared qry
' functions build the SQL text used here and by other callers.
Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Types
Imports Microsoft.Office.Interop.Visio
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Each instance is bound to one project database file, one project root and one parts database.
''' The snapshot tree set up at construction maps the relative file names stored in VsdFiles to
''' physical paths, so methods that map or list folders need it loaded.
''' </summary>
Public Class ProjectDb
	' Created:          04/09/03
	'-------------------------------------------------------------------
	' Description:      Project Database class
	'-------------------------------------------------------------------

	'--- Class constant values -----------------------------------------
	Public Const CurrentDatabaseVersion As Double = 4.04       'CurrentDatabaseVersion is the Project Database Version
	'															 that corresponds to the current release of DS.
	'														     Change it HERE whenever Project Database is modified.
	Private Structure UpdateSystemListSystemItem
		''' <summary>
		''' One system entry read from a drawing or schedule and handed to
		''' UpdateSystemListFromDrawing. System and SubSystem are matched together against
		''' VsdSystems rows, and TypicalOf is the count stored with them.
		''' </summary>
		Public System As String
		Public SubSystem As String
		Public TypicalOf As Integer

		Public Sub New(ByVal strSystem As String, ByVal intTypicalOf As Integer)
			' SubSystem is passed into the split call along with the raw name, and the value the
			' call returns becomes System; whatever the call leaves in SubSystem is kept.
			strSystem = DsShape.SplitSystemName(strSystem, SubSystem)
			System = strSystem
			' A blank system name becomes the literal Default, so every item carries a non-empty
			' System when it is matched and inserted.
			If System = "" Then System = "Default"
			TypicalOf = intTypicalOf
		End Sub
	End Structure

	'--- Project database instance variables ----------------------------
    Public Shared mhtPartsCache As New Hashtable

    ''' <summary>
    ''' The project connection is created once in the constructor. DbOpen opens it on demand and
    ''' caches the resulting command in the next field, and DbClose clears that field again.
    ''' </summary>
    Private mvarProjectDbConnection       As SwDbConnection
	Private mvarProjectDbCommand          As SwDbCommand
    Private mvarProjectDbFileName         As String
    Private mvarProjectRootPath           As String
    Private mvarFolderTypeTable           As DsFolderTypeTable
	''' <summary>
	''' The parts database connection and command are created lazily by the PartsDbConnection and
	''' PartsDbCommand properties and released by PartsDbClose.
	''' </summary>
	Private mvarPartsDbFileName           As String
	Private mvarPartsDbConnection         As SwDbConnection
	Private mvarPartsDbCommand            As SwDbCommand
	''' <summary>
	''' ScanVsdFile skips the relative file names listed here even when they are out of date; the
	''' constructor starts the list empty.
	''' </summary>
	Private mvarScanExceptionFileNames    As ArrayList
	''' <summary>
	''' Root of the project folder snapshot. GetSystemFolderList,
	''' MapRelativeFilePathToPhysicalFilePath and every FindByFileNameFullPath call go through it,
	''' so it must be set before any scan or synchronization runs.
	''' </summary>
	Private mvarSnapshotTreeRoot          As DsSnapshotTreeNode

	'--- Project database property Get and Set procedures --------------
	Public Property ProjectDbConnection() As SwDbConnection
		Get
			Return mvarProjectDbConnection
		End Get
		Set(ByVal Value As SwDbConnection)
			mvarProjectDbConnection = Value
		End Set
	End Property
	''' <summary>
	''' The constructor builds the connection from the value given there, so setting this property
	''' later does not repoint ProjectDbConnection; EnsureDatabaseIsCurrent uses it as the target
	''' path when the database must be created from the template.
	''' </summary>
	Public Property ProjectDbFileName() As String
		Get
			Return mvarProjectDbFileName
		End Get
		Set(ByVal Value As String)
			mvarProjectDbFileName = Value
		End Set
	End Property
    Public Property ProjectRootPath() As String
        Get
            Return mvarProjectRootPath
        End Get
        Set(ByVal Value As String)
            mvarProjectRootPath = Value
        End Set
    End Property
    Public Property FolderTypeTable() As DsFolderTypeTable
        Get
            Return mvarFolderTypeTable
        End Get
        Set(ByVal Value As DsFolderTypeTable)
            mvarFolderTypeTable = Value
        End Set
    End Property
	Public Property PartsDbFileName() As String
		Get
			Return mvarPartsDbFileName
		End Get
		Set(ByVal Value As String)
			mvarPartsDbFileName = Value
		End Set
	End Property
	Public ReadOnly Property PartsDbConnection() As SwDbConnection
		Get
			' The connection object is built from PartsDbFileName on first access and then reused,
			' so changing PartsDbFileName after that does not change which file this connection
			' uses.
			If IsNothing(mvarPartsDbConnection) Then
				mvarPartsDbConnection = New SwDbConnection(PartsDbFileName)
			End If
			Return mvarPartsDbConnection
		End Get
	End Property
	Public ReadOnly Property PartsDbCommand() As SwDbCommand
		Get
			' The command is opened once and cached. Any error text from Open is discarded here,
			' so callers in this class check the returned command with IsNothing.
			If IsNothing(mvarPartsDbCommand) Then
				Dim strError As String = String.Empty
				mvarPartsDbCommand = PartsDbConnection.Open(strError)
			End If
			Return mvarPartsDbCommand
		End Get
	End Property
	Public Property ScanExceptionFileNames() As ArrayList
		Get
			Return mvarScanExceptionFileNames
		End Get
		Set(ByVal Value As ArrayList)
			mvarScanExceptionFileNames = Value
		End Set
	End Property
	Public Property SnapshotTreeRoot() As DsSnapshotTreeNode
		Get
			Return mvarSnapshotTreeRoot
		End Get
		Set(ByVal Value As DsSnapshotTreeNode)
			mvarSnapshotTreeRoot = Value
		End Set
	End Property

	'--- Public Properties ----------------------------------------------
	Public Shared Function ApplicationPath() As String
		' The install path is the InstallPath entry of the application section in an ini file in
		' the Windows system directory. When that entry is absent, the folder from
		' SwFile.ApplicationPath(2) is used instead, and either way the result ends in a
		' backslash.
		Dim iniFile As New SwIniFile(SwFile.WindowsSystemDirectory() & "\Designer Suite 2005.ini")
		Return SwFile.FileSpecWithTrailingSlash(iniFile.ReadEntry("application","InstallPath", _
			SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPath(2)), True))
	End Function

	'------------------------------------------------------------------------
	'  Method:			PartsDbClose
	'
	'  Purpose:			Closes the Parts Database
	'
	'  Inputs:			None
	'------------------------------------------------------------------------
	Public Sub PartsDbClose()
		' Only the command is dropped. The connection object stays cached, so the next
		' PartsDbCommand access reopens through the same connection; calling this with nothing
		' open does nothing.
		If IsNothing(mvarPartsDbCommand) Then Exit Sub
		mvarPartsDbCommand.CloseConnection()
		mvarPartsDbCommand = Nothing
	End Sub

	'------------------------------------------------------------------------
	'  Method:			New (Constructor)
	'
	'  Purpose:			This is the overloaded class constructor
	'
	'  Inputs:			Project globals, or the database and project paths
	'------------------------------------------------------------------------
    Public Sub New(ByVal dsGlobals As DsGlobals)
        ' The other constructor loads the snapshot tree only when the project has no tree of its
        ' own; when it has one, the next line builds the snapshot from that tree instead, so
        ' exactly one of the two sources fills SnapshotTreeRoot.
        Me.New(dsGlobals.Project.ProjectDbFullPath(), dsGlobals.Project.ProjectRootPath(), _
            dsGlobals.tblFolderTypeTable, dsGlobals.Application.PartsDatabasePath, dsGlobals.Project.RootTreeNode Is Nothing)
        If Not dsGlobals.Project.RootTreeNode Is Nothing Then SnapshotTreeRoot = DsSnapshotTreeNode.LoadFromProjectTree(dsGlobals.Project.RootTreeNode, Nothing)
    End Sub
    Public Sub New(ByVal strProjectDbFileName As String, ByVal strProjectRootPath As String, ByVal tblFolderTypeTable As DsFolderTypeTable, _
                   ByVal strPartsDbFileName As String, Optional ByVal boolLoadSnapshotTree As Boolean = True)
        Dim strError As String
        Dim swLauncher As DsLauncher

        ' The connection object is built from the file name here but not opened; the first DbOpen
        ' opens it.
        ProjectDbFileName = strProjectDbFileName
        ProjectRootPath = strProjectRootPath
        FolderTypeTable = tblFolderTypeTable
        PartsDbFileName = strPartsDbFileName
        ProjectDbConnection = New SwDbConnection(strProjectDbFileName)
        ScanExceptionFileNames = New ArrayList

        ' When boolLoadSnapshotTree is False, the snapshot root stays Nothing unless the caller
        ' sets SnapshotTreeRoot afterwards.
        If boolLoadSnapshotTree Then
            ' strError is reused here to hold the launcher file path at the project root. When
            ' that file exists, its folder layout defines the snapshot; otherwise the snapshot is
            ' built from the physical directory tree under ProjectRootPath.
            strError = SwFile.FileSpecWithTrailingSlash(ProjectRootPath) & "_~DS Launcher.dslaunch"
            If SwFile.FileExists(strError) Then
                swLauncher = New DsLauncher()
                swLauncher.Initialize(strError)
                SnapshotTreeRoot = DsSnapshotTreeNode.LoadFromLauncher(swLauncher.RootFolder(), Nothing)
            Else
                SnapshotTreeRoot = DsSnapshotTreeNode.LoadFromWindows(ProjectRootPath, ProjectRootPath, Nothing)
            End If
        End If

    End Sub

	'------------------------------------------------------------------------
	'  Method:			DbOpen
	'
	'  Purpose:         Opens the Project Database and prepares it to receive
	'                   commands if it is not already open for commands.
	'
	'  Inputs:			boolWasAlreadyOpen - True if the Project Database was
	'                       already open when this method was called.
	'                   strError - error message if unsuccessful
	'
	'  Returns:         SwDbCommand object if successful or Nothing if not.
	'------------------------------------------------------------------------
	Public Overridable Function DbOpen(ByRef boolWasAlreadyOpen As Boolean, ByRef strError As String) As SwDbCommand

	    Dim swDbCmd As SwDbCommand

		' DbOpen and DbClose work as a pair around every database method in this class, and the
		' Boolean set here must be passed unchanged to DbClose. For example, ScanVsdFileForParts
		' opens with the flag False, then each ScanVsdPageForParts call gets True and the same
		' command back, so only the outer DbClose actually closes the connection.
		If IsNothing(mvarProjectDbConnection) Then
			strError = "Connection not specified"
			boolWasAlreadyOpen = False
			Return Nothing
		End If

		' Reuse requires both an open connection and a cached command; an open connection without
		' a cached command falls through and is opened again to obtain one.
		If mvarProjectDbConnection.State() = ConnectionState.Open AndAlso Not IsNothing(mvarProjectDbCommand) Then
			boolWasAlreadyOpen = True
			Return mvarProjectDbCommand
		End If

		boolWasAlreadyOpen = False
		swDbCmd = mvarProjectDbConnection.Open(strError)
		' Failure is detected by non-empty error text, which is why every caller in this class
		' starts strError as an empty string. The cached command is replaced only after a
		' successful open.
		If strError <> "" Then Return Nothing

		mvarProjectDbCommand = swDbCmd

		Return swDbCmd

	End Function

	'------------------------------------------------------------------------
	'  Method:			DbClose
	'
	'  Purpose:         Closes the Project Database if it was not already
    '                   in open state when DbOpen() was called.
	'
	'  Inputs:			boolWasAlreadyOpen - The value returned by DbOpen().
	'------------------------------------------------------------------------
	Public Overridable Sub DbClose(ByVal boolWasAlreadyOpen As Boolean)

		' A True flag means an outer caller opened the database, and closing here would take the
		' connection away from that caller.
		If boolWasAlreadyOpen Then Return

		' The cached command is cleared before the connection closes so that the next DbOpen
		' cannot hand out a command on a closed connection.
		mvarProjectDbCommand = Nothing
		mvarProjectDbConnection.Close()

	End Sub

	'------------------------------------------------------------------------
	'  Method:			DbCompact
	'
	'  Purpose:         Compacts the database
	'
	'  Inputs:			(none)
	'
	'  Returns:         string.empty if OK, error message if not OK
	'------------------------------------------------------------------------
	Public Function DbCompact() As String
		' The two zero arguments go straight to the connection's Compact, and its message, empty
		' on success, is returned unchanged.
		Return ProjectDbConnection.Compact(0, 0)
	End Function

	'------------------------------------------------------------------------
	'  Method:			DbClear
	'
	'  Purpose:         Removes all information except project configuration
	'
	'  Inputs:			boolClearProjectTables - True to clear Project Configuration, False to not
	'
	'  Returns:         String.Empty if OK, error message if not OK
	'------------------------------------------------------------------------
	Public Function DbClear(ByVal boolClearProjectTables As Boolean) As String

		Dim strError As String = String.Empty
		Dim boolWasAlreadyOpen As Boolean
		Dim swCmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)

		' The deletes run in a fixed order and stop at the first failure. That error text is
		' returned after the same close and compact steps that follow a success.
		If IsNothing(swCmdProjectDb) Then Return "Unable to open Project Database: " & strError

		' With boolClearProjectTables False, only scan results are removed and VsdAreas,
		' VsdSystems and ProjectParameters survive; True empties those three tables as well.
		If boolClearProjectTables Then
			swCmdProjectDb.ExecuteNonQuery("DELETE * FROM VsdAreas", strError)
			If strError <> "" Then GoTo Cleanup
			swCmdProjectDb.ExecuteNonQuery("DELETE * FROM VsdSystems", strError)
			If strError <> "" Then GoTo Cleanup
			swCmdProjectDb.ExecuteNonQuery("DELETE * FROM ProjectParameters", strError)
			If strError <> "" Then GoTo Cleanup
		End If
		swCmdProjectDb.ExecuteNonQuery("DELETE * FROM VsdParts", strError)
		If strError <> "" Then GoTo Cleanup
		swCmdProjectDb.ExecuteNonQuery("DELETE * FROM VsdFiles", strError)
		If strError <> "" Then GoTo Cleanup
		swCmdProjectDb.ExecuteNonQuery("DELETE * FROM VsdPages", strError)
		If strError <> "" Then GoTo Cleanup
		swCmdProjectDb.ExecuteNonQuery("DELETE * FROM VsdDevicePoints", strError)
		If strError <> "" Then GoTo Cleanup
		swCmdProjectDb.ExecuteNonQuery("DELETE * FROM VsdDeviceConnections", strError)
		If strError <> "" Then GoTo Cleanup
		swCmdProjectDb.ExecuteNonQuery("DELETE * FROM VsdWireTags", strError)
		If strError <> "" Then GoTo Cleanup
		swCmdProjectDb.ExecuteNonQuery("DELETE * FROM tblPartIndex", strError)
		If strError <> "" Then GoTo Cleanup
		swCmdProjectDb.ExecuteNonQuery("DELETE * FROM tblProperties", strError)
		If strError <> "" Then GoTo Cleanup
		swCmdProjectDb.ExecuteNonQuery("DELETE * FROM tblSoftwareTags", strError)
        If strError <> "" Then GoTo Cleanup

' When this call opened the database, it is closed before compaction runs. The compaction result
' is not checked, and the first delete error, or an empty string, is returned.
Cleanup:
		DbClose(boolWasAlreadyOpen)
		DbCompact()
		Return strError

	End Function

	'------------------------------------------------------------------------
	'  Method:			EnsureDatabaseIsCurrent()
	'
	'  Purpose:         Makes sure the Project Database is the current DB version
	'
	'  Inputs:			dblCorrectDatabaseVersion: the correct DB version for the calling
	'										   routine, as DsConstants.DatabaseVersion.
	'
	'  Returns:         string.empty if OK, error message if not OK
	'------------------------------------------------------------------------
	Public Function EnsureDatabaseIsCurrent(ByVal dblCorrectDatabaseVersion As Double) As String
        Dim strError As String
		Dim swCmdProjectDb As SwDbCommand
		Dim boolWasAlreadyOpen As Boolean
		Dim strSQL As String
		Dim dblCurrentVersion As Double

		strError = String.Empty
		' A missing project database is created by copying the template .mdb from the
		' application's Templates folder. The new copy then goes through the same version check as
		' an existing database.
		If Not SwFile.FileExists(ProjectDbFileName) Then
			strError = SwFile.FileCopy(
                    SwFile.ApplicationPath(2) & "\Templates\Databases\Project Database.mdb",
                    ProjectDbFileName, False)
			If strError <> String.Empty Then GoTo Cleanup
		End If

		swCmdProjectDb = DbOpen(boolWasAlreadyOpen, strError)
		If IsNothing(swCmdProjectDb) Then Return "Unable to open Project Database: " & strError

		strSQL = "SELECT DatabaseVersion FROM Constants"
		' The stored version is read as a single scalar and converted with CDbl; a read error ends
		' the method with that error.
		dblCurrentVersion = CDbl(swCmdProjectDb.ExecuteScalar(strSQL, strError))
		If strError <> "" Then GoTo Cleanup

		' Nothing is upgraded when the stored version is already at or above the caller's version.
		If Not dblCurrentVersion < dblCorrectDatabaseVersion Then GoTo Cleanup

		' Upgrade steps run in ascending order, each only when the working version is below that
		' step's threshold, and each success raises the working version so the next step sees it.
		' For example, a database at 4.01 skips the first four steps and runs 4.01 to 4.02, 4.02
		' to 4.03 and 4.03 to 4.04 in that order. A failing step stops the chain, and its message
		' is returned.
		If dblCurrentVersion < 3.02 Then
			'Version 3 project db updates (changes for 3.02, 3.03)
			strError = UpdateDatabaseFrom301to302(swCmdProjectDb)
			If strError <> String.Empty Then GoTo Cleanup
            dblCurrentVersion = 3.02
		End If

		If dblCurrentVersion < 3.03 Then
			'Version 3 project db updates (changes for 3.02, 3.03)
			strError = UpdateDatabaseFrom302to303(swCmdProjectDb)
			If strError <> String.Empty Then GoTo Cleanup
			dblCurrentVersion = 3.03
        End If

		If dblCurrentVersion < 4 Then
			strError = UpdateDatabaseFrom303to400(swCmdProjectDb)
			If strError <> String.Empty Then GoTo Cleanup
			dblCurrentVersion = 4
        End If

        If dblCurrentVersion < 4.01 Then
            strError = UpdateDatabaseFrom400to401(swCmdProjectDb)
            If strError <> String.Empty Then GoTo Cleanup
            dblCurrentVersion = 4.01
        End If

        If dblCurrentVersion < 4.02 Then
            strError = UpdateDatabaseFrom401to402(swCmdProjectDb)
            If strError <> String.Empty Then GoTo Cleanup
            dblCurrentVersion = 4.02
        End If

        If dblCurrentVersion < 4.03 Then
            strError = UpdateDatabaseFrom402to403(swCmdProjectDb)
            If strError <> String.Empty Then GoTo Cleanup
            dblCurrentVersion = 4.03
        End If

        ' The last step uses CurrentDatabaseVersion as its threshold rather than
        ' dblCorrectDatabaseVersion, so a chain that completes without error ends at this class's
        ' current version.
        If dblCurrentVersion < CurrentDatabaseVersion Then
            strError = UpdateDatabaseFrom403to404(swCmdProjectDb)
            If strError <> String.Empty Then GoTo Cleanup
            dblCurrentVersion = CurrentDatabaseVersion
        End If

Cleanup:
		DbClose(boolWasAlreadyOpen)
		Return strError
	End Function
	''' <summary>
	''' Each UpdateDatabaseFrom function runs its schema statements on the command opened by
	''' EnsureDatabaseIsCurrent and writes its own version into Constants last. The stored version
	''' therefore advances only after all of that step's changes succeed, and any error is prefixed
	''' with the version pair the step belongs to.
	''' </summary>
	Private Function UpdateDatabaseFrom301to302(ByVal swCmdProjectDb As SwDbCommand) As String
		Dim strSQL As String
		Dim strError As String = String.Empty

        ' Rows whose file name ends in .xls are given a fixed scan timestamp before the new
        ' VsdParts column is added.
        strSQL = "UPDATE VsdFiles SET TSPagesLastScanned = #01/01/2005# WHERE FileName LIKE '%.xls'"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

		strSQL = "ALTER TABLE VsdParts ADD ValvePipingDetail VARCHAR(20)"
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

		strSQL = "UPDATE Constants SET DatabaseVersion = 3.02"
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

Cleanup:
		If strError <> String.Empty Then strError = "Unable to Upgrade Project Database from Version 3.01 to 3.02: " & strError
		Return strError
	End Function
	Private Function UpdateDatabaseFrom302to303(ByVal swCmdProjectDb As SwDbCommand) As String
		Dim strSQL As String
		Dim strError As String = String.Empty

		' The wire tag table is created with a COUNTER key, followed by a stored query over it.
		' The query has to come after the table because it selects from VsdWireTags.
		strSQL = "CREATE TABLE VsdWireTags (VsdWireTagID COUNTER, VsdFileID INTEGER, VisioPageID INTEGER, " & _
			"VisioShapeID INTEGER, VsdPartID INTEGER, WireTag VARCHAR(30), PartNumber VARCHAR(40), Quantity DOUBLE, " & _
			"WireColor VARCHAR(30), WireType VARCHAR(30), Controller VARCHAR(30), Point VARCHAR(10), " & _
			"System VARCHAR(30), VsdSystemID INTEGER)"
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

		' The stored query keeps only wire tags whose file or system is marked for the report.
		' Both joins are LEFT joins, so a tag without one of the two parents is still judged by
		' the other parent's flag.
		strSQL = "SELECT VsdWireTags.*, [VsdFiles].[IsDsreInReport] Or [VsdSystems].[IsDsreInReport] AS IsInReport " & _
			"FROM (VsdWireTags LEFT JOIN VsdSystems ON VsdWireTags.VsdSystemID = VsdSystems.VsdSystemID) " & _
			"LEFT JOIN VsdFiles ON VsdWireTags.VsdFileID = VsdFiles.FileID " & _
			"WHERE ([VsdFiles].[IsDsreInReport] Or [VsdSystems].[IsDsreInReport]) = True"
		swCmdProjectDb.CreateProcedure("qryVsdWireTags", strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

		strSQL = "UPDATE Constants SET DatabaseVersion = 3.03"
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

Cleanup:
		If strError <> String.Empty Then strError = "Unable to Upgrade Project Database from Version 3.02 to 3.03: " & strError
		Return strError
	End Function
    Private Function UpdateDatabaseFrom303to400(ByVal swCmdProjectDb As SwDbCommand) As String
        Dim strSQL As String
        Dim strError As String = String.Empty

        ' All three PDF document columns are added to VsdParts in a single statement.
        strSQL = "ALTER TABLE VsdParts ADD PdfSubmittal VARCHAR(60), PdfInstall VARCHAR(60), PdfOther VARCHAR(60)"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

        strSQL = "UPDATE Constants SET DatabaseVersion = 4"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
        If strError <> String.Empty Then strError = "Unable to Upgrade Project Database from Version 3.03 to 4.00: " & strError
        Return strError
    End Function
    Private Function UpdateDatabaseFrom400to401(ByVal swCmdProjectDb As SwDbCommand) As String
        Dim strSQL As String
        Dim strError As String = String.Empty

        ' IsTopPart is added as a Yes/No column. PopulatePartFromPartsDatabase and
        ' UpdateVsdPartsFromPartsDatabase later fill it from the parts database.
        strSQL = "ALTER TABLE VsdParts ADD IsTopPart YESNO"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

        strSQL = "UPDATE Constants SET DatabaseVersion = 4.01"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
        If strError <> String.Empty Then strError = "Unable to Upgrade Project Database from Version 4.00 to 4.01: " & strError
        Return strError
    End Function
    Private Function UpdateDatabaseFrom401to402(ByVal swCmdProjectDb As SwDbCommand) As String
        Dim strSQL As String
        Dim strError As String = String.Empty

        ' The new qryVsdParts definition adds SystemFullName, which is System followed by a dot
        ' and SubSystem when SubSystem is not empty. It also adds QuantityExtended, which
        ' multiplies Quantity by the system's extended typical count unless the part is flagged
        ' IsNotTypical. For example, Quantity 2 in a system with TypicalOfExtended 3 gives 6, or 2
        ' when IsNotTypical is set.
        strSQL = "SELECT VsdParts.*, VsdParts.System & IIf(VsdParts.SubSystem <> '', '.' & VsdParts.SubSystem, '') AS SystemFullName, " & _
          "VsdSystemsExt.TypicalOfExtended, VsdParts.Quantity * IIf(VsdParts.IsNotTypical, 1, VsdSystemsExt.TypicalOfExtended) AS QuantityExtended, " & _
          "VsdFiles.FileName, VsdFiles.IsDsreInReport Or VsdSystemsExt.IsDsreInReport AS IsInReport " & _
          "FROM (VsdParts LEFT JOIN VsdFiles ON VsdParts.VsdFileID = VsdFiles.FileID) " & _
          "LEFT JOIN qryVsdSystems_TypicalOfExtended AS VsdSystemsExt ON VsdParts.VsdSystemID = VsdSystemsExt.VsdSystemID"
        ' The old stored query is dropped first so that CreateProcedure can reuse the name; only
        ' the result of the create is checked.
        swCmdProjectDb.DropProcedure("qryVsdParts", strError)
        swCmdProjectDb.CreateProcedure("qryVsdParts", strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

        strSQL = "UPDATE Constants SET DatabaseVersion = 4.02"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
        If strError <> String.Empty Then strError = "Unable to Upgrade Project Database from Version 4.01 to 4.02: " & strError
        Return strError
    End Function
    Private Function UpdateDatabaseFrom402to403(ByVal swCmdProjectDb As SwDbCommand) As String
        Dim strSQL As String
        Dim strError As String = String.Empty

        ' Each of three VsdDevicePoints text columns has its width set in its own statement, so
        ' the first column that fails stops the step.
        strSQL = "ALTER TABLE VsdDevicePoints ALTER COLUMN PointBomTag VARCHAR(30)"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

        strSQL = "ALTER TABLE VsdDevicePoints ALTER COLUMN PointName VARCHAR(30)"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

        strSQL = "ALTER TABLE VsdDevicePoints ALTER COLUMN PointPartNumber VARCHAR(40)"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

        strSQL = "UPDATE Constants SET DatabaseVersion = 4.03"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
        If strError <> String.Empty Then strError = "Unable to Upgrade Project Database from Version 4.02 to 4.03: " & strError
        Return strError
    End Function
    Private Function UpdateDatabaseFrom403to404(ByVal swCmdProjectDb As SwDbCommand) As String
        Dim strSQL As String
        Dim strError As String = String.Empty

        ' This step changes only the width of the VsdParts Pdf column.
        strSQL = "ALTER TABLE VsdParts ALTER COLUMN Pdf VARCHAR(60)"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

        strSQL = "UPDATE Constants SET DatabaseVersion = 4.04"
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
        If strError <> String.Empty Then strError = "Unable to Upgrade Project Database from Version 4.03 to 4.04: " & strError
        Return strError
    End Function

	'------------------------------------------------------------------------
	'  Method:			RenameFolderInVsdFileTable
	'------------------------------------------------------------------------
	Public Function RenameFolderInVsdFileTable(ByVal strOldFolderActualPath As String, _
		ByVal strNewFolderActualPath As String, ByVal strProjectRootActualPath As String) As String

		Dim boolWasAlreadyOpen As Boolean
		Dim strError As String
		Dim strOldFileRelPath As String
		Dim strNewFileRelPath As String
		Dim tblFiles As ProjectDbVsdFileTable
		Dim tblFile As ProjectDbVsdFile
		Dim strCmdText As String
		Dim strNewFileName As String

		strError = String.Empty
		' Both folder paths are converted to paths relative to the project root with a trailing
		' backslash, which matches how VsdFiles stores file names. The trailing backslash also
		' stops a folder named Sys1 from matching files under Sys10.
		strProjectRootActualPath = SwFile.FileSpecWithTrailingSlash(strProjectRootActualPath)

		strOldFileRelPath = SwFile.FileSpecWithTrailingSlash(SwFile.FileSpecRelativeTo( _
			strOldFolderActualPath, strProjectRootActualPath, False))
		strNewFileRelPath = SwFile.FileSpecWithTrailingSlash(SwFile.FileSpecRelativeTo( _
			strNewFolderActualPath, strProjectRootActualPath, False))

		Dim swCmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
		If IsNothing(swCmdProjectDb) Then GoTo Cleanup

		tblFiles = New ProjectDbVsdFileTable(ProjectDbConnection)
		strError = tblFiles.LoadFromDatabase("SELECT * FROM VsdFiles ORDER BY FileID", ProjectDbVsdFileTableGeneratedBase.LoadFromDatabaseFlags.None)
		If strError <> String.Empty Then GoTo Cleanup

		' Each matching row is updated by its own statement, and the loop stops at the first
		' failing update, leaving the rows before it already renamed.
		For Each tblFile In tblFiles.GetCollection(False)

			' Matching is a case-insensitive prefix test, and the rest of the old name is kept
			' after the new prefix. For example, with old prefix Sys1\ (five characters) and new
			' prefix Sys2\, Mid starts at character six of Sys1\Sub\a.vsd, so the new name is
			' Sys2\Sub\a.vsd.
			If tblFile.FileName.ToLower().StartsWith(strOldFileRelPath.ToLower()) Then

				strNewFileName = strNewFileRelPath & Mid(tblFile.FileName, strOldFileRelPath.Length + 1)
				strCmdText = "UPDATE VsdFiles SET FileName = " & StrSql(strNewFileName) & _
					" WHERE FileID = " & tblFile.FileID
				swCmdProjectDb.ExecuteNonQuery(strCmdText, strError)
				If strError <> String.Empty Then GoTo Cleanup

			End If

		Next

Cleanup:
		DbClose(boolWasAlreadyOpen)
		Return strError

	End Function

	'------------------------------------------------------------------------
	'  Method:			RenameFileInVsdFileTable
	'------------------------------------------------------------------------
	Public Function RenameFileInVsdFileTable(ByVal strOldFileActualPath As String, _
		ByVal strNewFileActualPath As String, ByVal strProjectRootActualPath As String) As String

		Dim boolWasAlreadyOpen As Boolean
		Dim strError As String
		Dim strOldFileRelPath As String
		Dim strNewFileRelPath As String
		Dim tblFiles As ProjectDbVsdFileTable
		Dim tblFile As ProjectDbVsdFile
		Dim strCmdText As String

		strError = String.Empty
		strProjectRootActualPath = SwFile.FileSpecWithTrailingSlash(strProjectRootActualPath)

		' Unlike in the folder rename, these relative paths get no trailing backslash because they
		' name files.
		strOldFileRelPath = SwFile.FileSpecRelativeTo(strOldFileActualPath, strProjectRootActualPath, False)
		strNewFileRelPath = SwFile.FileSpecRelativeTo(strNewFileActualPath, strProjectRootActualPath, False)

		Dim swCmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
		If IsNothing(swCmdProjectDb) Then GoTo Cleanup

		tblFiles = New ProjectDbVsdFileTable(ProjectDbConnection)
		strError = tblFiles.LoadFromDatabase("SELECT * FROM VsdFiles ORDER BY FileID", ProjectDbVsdFileTableGeneratedBase.LoadFromDatabaseFlags.None)
		If strError <> String.Empty Then GoTo Cleanup

		' The existing row is found from the old physical path through the snapshot tree. The
		' error argument here is a literal, so a failed lookup updates nothing and an empty string
		' is returned.
		tblFile = tblFiles.FindByFileNameFullPath(SnapshotTreeRoot, strOldFileActualPath, "")
		If Not tblFile Is Nothing Then
			strCmdText = "UPDATE VsdFiles SET FileName = " & StrSql(strNewFileRelPath) & _
				" WHERE FileID = " & tblFile.FileID
			swCmdProjectDb.ExecuteNonQuery(strCmdText, strError)
			If strError <> String.Empty Then GoTo Cleanup
		End If

Cleanup:
		DbClose(boolWasAlreadyOpen)
		Return strError

	End Function

	'------------------------------------------------------------------------
	'  Method:			LoadAndSynchVsdFileTable
	'------------------------------------------------------------------------
	Public Function LoadAndSynchVsdFileTable(ByRef strError As String) As ProjectDbVsdFileTable

		Dim tblFiles As ProjectDbVsdFileTable

		' Every VsdFiles row is loaded and the table is then reconciled with the folders on disk.
		' On either failure strError is filled and Nothing is returned, so callers test the result
		' for Nothing or strError for text.
		tblFiles = New ProjectDbVsdFileTable(ProjectDbConnection)
		strError = tblFiles.LoadFromDatabase("SELECT * FROM VsdFiles ORDER BY FileID", ProjectDbVsdFileTableGeneratedBase.LoadFromDatabaseFlags.None)
		If strError <> String.Empty Then Return Nothing

		strError = SynchVsdFileTableWithProjectDirectory(tblFiles)
		If strError <> String.Empty Then Return Nothing

		Return tblFiles

	End Function

    '------------------------------------------------------------------------
    '  Method:			SynchVsdFileTableWithProjectDirectory
    '------------------------------------------------------------------------
    Public Function SynchVsdFileTableWithProjectDirectory(ByVal tblFiles As ProjectDbVsdFileTable) As String

        Dim boolWasAlreadyOpen As Boolean
        Dim lstSystemFolders As DsSnapshotTreeNodeList
        Dim swCmdProjectDb As SwDbCommand
        Dim strError As String
        Dim strSQL As String
        Dim lstVsdActualPaths As ArrayList
        Dim tnSysFolder As DsSnapshotTreeNode
        Dim strFolderActualPath As String
        Dim aryVsdFiles() As String
        Dim strActualPath As String
        Dim strRelativePath As String
        Dim recFile As ProjectDbVsdFile
        Dim intDisplayOrder As Integer

        strError = String.Empty
        swCmdProjectDb = DbOpen(boolWasAlreadyOpen, strError)
        If IsNothing(swCmdProjectDb) Then
            Return "Unable to open Project Database: " & strError
        End If

        ' IsFileFound is cleared on every row first. The folder walk below sets it back to True
        ' for each file still present, and DeleteNotFoundRecords removes whatever stays False.
        swCmdProjectDb.ExecuteNonQuery(qryVsdFiles_ResetIsFileFound, strError)

        ' Only folders that the folder type table classes as system folders are searched for
        ' files.
        lstSystemFolders = SnapshotTreeRoot.GetSystemFolderList(FolderTypeTable, Nothing)

        For Each tnSysFolder In lstSystemFolders

            strFolderActualPath = tnSysFolder.PhysicalPath

            ' A system folder contributes every .vsd file plus those .xls workbooks whose
            ' DsScheduleClassName custom document property starts with Ds.Schedule., so other
            ' spreadsheets are not tracked.
            aryVsdFiles = SwDirectory.DirectoryGetFiles(strFolderActualPath, "*.vsd")
            lstVsdActualPaths = New ArrayList(aryVsdFiles)

            aryVsdFiles = SwDirectory.DirectoryGetFiles(strFolderActualPath, "*.xls")
            For Each strActualPath In aryVsdFiles
                If SwOleFileProperties.GetCustomPropertyValueString(strActualPath, "DsScheduleClassName").StartsWith("Ds.Schedule.") Then
                    lstVsdActualPaths.Add(strActualPath)
                End If
            Next

            For Each strActualPath In lstVsdActualPaths
                ' The stored FileName is the folder's relative path plus the bare file name, which
                ' is the form FindByFileName and MapRelativeFilePathToPhysicalFilePath work with.
                strRelativePath = tnSysFolder.RelativePath & "\" & SwFile.FileSpecFileName(strActualPath)

                ' DisplayOrder counts across all folders in walk order and starts at 1, so the
                ' first file found gets 1 and the third gets 3, whatever folders they are in.
                intDisplayOrder += 1
                recFile = tblFiles.FindByFileName(strRelativePath, strError)
                ' A file already in the table keeps its FileID and is updated in place, so its
                ' pages and parts stay linked to it. A new file is inserted with empty page and
                ' shape scan timestamps, so it counts as never scanned.
                If Not recFile Is Nothing Then
                    ' Update existing record
                    strSQL = "UPDATE VsdFiles SET FileName = " & StrSqlParam(strRelativePath, False) & _
                        "TSFileNameLastScanned = " & StrSqlParam(Now, True, False) & _
                        "DisplayOrder = " & StrSqlParam(intDisplayOrder, False) & _
                        "IsFileFound = True WHERE FileID = " & recFile.FileID.ToString
                    swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
                    If strError <> String.Empty Then
                        strError = "Unable to UPDATE record in VsdFiles: " & strError
                        GoTo Cleanup
                    End If
                Else
                    ' Insert a new record

                    strSQL = "INSERT INTO VsdFiles (FileName, TSFileNameLastScanned, " & _
                        "TSPagesLastScanned, TSShapesLastScanned, DisplayOrder, IsFileFound) " & _
                        "VALUES (" & _
                        StrSqlParam(strRelativePath, False) & _
                        StrSqlParam(Now, True, False) & _
                        StrSqlParam(SwDate.EmptyDate(), True, False) & _
                        StrSqlParam(SwDate.EmptyDate(), True, False) & _
                        StrSqlParam(intDisplayOrder, False) & _
                        "True)"
                    swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
                    If strError <> String.Empty Then
                        strError = "Unable to INSERT record in VsdFiles: " & strError
                        GoTo Cleanup
                    End If

                End If

            Next

        Next

        ' The in-memory table is reloaded so that the IsFileFound values written above are the
        ' ones DeleteNotFoundRecords tests.
        tblFiles.InvalidateCollection()
        tblFiles.LoadFromDatabase()

        strError = DeleteNotFoundRecords(swCmdProjectDb, tblFiles)

        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
        DbClose(boolWasAlreadyOpen)

        Return strError

    End Function
    ''' <summary>
    ''' For each row not found on disk, its pages, systems, parts, connections, points and wire tags
    ''' are deleted first. Only then does the shared query remove the VsdFiles rows themselves, so
    ''' no dependent row is left pointing at a deleted FileID. VsdPages is keyed by FileID, while
    ''' the other tables use VsdFileID.
    ''' </summary>
    Private Function DeleteNotFoundRecords(ByVal swCmdProjectDb As SwDbCommand, ByVal tblFiles As ProjectDbVsdFileTable) As String

        Dim strSQL As String
        Dim strError As String = String.Empty
        Dim rec As ProjectDbVsdFile

        For Each rec In tblFiles.GetCollection(False)

            If rec.IsFileFound Then Continue For

            strSQL = "DELETE * FROM VsdPages WHERE FileID = " & rec.FileID
            swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
            If strError <> String.Empty Then GoTo Cleanup

            strSQL = "DELETE * FROM VsdSystems WHERE VsdFileID = " & rec.FileID
            swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
            If strError <> String.Empty Then GoTo Cleanup

            strSQL = "DELETE * FROM VsdParts WHERE VsdFileID = " & rec.FileID
            swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
            If strError <> String.Empty Then GoTo Cleanup

            strSQL = "DELETE * FROM VsdDeviceConnections WHERE VsdFileID = " & rec.FileID
            swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
            If strError <> String.Empty Then GoTo Cleanup

            strSQL = "DELETE * FROM VsdDevicePoints WHERE VsdFileID = " & rec.FileID
            swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
            If strError <> String.Empty Then GoTo Cleanup

            strSQL = "DELETE * FROM VsdWireTags WHERE VsdFileID = " & rec.FileID
            swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
            If strError <> String.Empty Then GoTo Cleanup

        Next

        ' This one statement removes every VsdFiles row still flagged as not found, after all of
        ' their dependent rows are gone.
        swCmdProjectDb.ExecuteNonQuery(qryVsdPages_DeleteNotIsFileFound, strError)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
        Return strError

    End Function
	''' <summary>
	''' Removes everything scanned from one file while keeping its VsdFiles row, and clears
	''' TSPagesLastScanned so the file no longer carries a scan time. Unlike DeleteNotFoundRecords,
	''' it leaves VsdSystems alone, and each delete stops the sequence on failure.
	''' </summary>
	Private Function InvalidateFile(ByVal intVsdFileID As Integer) As String

		Dim boolWasAlreadyOpen As Boolean
		Dim strError As String
		Dim strSQL As String
		Dim swCmdProjectDb As SwDbCommand

		strError = String.Empty

		swCmdProjectDb = DbOpen(boolWasAlreadyOpen, strError)
		If IsNothing(swCmdProjectDb) Then Return "Unable to open Project Database: " & strError

		strSQL = "DELETE * FROM VsdPages WHERE FileID = " & intVsdFileID
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

		strSQL = "DELETE * FROM VsdParts WHERE VsdFileID = " & intVsdFileID
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

		strSQL = "DELETE * FROM VsdDeviceConnections WHERE VsdFileID = " & intVsdFileID
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

		strSQL = "DELETE * FROM VsdDevicePoints WHERE VsdFileID = " & intVsdFileID
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

		strSQL = "DELETE * FROM VsdWireTags WHERE VsdFileID = " & intVsdFileID
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

		strSQL = "UPDATE VsdFiles SET TSPagesLastScanned = Null WHERE FileID = " & intVsdFileID
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

Cleanup:
		DbClose(boolWasAlreadyOpen)

		Return strError

	End Function

    '------------------------------------------------------------------------
    '  Method:			ScanVsdFiles
    '
    '  Purpose:         Scans all the VSD files in the project for Page and
    '                      Shape information
    '
    '  Inputs:			boolUpdateShapes: true to update shape custom properties
    '									  false to leave like the scan
    '------------------------------------------------------------------------
    Public Function ScanVsdFiles(ByVal tblFolderTypeTable As DsFolderTypeTable, ByVal boolUpdateShapes As Boolean, ByRef boolCanceled As Boolean, ByVal frmOwnerOfStatus As Form) As String

        ' The quick timestamp check runs first. When every found file is already current, no
        ' dialog is shown, an empty string is returned and boolCanceled is left unchanged.
        Dim strError As String = ""
        If ScanVsdFilesForAllCurrent(strError) Then
            ' all files were scanned.
            Return String.Empty
        End If

        ' The status dialog receives this instance, the folder table and the update flag before it
        ' is shown modally. After ShowDialog returns, its error text and Canceled flag become the
        ' results of this call.
        Dim frmStatus As New frmScanVsdStatus()
        frmStatus.pdbProjectDb = Me
        frmStatus.tblFolderTypeTable = tblFolderTypeTable
        frmStatus.boolUpdateShapes = boolUpdateShapes
        frmStatus.Owner = frmOwnerOfStatus
        frmStatus.ShowDialog()
        Dim strError2 As String = frmStatus.strError
        boolCanceled = frmStatus.Canceled
        frmStatus.Close()
        Return strError2
    End Function

    '------------------------------------------------------------------------
    '  Method:			ScanVsdFiles
    '
    '  Purpose:         Scans all the VSD files in the project for Page and
    '                      Shape information
    '
    '  Inputs:			boolUpdateShapes: true to update shape custom properties
    '									  false to leave alone
    '------------------------------------------------------------------------
    Public Function ScanVsdFiles(ByVal tblFolderTypeTable As DsFolderTypeTable, ByVal boolUpdateShapes As Boolean, ByRef boolCanceled As Boolean, ByVal frmStatus As frmScanVsdStatus) As String

        Dim strError As String = String.Empty
        Dim tblFiles As ProjectDbVsdFileTable
        Dim swVisioApp As SwVisioApplication
        Dim colFiles As ProjectDbVsdFileCollection
        Dim recVsdFile As ProjectDbVsdFile
        Dim strFolderName As String
        Dim strVsdActualPath As String

        ' The file table is reloaded and synchronized with disk first, so files added or removed
        ' since the last scan are reflected before scanning starts.
        tblFiles = LoadAndSynchVsdFileTable(strError)
        If tblFiles Is Nothing Then
            strError = "Unable to load Drawing File table: " & strError
            Return strError
        End If

        ' One Visio application instance serves every file in the loop and is quit once at the
        ' end.
        swVisioApp = New SwVisioApplication()

        colFiles = tblFiles.GetCollection(False)

        ' The progress bar maximum is the count of all rows, found or not, so the bar advances
        ' once per row even for files that are skipped.
        frmStatus.pbStatus.Maximum = colFiles.Count
        frmStatus.pbStatus.Value = 0

        System.Windows.Forms.Application.DoEvents()

        For Each recVsdFile In colFiles

            frmStatus.pbStatus.Value += 1
            strFolderName = Aldenor.IO.SwFile.FileSpecPath(recVsdFile.FileName, False)
            strFolderName = DsProject.RemoveFolderCodesFromPath(strFolderName)
            frmStatus.txtFolderName.Text = Aldenor.IO.SwFile.FileSpecFitControlWidth(strFolderName, frmStatus.txtFolderName, "", -1)
            frmStatus.txtFileName.Text = SwFile.FileSpecFileName(recVsdFile.FileName)
            ' DoEvents lets the dialog repaint and lets a Cancel click set Canceled; the check
            ' right after it means a click is seen before the next file is opened.
            System.Windows.Forms.Application.DoEvents()
            If frmStatus.Canceled Then Exit For
            ' Only files present on disk that resolve through the snapshot tree are scanned.
            ' Per-file errors are shown by ScanVsdFile's own message box and not returned from
            ' here, and tblFiles is passed so that each scan skips reloading the table.
            If recVsdFile.IsFileFound Then
                strVsdActualPath = SnapshotTreeRoot.MapRelativeFilePathToPhysicalFilePath(recVsdFile.FileName)
                If strVsdActualPath <> String.Empty Then
                    ScanVsdFile(strVsdActualPath, boolUpdateShapes, tblFiles, False, swVisioApp)
                End If
            End If

        Next

        swVisioApp.Quit()

        boolCanceled = frmStatus.Canceled

        Return strError

    End Function

	Public Function FindVsdFile(ByVal visDoc As Document, ByRef strError As String) As ProjectDbVsdFile

		Dim recVsdFile As ProjectDbVsdFile = Nothing
		Dim tblFiles As ProjectDbVsdFileTable

		' The file table is reloaded and synchronized on every call before the document's full
		' path is matched through the snapshot tree. Nothing comes back on a load error or when no
		' row matches.
		tblFiles = LoadAndSynchVsdFileTable(strError)
		If strError <> String.Empty Then Return recVsdFile

        recVsdFile = tblFiles.FindByFileNameFullPath(SnapshotTreeRoot, visDoc.FullName, strError)
		If recVsdFile Is Nothing Then Return Nothing

		Return recVsdFile

	End Function
    Public Function ScanVsdFile(ByVal strVsdFullPath As String, ByVal boolUpdateShapes As Boolean, _
        ByVal tblFiles As ProjectDbVsdFileTable, ByVal boolCheckTimestampOnly As Boolean, ByVal swVisioApp As SwVisioApplication) As String

        Dim strError As String = String.Empty
        Dim recVsd As ProjectDbVsdFile = Nothing
        Dim dteScanTimestamp As DateTime
        Dim doc As Document
        Dim exp As Exception
        Dim strExt As String
        Dim xlApp As Excel.Application
        Dim xlBook As Excel.Workbook
        Dim tsSinceLastScan As TimeSpan
        Dim vsdFile As ProjectDbVsdFile

        ' When the caller has no table, one is loaded and synchronized here; ScanVsdFiles passes
        ' its own table so this is not repeated for every file.
        If tblFiles Is Nothing Then
            tblFiles = LoadAndSynchVsdFileTable(strError)
            If strError <> String.Empty Then GoTo Cleanup
        End If

        recVsd = tblFiles.FindByFileNameFullPath(SnapshotTreeRoot, strVsdFullPath, strError)
        If recVsd Is Nothing Then GoTo Cleanup

        ' A file whose last write time is less than five seconds after its recorded page scan
        ' counts as current and is skipped. For example, a scan recorded at 10:00:00 with a write
        ' time of 10:00:03 gives 3 seconds and is skipped, while 10:00:10 gives 10 seconds and is
        ' rescanned. A write time earlier than the scan gives a negative span and is also skipped,
        ' and an empty scan time always leads to a scan.
        If Not SwDate.IsEmptyDate(recVsd.TSPagesLastScanned) Then
            dteScanTimestamp = System.IO.File.GetLastWriteTime(strVsdFullPath)
            tsSinceLastScan = dteScanTimestamp.Subtract(recVsd.TSPagesLastScanned)
            If tsSinceLastScan.TotalSeconds < 5 Then
                GoTo Cleanup
            End If
        End If

        ' Files listed in ScanExceptionFileNames are skipped after the timestamp test and before
        ' any file is opened.
        If ScanExceptionFileNames.Contains(recVsd.FileName) Then GoTo Cleanup

        ' In timestamp-only mode, the text True is returned as a marker that the file needs
        ' scanning. ScanVsdFilesForAllCurrent treats any non-empty result as not current, and no
        ' message box is shown in this mode.
        If boolCheckTimestampOnly Then
            strError = "True"
            GoTo Cleanup
        End If

        strExt = Aldenor.IO.SwFile.FileSpecFileExt(strVsdFullPath).ToLower()

        If strExt = "vsd" Then
            ' If the drawing fails to open through the Visio wrapper, the wrapper's ErrorMessage
            ' becomes the result.
            doc = swVisioApp.OpenDrawing(strVsdFullPath, 8)
            If doc Is Nothing Then
                strError = swVisioApp.ErrorMessage
                GoTo Cleanup
            End If
            vsdFile = Nothing
            ' The document overload does the actual scan, with every page (-1) and tblFiles passed
            ' through; vsdFile receives the matched row but is not used again here.
            strError = ScanVsdFile(doc, boolUpdateShapes, tblFiles, vsdFile, -1, True)
            If strError <> String.Empty Then GoTo Cleanup

            ' A failure while closing the document is caught and ends the method without changing
            ' strError, so the scan still counts as successful.
            Try
                CType(doc, IVDocument).Close()
            Catch exp
                GoTo Cleanup
            End Try

        ElseIf strExt = "xls" Then
            ' Workbooks are opened through SwExcel. After the scan, the workbook is closed, its
            ' application is quit and dead Excel instances are cleared, all before the scan error
            ' is checked, so a failed scan still releases Excel.
            xlBook = SwExcel.Application.OpenWorkbook(strVsdFullPath, True, strError)
            If xlBook Is Nothing Then GoTo Cleanup
            vsdFile = Nothing
            strError = ScanXlsFile(xlBook, tblFiles, vsdFile)
            xlApp = xlBook.Application
            xlBook.Close()
            xlApp.Quit()
            SwExcel.Application.KillAllDeadInstances()
            If strError <> String.Empty Then GoTo Cleanup
        End If

Cleanup:
        ' Errors are shown in a message box only in full scan mode; the same text is returned in
        ' either mode.
        If Not boolCheckTimestampOnly Then
            If strError <> String.Empty Then MessageBox.Show(strError)
        End If
        Return strError

    End Function
    Public Function ScanVsdFile(ByVal visDoc As Document, _
                                      ByVal boolUpdateShapes As Boolean, _
                                      Optional ByVal tblFiles As ProjectDbVsdFileTable = Nothing, _
                                      Optional ByRef vsdFile As ProjectDbVsdFile = Nothing, _
                                      Optional ByVal intOnlyVisioPageId As Integer = -1, _
                                      Optional ByVal boolUpdateSystemList As Boolean = True) _
                                      As String

        Dim strError As String = String.Empty
        Dim collSystems As ProjectDbVsdSystemCollection
        Dim strSQL As String

        ' The order of steps matters. The system list is updated first so VsdSystems holds this
        ' file's systems, the pages are rewritten next, and the systems are then reloaded so
        ' ScanVsdFileForParts can attach each part to a VsdSystemID.
        If tblFiles Is Nothing Then
            tblFiles = LoadAndSynchVsdFileTable(strError)
            If strError <> String.Empty Then GoTo Cleanup
        End If

        ' The document is matched to its VsdFiles row by full path and that row is returned
        ' through vsdFile. A document with no matching row ends the scan with whatever error the
        ' lookup produced.
        vsdFile = tblFiles.FindByFileNameFullPath(SnapshotTreeRoot, visDoc.FullName, strError)
        If vsdFile Is Nothing Then GoTo Cleanup

        ' The system list is read from the drawing itself, so Typical-Of values on the drawing
        ' overwrite those in the database.
        strError = UpdateSystemListFromVsd(visDoc, vsdFile.FileID)
        If strError <> String.Empty Then GoTo Cleanup

        strError = ScanVsdFileForPages(visDoc, vsdFile.FileID)
        If strError <> String.Empty Then GoTo Cleanup

        Dim tblSystems As ProjectDbVsdSystemTable

        strSQL = "SELECT * FROM VsdSystems WHERE VsdFileID = " & vsdFile.FileID.ToString
        tblSystems = New ProjectDbVsdSystemTable(ProjectDbConnection)
        strError = tblSystems.LoadFromDatabase(strSQL, ProjectDbVsdSystemTableGeneratedBase.LoadFromDatabaseFlags.None)
        If strError <> String.Empty Then GoTo Cleanup
        collSystems = tblSystems.GetCollection(False)

        ' Parts are scanned against the freshly loaded systems for this file, with the page filter
        ' passed through unchanged.
        strError = ScanVsdFileForParts(visDoc, vsdFile.FileID, collSystems, boolUpdateShapes, intOnlyVisioPageId)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
        ' The parts database command is released after every document scan, whether it succeeded
        ' or failed; the next parts lookup reopens it.
        PartsDbClose()

        Return strError

    End Function
    Public Function ScanXlsFile(ByVal xlBook As Excel.Workbook, _
                              Optional ByVal tblFiles As ProjectDbVsdFileTable = Nothing, _
                              Optional ByRef vsdFile As ProjectDbVsdFile = Nothing) _
                              As String

        Dim strError As String = String.Empty
        Dim collSystems As ProjectDbVsdSystemCollection
        Dim dataSchedule As DsScheduleScanData
        Dim strSQL As String

        If tblFiles Is Nothing Then
            tblFiles = LoadAndSynchVsdFileTable(strError)
            If strError <> String.Empty Then GoTo Cleanup
        End If

        ' Schedules follow the same order as drawings. The workbook is matched to its VsdFiles row
        ' and the schedule is read once into DsScheduleScanData; the systems, the single page and
        ' the parts are then all written from that one read.
        vsdFile = tblFiles.FindByFileNameFullPath(SnapshotTreeRoot, xlBook.FullName, strError)
        If vsdFile Is Nothing Then GoTo Cleanup

        dataSchedule = DsSchedule.ScanSchedule(xlBook, strError)
        ' ScanSchedule reports problems through strError and returns Nothing, which ends the scan
        ' with that text.
        If dataSchedule Is Nothing Then GoTo Cleanup

        strError = UpdateSystemListFromSchedule(dataSchedule, vsdFile.FileID)
        If strError <> String.Empty Then GoTo Cleanup

        strError = ScanXlsFileForPages(dataSchedule, vsdFile.FileID)
        If strError <> String.Empty Then GoTo Cleanup

        Dim tblSystems As ProjectDbVsdSystemTable

        strSQL = "SELECT * FROM VsdSystems WHERE VsdFileID = " & vsdFile.FileID.ToString
        tblSystems = New ProjectDbVsdSystemTable(ProjectDbConnection)
        strError = tblSystems.LoadFromDatabase(strSQL, ProjectDbVsdSystemTableGeneratedBase.LoadFromDatabaseFlags.None)
        If strError <> String.Empty Then GoTo Cleanup
        collSystems = tblSystems.GetCollection(False)

        strError = ScanScheduleForParts(dataSchedule, vsdFile.FileID, collSystems)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
        PartsDbClose()

        Return strError

    End Function

	'------------------------------------------------------------------------
	'  Method:			ScanVsdFilesForAllCurrent
	'
	'  Purpose:         Checks whether every drawing file in the project
	'					database has been scanned since it last changed
	'
	'  Inputs:			strError:	Returns error messages
	'
	'  Returns:			true if all the VSD's in the project database were
	'					already scanned and current, false if not
	'------------------------------------------------------------------------
	Public Function ScanVsdFilesForAllCurrent(Optional ByRef strError As String = "") As Boolean
		Dim boolAllAreCurrent As Boolean = False
		Dim swVisioApp As SwVisioApplication
		Dim colVsdFiles As ProjectDbVsdFileCollection
		Dim tblFiles As ProjectDbVsdFileTable
		Dim recVsd As ProjectDbVsdFile
		Dim strVsdActualPath As String

        strError = ""
		' The Visio wrapper is passed to each ScanVsdFile call, but in timestamp-only mode that
		' method returns before any drawing is opened; the wrapper is quit at the end.
		swVisioApp = New SwVisioApplication(True, Nothing)

		tblFiles = LoadAndSynchVsdFileTable(strError)
		If tblFiles Is Nothing Then GoTo Cleanup

		colVsdFiles = tblFiles.GetCollection(False)
		' The loop stops at the first found file that is out of date or returns an error, leaving
		' the result False. Reaching the end of the loop sets it to True, and a load failure also
		' gives False.
		For Each recVsd In colVsdFiles
			If recVsd.IsFileFound Then
				strVsdActualPath = SnapshotTreeRoot.MapRelativeFilePathToPhysicalFilePath(recVsd.FileName)
                If ScanVsdFile(strVsdActualPath, False, tblFiles, True, swVisioApp) <> "" Then GoTo Cleanup
			End If
		Next

		boolAllAreCurrent = True

Cleanup:
		swVisioApp.Quit()
		Return boolAllAreCurrent

	End Function

	'------------------------------------------------------------------------
	'  Method:			ScanVsdFileForPages
	'------------------------------------------------------------------------
	Public Function ScanVsdFileForPages(ByVal visDoc As Document, _
	  ByVal intVsdFileID As Integer) As String

		Dim boolWasAlreadyOpen As Boolean
		Dim strError As String
        Dim strSQL As String
        Dim rowPage As ProjectDbVsdPage
        Dim dsTitleBlock As DsShape

		strError = String.Empty

		Dim swCmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
		If IsNothing(swCmdProjectDb) Then Return "Unable to open Project Database: " & strError

		' All page rows for the file are deleted and rebuilt from the document's current pages, so
		' renamed or removed pages leave no stale rows.
		strSQL = "DELETE * FROM VsdPages WHERE FileID = " & intVsdFileID.ToString
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

        For Each visPage As Page In visDoc.Pages
            rowPage = New ProjectDbVsdPage
            rowPage.FileID = intVsdFileID
            rowPage.VisioPageID = visPage.ID
            rowPage.PageName = visPage.Name

            ' Title block data comes from fixed Prop cells of the title block shape found on the
            ' page. A page without a title block still gets a row, with page number and page count
            ' set to 0.
            dsTitleBlock = DsVisioPage.FindTitleBlock(visPage, -1)
            If Not dsTitleBlock Is Nothing Then
                rowPage.TBShapeID = dsTitleBlock.Shape.ID
                rowPage.PageNumber = dsTitleBlock.GetCellStringValue("Prop.B1")
                rowPage.PageCount = dsTitleBlock.GetCellStringValue("Prop.B2")
                rowPage.PageSystem = dsTitleBlock.GetCellStringValue("Prop.B22")
                rowPage.ProjectName = dsTitleBlock.GetCellStringValue("Prop.B9")
                rowPage.ProjectNumber = dsTitleBlock.GetCellStringValue("Prop.B10")
                rowPage.Architect = dsTitleBlock.GetCellStringValue("Prop.B24")
                rowPage.Engineer = dsTitleBlock.GetCellStringValue("Prop.B25")
                rowPage.Contractor = dsTitleBlock.GetCellStringValue("Prop.B26")
                rowPage.Address1 = dsTitleBlock.GetCellStringValue("Prop.B21")
                rowPage.Address2 = dsTitleBlock.GetCellStringValue("Prop.B23")
                rowPage.DesignedBy = dsTitleBlock.GetCellStringValue("Prop.B5")
                rowPage.SoftwareBy = dsTitleBlock.GetCellStringValue("Prop.B4")
                rowPage.CheckedBy = dsTitleBlock.GetCellStringValue("Prop.B7")
                rowPage.DesignedDate = dsTitleBlock.GetCellStringValue("Prop.B6")
                rowPage.SoftwareDate = dsTitleBlock.GetCellStringValue("Prop.B27")
                rowPage.CheckedDate = dsTitleBlock.GetCellStringValue("Prop.B8")
            Else
                rowPage.PageNumber = "0"
                rowPage.PageCount = "0"
            End If

            strError = rowPage.InsertIntoDatabase(swCmdProjectDb, "VsdPages")
            If strError <> String.Empty Then
                strError = "Unable to add record to VsdPages: " & strError
                GoTo Cleanup
            End If

        Next

        ' The scan time is stamped with the current time after all pages are inserted, and the
        ' result of that call is ignored. ScanVsdFile's five-second test compares the file's write
        ' time with this value.
        UpdateVsdPageScanTimestamp(intVsdFileID, Now)

Cleanup:
		DbClose(boolWasAlreadyOpen)

		Return strError

	End Function

	Public Function ScanXlsFileForPages(ByVal dataSchedule As DsScheduleScanData, ByVal intVsdFileID As Integer) As String

		Dim boolWasAlreadyOpen As Boolean
		Dim strError As String
		Dim strSQL As String
		Dim rowPage As ProjectDbVsdPage

		strError = String.Empty

		Dim swCmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
		If IsNothing(swCmdProjectDb) Then Return "Unable to open Project Database: " & strError

		strSQL = "DELETE * FROM VsdPages WHERE FileID = " & intVsdFileID.ToString
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

		' A schedule is recorded as one page: VisioPageID 1, named after its worksheet, page 1 of
		' 1. ScanScheduleForParts gives its parts the same VisioPageID 1.
		rowPage = New ProjectDbVsdPage
		rowPage.FileID = intVsdFileID
		rowPage.VisioPageID = 1
		rowPage.PageName = dataSchedule.WorksheetName
		rowPage.PageNumber = "1"
		rowPage.PageCount = "1"

		strError = rowPage.InsertIntoDatabase(swCmdProjectDb, "VsdPages")
		If strError <> String.Empty Then
			strError = "Unable to add record to VsdPages: " & strError
			GoTo Cleanup
		End If

		UpdateVsdPageScanTimestamp(intVsdFileID, Now)

Cleanup:
		DbClose(boolWasAlreadyOpen)

		Return strError

	End Function

	Public Function UpdateVsdPageScanTimestamp(ByVal intVsdFileID As Integer, ByVal dtTimestamp As DateTime) As String

		Dim boolWasAlreadyOpen As Boolean
		Dim strError As String
		Dim strSQL As String

		strError = String.Empty

		Dim swDbcmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
		If IsNothing(swDbcmdProjectDb) Then Return "Unable to open Project Database: " & strError

		' When this runs inside a scan that already holds the database open, DbOpen hands back the
		' same command and DbClose leaves it open.
		strSQL = "UPDATE VsdFiles SET TSPagesLastScanned = " & SwString.StrSqlDate(dtTimestamp, True) & _
			"WHERE FileID = " & intVsdFileID.ToString
		swDbcmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

Cleanup:
		DbClose(boolWasAlreadyOpen)

		Return strError

	End Function

	'------------------------------------------------------------------------
	'  Method:			ScanVsdFileForParts
	'
	'  Purpose:			Scans the VSD file for Part and Connection information
	'                   as populated by the Designer Suite
	'
	'						VsdParts
	'						VsdDeviceConnections
	'
	'  Inputs:			intVsdFileID - ID of the Parent Visio Drawing
	'					collSystems - Collection of Systems for Visio Drawing
	'					boolUpdateShapes: true to update shape custom properties
	'									  false to leave alone
	'
	'  Returns:			String.empty if OK, error message if not OK
	'------------------------------------------------------------------------
	Public Function ScanVsdFileForParts(ByVal visDoc As Document, ByVal intVsdFileID As Integer, _
	  ByVal collSystems As ProjectDbVsdSystemCollection, ByVal boolUpdateShapes As Boolean, _
      Optional ByVal intOnlyVisioPageId As Integer = -1) As String

		Dim boolWasAlreadyOpen As Boolean
		Dim strError As String = String.Empty

		Dim swCmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
		If IsNothing(swCmdProjectDb) Then Return "Unable to open Project Database: " & strError

		' An intOnlyVisioPageId of -1 scans every page; any other value limits the page scans to
		' the page with that ID, while the post-scan queries below still cover the whole file.
		For Each visPage As Page In visDoc.Pages
            If intOnlyVisioPageId <> -1 AndAlso visPage.ID <> intOnlyVisioPageId Then Continue For

			strError = ScanVsdPageForParts(visPage, intVsdFileID, collSystems, boolUpdateShapes)
			If strError <> String.Empty Then GoTo Cleanup
		Next

		'------------------------------------------------------------------------
		' Now go ahead and backpatch the VsdParts record for all the devices
		'  on each page for each device so we have the device's system and BOM tag
		swCmdProjectDb.ExecuteNonQuery(qryVsdDevices_PostScanUpdateB(intVsdFileID), strError)
		If strError <> String.Empty Then GoTo Cleanup

		swCmdProjectDb.ExecuteNonQuery(qryVsdDevices_PostScanUpdateC(intVsdFileID), strError)
		If strError <> String.Empty Then GoTo Cleanup

        swCmdProjectDb.ExecuteNonQuery(qryVsdDevices_PostScanUpdateD(intVsdFileID), strError)
        If strError <> String.Empty Then GoTo Cleanup

        swCmdProjectDb.ExecuteNonQuery(qryVsdDevices_UpdateIxvotoMfgNames1(intVsdFileID), strError)
        If strError <> String.Empty Then GoTo Cleanup

        swCmdProjectDb.ExecuteNonQuery(qryVsdDevices_UpdateIxvotoMfgNames2(intVsdFileID), strError)
        If strError <> String.Empty Then GoTo Cleanup

        swCmdProjectDb.ExecuteNonQuery(qryVsdDevices_UpdateIxvotoVendorNames(intVsdFileID), strError)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
		DbClose(boolWasAlreadyOpen)

		Return strError

    End Function

    '------------------------------------------------------------------------
    '  Method:			ScanVsdPageForParts
    '
    '  Purpose:			Scans the VSD Page for Part and Connection information
    '                   as populated by the Designer Suite
    '
    '						VsdParts
    '						VsdDeviceConnections
    '
    '  Inputs:			visPage - The Visio page being scanned
    '					intVsdFileID - ID of the Parent Visio Drawing
    '					collSystems - Collection of Systems for Visio Drawing
    '					boolUpdateShapes: true to update shape custom properties
    '									  false to leave alone
    '
    '  Returns:			String.empty if OK, error message if not OK
    '------------------------------------------------------------------------
    Public Function ScanVsdPageForParts(ByVal visPage As Page, ByVal intVsdFileID As Integer, _
        ByVal collSystems As ProjectDbVsdSystemCollection, ByVal boolUpdateShapes As Boolean) As String

        Dim boolWasAlreadyOpen As Boolean
        Dim tblVsdPartIDs As DataTable
        Dim tblVisioShapeIDs As DataTable
        Dim lkpPartIDs As SwLookupTable
        Dim lkpVisioShapeIDs As SwLookupTable
        Dim dtrPart As DataRow
        Dim intHighestPartKey As Integer
        Dim strSQL As String
        Dim strError As String = String.Empty

        Dim swCmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
        If IsNothing(swCmdProjectDb) Then Return "Unable to open Project Database: " & strError

        ' Existing parts for this page are loaded in VsdPartID order, so the last row holds the
        ' largest key present before this pass begins.
        strSQL = "SELECT VsdPartID, VisioShapeID, VsdSystemID FROM VsdParts WHERE VsdFileID = " & _
            intVsdFileID.ToString & " AND VisioPageID = " & visPage.ID & " ORDER BY VsdPartID"
        tblVsdPartIDs = swCmdProjectDb.ExecuteDataTable(strSQL, "VsdParts", strError)
        If IsNothing(tblVsdPartIDs) Then GoTo Cleanup

        lkpPartIDs = New SwLookupTable(tblVsdPartIDs)

        ' An empty page gives a highest key of 0, so the cleanup deletes below cannot match any
        ' row.
        If tblVsdPartIDs.Rows.Count = 0 Then
            intHighestPartKey = 0
        Else
            intHighestPartKey = SwDataRow.GetIntegerValue( _
                tblVsdPartIDs.Rows(tblVsdPartIDs.Rows.Count - 1), "VsdPartID", 0, 0)
        End If

        ' Distinct shape IDs that already have part rows act as a to-do list: each shape confirmed
        ' on the page is removed from it, and the rows of whatever remains are deleted afterwards.
        strSQL = "SELECT VisioShapeID FROM VsdParts WHERE VsdFileID = " & _
            intVsdFileID.ToString & " AND VisioPageID = " & visPage.ID & _
            " GROUP BY VisioShapeID ORDER BY VisioShapeID"
        tblVisioShapeIDs = swCmdProjectDb.ExecuteDataTable(strSQL, "VisioShapes", strError)
        If IsNothing(tblVisioShapeIDs) Then GoTo Cleanup


        lkpVisioShapeIDs = New SwLookupTable(tblVisioShapeIDs)

        Dim boolNeedToAdd As Boolean
        Dim dsArtShape As DsShape
        Dim intPartID As Integer
        Dim visArtPart As Microsoft.Office.Interop.Visio.Shape
        Dim intVisioShapeID As Integer

        For Each visArtPart In visPage.Shapes
            dsArtShape = New DsShape(visArtPart)

            ' A shape keeps its existing rows only when its stored part ID exists for this page,
            ' its stored file, page and shape IDs equal the current ones, the part row points at
            ' the same shape, and the row has a system ID above 0. Otherwise its parts are scanned
            ' and inserted again, and a stored part ID of 0, as on a shape never scanned, always
            ' leads to a fresh insert.
            intPartID = dsArtShape.GetCellIntegerValue("Prop.PdbVsdPartID")
            If intPartID = 0 Then
                boolNeedToAdd = True
            Else
                dtrPart = lkpPartIDs.FindRow("VsdPartID", intPartID, strError)
                If dtrPart Is Nothing Then
                    boolNeedToAdd = True
                Else

                    intVisioShapeID = dsArtShape.GetCellIntegerValue("Prop.PdbVisioShapeID")
                    If dsArtShape.GetCellIntegerValue("Prop.PdbVsdFileID") = intVsdFileID AndAlso _
                            dsArtShape.GetCellIntegerValue("Prop.PdbVisioPageID") = visPage.ID AndAlso _
                            intVisioShapeID = visArtPart.ID AndAlso _
                            intVisioShapeID = SwDataRow.GetIntegerValue(dtrPart, "VisioShapeID", 0, 0) AndAlso _
                            SwDataRow.GetIntegerValue(dtrPart, "VsdSystemID", 0, 0) > 0 Then
                        boolNeedToAdd = False
                        ' In a debug session a failed removal stops at a breakpoint; otherwise the
                        ' loop carries on.
                        If Not lkpVisioShapeIDs.RemoveRow("VisioShapeID", intVisioShapeID, strError) Then System.Diagnostics.Debugger.Break()
                    Else
                        boolNeedToAdd = True
                    End If

                End If

            End If

            If boolNeedToAdd Then
                ' Found a Control List record with no shape, or a record that belongs to
                ' a different VSD File, Page, or Visio Shape
                Dim collPartsForShape As ProjectDbVsdPartCollection
                Dim dbvPart As ProjectDbVsdPart
                Dim dbvSystem As ProjectDbVsdSystem
                Dim dbvPartOrig As ProjectDbVsdPart

                ' Create from shape
                collPartsForShape = ProjectDbVsdPart.ScanShapeForAllParts(dsArtShape, Me)
                If collPartsForShape.Count > 0 Then

                    For Each dbvPart In collPartsForShape
                        dbvPart.VsdFileID = intVsdFileID
                        dbvPart.VisioPageID = visPage.ID

                        ' System matching uses System and SubSystem together against this file's
                        ' VsdSystems rows. When no row matches, VsdSystemID keeps the value the
                        ' part already had, and if that is 0 or less the shape fails the system-ID
                        ' test on the next scan and is scanned again.
                        dbvSystem = collSystems.FindBySystemAndSubSystem(dbvPart.System, dbvPart.SubSystem)
                        If Not dbvSystem Is Nothing Then
                            dbvPart.VsdSystemID = dbvSystem.VsdSystemID
                        Else
                            ' Did not find the part's system in the VSD Systems table.  Either it is not there,
                            ' or the shape on the drawing that has this part is not associated with the system.
                            ' In either case, we make no attempt to make the VsdSystemID right.  The page header
                            ' table is scanned for the system name, and we would put that same system name in the
                            ' part's CODE property.  But we could not find the part's system in the VSD Systems
                            ' table.  So assume that the valid system name was put in some other way, so we can't
                            ' figure out what system ID to put in the part record.
                        End If

                        ' A shape counts as a device when it has a Prop.P1A cell, and every part
                        ' from that shape gets the same flag.
                        dbvPart.IsDevice = dsArtShape.CellExists("Prop.P1A")

                        ' Parts database details are copied onto each part before it is inserted,
                        ' by way of the shared parts cache.
                        strError = PopulatePartFromPartsDatabase(dbvPart)
                        If strError <> String.Empty Then GoTo Cleanup

                        System.Diagnostics.Debug.WriteLine( _
                            Now & " ScanVsdForParts: Inserting part into database")
                        strError = dbvPart.InsertIntoDatabase(swCmdProjectDb, "VsdParts")
                        If strError <> String.Empty Then GoTo Cleanup

                        System.Diagnostics.Debug.WriteLine( _
                            Now & "   ScanVsdForParts: Inserted VsdPartID=" & dbvPart.VsdPartID)

                    Next

                    ' The first part in the 1-based collection stands for the shape. When
                    ' boolUpdateShapes is True, its IDs are written back to the shape's Pdb cells
                    ' so the next scan can recognize the shape and keep its rows, and device and
                    ' wire tag data are scanned against this part.
                    dbvPartOrig = collPartsForShape(1)

                    ' Scan Shape for Device and Wire Tag Info
                    If boolUpdateShapes Then
                        dsArtShape.SetCellIntegerValue("Prop.PdbVsdPartID", dbvPartOrig.VsdPartID)
                        dsArtShape.SetCellIntegerValue("Prop.PdbVsdFileID", dbvPartOrig.VsdFileID)
                        dsArtShape.SetCellIntegerValue("Prop.PdbVisioPageID", dbvPartOrig.VisioPageID)
                        dsArtShape.SetCellIntegerValue("Prop.PdbVisioShapeID", dbvPartOrig.VisioShapeID)
                    End If
                    If dbvPartOrig.IsDevice Then
                        strError = ProjectDbVsdPart.ScanShapeForDevice(dsArtShape, dbvPartOrig, swCmdProjectDb)
                        If strError <> String.Empty Then GoTo Cleanup
                    End If
                    If dsArtShape.IsWireTagShape() Then
                        strError = ProjectDbVsdPart.ScanShapeForWireTags(dsArtShape, dbvPartOrig, swCmdProjectDb)
                        If strError <> String.Empty Then GoTo Cleanup
                    End If

                End If
            End If

        Next

        ' Each shape ID still in the lookup had rows before this pass but was not confirmed,
        ' either because the shape is gone or because it has just been scanned again.
        For Each dtrPart In lkpVisioShapeIDs.GetIndex("VisioShapeID", strError).HashTable.Values

            intVisioShapeID = SwDataRow.GetIntegerValue(dtrPart, "VisioShapeID", 0, 0)
            System.Diagnostics.Debug.WriteLine( _
                Now & "   ScanVsdPageForParts: Removing excess Part records for Shape " & intVisioShapeID)

            ' The VsdPartID bound keeps rows inserted during this pass. For example, take rows 10
            ' and 11 on shape 5 and row 12 on shape 7, so the highest key is 12. Shape 5 is
            ' confirmed and kept, while shape 7 has lost its stored ID and gets new row 13. Shape
            ' 7 therefore remains in the lookup, and deleting only keys up to 12 removes row 12
            ' and keeps row 13.
            strSQL = "DELETE FROM VsdParts WHERE VisioShapeID = " & intVisioShapeID.ToString & _
                " AND VsdPartID <= " & intHighestPartKey.ToString & _
                " AND VsdFileID = " & intVsdFileID.ToString & _
                " AND VisioPageID = " & visPage.ID
            swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
            If strError <> String.Empty Then GoTo Cleanup

            ' Connections, device points and wire tags for the same shape, file and page are
            ' removed under the same key bound, so they stay consistent with the deleted part
            ' rows.
            strSQL = "DELETE FROM VsdDeviceConnections WHERE VisioShapeID = " & intVisioShapeID.ToString & _
                 " AND VsdPartID <= " & intHighestPartKey.ToString & _
                 " AND VsdFileID = " & intVsdFileID.ToString & _
                 " AND VisioPageID = " & visPage.ID
            swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
            If strError <> String.Empty Then GoTo Cleanup

            strSQL = "DELETE FROM VsdDevicePoints WHERE VisioShapeID = " & intVisioShapeID.ToString & _
                " AND VsdPartID <= " & intHighestPartKey.ToString & _
                " AND VsdFileID = " & intVsdFileID.ToString & _
                " AND VisioPageID = " & visPage.ID
            swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
            If strError <> String.Empty Then GoTo Cleanup

            strSQL = "DELETE FROM VsdWireTags WHERE VisioShapeID = " & intVisioShapeID.ToString & _
                " AND VsdPartID <= " & intHighestPartKey.ToString & _
                " AND VsdFileID = " & intVsdFileID.ToString & _
                " AND VisioPageID = " & visPage.ID
            swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
            If strError <> String.Empty Then GoTo Cleanup

        Next

Cleanup:

        DbClose(boolWasAlreadyOpen)

        Return strError

    End Function
    Public Function ScanScheduleForParts(ByVal dataSchedule As DsScheduleScanData, ByVal intVsdFileID As Integer, _
            ByVal collSystems As ProjectDbVsdSystemCollection) As String


        Dim boolWasAlreadyOpen As Boolean
        Dim strError As String = String.Empty
        Dim strSQL As String
        Dim dtrPart As DsScheduleScanPart
        Dim dbvPart As ProjectDbVsdPart
        Dim dbvSystem As ProjectDbVsdSystem

        Dim swCmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
        If IsNothing(swCmdProjectDb) Then Return "Unable to open Project Database: " & strError

        ' Schedule parts are fully replaced on each scan: every VsdParts row for the file is
        ' deleted first and each schedule row is inserted again.
        strSQL = "DELETE * FROM VsdParts WHERE VsdFileID = " & intVsdFileID.ToString
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

        For Each dtrPart In dataSchedule.ScanParts
            dbvPart = New ProjectDbVsdPart
            dbvPart.BomTag = dtrPart.BomTag
            dbvPart.PartNumber = dtrPart.PartNumber
            dbvPart.Quantity = dtrPart.Quantity
            dbvPart.System = dtrPart.System
            dbvPart.MfgName = dtrPart.MfgName
            dbvPart.Description = dtrPart.Description
            ' DescriptionShort is the first 30 characters of Description, and Left returns shorter
            ' text unchanged. Trade, ShowOnBom and IsDevice have the same fixed values for every
            ' schedule part.
            dbvPart.DescriptionShort = Left(dtrPart.Description, 30)
            dbvPart.ShowOnBom = True
            dbvPart.Trade = "Mechanical"
            dbvPart.IsDevice = False
            dbvPart.ValvePipingDetail = dtrPart.ValvePipingDetail
            dbvPart.VsdFileID = intVsdFileID
            dbvPart.VisioPageID = 1

            ' System lookup works as in ScanVsdPageForParts, and an unmatched system leaves
            ' VsdSystemID at whatever value the new part object has.
            dbvSystem = collSystems.FindBySystemAndSubSystem(dbvPart.System, dbvPart.SubSystem)
            If Not dbvSystem Is Nothing Then
                dbvPart.VsdSystemID = dbvSystem.VsdSystemID
            Else
            End If

            strError = PopulatePartFromPartsDatabase(dbvPart)
            If strError <> String.Empty Then GoTo Cleanup

            strError = dbvPart.InsertIntoDatabase(swCmdProjectDb, "VsdParts")
            If strError <> String.Empty Then GoTo Cleanup
        Next

Cleanup:

        DbClose(boolWasAlreadyOpen)

        Return strError

    End Function

    '------------------------------------------------------------------------
    '  Method:			UpdateSystemListFromVsd
    '
    '  Purpose:			Reads the List of Systems in the Page Footer and
    '					uses them to populate the Project Db.
    '
    '  Inputs:			visDoc - The VSD Being Scanned
    '					intVsdFileID - ID of the Parent Visio Drawing
    '------------------------------------------------------------------------
    Public Function UpdateSystemListFromVsd(ByVal visDoc As Document, _
      ByVal intVsdFileID As Integer) As String

        Dim dtSystems As DataTable
        Dim strError As String = String.Empty
        Dim alSystems As ArrayList
        Dim msgsScan As SwMessageCollection
        Dim drSystem As DataRow
        Dim itmSystem As UpdateSystemListSystemItem

        msgsScan = New SwMessageCollection()

        ' The drawing's system table arrives as rows with strSystem and intTypical columns. A
        ' missing value becomes an empty name or 0, and the item constructor splits each name into
        ' System and SubSystem.
        dtSystems = DsVisioDrawing.GetSystemList(visDoc, strError)
        If strError <> String.Empty Then GoTo Cleanup
        msgsScan.Add(New SwMessage("dtVsdMdbSystems.Rows.Count =" & _
            dtSystems.Rows.Count, SwMessageType.Debug, 0))

        alSystems = New ArrayList

        For Each drSystem In dtSystems.Rows
            itmSystem = New UpdateSystemListSystemItem( _
                SwDataRow.GetStringValue(drSystem, "strSystem", "", ""), SwDataRow.GetIntegerValue(drSystem, "intTypical", 0, 0))
            alSystems.Add(itmSystem)
        Next

        ' Drawings pass True, so their Typical-Of values overwrite those in the database.
        strError = UpdateSystemListFromDrawing(alSystems, intVsdFileID, True)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:

        msgsScan.Add(New SwMessage( _
            "Done UpdateSystemListFromVsdMdb: " & strError, SwMessageType.Debug, 0))

        GC.Collect()

        Return strError

    End Function

    Public Function UpdateSystemListFromSchedule(ByVal data As DsScheduleScanData, ByVal intVsdFileID As Integer) As String

        Dim strError As String
        Dim itmSystem As UpdateSystemListSystemItem
        Dim astrDrawingSystemList As New ArrayList()
        Dim strSystem As String

        For Each strSystem In data.Systems
            ' Schedule systems carry no Typical-Of of their own, so each gets 1 and the compare
            ' flag is False. An existing row therefore keeps its TypicalOf, and only newly
            ' inserted systems get 1.
            itmSystem = New UpdateSystemListSystemItem(strSystem, 1)
            astrDrawingSystemList.Add(itmSystem)
        Next

        strError = UpdateSystemListFromDrawing(astrDrawingSystemList, intVsdFileID, False)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:

        Return strError

    End Function

    '------------------------------------------------------------------------
    '  Method:			UpdateSystemListFromDrawing
    '
    '  Purpose:			Updates the System List and Typical-Of values stored in
    '                   VsdSystems, ProjectDb, by synchronizing them to the
    '                   specified System and Typical-Of values from elsewhere.
    '
    '  Inputs:			alDrawingSystemItems: Arraylist of system items, each
    '					holding a System, SubSystem and Typical-Of value.
    '					intVsdFileID - ID of the Parent Visio Drawing
    '					boolCompareTypicalOf - True if TypicalOf passed in is
    '									to be compared, False to not compare.
    '------------------------------------------------------------------------
    Public Function UpdateSystemListFromDrawing(ByVal alDrawingSystemItems As ArrayList, _
      ByVal intVsdFileID As Integer, ByVal boolCompareTypicalOf As Boolean) As String

        Dim boolDrawingSourceAlreadyOpen As Boolean
        Dim strError As String = String.Empty
        Dim collVsdDatabaseSystems As ProjectDbVsdSystemCollection
        Dim tblVsdDbSystems As ProjectDbVsdSystemTable
        Dim itmDrawingSystem As UpdateSystemListSystemItem
        Dim strSystem As String
        Dim strSubSystem As String
        Dim intTypicalOf As Integer
        Dim dbvSystem As ProjectDbVsdSystem
        Dim dbvSystemComplimentary As ProjectDbVsdSystem
        Dim strSQL As String
        Dim msgsScan As SwMessageCollection

        msgsScan = New SwMessageCollection()

        msgsScan.Add(New SwMessage( _
            "in UpdateSystemListFromDrawing for File ID #" & intVsdFileID.ToString(), SwMessageType.Debug, 0))
        msgsScan.Add(New SwMessage( _
            "alDrawingSystemItems.Count =" & alDrawingSystemItems.Count, SwMessageType.Debug, 0))

        Dim swCmdProjectDb As SwDbCommand = DbOpen(boolDrawingSourceAlreadyOpen, strError)

        If IsNothing(swCmdProjectDb) Then
            strError = "Unable to open Project Database: " & strError
            GoTo Cleanup
        End If

        '---------------------------------------------------------------------
        ' Synchronize VsdSystem Table with alDrawingSystemItems
        '---------------------------------------------------------------------
        strSQL = "SELECT * FROM VsdSystems WHERE VsdFileID = " & intVsdFileID.ToString
        ' The database's systems for this file are loaded once, and the in-memory collection is
        ' kept in step with every insert below, so later lookups in the same call see rows added
        ' earlier.
        tblVsdDbSystems = New ProjectDbVsdSystemTable(ProjectDbConnection)
        strError = tblVsdDbSystems.LoadFromDatabase(strSQL, ProjectDbVsdSystemTableGeneratedBase.LoadFromDatabaseFlags.None)
        If strError <> String.Empty Then GoTo Cleanup
        collVsdDatabaseSystems = tblVsdDbSystems.GetCollection(False)

        ' Phase one matches each drawing system on System plus SubSystem. A match is marked
        ' WasFound and updated only if its TypicalOf differs or it was only implied, which turns
        ' it into an explicit system; no match inserts a new row.
        For Each itmDrawingSystem In alDrawingSystemItems

            strSystem = itmDrawingSystem.System
            strSubSystem = itmDrawingSystem.SubSystem
            intTypicalOf = itmDrawingSystem.TypicalOf

            msgsScan.Add(
                New SwMessage("Drawing System: " & itmDrawingSystem.System & _
                ", TypicalOf = " & itmDrawingSystem.TypicalOf.ToString(), SwMessageType.Debug, 0))

            dbvSystem = collVsdDatabaseSystems.FindBySystemAndSubSystem(strSystem, strSubSystem)

            If Not dbvSystem Is Nothing Then
                dbvSystem.WasFound = True
                msgsScan.Add( _
                    New SwMessage("Was Found", SwMessageType.Debug, 0), 1)
                ' With comparison off, the database value replaces the incoming one, so only an
                ' implied row triggers an update, and that row keeps its TypicalOf.
                If Not boolCompareTypicalOf Then
                    intTypicalOf = dbvSystem.TypicalOf
                End If
                ' Update existing record
                If dbvSystem.TypicalOf <> intTypicalOf Or dbvSystem.IsImpliedSystem Then
                    msgsScan.Add( _
                        New SwMessage("UPDATE", SwMessageType.Debug, 0), 1)
                    strSQL = "UPDATE VsdSystems SET TypicalOf = " & intTypicalOf & _
                        ", IsImpliedSystem = False" & _
                        " WHERE VsdSystemID = " & dbvSystem.VsdSystemID
                    swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
                    If strError <> String.Empty Then GoTo Cleanup
                End If
            Else
                ' Insert a new record
                msgsScan.Add( _
                    New SwMessage("Not Found; INSERTING", SwMessageType.Debug, 0), 1)
                strSQL = "INSERT INTO VsdSystems (VsdFileID, System, SubSystem, TypicalOf) VALUES (" & _
                    StrSqlParam(intVsdFileID, False) & _
                    StrSqlParam(strSystem, 30, False) & _
                    StrSqlParam(strSubSystem, 30, False) & _
                    StrSqlParam(intTypicalOf, True) & ")"
                swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
                If strError <> String.Empty Then GoTo Cleanup
                ' The in-memory copy has WasFound True but no VsdSystemID, so the last phase never
                ' tries to update or delete it by ID.
                dbvSystem = New ProjectDbVsdSystem
                dbvSystem.System = strSystem
                dbvSystem.SubSystem = strSubSystem
                dbvSystem.WasFound = True
                collVsdDatabaseSystems.Add(dbvSystem)
            End If

        Next

        ' Phase two gives every found system that has a SubSystem a parent row with the same
        ' System and a blank SubSystem. The found systems are copied to a separate list first
        ' because missing parents are added to collVsdDatabaseSystems inside the loop.
        Dim collNewDatabaseSystems As New ArrayList
        For Each dbvSystem In collVsdDatabaseSystems
            If dbvSystem.WasFound AndAlso dbvSystem.SubSystem <> String.Empty Then
                collNewDatabaseSystems.Add(dbvSystem)
            End If
        Next
        Dim dbvSystemCompliant As ProjectDbVsdSystem
        For Each dbvSystem In collNewDatabaseSystems
            ' See if a record exists where System matches but SubSystem is blank
            dbvSystemComplimentary = collVsdDatabaseSystems.FindBySystemAndSubSystem(dbvSystem.System, "")
            ' A missing parent is inserted as an implied system with TypicalOf 1, while an
            ' existing parent is marked WasFoundAsImplied, which matters only if the drawing did
            ' not list that parent itself.
            If dbvSystemComplimentary Is Nothing Then
                ' Insert a record
                strSQL = "INSERT INTO VsdSystems (VsdFileID, System, SubSystem, TypicalOf, IsImpliedSystem) VALUES (" & _
                    StrSqlParam(intVsdFileID, False) & _
                    StrSqlParam(dbvSystem.System, 30, False) & _
                    "'', 1, True)"
                swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
                If strError <> String.Empty Then GoTo Cleanup
                dbvSystemCompliant = New ProjectDbVsdSystem
                dbvSystemCompliant.System = dbvSystem.System
                dbvSystemCompliant.SubSystem = ""
                dbvSystemCompliant.WasFound = True
                collVsdDatabaseSystems.Add(dbvSystemCompliant)
            Else
                dbvSystemComplimentary.WasFoundAsImplied = True
            End If
        Next
        ' Phase three handles rows the drawing did not list: a row that a listed subsystem needs
        ' as its parent becomes implied with TypicalOf 1, and any other row is deleted. For
        ' example, suppose the database holds System AHU with a blank SubSystem and TypicalOf 3,
        ' plus System Old, and the drawing lists only AHU with SubSystem Fan. Then AHU/Fan is
        ' inserted, AHU becomes implied with TypicalOf 1, and Old is deleted.
        For Each dbvSystem In collVsdDatabaseSystems
            If Not dbvSystem.WasFound Then
                If dbvSystem.WasFoundAsImplied Then
                    strSQL = "UPDATE VsdSystems SET TypicalOf = 1, IsImpliedSystem = True " & _
                                "WHERE VsdSystemID = " & dbvSystem.VsdSystemID
                    swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
                    If strError <> String.Empty Then GoTo Cleanup
                Else
                    strSQL = "DELETE FROM VsdSystems WHERE VsdSystemID = " & dbvSystem.VsdSystemID.ToString
                    swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
                    If strError <> String.Empty Then GoTo Cleanup
                End If
            End If
        Next


Cleanup:

        msgsScan.Add(New SwMessage("Done:" & strError, SwMessageType.Debug, 0), 1)

        DbClose(boolDrawingSourceAlreadyOpen)

        Return strError

    End Function

	'------------------------------------------------------------------------
	'  Method:			UpdateSystemListToVsd
	'
	'  Purpose:			Updates the System List from the Project Db
    '						back to the Visio Drawing
	'
	'  Inputs:			visDoc - The Visio Drawing to update
	'					intVsdFileID - ID of the Parent Visio Drawing
	'
	'  Returns:			String.empty if OK, error message if not OK
	'------------------------------------------------------------------------
	Public Function UpdateSystemListToVsd(ByVal visDoc As Document, _
	  ByVal intVsdFileID As Integer) As String

		Dim boolWasAlreadyOpen As Boolean
		Dim strError As String = String.Empty
		Dim strSQL As String
		Dim tblVsdDbSystems As ProjectDbVsdSystemTable
		Dim dbvSystem As ProjectDbVsdSystem
		Dim strTypical As String
		Dim intPageCount As Integer

		Dim swCmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
		If IsNothing(swCmdProjectDb) Then
			strError = "Unable to open Project Database: " & strError
			GoTo Cleanup
		End If

		' The file's systems are written into the document sheet as numbered cells
		' Prop.SystemTableRow1, Prop.SystemTableRow2 and so on, each holding the name, a backtick
		' and the Typical-Of count; the number of rows then goes into Prop.SystemTableRowCount.
		' For example, System AHU with SubSystem Fan and TypicalOf 2 becomes AHU.Fan`2. With no
		' rows, neither the row cells nor the count are touched.
		tblVsdDbSystems = New ProjectDbVsdSystemTable(ProjectDbFileName)
		strSQL = "SELECT * FROM VsdSystems WHERE VsdFileID = " & intVsdFileID.ToString
		strError = tblVsdDbSystems.LoadFromDatabase(strSQL, ProjectDbVsdSystemTableGeneratedBase.LoadFromDatabaseFlags.None)
		If strError <> String.Empty Then GoTo Cleanup

		intPageCount = 0
		If tblVsdDbSystems.LookupTable.DataTable.Rows.Count > 0 Then
			For Each dbvSystem In tblVsdDbSystems.GetCollection(False)
				strTypical = dbvSystem.System
				If dbvSystem.SubSystem <> String.Empty Then
					strTypical = strTypical & "." & dbvSystem.SubSystem
				End If
				intPageCount += 1
				SwVisioShape.SetCellStringValue(visDoc.DocumentSheet, "Prop.SystemTableRow" & _
				  intPageCount.ToString, strTypical & "`" & dbvSystem.TypicalOf.ToString())
			Next
			SwVisioShape.SetCellIntegerValue(visDoc.DocumentSheet, "Prop.SystemTableRowCount", intPageCount)
		End If

Cleanup:

		DbClose(boolWasAlreadyOpen)

		Return strError

	End Function

	'------------------------------------------------------------------------
	'  Method:			UpdateIxvotoVendorAndMfgName
	'
	'  Purpose:			Updates the records in the VsdParts table to
	'					change Ixvoto to TAC.
	'
	'  Inputs:			(None)
	'
	'  Returns:			string.empty if OK, error message if not OK
	'------------------------------------------------------------------------
	Public Function UpdateIxvotoVendorAndMfgName() As String

		Dim boolWasAlreadyOpen As Boolean
		Dim strError As String = String.Empty
		Dim strSQL As String = String.Empty

		Dim swCmdProjectDb As SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
		If IsNothing(swCmdProjectDb) Then Return "Unable to open Project Database: " & strError

		' The three rename statements run with no file ID, so they apply to every VsdParts row,
		' and a failure in any one stops the sequence.
		strSQL = qryVsdDevices_UpdateIxvotoVendorNames()
		swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
		If strError <> String.Empty Then GoTo Cleanup

        strSQL = qryVsdDevices_UpdateIxvotoMfgNames1()
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

        strSQL = qryVsdDevices_UpdateIxvotoMfgNames2()
        swCmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

Cleanup:
		DbClose(boolWasAlreadyOpen)
		Return strError

	End Function
    ''' <summary>
    ''' mhtPartsCache is Shared, so every ProjectDb instance in the process uses the same cache, and
    ''' nothing here clears it. Keys join the part number and manufacturer name with two backticks;
    ''' for example, part ABC-1 with no manufacturer gives the key ABC-1``. A True boolFound with a
    ''' Nothing row means an earlier lookup returned no row.
    ''' </summary>
    Public Shared Function FindPartInPartsCache(ByVal strPartNumber As String, ByVal strMfgName As String, ByRef boolFound As Boolean) As DataRow
        Dim strHashKey As String

        strHashKey = strPartNumber + "``" + strMfgName
        If mhtPartsCache.ContainsKey(strHashKey) Then
            boolFound = True
            Return DirectCast(mhtPartsCache(strHashKey), DataRow)
        Else
            boolFound = False
            Return Nothing
        End If
    End Function
    Public Shared Sub AddPartToPartsCache(ByVal strPartNumber As String, ByVal strMfgName As String, ByVal drPart As DataRow)
        Dim strHashKey As String

        strHashKey = strPartNumber + "``" + strMfgName
        ' Hashtable.Add throws on a key already present; FindPartInPartsDatabase calls this only
        ' after the cache has reported a miss.
        mhtPartsCache.Add(strHashKey, drPart)
    End Sub
    Public Function FindPartInPartsDatabase(ByVal strPartNumber As String, ByVal strMfgName As String, ByRef strError As String) As DataRow

        Dim swDbcmd As SwDbCommand = Nothing
        Dim dtrPart As DataRow
        Dim strSQL As String
        Dim boolFound As Boolean

        ' An empty part number returns Nothing with no error and no query, and
        ' PopulatePartFromPartsDatabase treats that as not found.
        If strPartNumber = String.Empty Then Return Nothing

        dtrPart = FindPartInPartsCache(strPartNumber, strMfgName, boolFound)
        If boolFound Then
            Debug.WriteLine(Now() & "  Found '" & strPartNumber & "' in parts cache")
            Return dtrPart
        End If

        Debug.WriteLine(Now() & "  looking up '" & strPartNumber & "' in database")

        ' The parts database is opened on demand through PartsDbCommand and left open; the
        ' document and schedule scans close it through PartsDbClose when they finish.
        swDbcmd = PartsDbCommand
        If IsNothing(swDbcmd) Then
            strError = "Unable to Open Parts Database"
            GoTo Cleanup
        End If

        strSQL = qrySoccParts_FindBestMatch(strPartNumber, strMfgName)
        dtrPart = swDbcmd.ExecuteDataRow(strSQL, "Part", strError)
        If strError <> String.Empty Then GoTo Cleanup

        ' Whatever the query returned, including no row, is cached, so a part absent from the
        ' parts database is not looked up again in this process. A query error skips the cache, so
        ' the next call tries again.
        AddPartToPartsCache(strPartNumber, strMfgName, dtrPart)

Cleanup:
        Return dtrPart

    End Function
    Public Function PopulatePartFromPartsDatabase(ByVal vsdPart As ProjectDbVsdPart) As String

        Dim dtrPart As DataRow
        Dim strError As String = String.Empty
        Dim strPDF As String

        ' Fields are copied only when a row is found. Pdf is overwritten only when the parts
        ' database holds non-blank text, so a part's own Pdf survives a blank catalog value, and a
        ' miss sets only the two flags and leaves every other field as it was.
        dtrPart = FindPartInPartsDatabase(vsdPart.PartNumber, vsdPart.MfgName, strError)
        If strError <> String.Empty Then GoTo Cleanup

        If Not dtrPart Is Nothing Then
            vsdPart.WasFoundInDatabase = True
            vsdPart.IsTopPart = SwDataRow.GetBooleanValue(dtrPart, "IsTopPart")
            vsdPart.DatabaseName = SwDataRow.GetStringValue(dtrPart, "DatabaseName", "", "")
            vsdPart.MfgID = SwDataRow.GetStringValue(dtrPart, "MfgID", "", "")
            vsdPart.MfgName = SwDataRow.GetStringValue(dtrPart, "MfgName", "", "")
            vsdPart.Description = SwDataRow.GetStringValue(dtrPart, "Description", "", "")
            vsdPart.DescriptionShort = SwDataRow.GetStringValue(dtrPart, "DescriptionShort", "", "")
            vsdPart.VendorID = SwDataRow.GetStringValue(dtrPart, "VendorID", "", "")
            vsdPart.VendorName = SwDataRow.GetStringValue(dtrPart, "VendorName", "", "")
            vsdPart.VendorPrice = SwDataRow.GetDoubleValue(dtrPart, "VendorPrice", 0, 0)
            strPDF = SwDataRow.GetStringValue(dtrPart, "PDF", "", "").Trim()
            If strPDF <> String.Empty Then
                vsdPart.Pdf = SwDataRow.GetStringValue(dtrPart, "PDF", "", "")
            End If
            vsdPart.PdfSubmittal = SwDataRow.GetStringValue(dtrPart, "PdfSubmittal", "", "")
            vsdPart.PdfInstall = SwDataRow.GetStringValue(dtrPart, "PdfInstall", "", "")
            vsdPart.PdfOther = SwDataRow.GetStringValue(dtrPart, "PdfOther", "", "")
        Else
            vsdPart.WasFoundInDatabase = False
            vsdPart.IsTopPart = False
        End If

Cleanup:

        Return strError

    End Function
    Public Function UpdateVsdPartsFromPartsDatabase(Optional ByVal intVsdFileID As Integer = 0, Optional ByVal intVisioPageID As Integer = -1, Optional ByVal pbStatus As ProgressBar = Nothing) As String
        Dim tblVsdParts As New ProjectDbVsdPartTable(ProjectDbConnection)
        Dim strSQL As String
        Dim strError As String
        Dim colVsdParts As ProjectDbVsdPartCollection
        Dim dtrSocc As DataRow
        Dim rowVsdPart As ProjectDbVsdPart
        Dim boolWasAlreadyOpen As Boolean
        Dim swDbcmd As SwDbCommand
        Dim swDbcmdProjectDb As SwDbCommand
        Dim strPDF As String

        ' Both filters are optional: a file ID above 0 limits the run to that file, and a page ID
        ' other than -1 limits it to that page. The leading WHERE True lets each filter be
        ' appended with AND; for example, file 0 and page 3 select the page-3 parts of every file.
        strSQL = "SELECT * FROM VsdParts WHERE True" & _
            IIf(intVsdFileID > 0, " AND VsdFileID = " & intVsdFileID.ToString(), "") & _
            IIf(intVisioPageID <> -1, " AND VisioPageID = " & intVisioPageID.ToString(), "")
        strError = tblVsdParts.LoadFromDatabase(strSQL, ProjectDbVsdPartTableGeneratedBase.LoadFromDatabaseFlags.None)
        If strError <> String.Empty Then GoTo Cleanup

        colVsdParts = tblVsdParts.GetCollection(False)

        ' Unlike FindPartInPartsDatabase, this method queries the parts database for every row
        ' without using the shared cache, so catalog changes are picked up; the parts command is
        ' left open afterwards.
        swDbcmd = PartsDbCommand
        If IsNothing(swDbcmd) Then
            strError = "Unable to Open Parts Database"
            GoTo Cleanup
        End If

        swDbcmdProjectDb = DbOpen(boolWasAlreadyOpen, strError)
        If IsNothing(swDbcmdProjectDb) Then Return "Unable to open Project Database: " & strError

        ' DatabaseName is cleared first for the same scope as the load, so a part that is found
        ' gets a fresh value and one that is not found keeps an empty name. The clear query adds
        ' its own WHERE only for a file ID, so the page filter is joined with AND or WHERE to
        ' match; file 0 and page 3 give UPDATE VsdParts SET DatabaseName = '' WHERE VisioPageID =
        ' 3.
        strSQL = qryVsdParts_ClearDatabaseName(intVsdFileID)
        If intVisioPageID <> -1 Then strSQL = strSQL & IIf(intVsdFileID > 0, " AND", " WHERE") & " VisioPageID = " & intVisioPageID.ToString()
        swDbcmdProjectDb.ExecuteNonQuery(strSQL, strError)
        If strError <> String.Empty Then GoTo Cleanup

        ' Progress advances once per part, with DoEvents so the bar repaints during long runs.
        If Not pbStatus Is Nothing Then
            pbStatus.Value = 0
            pbStatus.Maximum = colVsdParts.Count
        End If
        For Each rowVsdPart In colVsdParts
            If Not pbStatus Is Nothing Then
                pbStatus.Value += 1
                System.Windows.Forms.Application.DoEvents()
            End If

            strSQL = qrySoccParts_FindBestMatch(rowVsdPart.PartNumber, rowVsdPart.MfgName)
            dtrSocc = swDbcmd.ExecuteDataRow(strSQL, "Parts", strError)
            If strError <> String.Empty Then
                GoTo Cleanup
            End If

            ' A found part gets every catalog field written back, except that a blank catalog PDF
            ' keeps the part's current Pdf. A part that is not found is only flagged as not found
            ' in the database and not a top part.
            If Not dtrSocc Is Nothing Then
                strPDF = SwDataRow.GetStringValue(dtrSocc, "PDF", "", "").Trim()
                If strPDF = String.Empty Then
                    strPDF = rowVsdPart.Pdf
                End If
                strSQL = "UPDATE VsdParts SET WasFoundInDatabase = True, " & _
                    "IsTopPart = " & StrSqlParam(SwDataRow.GetBooleanValue(dtrSocc, "IsTopPart"), False, True) & _
                    "DatabaseName = " & StrSqlParam(SwDataRow.GetStringValue(dtrSocc, "DatabaseName", "", ""), False) & _
                    "MfgID = " & StrSqlParam(SwDataRow.GetStringValue(dtrSocc, "MfgID", "", ""), False) & _
                    "MfgName = " & StrSqlParam(SwDataRow.GetStringValue(dtrSocc, "MfgName", "", ""), False) & _
                    "Description = " & StrSqlParam(SwDataRow.GetStringValue(dtrSocc, "Description", "", ""), False) & _
                    "DescriptionShort = " & StrSqlParam(SwDataRow.GetStringValue(dtrSocc, "DescriptionShort", "", ""), False) & _
                    "VendorID = " & StrSqlParam(SwDataRow.GetStringValue(dtrSocc, "VendorID", "", ""), False) & _
                    "VendorName = " & StrSqlParam(SwDataRow.GetStringValue(dtrSocc, "VendorName", "", ""), False) & _
                    "VendorPrice = " & StrSqlParam(SwDataRow.GetDoubleValue(dtrSocc, "VendorPrice", 0, 0), False) & _
                    "PDF = " & StrSqlParam(strPDF, False) & _
                    "PdfSubmittal = " & StrSqlParam(SwDataRow.GetStringValue(dtrSocc, "PdfSubmittal", "", ""), False) & _
                    "PdfInstall = " & StrSqlParam(SwDataRow.GetStringValue(dtrSocc, "PdfInstall", "", ""), False) & _
                    "PdfOther = " & StrSqlParam(SwDataRow.GetStringValue(dtrSocc, "PdfOther", "", ""), True) & _
                    "WHERE VsdPartID = " & rowVsdPart.VsdPartID
                swDbcmdProjectDb.ExecuteNonQuery(strSQL, strError)
                If strError <> String.Empty Then GoTo Cleanup
            Else
                strSQL = "UPDATE VsdParts SET WasFoundInDatabase = False, " & _
                    "IsTopPart = False " & _
                    "WHERE VsdPartID = " & rowVsdPart.VsdPartID
                swDbcmdProjectDb.ExecuteNonQuery(strSQL, strError)
                If strError <> String.Empty Then GoTo Cleanup
            End If
        Next

Cleanup:

        DbClose(boolWasAlreadyOpen)

        Return strError

    End Function

	'------------------------------------------------------------------------
	'  Routine:			qryVsdFiles_ResetIsFileFound
	'
	'  Purpose:			Resets the IsFileFound flag to false for all records.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdFiles_ResetIsFileFound() As String

		' Clearing IsFileFound on every row is the first step of
		' SynchVsdFileTableWithProjectDirectory, which sets it again for files still on disk.
		Return "UPDATE VsdFiles SET VsdFiles.IsFileFound = False"

	End Function

	'------------------------------------------------------------------------
	'  Routine:			qryVsdFiles_ResetIsSelected
	'
	'  Purpose:			Resets the IsSelected flag to false for all records.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdFiles_ResetIsSelected() As String

		Return "UPDATE VsdFiles SET VsdFiles.IsSelected = False"

	End Function

	'------------------------------------------------------------------------
	'  Routine:			qryVsdFiles_ResetIsDsreSelected
	'
	'  Purpose:			Resets the IsDsreSelected flag to false for all records.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdFiles_ResetIsDsreSelected() As String

		Return "UPDATE VsdFiles SET IsDsreSelected = False"

	End Function

	'------------------------------------------------------------------------
	'  Method:			qryVsdFiles_ResetIsDsreInReport
	'
	'  Purpose:			Resets the VsdFiles.IsDsreInReport flag to False for
	'					all records.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdFiles_ResetIsDsreInReport() As String

		Return "UPDATE VsdFiles SET IsDsreInReport = False"

	End Function

	'------------------------------------------------------------------------
	'  Method:			qryVsdFiles_SetIsDsreInReport
	'
	'  Purpose:			Sets the VsdFiles.IsDsreInReport flag to True for
	'					all records.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdFiles_SetIsDsreInReport() As String

		Return "UPDATE VsdFiles SET IsDsreInReport = True"

	End Function

	'------------------------------------------------------------------------
	'  Method:			qryVsdFiles_SetIsDsreInReportToIsDsreSelected
	'
	'  Purpose:			Sets the VsdFiles.IsDsreInReport flag to equal the
	'					value in the VsdFiles.IsDsreSelected flag.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdFiles_SetIsDsreInReportToIsDsreSelected() As String

		' IsDsreInReport is copied from IsDsreSelected on every file row in one statement; the
		' stored qryVsdWireTags and qryVsdParts queries test this flag, together with the system
		' flag, to decide what is in a report.
		Return "UPDATE VsdFiles SET IsDsreInReport = IsDsreSelected"

	End Function

	'------------------------------------------------------------------------
	'  Method:			qryVsdPages_DeleteNotIsFileFound
	'
	'  Purpose:			Delete VsdFiles records (where IsFileFound = False)
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdPages_DeleteNotIsFileFound() As String

		' This statement deletes the rows of VsdFiles, not VsdPages, whose IsFileFound is False;
		' DeleteNotFoundRecords runs it after removing their dependent rows.
		Return "DELETE VsdFiles.IsFileFound FROM VsdFiles WHERE VsdFiles.IsFileFound = False"

	End Function

	'------------------------------------------------------------------------
	'  Routine:			qryVsdPages_ResetIsSelected
	'
	'  Purpose:			Resets the IsSelected flag to false for all records.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdPages_ResetIsSelected() As String

		Return "UPDATE VsdPages SET VsdPages.IsSelected = False"

	End Function

	'------------------------------------------------------------------------
	'  Method:			qryVsdPages_SetIsSelectedToNotIsFileFound
	'
	'  Purpose:			Sets PAGE.IsSelected = True for PAGE records (JOIN)
	'					attached to File records with IsFileFound = False.
	'					Otherwise sets PAGE.IsSelected = False.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdPages_SetIsSelectedToNotIsFileFound() As String

		' Every page joined to a file gets IsSelected set to the opposite of that file's
		' IsFileFound, so pages of missing files become selected and pages of found files are
		' deselected; qryVsdPages_DeleteSelected can then remove the selected ones.
		Return "UPDATE VsdFiles INNER JOIN VsdPages ON VsdFiles.FileID = " & _
			"VsdPages.FileID SET VsdPages.IsSelected = NOT(VsdFiles.IsFileFound)"

	End Function

	Public Shared Function qryVsdPages_DeleteSelected() As String
		' Removes every VsdPages row with IsSelected True, whatever file it belongs to.
		Return "DELETE VsdPages.IsSelected FROM VsdPages " & _
			"WHERE VsdPages.IsSelected = True"
	End Function

	Public Shared Function qryVsdParts_ClearDatabaseName(Optional ByVal intVsdFileID As Integer = 0) As String
		' An intVsdFileID of 0 or less clears DatabaseName on every part;
		' UpdateVsdPartsFromPartsDatabase appends its page filter to this text.
		Return "UPDATE VsdParts SET DatabaseName = ''" & _
			IIf(intVsdFileID > 0, " WHERE VsdFileID = " & intVsdFileID.ToString(), "")
	End Function

	'------------------------------------------------------------------------
	'  Routine:			qryVsdSystems_ResetIsDsreSelected
	'
	'  Purpose:			Resets the IsDsreSelected flag to false for all records.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdSystems_ResetIsDsreSelected() As String

		Return "UPDATE VsdSystems SET VsdSystems.IsDsreSelected = False"

	End Function

	'------------------------------------------------------------------------
	'  Routine:			qryVsdSystems_ResetIsDsreInReport
	'
	'  Purpose:			Resets the IsDsreInReport flag to false for all records.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdSystems_ResetIsDsreInReport() As String

		Return "UPDATE VsdSystems SET IsDsreInReport = False"

	End Function

	'------------------------------------------------------------------------
	'  Routine:			qryVsdSystems_SetIsDsreInReport
	'
	'  Purpose:			Sets the IsDsreInReport flag to true for all records.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdSystems_SetIsDsreInReport() As String

		Return "UPDATE VsdSystems SET IsDsreInReport = True"

	End Function

	'------------------------------------------------------------------------
	'  Method:			qryVsdSystems_SetIsDsreInReportToIsDsreSelected
	'
	'  Purpose:			Sets the VsdSystems.IsDsreInReport flag to equal the
	'					value in the VsdSystems.IsDsreSelected flag.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdSystems_SetIsDsreInReportToIsDsreSelected() As String

		' Copies IsDsreSelected into IsDsreInReport on every system row, the system-side
		' counterpart of the file-level query above.
		Return "UPDATE VsdSystems SET IsDsreInReport = IsDsreSelected"

	End Function

	'------------------------------------------------------------------------
	'  Routine:			qryVsdSystems_Extended
	'
	'  Purpose:			Gets the systems in the VsdSystems table from drawings
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL String Command
	'------------------------------------------------------------------------
	Public Shared Function qryVsdSystems_Extended() As String
		' Each system row comes with its drawing's FileName and is ordered by AreaDisplayOrder,
		' then by system and subsystem name; the inner join leaves out systems with no matching
		' file row.
		Return "SELECT VsdSystems.*, VsdFiles.FileName FROM VsdSystems INNER JOIN " & _
			"VsdFiles ON VsdSystems.VsdFileID = VsdFiles.FileID ORDER BY AreaDisplayOrder, " & _
			"System, SubSystem"
	End Function

	'------------------------------------------------------------------------
	'  Method:			qryVsdAreas_ResetIsDsreSelected
	'
	'  Purpose:			Resets the VsdAreas.IsDsreSelected flag to False for
	'					all records.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdAreas_ResetIsDsreSelected() As String

		Return "UPDATE VsdAreas SET VsdAreas.IsDsreSelected = False"

	End Function


	'------------------------------------------------------------------------
	'  Routine:			qryPrintManager_Pages
	'
	'  Purpose:			Gets the PAGE records in the PROJECTDB corresponding
	'					with files with IsFileFound = True.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL String Command
	'------------------------------------------------------------------------
	Public Shared Function qryPrintManager_Pages() As String
		' Only pages of files present on disk whose names end in vsd are returned, which leaves
		' out schedule workbooks and their single stored page. Results follow the file
		' DisplayOrder and then the Visio page ID.
		Return "SELECT VsdFiles.FileName, VsdFiles.DisplayOrder, VsdPages.*, " & _
			"VsdFiles.IsFileFound FROM VsdFiles INNER JOIN VsdPages ON VsdFiles.FileID " & _
			"= VsdPages.FileID WHERE VsdFiles.IsFileFound = True AND Right(" & _
			"VsdFiles.FileName, 3) = 'vsd' ORDER BY VsdFiles.DisplayOrder, VsdPages." & _
			"VisioPageID"
	End Function

	'------------------------------------------------------------------------
	'  Routine:			qryPageWizard_Pages
	'
	'  Purpose:			Gets the PAGE records in the PROJECTDB corresponding
	'					with files with IsFileFound = True.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL String Command
	'------------------------------------------------------------------------
	Public Shared Function qryPageWizard_Pages() As String
		' Pages need a found, selected file and a title block shape ID above 0, so pages recorded
		' without a title block are left out.
		Return "SELECT VsdFiles.FileName, VsdFiles.DisplayOrder, VsdPages.*, " & _
			"VsdFiles.IsFileFound FROM VsdFiles INNER JOIN VsdPages ON VsdFiles.FileID " & _
			"= VsdPages.FileID WHERE VsdFiles.IsFileFound = True AND " & _
			"VsdFiles.IsSelected = True AND VsdPages.TBShapeID > 0 ORDER BY " & _
			"VsdFiles.DisplayOrder"
	End Function

	'------------------------------------------------------------------------
	'  Routine:			qryRevisionNotes_Pages
	'
	'  Purpose:			Gets the PAGE records in the PROJECTDB corresponding
	'					with files with IsFileFound = True.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL String Command
	'------------------------------------------------------------------------
	Public Shared Function qryRevisionNotes_Pages() As String
		' Pages within a file are sorted by VAL of PageNumber, so page numbers stored as text sort
		' as numbers: 9 comes before 10, where a text sort would put 10 first.
		Return "SELECT VsdFiles.FileName, VsdFiles.DisplayOrder, VsdPages.*, " & _
			"VsdFiles.IsFileFound FROM VsdFiles INNER JOIN VsdPages ON VsdFiles.FileID " & _
			"= VsdPages.FileID WHERE VsdFiles.IsFileFound = True AND " & _
			"VsdFiles.IsSelected = True AND VsdPages.TBShapeID > 0 ORDER BY " & _
			"VsdFiles.DisplayOrder, VAL(VsdPages.PageNumber)"
	End Function

	'------------------------------------------------------------------------
	'  Method:			qryTableOfContents_Pages
	'
	'  Purpose:			Gets the PAGE records in the PROJECTDB corresponding
	'					with files with IsFileFound = True and IsSelected = True.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryTableOfContents_Pages() As String
		' Uses the same filter and order as qryPageWizard_Pages: found, selected files, pages with
		' a title block, and file DisplayOrder.
		Return "SELECT VsdFiles.FileName, VsdFiles.DisplayOrder, VsdPages.*, " & _
			"VsdFiles.IsFileFound FROM VsdFiles INNER JOIN VsdPages ON VsdFiles.FileID " & _
			"= VsdPages.FileID WHERE VsdFiles.IsFileFound = True AND " & _
			"VsdFiles.IsSelected = True AND VsdPages.TBShapeID > 0 ORDER BY " & _
			"VsdFiles.DisplayOrder"
	End Function

	'------------------------------------------------------------------------
	'  Method:			qryValveLegend_Parts
	'
	'  Purpose:			Retrieves distinct ValvePipingDetail and
	'					Parts.System values from selected files.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryValveLegend_Parts() As String
		' Grouping includes VsdFiles.IsSelected so the HAVING clause can keep only combinations
		' from selected files; each distinct pairing of piping detail and system from those files
		' appears once.
		Return "SELECT VsdParts.ValvePipingDetail, VsdSystemsExt.System " & _
			"FROM (VsdParts LEFT JOIN VsdFiles ON VsdParts.VsdFileID = VsdFiles.FileID) " & _
			"LEFT JOIN qryVsdSystems_TypicalOfExtended AS VsdSystemsExt ON " & _
			"VsdParts.VsdSystemID = VsdSystemsExt.VsdSystemID " & _
			"GROUP BY VsdParts.ValvePipingDetail, VsdSystemsExt.System, VsdFiles.IsSelected " & _
			"HAVING VsdFiles.IsSelected = True " & _
			"ORDER BY VsdParts.ValvePipingDetail, VsdSystemsExt.System"
	End Function

    '------------------------------------------------------------------------
    '  Method:			qrySoccParts_FindBestMatch
    '
    '  Purpose:			Generates SQL Statement that finds specified part.
    '
    '  Inputs:			strMfgPartNumber - MfgPartNumber to find
    '					strMfgName - MfgName of the part
    '
    '  Outputs:			(none)
    '
    '  Returns:			String containing the command text
    '------------------------------------------------------------------------
    Public Shared Function qrySoccParts_FindBestMatch(ByVal strMfgPartNumber As String, _
      Optional ByVal strMfgName As String = "") As String

        Dim strCmdText As String

        ' Candidates must match the part number exactly. When a manufacturer name is given, rows
        ' whose MfgName equals it sort first, because in the .mdb SQL dialect a true comparison is
        ' -1 and the default sort is ascending; remaining ties go to the highest
        ' DatabaseSearchPriority. For example, if two rows for part ABC-1 have priorities 5 and 9
        ' and only the priority-5 row has the requested manufacturer, that row comes first.
        strCmdText = "SELECT " & _
         "qrySoccParts.DatabaseName AS DatabaseName, " & _
         "MfgID, " & _
         "MfgName, " & _
         "MfgPartNumber, " & _
         "Description, " & _
         "DescriptionShort, " & _
         "PDF, " & _
         "PdfSubmittal, " & _
         "PdfInstall, " & _
         "PdfOther, " & _
         "VendorID, " & _
         "VendorName, " & _
         "VendorPrice, " & _
         "IsTopPart, " & _
         "SoccIOType " & _
         "FROM qrySoccParts LEFT JOIN DatabaseNames ON qrySoccParts.DatabaseName = " & _
         "DatabaseNames.DatabaseName WHERE MfgPartNumber = " & _
         StrSql(strMfgPartNumber) & " ORDER BY " & _
         IIf(strMfgName <> "", "MfgName = " & _
           StrSql(strMfgName) & ", ", "") & "DatabaseSearchPriority DESC"

        Return strCmdText

    End Function

	'------------------------------------------------------------------------
	'  Method:			qryVsdDevices_GetDevicePartList
	'
	'  Purpose:			Retrieves distinct Parts.MfgPartNumber, Parts.BomTag
	'                   values from selected files.
	'
	'  Inputs:			(none)
	'
	'  Outputs:			(none)
	'
	'  Returns:			SQL command string
	'------------------------------------------------------------------------
	Public Shared Function qryVsdDevices_GetDevicePartList() As String
		' Lists each distinct device point combination of file, page, shape, part, system, BomTag
		' and part number, with the file name joined in from VsdFiles.
		Return "SELECT VsdFiles.FileName, qryVsdDevicePoints.VsdFileID, " &
			"qryVsdDevicePoints.VisioPageID, qryVsdDevicePoints.VisioShapeID, " &
			"qryVsdDevicePoints.VsdPartID, qryVsdDevicePoints.VsdSystemID, " &
			"qryVsdDevicePoints.BomTag, qryVsdDevicePoints.PartNumber " &
			"FROM qryVsdDevicePoints INNER JOIN VsdFiles ON " &
			"qryVsdDevicePoints.VsdFileID = VsdFiles.FileID " &
			"GROUP BY VsdFiles.FileName, qryVsdDevicePoints.VsdFileID, " &
			"qryVsdDevicePoints.VisioPageID, qryVsdDevicePoints.VisioShapeID, " &
			"qryVsdDevicePoints.VsdPartID, qryVsdDevicePoints.VsdSystemID, " &
			"qryVsdDevicePoints.BomTag, qryVsdDevicePoints.PartNumber;"
	End Function

	'------------------------------------------------------------------------
	'  Method:			qryVsdDevices_PostScanUpdateB
	'
	'  Purpose:			Updates the current Part Record for PointBomTag to
	'					Become the Part Record Associated with the Device.
	'					This makes it possible to update the points with
	'					Vendor info, Point IOType, PlcSystem, etc.  We do
	'					it by replacing the qryVsdPoints PartNumber for each
	'					point that corresponds to the device's BomTag.  Thus,
	'					every page has only one device part number, and it is
	'					the one that corresponds to the Device's qryVsdPart
	'					record.
	'
	'  Inputs:			intVsdFileID - ID of the Visio Drawing
	'
	'  Outputs:			(none)
	'
	'  Returns:			String containing the Command Text
	'------------------------------------------------------------------------
	Public Shared Function qryVsdDevices_PostScanUpdateB(ByVal intVsdFileID As Integer) As String

        ' Only points in the given file whose PartNumber is blank are changed, and only from
        ' another part row in the same file with the same BomTag and a non-blank part number; the
        ' VsdPartID inequality stops a point from copying from its own row.
        Return "UPDATE qryVsdPoints " & _
            "INNER JOIN VsdParts AS VsdParts_IoPointFindPart ON " & _
            "(qryVsdPoints.BomTag = VsdParts_IoPointFindPart.BomTag) AND " & _
            "(qryVsdPoints.VsdFileID = VsdParts_IoPointFindPart.VsdFileID) " & _
            "SET qryVsdPoints.PartNumber = [VsdParts_IoPointFindPart].[PartNumber] " & _
            "WHERE ((qryVsdPoints.PartNumber = '') AND " & _
                "(VsdParts_IoPointFindPart.PartNumber <> '') AND " & _
                "(qryVsdPoints.VsdPartID <> [VsdParts_IoPointFindPart].[VsdPartID]) AND " & _
                "(qryVsdPoints.VsdFileID = " & intVsdFileID.ToString & ") AND " & _
                "(VsdParts_IoPointFindPart.VsdFileID = " & intVsdFileID.ToString & "))"

    End Function

    '------------------------------------------------------------------------
    '  Method:			qryVsdDevices_PostScanUpdateC
    '
    '  Purpose:			Updates the current MAIN_NAME FIELDS records using
    '                   data from the detail points.
    '
    '  Inputs:			intVsdFileID - ID of the Visio Drawing
    '
    '  Outputs:			(none)
    '
    '  Returns:			String containing the Command Text
    '------------------------------------------------------------------------
    Public Shared Function qryVsdDevices_PostScanUpdateC(ByVal intVsdFileID As Integer) As String
        Dim strSQL As String
        ' Field rows are joined to points on system, subsystem, BomTag, point name against
        ' PointConnection1, and file. Both sides are limited to the given file, so other drawings
        ' are untouched.
        strSQL = "UPDATE qryNDFields INNER JOIN qryVsdPoints ON " & _
            "(qryNDFields.SubSystem = qryVsdPoints.VsdPointSubSystem) AND " & _
            "(qryNDFields.System = qryVsdPoints.VsdPointSystem) AND " & _
            "(qryNDFields.PointBomTag = qryVsdPoints.BomTag) AND " & _
            "(qryNDFields.PointName = qryVsdPoints.PointConnection1) AND " & _
            "(qryNDFields.VsdFileID = qryVsdPoints.VsdFileID) " & _
            "SET qryNDFields.IoType = [qryVsdPoints].[PointIoType], " & _
            "qryNDFields.PointType = [qryVsdPoints].[PointTypeCode], " & _
            "qryNDFields.PointTypeDescription = [qryVsdPoints].[PointTypeDescription] " & _
            "WHERE qryNDFields.VsdFileID = " & intVsdFileID.ToString & " AND qryVsdPoints.VsdFileID = " & intVsdFileID.ToString
        Return strSQL

    End Function

    '------------------------------------------------------------------------
    '  Method:			qryVsdDevices_PostScanUpdateD
    '
    '  Purpose:			Updates the device part number from qryVsdPoints
    '                   into qryNDFields.
    '
    '  Inputs:			intVsdFileID - ID of the Visio Drawing
    '
    '  Outputs:			(none)
    '
    '  Returns:			String containing the Command Text
    '------------------------------------------------------------------------
    Public Shared Function qryVsdDevices_PostScanUpdateD(ByVal intVsdFileID As Integer) As String
        Dim strSQL As String
        ' This join leaves out system and subsystem, so a field row matches any point in the file
        ' with the same BomTag and connection name. Running it after PostScanUpdateB lets it carry
        ' the device part numbers that B filled in.
        strSQL = "UPDATE qryNDFields INNER JOIN qryVsdPoints ON " & _
            "(qryNDFields.PointBomTag = qryVsdPoints.BomTag) AND " & _
            "(qryNDFields.PointName = qryVsdPoints.PointConnection1) AND " & _
            "(qryNDFields.VsdFileID = qryVsdPoints.VsdFileID) " & _
            "SET qryNDFields.PointPartNumber = [qryVsdPoints].[PartNumber] " & _
            "WHERE qryNDFields.VsdFileID = " & intVsdFileID.ToString & " AND qryVsdPoints.VsdFileID = " & intVsdFileID.ToString
        Return strSQL

    End Function

    '------------------------------------------------------------------------
    '  Method:			qryVsdDevices_UpdateIxvotoVendorNames
    '
    '  Purpose:			Updates the VsdParts table VendorName fields to
    '					change Ixvoto to TAC.
    '
    '  Inputs:			intVsdFileID - ID of the Visio Drawing, -1 for all
    '
    '  Outputs:			(None)
    '
    '  Returns:			String containing the Command Text
    '------------------------------------------------------------------------
    Public Shared Function qryVsdDevices_UpdateIxvotoVendorNames(Optional ByVal intVsdFileID As Integer = -1) As String
        Dim strSQL As String = String.Empty

		' The default of -1 applies the rename to every row; any other value appends a VsdFileID
		' filter, which is how ScanVsdFileForParts limits it to the file just scanned.
		strSQL = "UPDATE VsdParts SET VendorName = 'TAC' " & _
		  "WHERE VendorName = 'IXVOTO BLDG SYSTEMS'"
		If intVsdFileID <> -1 Then
			strSQL = strSQL & " AND VsdFileID = " & intVsdFileID
		End If

		Return strSQL

    End Function

    '------------------------------------------------------------------------
    '  Method:			qryVsdDevices_UpdateIxvotoMfgNames1
    '
    '  Purpose:			Updates the records in the VsdParts table to
    '					change Ixvoto to TAC.
    '
    '  Inputs:			intVsdFileID - ID of the Visio Drawing, -1 for all
    '
    '  Outputs:			(None)
    '
    '  Returns:			String containing the Command Text
    '------------------------------------------------------------------------
    Public Shared Function qryVsdDevices_UpdateIxvotoMfgNames1(Optional ByVal intVsdFileID As Integer = -1) As String

        Dim strSQL As String = String.Empty

        ' Only exact matches of the old manufacturer text are rewritten, and the optional file
        ' filter works as in the vendor rename.
        strSQL = "UPDATE VsdParts SET MfgName = 'TAC AUTOMATION' " & _
                 "WHERE (MfgName = 'IXVOTO- AUTOMATION')"

        If intVsdFileID <> -1 Then
            strSQL = strSQL & " AND VsdFileID = " & intVsdFileID
        End If

        Return strSQL

    End Function

    '------------------------------------------------------------------------
    '  Method:			qryVsdDevices_UpdateIxvotoMfgNames2
    '
    '  Purpose:			Updates the records in the VsdParts table to
    '					change Ixvoto to TAC.
    '
    '  Inputs:			intVsdFileID - ID of the Visio Drawing, -1 for all
    '
    '  Outputs:			(None)
    '
    '  Returns:			String containing the Command Text
    '------------------------------------------------------------------------
    Public Shared Function qryVsdDevices_UpdateIxvotoMfgNames2(Optional ByVal intVsdFileID As Integer = -1) As String

        Dim strSQL As String = String.Empty

		' Two spellings of the old component manufacturer name are matched, and the OR sits inside
		' parentheses so an appended file filter applies to both.
		strSQL = "UPDATE VsdParts SET MfgName = 'TAC COMPONENTS' " & _
		  "WHERE (MfgName = 'IXVOTO- COMPONENTS' OR MfgName = 'IXVOTO-COMPONETS')"

		If intVsdFileID <> -1 Then
			strSQL = strSQL & " AND VsdFileID = " & intVsdFileID
		End If

		Return strSQL

    End Function

End Class
