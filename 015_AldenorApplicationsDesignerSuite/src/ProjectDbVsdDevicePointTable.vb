' Adds no behavior and forwards both constructors, one taking a database file name and one taking
' a connection, to the generated base.
#If DSVersion >= 70 Then
Public Class ProjectDbVsdDevicePointTable
    Inherits ProjectDbVsdDevicePointTableGeneratedBase

    Public Sub New(ByVal strDbFileName As String)
        MyBase.New(strDbFileName)
    End Sub

    Public Sub New(ByVal strDbConn As Aldenor.Data.SwDbConnection)
        MyBase.New(strDbConn)
    End Sub
End Class
#End If
