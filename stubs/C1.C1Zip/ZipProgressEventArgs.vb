' Stand-in for ComponentOne's ZipProgressEventArgs: which entry is being compressed or expanded, and how far.
Public Class ZipProgressEventArgs
    Inherits EventArgs

    Public Sub New(ByVal fileName As String, ByVal position As Long, ByVal fileLength As Long)
        Me.FileName = fileName
        Me.Position = position
        Me.FileLength = fileLength
    End Sub

    Public ReadOnly Property FileName As String
    Public ReadOnly Property Position As Long
    Public ReadOnly Property FileLength As Long
End Class
