' Passes either a database file name or an existing connection to the base constructors.
Imports Aldenor.Data

Public Class ProjectDbVsdWireTagTable
    Inherits ProjectDbVsdWireTagTableGeneratedBase

    Public Sub New(ByVal strDbFileName As String)
        MyBase.new(strDbFileName)
    End Sub

    Public Sub New(ByVal strDbConn As SwDbConnection)
        MyBase.new(strDbConn)
    End Sub
End Class
