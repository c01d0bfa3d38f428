' Manages the block database for one ASD block format. It opens or takes a database connection,
' upgrades the schema step by step to version 1005, loads the Blocks and attribute tables into
' DataTables and DataViews, and builds block and attribute node objects over those rows. Loading
' has two tiers: EnsureDataTablesAreLoaded checks the version and fills the tables, then
' EnsureAllIsLoaded builds BlockList and attaches attribute nodes to each block, with dictionaries
' mapping each DataRow to its node. The first load failure is stored in ErrorMessage and returned
' by later calls without a retry. The Update methods write node state back to the database one row
' at a time, and each opens and closes the connection itself.
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Devices.Gcm

Namespace Node.Devices.Asd.AsdBlocks

	Public Class VeltaLiaAsdBlockManager

		Private mvarIsAllLoaded As Boolean

		''' <summary>
		''' Fixes the format to Gcm and builds the connection from the node's BlockDatabaseFullPath.
		''' This is the only constructor that sets ParentGcm.
		''' </summary>
		Public Sub New(ByVal gcm As VeltaLiaGcmDeviceNode)
			BlockFormat = VeltaLiaAsdBlockFormat.Gcm
			DatabaseConnection = New SwDbConnection(gcm.BlockDatabaseFullPath)
			ParentGcm = gcm
		End Sub

		''' <summary>
		''' The connection may be left as Nothing here. The two Load*FromDatabase methods then
		''' return "DatabaseConnection is not specified" instead of querying.
		''' </summary>
		Public Sub New(ByVal intBlockFormat As VeltaLiaAsdBlockFormat, Optional ByVal conn As SwDbConnection = Nothing)
			BlockFormat = intBlockFormat
			DatabaseConnection = conn
		End Sub

		''' <summary>
		''' Builds an Access OLE DB connection and points it at the given database file.
		''' </summary>
		Public Sub New(ByVal intBlockFormat As VeltaLiaAsdBlockFormat, ByVal strDatabaseFileName As String)
			BlockFormat = intBlockFormat
			DatabaseConnection = New SwDbConnection(SwDbNetProvider.AccessOleDb)
			DatabaseConnection.FileName = strDatabaseFileName
		End Sub

		Public Property DatabaseConnection As SwDbConnection

		''' <summary>
		''' Used as the name of the loaded blocks DataTable. The SQL in the upgrade and Update
		''' methods names the Blocks and BlockAttributes tables literally instead.
		''' </summary>
		Public Property DatabaseBlocksTableName As String = "Blocks"
		''' <summary>
		''' Read only by the Gcm and Lcm attribute query. The OsBox and Pem formats read the saved
		''' query qryBlockAttributes instead.
		''' </summary>
		Public Property DatabaseAttributesTableName As String = "BlockAttributes"

		Public Property ParentGcm As VeltaLiaGcmDeviceNode

		Public Property AreDataTablesLoaded As Boolean
		Public Property AreListsLoaded As Boolean

		Public Property BlockFormat As VeltaLiaAsdBlockFormat

		''' <summary>
		''' Maps a format to its device type string, so OsBox gives "MZ". None, or any value not
		''' listed, gives an empty string.
		''' </summary>
		Public Shared Function BlockFormatToDeviceTypeString(ByVal intPmBlockFormat As VeltaLiaAsdBlockFormat) As String
			Select Case intPmBlockFormat
				Case VeltaLiaAsdBlockFormat.Gcm : Return "GCM"
				Case VeltaLiaAsdBlockFormat.Lcm : Return "LCM"
				Case VeltaLiaAsdBlockFormat.OsBox : Return "MZ"
				Case VeltaLiaAsdBlockFormat.Pem : Return "PEM"
				Case Else : Return String.Empty
			End Select
		End Function

		''' <summary>
		''' Holds the first load error. Once it is non-empty, both Ensure methods return it without
		''' reloading, and nothing in this class clears it.
		''' </summary>
		Public Property ErrorMessage As String = String.Empty

		Public Property BlockDataTable As DataTable
		Public Property BlockDataView As DataView

		Public Property BlockList As VeltaLiaAsdBlockList
		''' <summary>
		''' Filled by LoadBlockNodeList. It is created once with the manager and not recreated when
		''' the block list is rebuilt, unlike AttributeDataRowDictionary.
		''' </summary>
		Public Property BlockDataRowDictionary As New Dictionary(Of DataRow, VeltaLiaAsdBlockNode)


		Public Property AttributeNodesLoaded As Boolean
		Public Property AttributeDataTable As DataTable
		Public Property AttributeDataView As DataView
		''' <summary>
		''' Replaced by LoadAttributeNodeList. Later lazy loads through GetAsdBlock add to the
		''' current instance.
		''' </summary>
		Public AttributeDataRowDictionary As New Dictionary(Of DataRow, VeltaLiaAsdBlockAttributeNode)

		''' <summary>
		''' Runs the upgrade steps in ascending order from the stored version. A database at 1002
		''' runs only the 1003, 1004 and 1005 steps. Each step writes its own version number on
		''' success, so a failure stops the chain at the last finished version, and the next call
		''' resumes there.
		''' </summary>
		Public Function ValidateDatabaseVersion() As String
			Dim intDbVersionNumber As Integer
			Dim strError As String = String.Empty
			Dim strSql As String = "SELECT QtDbVersionNumber FROM Constants"

			intDbVersionNumber = DatabaseConnection.ExecuteScalarInteger(strSql, strError)

			' Discards any error from reading the version, so a failed read does not abort. The
			' thresholds below then decide from whatever integer came back.
			strError = String.Empty

			If intDbVersionNumber < 1001 Then
				strError = UpgradeFromVersion0To1001()
				If strError <> String.Empty Then Return strError
			End If

			If intDbVersionNumber < 1002 Then
				strError = UpgradeFromVersion1001To1002()
				If strError <> String.Empty Then Return strError
			End If

			If intDbVersionNumber < 1003 Then
				strError = UpgradeFromVersion1002To1003()
				If strError <> String.Empty Then Return strError
			End If

			If intDbVersionNumber < 1004 Then
				strError = UpgradeFromVersion1003To1004()
				If strError <> String.Empty Then Return strError
			End If

			If intDbVersionNumber < 1005 Then
				strError = UpgradeFromVersion1004To1005()
				If strError <> String.Empty Then Return strError
			End If

			Return strError
		End Function

		''' <summary>
		''' Creates Constants with its single row. Later steps update that row with no WHERE clause,
		''' which relies on it being the only row.
		''' </summary>
		Private Function UpgradeFromVersion0To1001() As String
			Dim strError As String = String.Empty
			Dim strSql As String = String.Empty

			' This step alters Blocks before writing version 1001. If the ALTER fails, the next
			' call runs this step again.
			strSql = "ALTER TABLE Blocks ADD DeviceAddress int, IsDeviceBlock bit"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			strSql = "CREATE TABLE Constants (QtDbVersionNumber int)"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			strSql = "INSERT INTO Constants (QtDbVersionNumber) VALUES (1001)"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			Return strError
		End Function

		''' <summary>
		''' This and the later steps change the schema first and bump the version last, so a failed
		''' change leaves the version where it was.
		''' </summary>
		Private Function UpgradeFromVersion1001To1002() As String
			Dim strError As String = String.Empty
			Dim strSql As String = String.Empty

			strSql = "ALTER TABLE Blocks ADD QtDeviceName VARCHAR(255), QtDeviceQtnid int"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			strSql = "UPDATE Constants SET QtDbVersionNumber = 1002"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			Return strError
		End Function

		Private Function UpgradeFromVersion1002To1003() As String
			Dim strError As String = String.Empty
			Dim strSql As String = String.Empty

			' ParentAddress is filled later by UpdateDeviceFieldsInBlocksTable from each block's
			' PARNT attribute.
			strSql = "ALTER TABLE Blocks ADD ParentAddress int"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			strSql = "UPDATE Constants SET QtDbVersionNumber = 1003"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			Return strError
		End Function

		Private Function UpgradeFromVersion1003To1004() As String
			Dim strError As String = String.Empty
			Dim strSql As String = String.Empty

			' These LonNv columns are written by UpdateSimIoAttributesInAttributesTable for SIM
			' blocks.
			strSql = "ALTER TABLE BlockAttributes ADD LonNvIndex int, LonNvElement int, LonNvDisplayText VARCHAR(128)"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			strSql = "UPDATE Constants SET QtDbVersionNumber = 1004"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			Return strError
		End Function

		''' <summary>
		''' Replaces the saved query qryBlockAttributes with one that includes the new LonNv
		''' columns. It joins each attribute to its block and adds composite keys. For example, type
		''' AI, index 2, name X and attribute VAL give BlockTNA "AI:X:VAL" and BlockTIA "AI:2:VAL".
		''' If the query does not exist, the DROP fails and the database stays at 1004.
		''' </summary>
		Private Function UpgradeFromVersion1004To1005() As String
			Dim strError As String = String.Empty
			Dim strSql As String = String.Empty

			strSql = "DROP PROCEDURE qryBlockAttributes"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			Dim strQuery As String
			strQuery = "SELECT Blocks.BlockID, Blocks.BlockType, Blocks.BlockTypeIndex, Blocks.BlockName, BlockAttributes.AttributeName, BlockAttributes.AttributeValue, BlockAttributes.AttributeType, BlockAttributes.BlockAttributeID, " & _
				"[BlockType] & ':' & [BlockName] & ':' & [AttributeName] AS BlockTNA, " & _
				"[BlockType] & ':' & [BlockTypeIndex] & ':' & [AttributeName] AS BlockTIA, " & _
				"[BlockType] & ':' & [BlockTypeIndex] & ':' & [BlockName] & ':' & [AttributeName] AS BlockTINA, " & _
				"BlockAttributes.PmGenAttributeReportCode, BlockAttributes.PmGenAttributeReportNote, BlockAttributes.PmGenAttributeReportNote, BlockAttributes.LonNvIndex, BlockAttributes.LonNvElement, BlockAttributes.LonNvDisplayText " & _
				"FROM BlockAttributes INNER JOIN Blocks ON BlockAttributes.BlockID = Blocks.BlockID " & _
				"ORDER BY Blocks.BlockType, Blocks.BlockName, BlockAttributes.AttributeName"


			' In Access SQL, CREATE PROCEDURE stores a saved query. LoadAttributesFromDatabase
			' reads it for the OsBox and Pem formats.
			strSql = "CREATE PROCEDURE qryBlockAttributes AS " & strQuery
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			strSql = "UPDATE Constants SET QtDbVersionNumber = 1005"
			DatabaseConnection.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then Return strError

			Return strError
		End Function

		''' <summary>
		''' Derives three device fields for every loaded block row. It loads the blocks table if
		''' needed, sorted by name where the format allows. It reads each block's ADDR and PARNT
		''' attribute values into lookup tables, then writes IsDeviceBlock, DeviceAddress and
		''' ParentAddress. Non-device blocks, and device blocks with no matching attribute, get 0
		''' for the address.
		''' </summary>
		Public Function UpdateDeviceFieldsInBlocksTable() As String
			Dim strError As String = String.Empty
			Dim strSql As String = String.Empty

			If BlockDataTable Is Nothing Then
				strError = LoadBlocksFromDatabase(False)
				If strError <> String.Empty Then GoTo Done
			End If

			Dim cmd As SwDbCommand = DatabaseConnection.Open(strError)
			If strError <> String.Empty Then GoTo Done

			strSql = "SELECT Blocks.BlockID, Blocks.BlockType, Blocks.BlockName, BlockAttributes.AttributeValue AS DeviceAddress " &
				"FROM Blocks LEFT JOIN BlockAttributes ON Blocks.BlockID = BlockAttributes.BlockID " &
				"WHERE BlockAttributes.AttributeName = 'ADDR'"

			' ExecuteDataTable returns Nothing on failure and leaves the reason in strError, which
			' is returned after the connection is closed.
			Dim dtDeviceAddresses As DataTable = cmd.ExecuteDataTable(strSql, "Addresses", strError)
			If dtDeviceAddresses Is Nothing Then GoTo Done
			Dim ltDeviceAddresses As New SwLookupTable(dtDeviceAddresses)

			strSql = "SELECT Blocks.BlockID, Blocks.BlockType, Blocks.BlockName, BlockAttributes.AttributeValue AS ParentAddress " &
				"FROM Blocks LEFT JOIN BlockAttributes ON Blocks.BlockID = BlockAttributes.BlockID " &
				"WHERE BlockAttributes.AttributeName = 'PARNT'"

			Dim dtParentAddresses As DataTable = cmd.ExecuteDataTable(strSql, "ParentAddresses", strError)
			If dtParentAddresses Is Nothing Then GoTo Done
			Dim ltParentAddresses As New SwLookupTable(dtParentAddresses)

			' Rows come from the in-memory BlockDataTable, and each gets one UPDATE keyed by
			' BlockID.
			For Each row As DataRow In BlockDataTable.Rows
				Dim intBlockID As Integer = SwDataRow.GetIntegerValue(row, "BlockID")
				Dim strBlockType As String = SwDataRow.GetStringValue(row, "BlockType")
				Dim boolIsDeviceBlock As Boolean = VeltaLiaAsdBlockNode.IsDeviceBlock(strBlockType)

				Dim intDeviceAddress As Integer = 0
				Dim intParentAddress As Integer = 0
				If boolIsDeviceBlock Then
					Dim drDeviceAddress As DataRow = ltDeviceAddresses.FindRow("BlockID", intBlockID, strError)
					If drDeviceAddress IsNot Nothing Then intDeviceAddress = SwDataRow.GetIntegerValue(drDeviceAddress, "DeviceAddress")

					Dim drParentAddress As DataRow = ltParentAddresses.FindRow("BlockID", intBlockID, strError)
					If drParentAddress IsNot Nothing Then intParentAddress = SwDataRow.GetIntegerValue(drParentAddress, "ParentAddress")
				End If

				' Example: device block 12 with ADDR 5 and PARNT 3 gives "UPDATE BLOCKS SET
				' IsDeviceBlock = 1, DeviceAddress = 5, ParentAddress = 3 WHERE BlockID = 12".
				strSql = "UPDATE BLOCKS SET IsDeviceBlock = " & SwString.IIf(boolIsDeviceBlock, "1", "0") & ", DeviceAddress = " & intDeviceAddress.ToString & ", ParentAddress = " & intParentAddress.ToString & " WHERE BlockID = " & intBlockID.ToString
				cmd.ExecuteNonQuery(strSql, strError)
				If strError <> String.Empty Then GoTo Done
			Next

