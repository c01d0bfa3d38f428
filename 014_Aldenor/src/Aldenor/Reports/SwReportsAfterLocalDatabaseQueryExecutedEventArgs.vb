' Carries a data source name and its table to AfterLocalDatabaseQueryExecuted handlers.
Namespace Aldenor.Reports

	Public Class SwReportsAfterLocalDatabaseQueryExecutedEventArgs
		Inherits EventArgs

		Public DataSourceName As String = String.Empty
		Public DataTable As DataTable

	End Class

End Namespace
