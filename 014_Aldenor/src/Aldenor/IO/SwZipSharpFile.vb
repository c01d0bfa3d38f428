Imports ICSharpCode.SharpZipLib.Zip

Namespace Aldenor.IO

    ''' <summary>
    ''' Read access to a zip archive (jar files and the like) through SharpZipLib. Functions return "" or the error.
    ''' </summary>
    Public Class SwZipSharpFile
        Implements IDisposable

        Public Property FileName As String
        Private mZipFile As ZipFile

        Public Sub New(strFileName As String)
            FileName = strFileName
        End Sub

        Public Function OpenZipFile() As String
            Try
                If mZipFile Is Nothing Then mZipFile = New ZipFile(FileName)
                Return String.Empty
            Catch ex As Exception
                Return "Unable to open zip file '" & FileName & "': " & ex.Message
            End Try
        End Function

        Public Sub CloseZipFile()
            If mZipFile IsNot Nothing Then mZipFile.Close()
            mZipFile = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseZipFile()
        End Sub

        ''' <summary>
        ''' The text (UTF-8) of the archived file strEntryName, e.g. "META-INF/MANIFEST.MF".
        ''' </summary>
        Public Function GetArchiveFileAsString(strEntryName As String, ByRef strError As String) As String
            Try
                Dim entry As ZipEntry = mZipFile.GetEntry(strEntryName)
                If entry Is Nothing Then
                    strError = "'" & strEntryName & "' is not in '" & FileName & "'"
                    Return String.Empty
                End If
                Using reader As New System.IO.StreamReader(mZipFile.GetInputStream(entry), System.Text.Encoding.UTF8)
                    Return reader.ReadToEnd
                End Using
            Catch ex As Exception
                strError = ex.Message
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' The file entries whose names match strPattern (Like wildcards, ignoring case).
        ''' </summary>
        Public Function FindEntries(strPattern As String, ByRef strError As String) As SwZipSharpEntryList
            Dim list As New SwZipSharpEntryList
            Try
                For Each entry As ZipEntry In mZipFile
                    If entry.IsFile AndAlso entry.Name.ToLower Like strPattern.ToLower Then list.Add(entry)
                Next
            Catch ex As Exception
                strError = ex.Message
            End Try
            Return list
        End Function

        Public Function ExtractArchiveFile(entry As ZipEntry, strFullPathName As String) As String
            Try
                Using streamIn As System.IO.Stream = mZipFile.GetInputStream(entry), streamOut As New System.IO.FileStream(strFullPathName, System.IO.FileMode.Create)
                    streamIn.CopyTo(streamOut)
                End Using
                Return String.Empty
            Catch ex As Exception
                Return "Unable to extract '" & entry.Name & "' to '" & strFullPathName & "': " & ex.Message
            End Try
        End Function

        ''' <summary>
        ''' The part after the last "/" of an entry name.
        ''' </summary>
        Public Shared Function EntryNameGetFileName(strEntryName As String) As String
            Return strEntryName.Substring(strEntryName.LastIndexOf("/"c) + 1)
        End Function

    End Class

    Public Class SwZipSharpEntryList
        Inherits List(Of ZipEntry)
    End Class

    ''' <summary>
    ''' One section of a jar manifest. Name is the class file ("com/x/BThing.class").
    ''' </summary>
    Public Class SwJarJarFileManifestEntry
        Public Name As String = String.Empty
        Public NiagaraIcon As String = String.Empty
        Public NiagaraNode As Boolean
        Public NiagaraDisplayName As String = String.Empty

        ''' <summary>
        ''' The class name with its package, e.g. "com.x.BThing".
        ''' </summary>
        Public ReadOnly Property ClassFullName As String
            Get
                Dim str As String = Name
                If str.ToLower.EndsWith(".class") Then str = str.Substring(0, str.Length - 6)
                Return str.Replace("/"c, "."c)
            End Get
        End Property

        Public ReadOnly Property ClassShortName As String
            Get
                Return ClassFullName.Substring(ClassFullName.LastIndexOf("."c) + 1)
            End Get
        End Property

        ''' <summary>
        ''' The file name of the icon, e.g. "alarm.png" for "module://icons/x16/alarm.png".
        ''' </summary>
        Public ReadOnly Property IconShortName As String
            Get
                Return NiagaraIcon.Substring(NiagaraIcon.LastIndexOf("/"c) + 1)
            End Get
        End Property
    End Class

    Public Class SwJarJarFileManifestEntryList
        Inherits List(Of SwJarJarFileManifestEntry)
    End Class

End Namespace