' Every exit after the connection opens passes through here, so the connection is always closed
' before the error is returned.
Done:
			DatabaseConnection.Close()
			Return strError
		End Function

		''' <summary>
		''' Needs both AttributeDataTable and BlockList, so EnsureAllIsLoaded must have run first.
		''' For each attribute of each SIM block, it writes the node's LonNv values to the database
		''' row found by BlockAttributeID.
		''' </summary>
		Public Function UpdateSimIoAttributesInAttributesTable() As String
			Dim strError As String = String.Empty
			Dim strSql As String = String.Empty

			If AttributeDataTable Is Nothing Then
				strError = "Unable to update SIM block attributes.  The Attributes DataTable is not loaded."
				GoTo Done
			End If

			Dim cmd As SwDbCommand = DatabaseConnection.Open(strError)
			If strError <> String.Empty Then GoTo Done

			' Marks in-memory edits as accepted. The database itself is written only by the
			' explicit UPDATE statements below.
			AttributeDataTable.AcceptChanges()

			For Each block As VeltaLiaAsdBlockNode In BlockList
				' Only blocks whose type is SIM are written; all other blocks are skipped.
				If block.BlockType.Value <> "SIM" Then Continue For
				For Each anode As VeltaLiaAsdBlockAttributeNode In block.Attributes
					strSql = "UPDATE BlockAttributes SET LonNvIndex = " &
						StrSqlParam(anode.LonNvIndex.Value) &
						"LonNvElement = " &
						StrSqlParam(anode.LonNvElement.Value) &
						"LonNvDisplayText = " &
						StrSqlParam(anode.LonNvDisplayText.Value, True) &
						" WHERE BlockAttributeID = " &
						SwDataRow.GetIntegerValue(anode.DataRow, "BlockAttributeID")
					cmd.ExecuteNonQuery(strSql, strError)
					If strError <> String.Empty Then
						' Wraps the database error with a context message and the failing SQL
						' before stopping.
						strError = StrSqlErrorMsg("Unable to update SIM Block Attribute", strError, strSql)
						GoTo Done
					End If
				Next
			Next

Done:
			DatabaseConnection.Close()
			Return strError
		End Function

		''' <summary>
		''' Writes each listed block's page-root type, index and name. A block with no page-root
		''' block gets empty strings and index 0. It stops at the first failing UPDATE and prefixes
		''' the error message. The connection is closed through the command, not through
		''' DatabaseConnection.
		''' </summary>
		Public Function UpdatePageRootFieldsInBlocksTable(ByVal listBlocks As VeltaLiaAsdBlockList) As String
			Dim strError As String = String.Empty
			Dim cmd As SwDbCommand = DatabaseConnection.Open(strError)

			Dim strSql As String, strPageRootBlockType As String, intPageRootBlockTypeIndex As Integer, strPageRootBlockName As String

			' If opening fails, no UPDATE runs and only the prefixed open error is returned.
			If strError = String.Empty Then
				For Each block As VeltaLiaAsdBlockNode In listBlocks
					If block.GraphPageRootBlock Is Nothing Then
						strPageRootBlockType = ""
						intPageRootBlockTypeIndex = 0
						strPageRootBlockName = ""
					Else
						strPageRootBlockType = block.GraphPageRootBlock.BlockType.Value
						intPageRootBlockTypeIndex = block.GraphPageRootBlock.BlockTypeIndex.Value
						strPageRootBlockName = block.GraphPageRootBlock.BlockName.Value
					End If

					strSql = "UPDATE Blocks SET PageRootBlockType = " &
						StrSqlParam(strPageRootBlockType) &
						" PageRootBlockTypeIndex = " &
						StrSqlParam(intPageRootBlockTypeIndex) &
						" PageRootBlockName = " &
						StrSqlParam(strPageRootBlockName, True) &
						" WHERE BlockID = " &
						block.BlockID.ToString
					cmd.ExecuteNonQuery(strSql, strError)
					If strError <> String.Empty Then Exit For
				Next
			End If

			If Not cmd Is Nothing Then cmd.CloseConnection()
			If strError <> String.Empty Then Return "Unable to Update PageRootFields in Block Database: " & strError
			Return strError
		End Function

		''' <summary>
		''' Works in two phases. It first resets the PmGen fields in both tables, then writes each
		''' block's and each attribute's PmGen values from BlockList. BlockList must already be
		''' loaded. pbStatus may be Nothing, since it is passed straight to the progress helpers.
		''' </summary>
		Public Function UpdatePmGenFieldsInBlocksTable(Optional ByVal pbStatus As ProgressBar = Nothing) As String
			Dim strError As String = String.Empty
			Dim strSql As String = String.Empty

			Dim cmd As SwDbCommand = DatabaseConnection.Open(strError)
			If strError <> String.Empty Then GoTo Done

			' Resetting every row first means rows with no node in BlockList end up with the
			' cleared values, not stale ones.
			strSql = "UPDATE BLOCKS SET PmGenWasGenerated = False, " &
				" PmGenSwid = '', PmGenBlockReportCode = 0, PmGenBlockReportNote = '', PmGenBlockException = ''"
			cmd.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then
				strError = StrSqlErrorMsg("Unable to clear PmGen fields in blocks", strError, strSql)
				GoTo Done
			End If

			strSql = "UPDATE BlockAttributes SET PmGenAttributeReportCode = 0, " &
				" PmGenAttributeReportNote = ''"
			cmd.ExecuteNonQuery(strSql, strError)
			If strError <> String.Empty Then
				strError = StrSqlErrorMsg("Unable to clear PmGen fields in attributes", strError, strSql)
				GoTo Done
			End If

			' The progress range is the block count. It advances once per block, and attribute
			' updates do not move it.
			SwProgressBar.Reset(pbStatus, BlockList.Count)

			For Each block As VeltaLiaAsdBlockNode In BlockList
				SwProgressBar.IncrementValue(pbStatus)

				strSql = "UPDATE Blocks SET PmGenWasGenerated = " &
					StrSqlParam(block.PmGenWasGenerated) &
					" PmGenSwid = " &
					StrSqlParam(block.PmGenSwid) &
					" PmGenBlockReportCode = " &
					StrSqlParam(block.PmGenBlockReportCode) &
					" PmGenBlockReportNote = " &
					StrSqlParam(block.PmGenBlockReportNote, True) &
					" WHERE BlockID = " &
					block.BlockID.ToString
				cmd.ExecuteNonQuery(strSql, strError)
				If strError <> String.Empty Then
					strError = StrSqlErrorMsg("Unable to update PmGen fields in block", strError, strSql)
					GoTo Done
				End If

				For Each attr As VeltaLiaAsdBlockAttributeNode In block.Attributes
					strSql = "UPDATE BlockAttributes SET PmGenAttributeReportCode = " &
						StrSqlParam(attr.PmGenAttributeReportCode) &
						" PmGenAttributeReportNote = " &
						StrSqlParam(attr.PmGenAttributeReportNote, True) &
						" WHERE BlockAttributeID = " &
						attr.BlockAttributeID
					cmd.ExecuteNonQuery(strSql, strError)
					If strError <> String.Empty Then
						strError = StrSqlErrorMsg("Unable to update PmGen fields in attribute", strError, strSql)
						GoTo Done
					End If
				Next
			Next

