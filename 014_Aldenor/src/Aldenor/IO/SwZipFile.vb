' Wraps the C1ZipFile archive class so that each operation returns an error message string, with
' an empty string meaning success, instead of throwing. An archive must be created or opened
' before entries are added or read, and closed afterwards; ZipSingleFile, ZipDirectory and
' ZipExtractToFolder do the whole open, work, close sequence themselves. ZipDirectory hands off to
' the recursive ZipAddDirectory, which adds files one by one and records per-file failures as
' warnings. The Abort flag is reset at the start of the single-file and directory jobs and checked
' during and after them. ZipExtractToFolder checks each entry's target path with PathIsInFolder
' before writing anything.
Imports C1.C1Zip
Imports System.IO
Imports Aldenor.Types

Namespace Aldenor.IO
Public Class SwZipFile
    Inherits C1ZipFile

    ''' <summary>
    ''' Nothing in this class sets this to True; it is set through the Abort property and only
    ''' checked between steps, so a running Entries.Add is never interrupted.
    ''' </summary>
    Private mvarAbort As Boolean

    Public Property Abort() As Boolean
        Get
            Abort = mvarAbort
        End Get
        Set(ByVal Value As Boolean)
            mvarAbort = Value
        End Set
    End Property

    ''' <summary>
    ''' The percentage is Position / FileLength * 100, rounded by CInt; for example 512 of 2048
    ''' gives "name (25%)". Zero length is reported as 100% because 0 / 0 gives NaN, which CInt
    ''' cannot convert.
    ''' </summary>
    Public Function ProgressMessage(ByVal e As ZipProgressEventArgs) As String
        If e.FileLength = 0 Then
            Return e.FileName & " (100%)"
        End If
        Return e.FileName & " (" & CInt(e.Position / e.FileLength * 100) & "%)"
    End Function

    ''' <summary>
    ''' Hides the base Open behind a string result: empty on success, otherwise a message naming the
    ''' archive.
    ''' </summary>
    Public Function Open(ByVal strZipFileName As String) As String
        Try
            MyBase.Open(strZipFileName)
            Open = String.Empty
        Catch ex As Exception
            Open = "Unable to Open '" & strZipFileName & "': " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Swallows any close failure and returns its message, so it can also be called from catch
    ''' blocks.
    ''' </summary>
    Public Function Close() As String
        Try
            MyBase.Close()
            Close = String.Empty
        Catch ex As Exception
            Close = ex.Message
        End Try
    End Function

    Public Function ZipCreate(ByVal strZipFileName As String) As String
        Try
            MyBase.Create(strZipFileName)
        Catch ex As Exception
            ZipCreate = ex.Message
            Exit Function
        End Try
        ZipCreate = String.Empty
    End Function

    ''' <summary>
    ''' Uses SwFile.FileSpecFileName of the source path as the entry name, so the entry has no
    ''' folder part.
    ''' </summary>
    Public Function ZipSingleFile(ByVal strZipFileAbsolutePath As String, ByVal strFileAbsolutePath As String) As String
        Return ZipSingleFile(strZipFileAbsolutePath, strFileAbsolutePath, SwFile.FileSpecFileName(strFileAbsolutePath))
    End Function

    Public Function ZipSingleFile(ByVal strZipFileAbsolutePath As String, ByVal strFileAbsolutePath As String, ByVal strEntryName As String) As String
        Dim ret As String = String.Empty
        Try
            ' Cleared first so that an abort left over from an earlier job does not fail this one.
            ' It is read only after Close.
            Abort = False
            MyBase.Create(strZipFileAbsolutePath)
            MyBase.Entries.Add(strFileAbsolutePath, strEntryName)
            Me.Close()
            If Abort = True Then
                ret = "Operation Aborted"
            End If
        Catch ex As Exception
            ret = "Unable to create zip file: " & strZipFileAbsolutePath & ": " & ex.Message
            ' Closes the archive even when Create or Add failed; Close reports its own failure
            ' only through its return value, which is ignored here.
            Me.Close()
        End Try
        Return ret
    End Function

    Public Function ZipDirectory(ByVal strZipFileAbsolutePath As String, ByVal strRootAbsolutePath As String, _
        ByVal strFileNamePattern As String, ByVal boolRecurse As Boolean, _
        ByVal alWarnings As ArrayList) As String

        Dim strTemp As String = String.Empty

        ' When the archive cannot be created, this returns before Close, so nothing is closed on
        ' that path.
        Abort = False
        Try
            MyBase.Create(strZipFileAbsolutePath)
        Catch ex As Exception
            strTemp = "Unable to create zip file: " & strZipFileAbsolutePath & ": " & ex.Message
            Return strTemp
        End Try

        strTemp = ZipAddDirectory(strRootAbsolutePath, strFileNamePattern, boolRecurse, alWarnings)

        ' An abort replaces any error text returned by ZipAddDirectory.
        If Abort = True Then
            strTemp = "Operation Aborted"
        End If

        Me.Close()

        Return strTemp


    End Function

    ''' <summary>
    ''' The entry name is either the full source path or just its file name, depending on
    ''' boolIncludeFullPath.
    ''' </summary>
    Public Function ZipAddFile(ByVal strFileNameFullPath As String, Optional ByVal boolIncludeFullPath As Boolean = True) As String
        Try
            MyBase.Entries.Add(strFileNameFullPath, SwString.IIf(boolIncludeFullPath, strFileNameFullPath, SwFile.FileSpecFileName(strFileNameFullPath)))
        Catch ex As Exception
            ZipAddFile = ex.Message
            Exit Function
        End Try
        ZipAddFile = String.Empty
    End Function

    ''' <summary>
    ''' When a String is passed as the second argument, overload resolution picks this version over
    ''' the Optional Boolean one.
    ''' </summary>
    Public Function ZipAddFile(ByVal strSourceFileFullPath As String, ByVal strEntryFileRelativePath As String) As String
        Try
            MyBase.Entries.Add(strSourceFileFullPath, strEntryFileRelativePath)
        Catch ex As Exception
            ZipAddFile = ex.Message
            Exit Function
        End Try
        ZipAddFile = String.Empty
    End Function

    ''' <summary>
    ''' Adds the files in one folder that match the pattern, then recurses into subfolders when
    ''' boolRecurse is set. A file that fails to add becomes a warning and the loop goes on; a
    ''' failure to list the files, or an abort, ends the call with a message.
    ''' </summary>
    Public Function ZipAddDirectory(ByVal strDirAbsolutePath As String, ByVal strFileNamePattern As String, _
        ByVal boolRecurse As Boolean, ByVal alWarnings As ArrayList) As String
        Dim astrFilePaths As String()
        Dim ex As Exception
        Dim strErr As String

        ' A local list takes the place of a missing one, so the Add calls below still succeed and
        ' the warnings are simply not seen by the caller.
        If alWarnings Is Nothing Then
            alWarnings = New ArrayList
        End If

        Try
            astrFilePaths = Directory.GetFiles(strDirAbsolutePath, strFileNamePattern)
        Catch ex
            Return "Unable to get list of files: " & ex.Message
        End Try

        For Each strFilePath As String In astrFilePaths
            Try
                ' The full source path is also used as the entry name, so entries keep their
                ' absolute paths.
                MyBase.Entries.Add(strFilePath, strFilePath)
                If Abort Then
                    Return "Operation Aborted."
                End If
            Catch exFile As Exception
                If Not alWarnings Is Nothing Then
                    alWarnings.Add("Unable to add file '" & strFilePath & "' to zip file: " & exFile.Message)
                End If
            End Try
        Next

        If boolRecurse = True Then
            For Each strDirPath As String In Directory.GetDirectories(strDirAbsolutePath)
                ' The same warnings list is passed down, so warnings from every level collect in
                ' one place. The first non-empty error from a subfolder stops the walk.
                strErr = ZipAddDirectory(strDirPath, strFileNamePattern, boolRecurse, alWarnings)
                If strErr <> "" Then
                    Return strErr
                End If
                If Abort Then
                    Return "Operation Aborted."
                End If
            Next
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Matches entry names case-insensitively by lowering both sides, and returns the first match
    ''' or Nothing.
    ''' </summary>
    Private Function FindEntry(ByVal strEntryPath As String) As C1ZipEntry
        strEntryPath = strEntryPath.ToLower
        For Each objEntry As C1ZipEntry In MyBase.Entries
            If objEntry.FileName.ToLower = strEntryPath Then
                Return objEntry
            End If
        Next

        Return Nothing
    End Function

    Public Function ZipExtractFile(ByVal strEntryPath As String, ByVal strSaveAsFileName As String) As String
        Dim objEntry As C1ZipEntry

        objEntry = FindEntry(strEntryPath)
        If objEntry Is Nothing Then
            Return "Unable to find '" & strEntryPath & "'"
        End If

        Return ZipExtractFile(objEntry, strSaveAsFileName)

    End Function

    Public Function ZipExtractFile(ByVal intEntryNumber As Integer, ByVal strSaveAsFileName As String) As String
        Dim objEntry As C1ZipEntry

        ' Entry numbers start at zero; with 3 entries, 3 is rejected and 2 is accepted.
        If Not MyBase.Entries.Count > intEntryNumber Then
            Return "Unable to find entry number " & intEntryNumber.ToString
        End If

        objEntry = MyBase.Entries(intEntryNumber)
        If objEntry Is Nothing Then
            Return "Unable to find entry number " & intEntryNumber.ToString
        End If

        Return ZipExtractFile(objEntry, strSaveAsFileName)

    End Function

    ''' <summary>
    ''' FileMode.Create overwrites any existing file. Both streams are closed before the timestamp
    ''' is set, so the final flush on close cannot replace the entry date.
    ''' </summary>
    Public Function ZipExtractFile(ByVal entry As C1ZipEntry, ByVal strSaveAsFileName As String) As String
        Dim stream As Stream = Nothing
        Dim streamOut As FileStream = Nothing
        Try
            stream = entry.OpenReader()
            streamOut = New FileStream(strSaveAsFileName, FileMode.Create)
            stream.CopyTo(streamOut)
            stream.Close()
            streamOut.Close()
            SwFile.FileSetLastWriteTime(strSaveAsFileName, entry.Date)
            ZipExtractFile = String.Empty
        Catch ex As Exception
            ' Either stream may still be Nothing if the failure came before it was assigned.
            If Not stream Is Nothing Then
                stream.Close()
            End If
            If Not streamOut Is Nothing Then
                streamOut.Close()
            End If
            ZipExtractFile = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Stops at the first failure and returns its message, after closing the archive. If the
    ''' archive cannot be opened, the method returns without calling Close.
    ''' </summary>
    Public Function ZipExtractToFolder(ByVal strZipFileName As String, ByVal strDestFolderParent As String) As String
        Dim strErr As String = String.Empty
        Dim strFile As String

        Try
            MyBase.Open(strZipFileName)
        Catch ex As Exception
            Return ex.Message
        End Try

        ' The trailing slash lets entry names be appended directly; for example "C:\out" and
        ' "docs/a.txt" give "C:\out\docs\a.txt".
        strDestFolderParent = SwFile.FileSpecWithTrailingSlash(strDestFolderParent)
        For Each objEntry As C1ZipEntry In MyBase.Entries
            strFile = strDestFolderParent & objEntry.FileName.Replace("/", "\")
            ' Rejects entry names that resolve outside the destination. For example "../x.txt"
            ' becomes "C:\out\..\x.txt", which resolves to "C:\x.txt", so extraction stops before
            ' anything is written for that entry.
            If Not PathIsInFolder(strFile, strDestFolderParent) Then
                strErr = "Unable to extract " & strFile & ": entry path is outside the destination folder"
                Exit For
            End If
            ' An entry whose name ends in "/" is a folder; any other, empty ones included, is a file.
            If Not objEntry.FileName.EndsWith("/") Then
                ' Creates the containing folder on demand, because a file entry can come before,
                ' or without, an entry for its folder.
                Dim strFolder As String = SwFile.FileSpecPath(strFile, True)
                If Not Directory.Exists(strFolder) Then
                    strErr = SwDirectory.DirectoryCreate(strFolder)
                    If strErr <> String.Empty Then
                        strErr = "Unable to create folder " & strFolder & ": " & strErr
                        Exit For
                    End If
                End If
                strErr = ZipExtractFile(objEntry, strFile)
                If strErr <> String.Empty Then
                    strErr = "Unable to extract " & strFile & ": " & strErr
                    Exit For
                End If
            Else
                ' After the slash replacement, a folder entry's path ends in "\" and is created as
                ' a directory.
                strErr = SwDirectory.DirectoryCreate(strFile)
                If strErr <> String.Empty Then
                    strErr = "Unable to create folder " & strFile & ": " & strErr
                    Exit For
                End If
            End If
        Next
        MyBase.Close()
        Return strErr
    End Function

    Private Shared Function PathIsInFolder(ByVal strPath As String, ByVal strFolder As String) As Boolean
        Try
            ' Both paths are resolved fully, with an empty folder taken as the current directory,
            ' so ".." segments are settled before comparing.
            Dim strBase As String = System.IO.Path.GetFullPath(If(strFolder = String.Empty, ".", strFolder))
            ' Without the added separator, "C:\out" would also be a prefix of "C:\outside\a.txt".
            If Not strBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString) Then
                strBase &= System.IO.Path.DirectorySeparatorChar
            End If
            Dim strFull As String = System.IO.Path.GetFullPath(strPath)
            Return strFull.StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' Paths that GetFullPath cannot resolve count as outside the folder, which stops
            ' extraction.
            Return False
        End Try
    End Function



End Class
End Namespace
