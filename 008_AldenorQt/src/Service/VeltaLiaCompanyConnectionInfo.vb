Imports System.Xml.Serialization
Imports Aldenor.Data
Imports Aldenor.Qt.Server

''' <summary>One company served by the studio's Windows service: its account number and its SQL Server database.</summary>
Public Class VeltaLiaCompanyConnectionInfo
    Public Property CustomerAccountNumber As Integer
    Public Property CompanyName As String = String.Empty
    Public Property ConnectionString As String = String.Empty

    Private mvarSqlServerConnection As SwDbConnection

    <XmlIgnore>
    Public ReadOnly Property SqlServerConnection As SwDbConnection
        Get
            If mvarSqlServerConnection Is Nothing Then mvarSqlServerConnection = VeltaLiaDatabase.GetConnection(ConnectionString)
            Return mvarSqlServerConnection
        End Get
    End Property

    ''' <summary>Records in the company's Constants table when the service last served it.</summary>
    Public Sub UpdateQtConstantsForServicePing()
        SqlServerConnection.ExecuteNonQuery("UPDATE Constants SET LastServicePing = GetDate()")
    End Sub
End Class