Done:
			If Not cmd Is Nothing Then cmd.CloseConnection()
			Return strError
		End Function

		''' <summary>
		''' Drops only the tables and views. BlockList, the node dictionaries and the loaded flags
		''' are kept.
		''' </summary>
		Public Sub FlushDataTables()
			BlockDataTable = Nothing
			BlockDataView = Nothing
			AttributeDataTable = Nothing
			AttributeDataView = Nothing
		End Sub

		''' <summary>
		''' Checks the version, then loads blocks sorted by name, then loads attributes. The flag is
		''' set only when all three succeed. Any failure is cached in ErrorMessage. The loaded flag
		''' is checked before the cached error, which is the reverse of EnsureAllIsLoaded.
		''' </summary>
		Public Function EnsureDataTablesAreLoaded() As String
			Dim strError As String = String.Empty

			If AreDataTablesLoaded Then Return String.Empty
			If ErrorMessage <> String.Empty Then Return ErrorMessage

			strError = ValidateDatabaseVersion()
			If strError <> String.Empty Then GoTo Done

			strError = LoadBlocksFromDatabase(False)
			If strError <> String.Empty Then GoTo Done

			strError = LoadAttributesFromDatabase()
			If strError <> String.Empty Then GoTo Done

			AreDataTablesLoaded = True
			Return String.Empty

Done:
			ErrorMessage = strError
			Return strError
		End Function

		''' <summary>
		''' Builds the node layer on top of the tables: it makes sure the tables are loaded, creates
		''' the block nodes, then attaches attribute nodes. A failure is cached in ErrorMessage and
		''' returned on every later call.
		''' </summary>
		Public Function EnsureAllIsLoaded() As String
			Dim strError As String = String.Empty

			If ErrorMessage <> String.Empty Then Return ErrorMessage
			If AreListsLoaded Then Return String.Empty

			strError = EnsureDataTablesAreLoaded()
			If strError <> String.Empty Then GoTo Done

			strError = LoadBlockNodeList()
			If strError <> String.Empty Then GoTo Done

			strError = LoadAttributeNodeList()
			If strError <> String.Empty Then GoTo Done

			AreListsLoaded = True
			Return String.Empty

