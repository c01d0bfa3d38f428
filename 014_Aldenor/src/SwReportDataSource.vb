Imports System.Data
Imports Microsoft.VisualBasic
Imports Aldenor.Office.DseReports
Imports Aldenor.Windows.Forms

''' <summary>
''' Holds a data source entry for use with DataSources collection
''' Can be set to a DataTable (or will convert to one). Can also hold a filter and sort parameters
''' </summary>
''' <remarks></remarks>
<DebuggerDisplay("SwReportDataSource: {DataSourceName}")> _
Public Class SwReportDataSource


#Region "Constructors"
	Public Sub New()
	End Sub

	''' <summary>
	''' Creates a new report datasource. Sets the datatable.
	''' </summary>
	Public Sub New(ByVal dt As DataTable, ByVal strDataSourceName As String, Optional ByVal intFlags As SwReportDataSourceFlags = SwReportDataSourceFlags.None)
		DataTable = dt
		DataSourceName = strDataSourceName
		DataSourceType = SwReportDataSourceType.DataTable
		Flags = intFlags
	End Sub
#End Region

#Region "Shared Members"
#End Region

#Region "Public Fields"
	Public DataSourceName As String = String.Empty
	Public DataSourceType As SwReportDataSourceType
	Public DataTable As DataTable
	Public DataView As DataView
	Public IndexField As String = String.Empty
	Public IndexField2 As String = String.Empty
	Public Flags As SwReportDataSourceFlags = SwReportDataSourceFlags.None

	''' <summary>
	''' Returns a datatable for this data source
	''' </summary>
	Public Delegate Function LoadOnDemandDataTableDelegate(ds As SwReportDataSource, ByVal params() As Object, ByRef strError As String) As DataTable
	Public DataTableCallback As LoadOnDemandDataTableDelegate
	Public DataTableCallbackParameters() As Object

	Public TempDataTable As DataTable
	Public TempDseReport As SwDseReport
	Public TempDseSection As DseSection

	Public Tag As Object = Nothing

	Public AdditionalParameters As New SwParameterCollection

#End Region

#Region "Public Properties"
	Public Function DataSourceDisplayName() As String
		If DataSourceName.StartsWith("_") Then
			Return Mid(DataSourceName, 2)
		Else
			Return DataSourceName
		End If
	End Function

	''' <summary>
	''' Returns the number of rows in the datasource
	''' </summary>
	Public Function RowCount() As Integer
		Select Case DataSourceType
			Case SwReportDataSourceType.DataTable
				Dim dt As DataTable = GetDataTable()
				If dt Is Nothing Then Return 0
				Return dt.Rows.Count
			Case SwReportDataSourceType.DataView
				Return DataView.Count
		End Select
		Return 0
	End Function

	Public Property DataSourceRowIndex As Integer = 0

	Public Function GetDataRow(ByVal intRowIndex As Integer) As System.Data.DataRow
		Select Case DataSourceType
			Case SwReportDataSourceType.DataTable
				If intRowIndex < DataTable.Rows.Count Then
					Return DataTable.Rows(intRowIndex)
				End If
			Case SwReportDataSourceType.DataView
				If intRowIndex < DataView.Count Then
					Return DataView.Item(intRowIndex).Row
				End If
		End Select
		Return Nothing
	End Function

	''' <summary>
	''' Returns a DataRow object from the data source at the current index
	''' </summary>
	Public Function GetCurrentDataRow() As System.Data.DataRow
		Return GetDataRow(DataSourceRowIndex)
	End Function

	''' <summary>
	''' Returns True if there are no more rows in the data set
	''' </summary>
	Public Function EOF() As Boolean
		Return DataSourceRowIndex >= RowCount()
	End Function

	''' <summary>
	''' Returns a DataTable object for this data source. May need to generate it on-the-fly
	''' </summary>
	''' <returns></returns>
	Public Function GetDataTable() As DataTable
		' Run the callback method, if it's been set.  This will actually run the stored procedure, 
		' for example.
		LoadDataTableOnDemandIfNeeeded()

		If Not DataTable Is Nothing Then
			Return DataTable
		ElseIf Not DataView Is Nothing Then
			Return DataView.ToTable
		End If

		Return Nothing
	End Function

	''' <summary>
	''' Call this function if you have a data table call-back defined.
	''' This function will run the call back routine to load the Data Table
	''' and place it into rds.DataTable.
	''' </summary>
	Public Function LoadDataTableOnDemandIfNeeeded() As String
		Dim strError As String = String.Empty

		' Run the callback method, if it's been set.  This will actually run the stored procedure, 
		' for example.
		If DataTable Is Nothing AndAlso Not DataTableCallback Is Nothing Then
			Try
				DataTable = DataTableCallback(Me, DataTableCallbackParameters, strError)
			Catch ex As Exception
				strError = ex.Message
			End Try
			If DataTable Is Nothing Then
				Return "Error loading On Demand Data Source '" & DataSourceName & "': " & strError
			End If
		End If

		Return String.Empty
	End Function

	''' <summary>
	''' This function clears out the currently cached datatable if there is a callback defined to load on demand
	''' </summary>
	Public Sub ClearCachedLoadOnDemandDataTable()
		If DataTableCallback Is Nothing Then
			Return
		End If

		DataTable = Nothing
	End Sub

	''' <summary>
	''' Sets a filte for the data source
	''' </summary>
	''' <param name="strFilter">Filter, using ADO format</param>
	Public Sub FilterDataSource(ByVal strFilter As String)
		If strFilter.Trim = String.Empty Then
			Return
		End If

		' Filter the data
		Select Case DataSourceType
			Case SwReportDataSourceType.DataTable
				Try
					Dim dv As New DataView(DataTable)
					dv.RowFilter = strFilter
					DataTable = dv.ToTable
				Catch ex As Exception
					Throw
				End Try
			Case SwReportDataSourceType.DataView
				Try
					Dim dv As New DataView(DataView.ToTable)
					dv.RowFilter = strFilter
					DataView = dv
				Catch ex As Exception
					Throw
				End Try
		End Select
	End Sub

	''' <summary>
	''' Sets a sort for the data source
	''' </summary>
	''' <param name="strSortBy">Sort, using ADO format</param>
	Public Sub SortDataSource(ByVal strSortBy As String)
		If strSortBy.Trim = String.Empty Then
			Return
		End If

		' Sort the data
		Select Case DataSourceType
			Case SwReportDataSourceType.DataTable
				Try
					Dim dv As New DataView(DataTable)
					dv.Sort = strSortBy
					DataTable = dv.ToTable
				Catch ex As Exception
					' Error
				End Try
			Case SwReportDataSourceType.DataView
				Try
					Dim dv As New DataView(DataView.ToTable)
					dv.Sort = strSortBy
					DataView = dv
				Catch ex As Exception
					' Error
				End Try
		End Select
	End Sub
#End Region

#Region "Private Members"
#End Region

End Class
