' Stand-in for ComponentOne's C1ZipEntryCollection: the entries of the open zip file; Add writes a file into it.
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Entries can be added here but not removed or extracted, and are looked up only by index, whereas
''' C1Zip's collection also offers Remove, Extract and lookup by name.
''' </summary>
Public Class C1ZipEntryCollection
    Implements IEnumerable

    Private ReadOnly mvarOwner As C1ZipFile
    Private ReadOnly mvarList As New List(Of C1ZipEntry)

    Friend Sub New(ByVal owner As C1ZipFile)
        mvarOwner = owner
    End Sub

    Friend Sub Refresh()
        mvarList.Clear()
        If mvarOwner.FileName Is Nothing Then Return
        Using zip As ZipArchive = mvarOwner.OpenArchive(ZipArchiveMode.Read)
            For Each entry As ZipArchiveEntry In zip.Entries
                mvarList.Add(New C1ZipEntry(mvarOwner, entry))
            Next
        End Using
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return mvarList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As C1ZipEntry
        Get
            Return mvarList(index)
        End Get
    End Property

    ''' <summary>Adds a file under the given entry name (drive and leading separators dropped, '/' between folders), replacing an entry of that name.</summary>
    Public Sub Add(ByVal fileName As String, ByVal entryName As String)
        entryName = entryName.Replace("\", "/")
        If entryName.Length > 1 AndAlso entryName(1) = ":"c Then entryName = entryName.Substring(2)
        entryName = entryName.TrimStart("/"c)
        Using source As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            Using zip As ZipArchive = mvarOwner.OpenArchive(ZipArchiveMode.Update)
                Dim old As ZipArchiveEntry = zip.GetEntry(entryName)
                If old IsNot Nothing Then old.Delete()
                Dim entry As ZipArchiveEntry = zip.CreateEntry(entryName)
                entry.LastWriteTime = File.GetLastWriteTime(fileName)
                Using target As Stream = entry.Open()
                    mvarOwner.CopyWithProgress(source, target, entryName, source.Length)
                End Using
            End Using
        End Using
        Refresh()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mvarList.GetEnumerator()
    End Function
End Class