Done:
			ErrorMessage = strError
			Return strError
		End Function

		''' <summary>
		''' The sort flag applies only to Gcm and Lcm. OsBox and Pem always sort by type and index,
		''' and they leave out rows whose BlockTypeIndex is 0. For None, Debugger.Break stops here
		''' when a debugger is attached.
		''' </summary>
		Private Function LoadBlocksFromDatabase(Optional ByVal boolSortByBlockType As Boolean = True) As String
			Dim strError As String = String.Empty
			Dim strSql As String = String.Empty

			If DatabaseConnection Is Nothing Then Return "DatabaseConnection is not specified"

			Select Case BlockFormat
				Case VeltaLiaAsdBlockFormat.None : System.Diagnostics.Debugger.Break()

				Case VeltaLiaAsdBlockFormat.Gcm, VeltaLiaAsdBlockFormat.Lcm
					If boolSortByBlockType = True Then
						strSql = "SELECT * FROM Blocks ORDER BY BlockType, BlockName"
					Else
						strSql = "SELECT * FROM Blocks ORDER BY BlockName"
					End If

				Case VeltaLiaAsdBlockFormat.OsBox, VeltaLiaAsdBlockFormat.Pem
					strSql = "SELECT * FROM Blocks WHERE BlockTypeIndex <> 0 ORDER BY BlockType, BlockTypeIndex"
			End Select

			BlockDataTable = DatabaseConnection.ExecuteDataTable(strSql, DatabaseBlocksTableName, strError)
			If BlockDataTable Is Nothing Then
				GoTo Done
			End If

			' Adds a Boolean Checked column that exists only in memory, not in the database. It
			' starts as DBNull in every row.
			BlockDataTable.Columns.Add("Checked", GetType(Boolean))
			BlockDataView = New DataView(BlockDataTable)

Done:
			Return strError
		End Function

		''' <summary>
		''' Creates one node per block row in table order and strips attributes that do not apply to
		''' it. It stops at the first row that fails to load, which leaves BlockList and the
		''' dictionary partly filled.
		''' </summary>
		Private Function LoadBlockNodeList() As String
			Dim strError As String = String.Empty

			If BlockDataTable Is Nothing Then Return ErrorMessage

			BlockList = New VeltaLiaAsdBlockList(BlockFormat)
			For Each row As DataRow In BlockDataTable.Rows
				Dim node As New VeltaLiaAsdBlockNode(Me)
				strError = node.LoadFromDataRow(row)
				If strError <> String.Empty Then GoTo Done
				node.RemoveInapplicableAttributes()
				BlockList.Add(node)
				BlockDataRowDictionary.Add(row, node)
			Next

