' A form of SQL Server utilities, all driven by the connection string in cbxConnectionString.
' Connect fills the table and view lists, and the tables checked in lbxTables feed three
' generators: an Excel structure document, VB class source text and a column/type list. Each
' generator builds a new SqlTableStructureInfo per checked table and jumps to ShowError at the
' first failure. The dependency button links views to the objects they reference, gives each a
' level and prints two trees. The remaining buttons refresh every view's metadata and open
' txtOutput's text from a file.
Imports System.Text

Imports Aldenor.Data
Imports Aldenor.Office
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Data.SwDataSql

Public Class frmSqlServerUtilities
	Public Sub AddConnectionString(strConnectionString As String)
		cbxConnectionString.Items.Add(strConnectionString)
		' Only the first added string gets selected automatically, so adding more entries later
		' never changes the user's current choice.
		If cbxConnectionString.SelectedIndex = -1 Then cbxConnectionString.SelectedIndex = 0
	End Sub

	Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click
		Dim strError As String
		Dim mdbCon As New SwDbConnection(SwDbNetProvider.Sql, "")
		Dim sqlCmd As SwDbCommand
		Dim strQuery As String
		Dim dt As DataTable
		Dim dr As DataRow

		' Text is used instead of the selected item, so a connection string typed by hand also
		' works.
		mdbCon.ConnectionString = cbxConnectionString.Text
		strError = String.Empty
		lbxTables.Items.Clear()
		lbxViews.Items.Clear()
		' Open hands back a command only on success; on failure it returns Nothing and the lists
		' stay empty.
		sqlCmd = mdbCon.Open(strError)
		If sqlCmd IsNot Nothing Then
			strQuery = SwDataSql.SystemQueries.SqlQuery_GetTableList
			dt = sqlCmd.ExecuteDataTable(strQuery, "Tables", strError)
			If dt IsNot Nothing Then
				For Each dr In dt.Rows
					lbxTables.Items.Add(SwDataRow.GetStringValue(dr, "TableName", "", ""))
				Next

				' Views are listed only when the table query produced a table.
				strQuery = SwDataSql.SystemQueries.SqlQuery_GetViewList
				dt = sqlCmd.ExecuteDataTable(strQuery, "Views", strError)
				If dt IsNot Nothing Then
					For Each dr In dt.Rows
						lbxViews.Items.Add(SwDataRow.GetStringValue(dr, "ViewName", "", ""))
					Next
				End If
			End If
		End If

		' Closing runs whether or not Open succeeded.
		mdbCon.Close()
		If strError <> String.Empty Then MessageBox.Show(strError)
	End Sub

	Private Sub btnDocumentToExcel_Click(sender As Object, e As EventArgs) Handles btnDocumentToExcel.Click
		Dim strError As String = String.Empty
		Dim strTableStructure As New StringBuilder
		Dim wb As Microsoft.Office.Interop.Excel.Workbook
		Dim mdbCon As New SwDbConnection(SwDbNetProvider.Sql, "")

		mdbCon.ConnectionString = cbxConnectionString.Text
		' Only checked tables are documented, in the order they are checked in the list.
		For Each strTable As String In lbxTables.CheckedItems
			strTableStructure.Append("TABLE: " + strTable + vbCrLf)
			Dim sti As New SqlTableStructureInfo
			strError = sti.Initialize(mdbCon, strTable)
			' Jumping to ShowError skips opening Excel, so a failure on any table shows nothing
			' but the error.
			If strError <> String.Empty Then GoTo ShowError
			strTableStructure.Append(DumpStructureCsv(sti))
			strTableStructure.Append(vbCrLf + vbCrLf)
		Next

		MsgBox("The code to document the views was not updated")

		' The CSV text is saved as TempSql.csv in the application folder and opened as a workbook;
		' Excel is made visible only if that succeeded.
		wb = SwExcel.Application.OpenCsvFromString(strTableStructure.ToString, SwFile.ApplicationPathWithTrailingSlash & "TempSql.csv", strError, Nothing)
		If wb IsNot Nothing Then wb.Application.Visible = True

