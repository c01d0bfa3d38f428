' Stand-in for ComponentOne's C1ZipFile: real zip files through System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Unlike C1Zip's C1ZipFile, no compression level or password can be set.
''' </summary>
Public Class C1ZipFile
    Private mvarFileName As String
    Private ReadOnly mvarEntries As New C1ZipEntryCollection(Me)

    Public Event Progress(ByVal sender As Object, ByVal e As ZipProgressEventArgs)

    Friend ReadOnly Property FileName As String
        Get
            Return mvarFileName
        End Get
    End Property

    Public ReadOnly Property Entries As C1ZipEntryCollection
        Get
            Return mvarEntries
        End Get
    End Property

    Public Sub Create(ByVal fileName As String)
        Using zip As New ZipArchive(New FileStream(fileName, FileMode.Create), ZipArchiveMode.Create)
        End Using
        mvarFileName = fileName
        mvarEntries.Refresh()
    End Sub

    Public Sub Open(ByVal fileName As String)
        If Not File.Exists(fileName) Then Throw New FileNotFoundException("Zip file not found.", fileName)
        mvarFileName = fileName
        mvarEntries.Refresh()
    End Sub

    Public Sub Close()
        mvarFileName = Nothing
        mvarEntries.Refresh()
    End Sub

    Friend Function OpenArchive(ByVal mode As ZipArchiveMode) As ZipArchive
        If mvarFileName Is Nothing Then Throw New InvalidOperationException("No zip file is open.")
        Return New ZipArchive(New FileStream(mvarFileName, FileMode.Open, If(mode = ZipArchiveMode.Read, FileAccess.Read, FileAccess.ReadWrite)), mode)
    End Function

    ''' <summary>Copies a stream, raising Progress after each block.</summary>
    Friend Sub CopyWithProgress(ByVal source As Stream, ByVal target As Stream, ByVal name As String, ByVal length As Long)
        Dim buffer(65535) As Byte
        Dim position As Long = 0
        Dim count As Integer = source.Read(buffer, 0, buffer.Length)
        While count > 0
            target.Write(buffer, 0, count)
            position += count
            ' Handlers cannot stop the copy here, whereas C1Zip's progress arguments carry a
            ' Cancel flag.
            RaiseEvent Progress(Me, New ZipProgressEventArgs(name, position, length))
            count = source.Read(buffer, 0, buffer.Length)
        End While
    End Sub
End Class
