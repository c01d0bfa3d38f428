' Declares the ASD block database class, which has no members of its own.
Imports MsClasses
Imports Aldenor.Sql
Imports Aldenor.Data
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Dx

Public Class VeltaLiaAsdBlockDatabase

End Class
