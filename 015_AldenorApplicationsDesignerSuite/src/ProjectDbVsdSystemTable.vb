' Offers both base constructors: one takes an existing connection, the other a database file name.
Imports Aldenor.Data

Public Class ProjectDbVsdSystemTable
    Inherits ProjectDbVsdSystemTableGeneratedBase

    Public Sub New(ByVal swDbConn As SwDbConnection)
        MyBase.new(swDbConn)
    End Sub

    Public Sub New(ByVal strDbFileName As String)
        MyBase.new(strDbFileName)
    End Sub
End Class
