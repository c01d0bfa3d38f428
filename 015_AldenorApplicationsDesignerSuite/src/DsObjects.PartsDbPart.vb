' Concrete PartsDbPart, collection and table types take all their behavior from the generated
' bases, and the table adds two constructors: one from a database file name, one from a
' connection.
Imports Aldenor.Data

Public Class PartsDbPart
    Inherits PartsDbPartGeneratedBase
End Class

Public Class PartsDbPartCollection
    Inherits PartsDbPartCollectionGeneratedBase
End Class

Public Class PartsDbPartTable
    Inherits PartsDbPartTableGeneratedBase

    Public Sub New(ByVal strDbFileName As String)
        MyBase.New(strDbFileName)
    End Sub

    Public Sub New(ByVal strDbConn As SwDbConnection)
        MyBase.New(strDbConn)
    End Sub

End Class