ShowError:
		If strError <> String.Empty Then MessageBox.Show(strError)
	End Sub

	''' <summary>
	''' Builds one CSV line per column of QueriedDataTable, in column order, under a fixed header.
	''' Type name, size and description come from the SysColumnsDataTable row whose ColumnName
	''' matches; a column with no match gets an empty type, size 0 and an empty description. The
	''' .NET type comes from the queried column itself.
	''' </summary>
	Public Function DumpStructureCsv(tblInfo As SqlTableStructureInfo) As String
		Dim strRow As String
		Dim strSql As String
		Dim strDetail As String

		strSql = "Column Name, SQL Data Type, .NET Data Type, Size, Description"
		strDetail = strSql + vbCrLf
		Dim intIndex As Integer
		Dim dv As New DataView(tblInfo.SysColumnsDataTable)
		For Each dc As DataColumn In tblInfo.QueriedDataTable.Columns
			intIndex += 1

			' Quotes in the name are doubled so the filter expression stays valid, e.g. O'Brien
			' becomes ColumnName = 'O''Brien'.
			dv.RowFilter = "ColumnName = '" + dc.ColumnName.Replace("'", "''") + "'"
			Dim strTypeName As String = String.Empty
			Dim strDescription As String = String.Empty
			Dim intMaxLength As Integer = 0
			If dv.Count > 0 Then
				Dim dr As DataRow = dv(0).Row
				strTypeName = SwDataRow.GetStringValue(dr, "SystemTypeName", "", "")
				intMaxLength = SwDataRow.GetIntegerValue(dr, "MaxLength", 0, 0)
				strDescription = SwDataRow.GetStringValue(dr, "ColumnDescription", "", "")
			End If

			' Only the column name and the description are quoted, since they may contain commas;
			' type names and the size are written bare.
			strRow = CsvQuote(dc.ColumnName) + ", "
			strRow += strTypeName + ", "
			strRow += dc.DataType.Name + ", "
			strRow += intMaxLength.ToString + "," + CsvQuote(strDescription)
			strDetail += strRow + vbCrLf
		Next

		Return strDetail
	End Function

	Private Shared Function CsvQuote(strValue As String) As String
		' Doubles each embedded quote and wraps the result, so a"b becomes "a""b".
		Return """" + strValue.Replace("""", """""") + """"
	End Function

	''' <summary>
	''' Produces VB source text: one class per checked table, named after the table verbatim, with
	''' the methods whose check boxes are ticked. txtOutput is replaced only after every table
	''' succeeds.
	''' </summary>
	Private Sub btnCreateFunctions_Click(sender As Object, e As EventArgs) Handles btnCreateFunctions.Click
		Dim strError As String = String.Empty
		Dim mdbCon As New SwDbConnection(SwDbNetProvider.Sql, "")
		mdbCon.ConnectionString = cbxConnectionString.Text
		Dim strClass As New StringBuilder

		For Each strTable As String In lbxTables.CheckedItems
			Dim sti As New SqlTableStructureInfo
			strError = sti.Initialize(mdbCon, strTable)
			If strError <> String.Empty Then GoTo ShowError

			strClass.AppendLine("Public Class " + strTable)
			strClass.AppendLine()

			If chkCreateFuncGetEmptyDataTable.Checked Then
				strClass.AppendLine(vbTab + "Public Shared Function GetEmptyDataTable() As DataTable")
				strClass.AppendLine(vbTab + vbTab + "Dim dt As New DataTable")
				strClass.AppendLine()
				For Each dc As DataColumn In sti.QueriedDataTable.Columns
					' Each column becomes a dt.Columns.Add line with its name and .NET type, so
					' the generated table matches the queried column order.
					strClass.AppendLine(vbTab + vbTab + "dt.Columns.Add(""" + dc.ColumnName + """, GetType(" + sti.GetColumnDotNetDataTypeName(dc.ColumnName) + "))")
				Next
				strClass.AppendLine()
				strClass.AppendLine(vbTab + vbTab + "Return dt")
				strClass.AppendLine(vbTab + "End Function")
				strClass.AppendLine()
			End If

			If chkCreateFuncAddRow.Checked Then
				strClass.AppendLine(vbTab + "Public Shared Sub AddRow(ByVal dt As DataTable, _")
				' Parameters go one per line; every one but the last ends with ", _" and the last
				' closes the list, e.g. Id, Name gives "ByVal ... , _" then "ByVal ... )".
				For intIndex As Integer = 0 To sti.QueriedDataTable.Columns.Count - 1
					Dim dc As DataColumn = sti.QueriedDataTable.Columns(intIndex)
					strClass.Append(vbTab + vbTab + "ByVal " + sti.GetColumnHungarianName(dc.ColumnName) + " As " + sti.GetColumnDotNetDataTypeName(dc.ColumnName))
					If intIndex = sti.QueriedDataTable.Columns.Count - 1 Then
						strClass.AppendLine(")")
					Else
						strClass.AppendLine(", _")
					End If
				Next

				strClass.AppendLine()
				strClass.AppendLine(vbTab + vbTab + "dt.Rows.Add(New Object() { _")

				' The row values follow the same order as the parameters, so each argument lands
				' in its matching column; the last one closes the array and the call.
				For intIndex As Integer = 0 To sti.QueriedDataTable.Columns.Count - 1
					Dim dc As DataColumn = sti.QueriedDataTable.Columns(intIndex)
					strClass.Append(vbTab + vbTab + vbTab + sti.GetColumnHungarianName(dc.ColumnName))
					If intIndex = sti.QueriedDataTable.Columns.Count - 1 Then
						strClass.AppendLine("})")
					Else
						strClass.AppendLine(", _")
					End If
				Next

				strClass.AppendLine()
				strClass.AppendLine(vbTab + "End Sub")
				strClass.AppendLine()
			End If

			strClass.AppendLine("End Class")
		Next

		txtOutput.Text = strClass.ToString

ShowError:
		If strError <> String.Empty Then MessageBox.Show(strError)
	End Sub

	''' <summary>
	''' Lists "ColumnName, .NET type" for every column of every checked table, one line each, with
	''' no separator between tables.
	''' </summary>
	Private Sub btnGenerateQtNodeInputList_Click(sender As Object, e As EventArgs) Handles btnGenerateQtNodeInputList.Click
		Dim strError As String = String.Empty
		Dim mdbCon As New SwDbConnection(SwDbNetProvider.Sql, "")
		mdbCon.ConnectionString = cbxConnectionString.Text
		Dim strClass As New StringBuilder

		For Each strTable As String In lbxTables.CheckedItems
			Dim sti As New SqlTableStructureInfo
			strError = sti.Initialize(mdbCon, strTable)
			If strError <> String.Empty Then GoTo ShowError

			For Each dc As DataColumn In sti.QueriedDataTable.Columns
				strClass.AppendLine(dc.ColumnName + ", " + sti.GetColumnDotNetDataTypeName(dc.ColumnName))
			Next
		Next

		txtOutput.Text = strClass.ToString

ShowError:
		If strError <> String.Empty Then MessageBox.Show(strError)
	End Sub

	''' <summary>
	''' A view or referenced object in the dependency graph. Level 0 means no level assigned yet;
	''' objects that reference nothing get 1.
	''' </summary>
	Public Class DepGraphNode
		Public ObjectName As String = String.Empty
		Public Level As Integer = 0 ' the level of this node in the graph
		Public NodesItReferences As New DepGraphNodeList
		Public NodesReferencingIt As New DepGraphNodeList

		Public Sub New(strObjectName As String)
			Me.ObjectName = strObjectName
		End Sub

		Public Function GetReferencingTree(intLevel As Integer) As String
			' Prints this name indented by one tab per level, then recurses depth-first into what
			' it references, so an object reached by several paths appears under each.
			GetReferencingTree = SwString.StrRepeat("" + vbTab, intLevel) + ObjectName + vbCrLf
			For Each node In NodesItReferences
				GetReferencingTree += node.GetReferencingTree(intLevel + 1)
			Next
		End Function

		Public Function GetReferencedTree(intLevel As Integer) As String
			' Mirror of GetReferencingTree, walking toward the objects that reference this one.
			GetReferencedTree = SwString.StrRepeat("" + vbTab, intLevel) + ObjectName + vbCrLf
			For Each node In NodesReferencingIt
				GetReferencedTree += node.GetReferencedTree(intLevel + 1)
			Next
		End Function
	End Class

	Public Class DepGraphNodeList
		Inherits List(Of DepGraphNode)

		Public Class ObjectNameComparer
			Implements IComparer(Of DepGraphNode)

			Public Function Compare(x As DepGraphNode, y As DepGraphNode) As Integer Implements IComparer(Of DepGraphNode).Compare
				' Culture-sensitive ordinal ordering by name; used by both sort methods.
				Return String.Compare(x.ObjectName, y.ObjectName)
			End Function
		End Class

		''' <summary>
		''' Linear search by exact name; returns Nothing when no node matches.
		''' </summary>
		Public Function FindByObjectName(strObjectName As String) As DepGraphNode
			For Each node In Me
				If node.ObjectName = strObjectName Then Return node
			Next
			Return Nothing
		End Function

		''' <summary>
		''' Objects nothing references, used as the roots of the referencing tree.
		''' </summary>
		Public Function NodesNotReferenced() As DepGraphNodeList
			Dim list As New DepGraphNodeList
			For Each node As DepGraphNode In Me
				If node.NodesReferencingIt.Count = 0 Then
					list.Add(node)
				End If
			Next
			Return list
		End Function

		''' <summary>
		''' Objects that reference nothing, used as the roots of the referenced tree.
		''' </summary>
		Public Function NodesNotReferencing() As DepGraphNodeList
			Dim list As New DepGraphNodeList
			For Each node As DepGraphNode In Me
				If node.NodesItReferences.Count = 0 Then
					list.Add(node)
				End If
			Next
			Return list
		End Function

		''' <summary>
		''' Returns a sorted copy and leaves this list's order untouched, unlike SortByObjectName,
		''' which sorts in place.
		''' </summary>
		Public Function SortedByObjectName() As DepGraphNodeList
			SortedByObjectName = New DepGraphNodeList
			SortedByObjectName.AddRange(Me)
			SortedByObjectName.Sort(New DepGraphNodeList.ObjectNameComparer)
			Return SortedByObjectName
		End Function

		Public Sub SortByObjectName()
			Me.Sort(New DepGraphNodeList.ObjectNameComparer)
		End Sub
	End Class

	Public Class DepGraphQueue
		Inherits Queue(Of DepGraphNode)
	End Class

	Private Sub btnDependencyGraph_Click(sender As Object, e As EventArgs) Handles btnDependencyGraph.Click
		' for creating the view dependencies graph.  It seemed neat at the time.
		Dim strError As String = String.Empty
		Dim mdbCon As New SwDbConnection(SwDbNetProvider.Sql, "")
		Dim strSql As String
		mdbCon.ConnectionString = cbxConnectionString.Text

		' DISTINCT keeps one row per view/referenced-object pair; the join to sys.views limits
		' referencing objects to views.
		strSql = "SELECT DISTINCT s.name SchemaName, v.name ViewName, OBJECT_NAME(referenced_major_id) ReferencedObject " +
			"FROM sys.sql_dependencies d " +
			"INNER JOIN sys.views v ON d.object_id = v.object_id " +
			"INNER JOIN sys.schemas s ON v.schema_id = s.schema_id " +
			"ORDER BY s.name, v.name"
		Dim dt As DataTable = mdbCon.ExecuteDataTable(strSql, strError)

		If dt IsNot Nothing Then
			' get all views/objects
			Dim objectNames As New List(Of String)
			Dim viewNames As List(Of String) = SwDataTable.GetStringColumn(dt, "ViewName", True, False, True, strError)
			Dim referencedObjectNames As List(Of String) = SwDataTable.GetStringColumn(dt, "ReferencedObject", True, False, True, strError)
			objectNames.AddRange(viewNames)
			objectNames.AddRange(referencedObjectNames)
			' Merging both name columns and removing duplicates gives one node per object, whether
			' it appears as a view, a referenced object or both.
			objectNames = SwList.UniqueValues(objectNames)

			Dim nodeList As New DepGraphNodeList
			For Each strName As String In objectNames
				nodeList.Add(New DepGraphNode(strName))
			Next
			nodeList.SortByObjectName()

			' Set references and referenced by fields
			For Each dr As DataRow In dt.Rows
				Dim strViewName As String = SwDataRow.GetStringValue(dr, "ViewName", "", "")
				Dim strReferencedObjectName As String = SwDataRow.GetStringValue(dr, "ReferencedObject", "", "")
				Dim node As DepGraphNode = nodeList.FindByObjectName(strViewName)
				Dim refNode As DepGraphNode = nodeList.FindByObjectName(strReferencedObjectName)
				' A row where a view refers to itself adds no link, keeping self-references out of
				' the trees.
				If node IsNot refNode Then
					node.NodesItReferences.Add(refNode)
					refNode.NodesReferencingIt.Add(node)
				End If
			Next

			' Sorted
			For Each node As DepGraphNode In nodeList
				' Sorting children makes the printed trees list siblings alphabetically.
				node.NodesItReferences.SortByObjectName()
				node.NodesReferencingIt.SortByObjectName()
			Next

			' Set levels
			Dim queue As New DepGraphQueue
			For Each node As DepGraphNode In nodeList
				queue.Enqueue(node)
			Next

			Dim maxLevel As Integer = 0
			' A node whose references all have a level gets the highest of them plus 1; if any
			' reference is still 0 it goes back to the end of the queue to retry. Example: V2 refs
			' V1, V1 refs T: if V2 is dequeued first it is requeued, T gets 1, V1 gets 2, then V2
			' gets 3.
			While queue.Count > 0
				Dim node As DepGraphNode = queue.Dequeue()
				Dim intMaxLevel As Integer = 0
				Dim bSkip As Boolean = False
				For Each refNode As DepGraphNode In node.NodesItReferences
					If refNode.Level = 0 Then
						queue.Enqueue(node)
						bSkip = True
						Exit For
					End If
					intMaxLevel = Math.Max(intMaxLevel, refNode.Level)
				Next
				If Not bSkip Then
					node.Level = intMaxLevel + 1
					maxLevel = Math.Max(maxLevel, node.Level)
				End If
			End While

			' Display
			Dim sb As New StringBuilder
			sb.AppendLine("BY REFERENCING OBJECT")
			' Starting from unreferenced objects shows each top-level view with everything it
			' depends on beneath it.
			For Each node As DepGraphNode In nodeList.NodesNotReferenced()
				sb.AppendLine(node.GetReferencingTree(0))
			Next
			sb.AppendLine(String.Empty)
			sb.AppendLine("BY REFERENCED OBJECT")
			' Starting from objects that reference nothing shows each base object with everything
			' built on it beneath it.
			For Each node As DepGraphNode In nodeList.NodesNotReferencing()
				sb.AppendLine(node.GetReferencedTree(0))
			Next

			txtOutput.Clear()
			txtOutput.AppendText(sb.ToString)
		End If

		If strError <> String.Empty Then MessageBox.Show(strError)
	End Sub

	Private Sub btnRefereshDependencies_Click(sender As Object, e As EventArgs) Handles btnRefereshDependencies.Click
		Dim strError As String = String.Empty
		Dim mdbCon As New SwDbConnection(SwDbNetProvider.Sql, "")
		Dim strSql As String
		mdbCon.ConnectionString = cbxConnectionString.Text

		' Refreshes every view returned by the view query, not just checked ones, logging each
		' name before its call.
		strSql = SwDataSql.SystemQueries.SqlQuery_GetViewList
		Dim dt As DataTable = mdbCon.ExecuteDataTable(strSql, strError)

		If dt IsNot Nothing Then
			txtOutput.Clear()

			For Each strView As String In SwDataTable.GetStringColumn(dt, "ViewName", False, False, True, strError)
				txtOutput.AppendText("Refreshing '" + strView + "'" + vbCrLf)
				' Quotes in the view name are doubled so the name stays one SQL string literal.
				strSql = "EXEC sys.sp_refreshsqlmodule '" + strView.Replace("'", "''") + "'"
				mdbCon.ExecuteNonQuery(strSql, strError)

				' The first failure stops the loop, and the message is wrapped with the failing
				' statement.
				If strError <> String.Empty Then
					strError = SwString.StrSqlErrorMsg("Unable to refresh view", strError, strSql)
					Exit For
				End If
			Next
		End If

		If strError <> String.Empty Then MessageBox.Show(strError)
	End Sub

	Private Sub btnToNotepad_Click(sender As Object, e As EventArgs) Handles btnToNotepad.Click
		Dim strFileName As String = "C:\Temp\Sql Documentation.txt"
		' The text goes to a fixed path and is then opened with whatever program the system
		' associates with .txt files.
		SwFile.FileWriteAll(strFileName, txtOutput.Text)
		Process.Start(strFileName)
	End Sub
End Class
