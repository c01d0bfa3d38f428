' Stand-in for ComponentOne's C1ZipEntry: one entry of a zip file opened by C1ZipFile.
Imports System.IO
Imports System.IO.Compression

Public Class C1ZipEntry
    Private ReadOnly mvarOwner As C1ZipFile

    Friend Sub New(ByVal owner As C1ZipFile, ByVal entry As ZipArchiveEntry)
        mvarOwner = owner
        FileName = entry.FullName
        SizeUncompressed = entry.Length
        [Date] = entry.LastWriteTime.DateTime
    End Sub

    Public ReadOnly Property FileName As String
    Public ReadOnly Property SizeUncompressed As Long
    Public ReadOnly Property [Date] As DateTime

    ''' <summary>Returns the expanded contents; the caller closes the stream.</summary>
    Public Function OpenReader() As Stream
        Dim result As New MemoryStream()
        Using zip As ZipArchive = mvarOwner.OpenArchive(ZipArchiveMode.Read)
            Using source As Stream = zip.GetEntry(FileName).Open()
                mvarOwner.CopyWithProgress(source, result, FileName, SizeUncompressed)
            End Using
        End Using
        result.Position = 0
        Return result
    End Function
End Class
