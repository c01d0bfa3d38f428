' Holds server file nodes and finds the first one whose FileId equals a given id, returning
' Nothing when none matches.
Option Explicit On
Option Strict On

Namespace Node.ServerFiles
Public Class VeltaLiaServerFileList
    Inherits List(Of VeltaLiaServerFileNode)

    Public Function FindByFileId(ByVal intFileId As Integer) As VeltaLiaServerFileNode
        For Each sfn As VeltaLiaServerFileNode In Me
            If sfn.FileId.Value = intFileId Then Return sfn
        Next

        Return Nothing
    End Function
End Class
End Namespace
