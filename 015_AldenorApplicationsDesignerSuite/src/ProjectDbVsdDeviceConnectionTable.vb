' Named table class whose constructors pass a database file name or a connection object to the
' generated base.
Imports Aldenor.Data
Imports Aldenor.Utility

Public Class ProjectDbVsdDeviceConnectionTable
	Inherits ProjectDbVsdDeviceConnectionTableGeneratedBase

	Public Sub New(strDbFileName As String)

		MyBase.New(strDbFileName)

	End Sub

	Public Sub New(strDbConn As SwDbConnection)
		MyBase.New(strDbConn)
	End Sub

End Class
