' Loads controller part records from one worksheet of a spreadsheet into this list, and finds them
' again by part name. LoadFromSpreadsheet numbers each row from 1 in row order. For every
' non-empty cell from the third column on, it adds that column's point name, parsed from the
' header, to the row's entry. A shared PointCounts object is built on first read.
Option Explicit On
Option Strict On

Imports Aldenor.Data

Namespace Prometheus

	Public Class VeltaLiaPrometheusSLinkInfoList
		Inherits List(Of VeltaLiaPrometheusSLinkInfo)


		Private Shared mvarPointCounts As PointCounts
		Public Shared ReadOnly Property PointCounts() As PointCounts
			Get
				' Built once on first access, then shared by all lists.
				If mvarPointCounts Is Nothing Then
					mvarPointCounts = New PointCounts
					mvarPointCounts.AI = 6
					mvarPointCounts.DI = 1
					mvarPointCounts.AO = 1
				End If
				Return mvarPointCounts
			End Get
		End Property

		Public Function FindByPartName(ByVal strSLinkPartName As String) As VeltaLiaPrometheusSLinkInfo
			For Each objSLinkInfo As VeltaLiaPrometheusSLinkInfo In Me
				' Both sides are upper-cased, so matching ignores case; the first match wins,
				' otherwise Nothing.
				If objSLinkInfo.PartName.ToUpper = strSLinkPartName.ToUpper Then
					Return objSLinkInfo
				End If
			Next
			Return Nothing
		End Function

		Public Function LoadFromSpreadsheet(ByVal strXlsFileName As String, ByVal strWorksheetName As String) As String
			Dim intSLinkID As Int32 = 0
			Dim strRetVal As String = String.Empty
			' Columns before index 2 are never read as points.
			Dim i As Int32 = 2
			Dim objDbConnection As New SwDbConnection(strXlsFileName)
			' Brackets are stripped so the name cannot end the [sheet$] reference early.
			Dim strSql As String = "SELECT * FROM [" & strWorksheetName.Replace("[", "").Replace("]", "") & "$]"
			Dim tblControllerInfo As DataTable = objDbConnection.ExecuteDataTable(strSql, "ControllerInfo", strRetVal)
			' On a failed query the message in strRetVal is returned and the list is left
			' unchanged.
			If tblControllerInfo Is Nothing Then
				Return strRetVal
			End If

			' Indexed by column position; slots 0 and 1 stay Nothing.
			Dim arrPointNames(tblControllerInfo.Columns.Count) As PointName
			For iColumn As Integer = i To tblControllerInfo.Columns.Count - 1
				Dim strColumnName As String = Global.Aldenor.Types.SwString.StrLeftBeforeString(tblControllerInfo.Columns(iColumn).ColumnName, ":", "")
				arrPointNames(iColumn) = PointName.FromString(strColumnName)
			Next

			Dim slinkInfo As VeltaLiaPrometheusSLinkInfo
			For Each objRow As DataRow In tblControllerInfo.Rows
				slinkInfo = New VeltaLiaPrometheusSLinkInfo
				' Numbering restarts at 1 on every call, even when the list already holds entries.
				intSLinkID += 1
				slinkInfo.SLinkID = intSLinkID

				slinkInfo.PartName = SwDataRow.GetStringValue(objRow, "PartName", "", "")
				slinkInfo.PartNumber = SwDataRow.GetStringValue(objRow, "PartNumber", "", "")
				For iPointName As Int32 = i To tblControllerInfo.Columns.Count - 1
					If Global.Aldenor.Types.SwString.StrNotNull(objRow(iPointName)) <> String.Empty Then
						slinkInfo.PointNames.Add(arrPointNames(iPointName).Clone)
					End If
				Next

				Me.Add(slinkInfo)
			Next
			Return strRetVal
		End Function

	End Class
End Namespace
