' Adds FileAbsolutePath, which maps FileName to a physical path through a snapshot root node.
#If DSVersion >= 70 Then
Public Class ProjectDbVsdFile
    Inherits ProjectDbVsdFileGeneratedBase

    Public Overloads Function FileAbsolutePath(ByVal stnRoot As DsSnapshotTreeNode) As String
        Return stnRoot.MapRelativeFilePathToPhysicalFilePath(FileName)
    End Function

End Class
#End If
