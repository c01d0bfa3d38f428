Imports System.Configuration

Namespace Aldenor.Data

  ''' <summary>
  ''' Named database connections: the entries of the application's connectionStrings section, whose
  ''' providerName picks the provider (SqlClient when none is given).
  ''' </summary>
  Public Class SwDbCatalog

    ''' <summary>
    ''' The connection named strName, or Nothing when the catalog has no such entry.
    ''' </summary>
    Public Shared Function GetConnection(strName As String) As SwDbConnection
      Dim css As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(strName)
      If css Is Nothing Then Return Nothing
      Dim netProvider As SwDbNetProvider = SwDbNetProvider.Sql
      Select Case css.ProviderName
        Case "System.Data.Odbc" : netProvider = SwDbNetProvider.Odbc
        Case "System.Data.OleDb" : netProvider = SwDbNetProvider.OleDb
      End Select
      Return New SwDbConnection(netProvider, css.ConnectionString)
    End Function

  End Class

End Namespace
