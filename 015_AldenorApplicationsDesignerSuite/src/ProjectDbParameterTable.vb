' Reads and writes named, indexed values in the ProjectParameters table of a project database
' file. Each call opens its own connection on ProjectDbFileName, runs its SQL and closes it again,
' so no connection is held between calls. The DsGlobals constructor takes both paths from the
' current project. SetParameterValue updates the row that matches a name and index, or inserts one
' when none matches, and returns error text that is empty on success.
Imports Aldenor.Data
Imports Aldenor.Utility
Imports Aldenor.Types

Public Class ProjectDbParameterTable
	Public Property ProjectDbFileName As String
	Public Property ProjectRootPath As String

	Public Sub New(dsGlobals As DsGlobals)
		Me.New(dsGlobals.Project.ProjectDbFullPath(), dsGlobals.Project.ProjectRootPath())
	End Sub

	Public Sub New(strProjectDbFileName As String, strProjectRootPath As String)
		Me.ProjectDbFileName = strProjectDbFileName
		Me.ProjectRootPath = strProjectRootPath
	End Sub

	''' <summary>
	''' Reads one value by name and index and casts whatever ExecuteScalar returns to String.
	''' </summary>
	Public Function GetParameterValue(strParameterName As String, _
															Optional intParameterIndex As Integer = 0) As String
		Dim strError As String = String.Empty

		Dim swDbCmd As SwDbCommand

		Dim strQuery As String

		Dim dbSwCmd As SwDbConnection

		Dim strResult As String

		dbSwCmd = New SwDbConnection(ProjectDbFileName)
		swDbCmd = dbSwCmd.Open(strError)
		If swDbCmd Is Nothing Then
			' A database that will not open gives an empty string, the same as a stored empty
			' value.
			Return ("")
		End If

		' The name is quoted by StrSql and the index is appended as a plain number, so name Author
		' with index 2 matches only the row with ParameterIndex = 2.
		strQuery = "SELECT ParameterValue FROM ProjectParameters " & _
					"WHERE ParameterName = " & StrSql(strParameterName) & _
					" AND ParameterIndex = " & intParameterIndex.ToString()

		strResult = _
				 CType((swDbCmd.ExecuteScalar(strQuery, _
																strError)), String)
		dbSwCmd.Close()
		Return (strResult)

	End Function

	Public Function SetParameterValue(strParameterName As String, _
															strParameterValue As String, _
															Optional intParameterIndex As Integer = 0) As String

		Dim strError As String = String.Empty

		Dim swDbCmd As SwDbCommand

		Dim strQuery As String

		Dim dbSwCmd As SwDbConnection

		Dim dr As DataRow

		dbSwCmd = New SwDbConnection(ProjectDbFileName)
		' If the connection does not open, the open error is returned.
		swDbCmd = dbSwCmd.Open(strError)
		If swDbCmd Is Nothing Then
			Return (strError)
		End If

		strQuery = "SELECT * FROM ProjectParameters " _
						 & "WHERE ParameterName = " _
						 & StrSql(strParameterName) _
						 & " AND ParameterIndex = " _
						 & intParameterIndex.ToString()

		dr = swDbCmd.ExecuteDataRow(strQuery, _
																"Parameters", strError)
		' The update or insert runs only when the lookup gave no error. Otherwise that lookup
		' error is returned after the connection is closed.
		If strError = "" Then
			If Not dr Is Nothing Then
				' An existing row is updated through its PVID key, so its name and index stay as
				' they were.
				strQuery = "UPDATE ProjectParameters SET " _
								 & "ParameterValue = " & StrSql(strParameterValue) _
								 & " WHERE PVID = " & SwDataRow.GetIntegerValue(dr, "PVID", 0, 0)
			Else
				' No row has this name and index yet, so a new one is inserted with all three
				' values.
				strQuery = _
										"INSERT INTO ProjectParameters " _
										 & "(ParameterName, ParameterIndex, ParameterValue) VALUES (" _
										 & StrSqlParam(strParameterName, False) _
										 & StrSqlParam(intParameterIndex, False) _
										 & StrSqlParam(strParameterValue, True) _
										 & ")"
			End If

			swDbCmd.ExecuteNonQuery(strQuery, strError)
		End If

		dbSwCmd.Close()
		Return (strError)

	End Function

End Class