Done:
			Return strError
		End Function

		''' <summary>
		''' Loads all attribute rows, adds a computed sort key, and wraps them in a DataView ordered
		''' by that key. For OsBox and Pem, the saved query also supplies block columns such as
		''' BlockTypeIndex.
		''' </summary>
		Private Function LoadAttributesFromDatabase() As String
			Dim strError As String = String.Empty
			Dim strSql As String = String.Empty

			If DatabaseConnection Is Nothing Then Return "DatabaseConnection is not specified"

			Select Case BlockFormat
				Case VeltaLiaAsdBlockFormat.None : System.Diagnostics.Debugger.Break()
				Case VeltaLiaAsdBlockFormat.Gcm, VeltaLiaAsdBlockFormat.Lcm : strSql = "SELECT * FROM " & DatabaseAttributesTableName & " ORDER BY AttributeName"
				Case VeltaLiaAsdBlockFormat.OsBox, VeltaLiaAsdBlockFormat.Pem : strSql = "SELECT * FROM qryBlockAttributes WHERE BlockTypeIndex <> 0 ORDER BY AttributeName"
			End Select

			AttributeDataTable = DatabaseConnection.ExecuteDataTable(strSql, "Attributes", strError)
			If AttributeDataTable Is Nothing Then
				GoTo Done
			End If

			' The sort key is StrFormatPrefixAndIndex applied to AttributeName. AcceptChanges
			' afterward keeps these filled-in values from showing as pending edits.
			AttributeDataTable.Columns.Add("AttributeNameForSorting", GetType(String))
			For Each row As DataRow In AttributeDataTable.Rows
				row.Item("AttributeNameForSorting") = StrFormatPrefixAndIndex(SwDataRow.GetStringValue(row, "AttributeName"))
			Next
			AttributeDataTable.AcceptChanges()
			AttributeDataView = New DataView(AttributeDataTable)
			AttributeDataView.Sort = "AttributeNameForSorting"

Done:
			Return strError
		End Function

		''' <summary>
		''' Needs BlockList and AttributeDataView. It resets the row-to-node dictionary, then
		''' attaches attributes to every block and stops at the first error.
		''' </summary>
		Private Function LoadAttributeNodeList() As String
			Dim strError As String = String.Empty

			If BlockList Is Nothing Then Return ErrorMessage
			If AttributeDataView Is Nothing Then Return ErrorMessage

			AttributeDataRowDictionary = New Dictionary(Of DataRow, VeltaLiaAsdBlockAttributeNode)

			For Each node As VeltaLiaAsdBlockNode In BlockList
				strError = LoadAttributeNodesForBlock(node)
				If strError <> String.Empty Then Return strError
			Next

			AttributeNodesLoaded = True

			Return strError
		End Function

		''' <summary>
		''' Skips any block that already has attributes, so later calls do not add duplicates. It
		''' sets the shared AttributeDataView filter to this block, which leaves the view filtered
		''' to the last block loaded and overrides any earlier SetAttributeDataViewRowFilter.
		''' </summary>
		Private Function LoadAttributeNodesForBlock(block As VeltaLiaAsdBlockNode) As String
			Dim strError As String = String.Empty

			If block.Attributes.Count > 0 Then GoTo Done

			AttributeDataView.RowFilter = "BlockID = " & block.BlockID.Value.ToString

			For Each drv As DataRowView In AttributeDataView
				Dim anode As New VeltaLiaAsdBlockAttributeNode(block)
				strError = anode.LoadFromDataRow(drv.Row)
				If strError <> String.Empty Then GoTo Done
				block.Attributes.Add(anode)
				AttributeDataRowDictionary.Add(drv.Row, anode)
			Next

