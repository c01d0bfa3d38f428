' Wraps an ODBC, OLE DB or SQL Server data adapter chosen from the provider of a SwDbConnection,
' so callers can fill a DataSet without knowing which provider is in use. The constructor records
' the provider and builds the matching adapter. Fill and Dispose switch on that same recorded
' provider to cast DataAdapter back to its concrete type. Failures are reported through the ByRef
' strError string instead of being thrown.
Imports System.Data

Namespace Aldenor.Data
Public Class SwDbDataAdapter
	Private mvarDataAdapter As IDataAdapter
	Private mvarBaseNetProvider As SwDbBaseNetProvider

	Public Property DataAdapter() As System.Data.IDataAdapter
		Get
			Return mvarDataAdapter
		End Get
		Set(ByVal Value As System.Data.IDataAdapter)
			mvarDataAdapter = Value
		End Set
	End Property

	Public Property BaseNetProvider() As SwDbBaseNetProvider
		Get
			Return mvarBaseNetProvider
		End Get
		Set(ByVal Value As SwDbBaseNetProvider)
			mvarBaseNetProvider = Value
		End Set
	End Property

	Public Sub New(ByVal strCmd As String, ByVal conn As SwDbConnection, Optional ByRef strError As String = "")
		' Set before the Try so that Fill and Dispose pick their cast from it even when adapter
		' creation fails; in that case DataAdapter stays Nothing and strError says why.
		BaseNetProvider = conn.BaseNetProvider
		Try 'to new
			Select Case BaseNetProvider
				Case SwDbBaseNetProvider.None
					strError = "No .NET Provider specified in SwDbConnection object"

				Case SwDbBaseNetProvider.Odbc
					DataAdapter = New System.Data.Odbc.OdbcDataAdapter(strCmd, conn.OdbcConn)

				Case SwDbBaseNetProvider.OleDb
					DataAdapter = New System.Data.OleDb.OleDbDataAdapter(strCmd, conn.OleDbConn)

				Case SwDbBaseNetProvider.Sql
					Dim sqlAdapter = New System.Data.SqlClient.SqlDataAdapter(strCmd, conn.SqlConn)
					DataAdapter = sqlAdapter
					' A ConnectionTimeout of -1 keeps the adapter's default command timeout; any
					' other value is copied onto the select command.
					If Not conn.ConnectionTimeout = -1 Then
						sqlAdapter.SelectCommand.CommandTimeout = conn.ConnectionTimeout
					End If

				Case SwDbBaseNetProvider.MySqlByteFx
					strError = "The ByteFx MySql Provider is not yet supported"

				Case Else
					strError = "Unrecognized Provider: " & conn.BaseNetProvider.ToString
			End Select
		Catch ex As Exception
			strError = ex.Message
		End Try
	End Sub

	Public Sub Dispose()
		' Any exception is swallowed, including a Nothing adapter or a cast that fails because
		' BaseNetProvider was set to a different provider after construction.
		Try 'to dispose of data adapter
			Select Case BaseNetProvider
				Case SwDbBaseNetProvider.None
				Case SwDbBaseNetProvider.Odbc
					CType(DataAdapter, System.Data.Odbc.OdbcDataAdapter).Dispose()
				Case SwDbBaseNetProvider.OleDb
					CType(DataAdapter, System.Data.OleDb.OleDbDataAdapter).Dispose()
				Case SwDbBaseNetProvider.Sql
					CType(DataAdapter, System.Data.SqlClient.SqlDataAdapter).Dispose()
				Case SwDbBaseNetProvider.MySqlByteFx
			End Select
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Returns the row count from the provider's Fill. Returns 0 when the provider is unsupported
	''' or the fill throws, so only strError tells an empty result from a failure, and it is not
	''' cleared on success.
	''' </summary>
	Public Function Fill(ByVal dsDataSet As DataSet, ByVal strTableName As String, Optional ByRef strError As String = "") As Integer
		Try 'to fill the dataset
			Select Case BaseNetProvider
				Case SwDbBaseNetProvider.None
					strError = "No .NET Provider specified in SwDbConnection object"
				Case SwDbBaseNetProvider.Odbc
					Return CType(DataAdapter, System.Data.Odbc.OdbcDataAdapter).Fill(dsDataSet, strTableName)
				Case SwDbBaseNetProvider.OleDb
					Return CType(DataAdapter, System.Data.OleDb.OleDbDataAdapter).Fill(dsDataSet, strTableName)
				Case SwDbBaseNetProvider.Sql
					Return CType(DataAdapter, System.Data.SqlClient.SqlDataAdapter).Fill(dsDataSet, strTableName)
				Case SwDbBaseNetProvider.MySqlByteFx
					strError = "The ByteFx MySql Provider is not yet supported"
				Case Else
					strError = "Unrecognized Provider: " & BaseNetProvider.ToString
			End Select
		Catch ex As Exception
			strError = ex.Message
		End Try

		Return 0
	End Function

End Class
End Namespace
