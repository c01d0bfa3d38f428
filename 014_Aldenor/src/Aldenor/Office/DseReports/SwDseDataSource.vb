' Wraps one named report data source whose rows come from either a DataTable or a DataView, as
' chosen by DataSourceType. A DataTable source may start empty and be filled on first use by a
' callback. The callback receives this object, so it can read the TempDseReport and TempDseSection
' that the lookup list sets just before loading. Rows are reached through RowCount, GetDataRow and
' the DataSourceRowIndex cursor, and EOF compares the cursor with the count.
Imports Aldenor.Types.SwString
Imports Aldenor.Data

Namespace Aldenor.Office.DseReports

Public Class SwDseDataSource
  Public DataSourceName As String = String.Empty      'name by which it will appear in report field lists etc.
  Public DataSourceType As SwDseDataSourceType        'datatable or dataview
  Public DataTable As DataTable                       'datatable when DataSourceType = DataTable
  Public DataView As DataView                         'dataview when DataSourceType = Dataview
  Public IndexField As String = String.Empty          'used for .IndexName@ handling
  Public IndexField2 As String = String.Empty         'used also for .IndexName@ handling but for a second index field
  Public Flags As SwReportDataSourceFlags = SwReportDataSourceFlags.None
  ''' <summary>
  ''' While DataTable is still Nothing, LoadDataTableOnDemandIfNeeeded calls this with
  ''' DataTableCallbackParameters to produce the table.
  ''' </summary>
  Public DataTableCallback As LoadOnDemandDataTableDelegate
  Public DataTableCallbackParameters() As Object

  Public TempDataTable As DataTable
  Public TempDseReport As SwDseReport
  Public TempDseSection As DseSection
  
  Public Tag As Object = Nothing
  Dim _DataSourceRowIndex As Integer = 0

  Public Delegate Function LoadOnDemandDataTableDelegate(dse As SwDseDataSource, params() As Object, ByRef strError As String) As DataTable

  Public Sub New()

  End Sub


  Public Sub New(dt As DataTable, strDataSourceName As String, Optional intFlags As SwReportDataSourceFlags = SwReportDataSourceFlags.None)
    Me.DataTable = dt
    Me.DataSourceName = strDataSourceName
    Me.DataSourceType = SwDseDataSourceType.DataTable
    Me.Flags = intFlags
  End Sub

  ''' <summary>
  ''' Drops one leading underscore, so "_Header" displays as "Header".
  ''' </summary>
  Public Function DataSourceDisplayName() As String
    If Me.DataSourceName.StartsWith("_") Then
      Return Mid(Me.DataSourceName, 2)
    Else
      Return Me.DataSourceName
    End If
  End Function

  ''' <summary>
  ''' For a DataTable source this goes through GetDataTable, so counting can trigger the on-demand
  ''' load; a failed load counts as 0 rows.
  ''' </summary>
  Public Function RowCount() As Integer
    Select Case Me.DataSourceType
      Case SwDseDataSourceType.DataTable
        Dim dt As DataTable = MyClass.GetDataTable
        If dt Is Nothing Then Return 0
        Return dt.Rows.Count
      Case SwDseDataSourceType.DataView
        Return Me.DataView.Count
    End Select
    Return 0
  End Function

  Public Property DataSourceRowIndex As Integer
    Get
      Return _DataSourceRowIndex
    End Get
    Set(ByVal value As Integer)
      _DataSourceRowIndex = value
    End Set
  End Property

  ''' <summary>
  ''' Reads the stored table or view directly, without loading on demand, and gives Nothing for an
  ''' index at or past the end.
  ''' </summary>
  Public Function GetDataRow(intRowIndex As Integer) As DataRow
    Select Case Me.DataSourceType
      Case SwDseDataSourceType.DataTable
        If intRowIndex >= Me.DataTable.Rows.Count Then Return Nothing
        Return Me.DataTable.Rows(intRowIndex)
      Case SwDseDataSourceType.DataView
        If intRowIndex >= Me.DataView.Count Then Return Nothing
        Return Me.DataView.Item(intRowIndex).Row
    End Select
    Return Nothing
  End Function

  Public Function GetCurrentDataRow() As DataRow
    Return GetDataRow(Me.DataSourceRowIndex)

  End Function

  ''' <summary>
  ''' True once the cursor reaches the row count, e.g. index 3 with 3 rows.
  ''' </summary>
  Public Function EOF() As Boolean
    Return DataSourceRowIndex >= RowCount()
  End Function

  Public Function GetDataTable() As DataTable
    LoadDataTableOnDemandIfNeeeded()
    If Me.DataTable IsNot Nothing Then Return Me.DataTable
    ' ToTable builds a new table from the rows the view shows, on every call.
    If Me.DataView IsNot Nothing Then Return Me.DataView.ToTable
    Return Nothing
  End Function


  ''' <summary>
  ''' Returns an empty string when nothing needed loading or the load worked, and otherwise a
  ''' message built from the callback's error text or the exception message. While the result stays
  ''' Nothing, each later call runs the callback again.
  ''' </summary>
  Public Function LoadDataTableOnDemandIfNeeeded() As String
    Dim strError As String = String.Empty
    If Me.DataTable Is Nothing AndAlso Me.DataTableCallback IsNot Nothing Then
      Try
        Me.DataTable = Me.DataTableCallback(Me, Me.DataTableCallbackParameters, strError)
      Catch ex As Exception
        strError = ex.Message
      End Try
      If Me.DataTable Is Nothing Then
        Return "Error loading On Demand Data Source '" & Me.DataSourceName & "': " & strError
      End If
    End If
    Return String.Empty
  End Function


  ''' <summary>
  ''' Replaces the stored table or view with a sorted copy. If the DataView rejects the sort
  ''' expression, the source is left as it was.
  ''' </summary>
  Public Sub SortDataSource(strSortBy As String)
    If strSortBy.Trim = String.Empty Then Exit Sub
    Select Case Me.DataSourceType
      Case SwDseDataSourceType.DataTable
        Try
          Dim dv As New DataView(Me.DataTable)
          dv.Sort = strSortBy
          Me.DataTable = dv.ToTable
        Catch ex As Exception

        End Try
      Case SwDseDataSourceType.DataView
        Try
          ' The new view sits over a copy of the rows the old view showed, so its filter is baked
          ' in.
          Dim dv As New DataView(Me.DataView.ToTable)
          dv.Sort = strSortBy
          Me.DataView = dv
        Catch ex As Exception

        End Try
    End Select
  End Sub

End Class

End Namespace