Done:
			Return strError
		End Function

		''' <summary>
		''' Changes the shared view's filter, which LoadAttributeNodesForBlock overwrites whenever
		''' it runs.
		''' </summary>
		Public Sub SetAttributeDataViewRowFilter(ByVal intBlockID As Integer)
			If AttributeDataView Is Nothing Then Return
			AttributeDataView.RowFilter = "BlockID = " & intBlockID.ToString
		End Sub

		''' <summary>
		''' Returns Nothing if the lists are not loaded or no block matches the type and name. A
		''' found block with no attributes gets them loaded on demand. If that load fails, the block
		''' is still returned, with strError set.
		''' </summary>
		Public Function GetAsdBlock(ByVal strBlockType As String, ByVal strBlockName As String, Optional ByRef strError As String = "") As VeltaLiaAsdBlockNode
			If BlockList Is Nothing Then Return Nothing
			If AttributeDataView Is Nothing Then Return Nothing

			Dim block As VeltaLiaAsdBlockNode
			block = BlockList.FindByBlockTypeAndName(strBlockType, strBlockName)
			If block Is Nothing Then Return Nothing
			If block.Attributes.Count = 0 Then
				strError = LoadAttributeNodesForBlock(block)
				If strError <> String.Empty Then Return block
			End If

			Return block
		End Function

		''' <summary>
		''' Finds the block through GetAsdBlock, including its lazy attribute load, then looks the
		''' attribute up by name in the block's Attributes collection.
		''' </summary>
		Public Function GetAsdBlockAttribute(ByVal strBlockType As String,
											 ByVal strBlockName As String,
											 ByVal strAttributeName As String,
											 Optional ByRef strError As String = "") As VeltaLiaAsdBlockAttributeNode
			Dim anode As VeltaLiaAsdBlockAttributeNode
			Dim bnode As VeltaLiaAsdBlockNode

			bnode = GetAsdBlock(strBlockType, strBlockName, strError)
			If bnode Is Nothing Then Return Nothing

			anode = bnode.Attributes.Item(strAttributeName)

			Return anode
		End Function

	End Class

End Namespace
