' Computes the disk and storage usage of each server project and the totals across all of them.
' For every project folder whose name ends in "}", the list creates one size record, and that
' record adds up three things: the files lying directly in the folder, the database file rows for
' the project's id, and its email rows. Errors travel back as strings. At the first error the list
' stops and returns the records gathered so far, with the error text in its ByRef argument. The
' list's total functions then sum one field across every record.
Imports Aldenor.Data
Imports Aldenor.Data.Extensions
Imports Aldenor.IO

Namespace Node.Projects
    Public Class VeltaLiaServerProjectFileSize
        Public Property ProjectId As Integer
        Public Property ProjectName As String
        Public Property TotalSize As Long = 0
        Public Property ActiveFilesSize As Long = 0
        Public Property VersionFilesSize As Long = 0
        Public Property FileCount As Integer = 0
       
        Public Function CalculateProjectSize(strProjectFolderFP As String) As String
            Dim strError As String = String.Empty
            Dim strProjectFolderName As String = SwDirectory.DirectoryGetFolderName(strProjectFolderFP)

            ' The id is the helper's text between "{" and "}", and Integer.Parse throws if that
            ' text is not numeric. The name is everything before the first "{", trimmed, so
            ' "Bridge Plans {42}" gives the name "Bridge Plans".
            ProjectId = Integer.Parse(Global.Aldenor.Types.SwString.StrFindInsideDelimiters(strProjectFolderName, "{", "}"))
            ProjectName = strProjectFolderName.Substring(0, strProjectFolderName.IndexOf("{")).Trim

            'Get project level files
            Dim strProjectFiles() As String = SwDirectory.DirectoryGetFiles(strProjectFolderFP)
            ' The directory helper may return Nothing, in which case no files are counted. Files
            ' at project level add only to TotalSize and FileCount, never to the active or version
            ' sizes.
            If strProjectFiles IsNot Nothing Then
                For Each strProjectFile In strProjectFiles
                    TotalSize += SwFile.FileSize(strProjectFile)
                    FileCount += 1
                Next
            End If
            'Get Latest Node files
            Dim connServerDb As SwDbConnection = Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection
            Dim strsql As String = "SELECT * FROM VeltaLiaFiles WHERE FileSize IS NOT NULL AND ProjectId = " & ProjectId
            Dim dtFiles As DataTable = connServerDb.ExecuteDataTable(strsql, "Files", strError)
            If strError <> String.Empty Then Return strError
            ' Every stored version of a file is counted at the row's single FileSize. For example,
            ' VersionNumber 3 and FileSize 100 add 3 files and 300 bytes. If the status is not
            ' "Deleted", 100 goes to active and 200 to version sizes; if it is "Deleted", all 300
            ' go to version sizes.
            For Each dr As DataRow In dtFiles.Rows
                Dim NodeVersions As Integer = SwDataRow.GetIntegerValue(dr, "VersionNumber", 0, 0)
                ' The query excludes rows with a null FileSize, so this conversion never meets
                ' DBNull.
                Dim FileSize As Long = dr("FileSize")
                FileCount += NodeVersions
                TotalSize += (NodeVersions * FileSize)
                If SwDataRow.GetStringValue(dr, "Status", "", "") <> "Deleted" Then
                    ActiveFilesSize += FileSize
                    NodeVersions -= 1
                End If
                VersionFilesSize += (NodeVersions * FileSize)
            Next
            'Get Emails
            strsql = "SELECT Count(*) As TotalEmails, SUM(EmailSize) as TotalEmailSize FROM VeltaLiaEmails WHERE ProjectId = " & ProjectId
            ' The aggregate query returns one row. COUNT gives 0 when the project has no emails,
            ' but SUM gives NULL, which is why the size is checked against DBNull before it is
            ' added.
            Dim drEmails As DataRow = connServerDb.ExecuteDataRow(strsql, "Emails", strError)
            If strError <> String.Empty Then Return strError
            FileCount += SwDataRow.GetIntegerValue(drEmails, "TotalEmails", 0, 0)
            If drEmails("TotalEmailSize").Equals(DBNull.Value) = False Then TotalSize += drEmails("TotalEmailSize")

            Return String.Empty
        End Function

        ''' <summary>
        ''' Files directly in a node folder count as active. Each subfolder is treated as a version
        ''' folder, and every file in it counts toward version sizes. The loop stops at the first
        ''' non-empty error.
        ''' </summary>
        Private Function CalculateNodeFolderSize(strNodeFolderFP As String) As String
            Dim strError As String = String.Empty
            Dim strNodeFiles() As String = SwDirectory.DirectoryGetFiles(strNodeFolderFP)
            If strNodeFiles IsNot Nothing Then
                For Each strFile In strNodeFiles
                    TotalSize += SwFile.FileSize(strFile)
                    ActiveFilesSize += SwFile.FileSize(strFile)
                    FileCount += 1
                Next
            End If
            Dim strVersionFolders() As String = SwDirectory.DirectoryGetDirectories(strNodeFolderFP)
            If strVersionFolders IsNot Nothing Then
                For Each strVersionFolder In strVersionFolders
                    strError = CalculateVersionFolderSize(strVersionFolder)
                    If strError <> String.Empty Then Exit For
                Next
            End If
            Return strError
        End Function

        Private Function CalculateVersionFolderSize(strVersionFolderFP As String) As String
            Dim strError As String = String.Empty
            Dim strFiles() As String = SwDirectory.DirectoryGetFiles(strVersionFolderFP)
            If strFiles IsNot Nothing Then
                For Each strFile In strFiles
                    TotalSize += SwFile.FileSize(strFile)
                    VersionFilesSize += SwFile.FileSize(strFile)
                    FileCount += 1
                Next
            End If
            Return strError
        End Function
    End Class

    Public Class VeltaLiaServerProjectFileSizeList
        Inherits List(Of VeltaLiaServerProjectFileSize)

        ''' <summary>
        ''' Only subfolders ending in "}" are treated as projects. A project that fails is not
        ''' added, and the records before it are still returned.
        ''' </summary>
        Public Shared Function GetProjectsFileSize(strNetworkProjectPath As String, ByRef strError As String) As VeltaLiaServerProjectFileSizeList

            Dim lstProjectsFileSize As New VeltaLiaServerProjectFileSizeList
            Dim strProjects() As String = SwDirectory.DirectoryGetDirectories(strNetworkProjectPath)

            If strProjects Is Nothing Then Return lstProjectsFileSize
            For Each strProjectPath In strProjects
                If strProjectPath.EndsWith("}") Then
                    Dim ProjectFileSize As New VeltaLiaServerProjectFileSize
                    strError = ProjectFileSize.CalculateProjectSize(strProjectPath)
                    If strError <> String.Empty Then Exit For
                    lstProjectsFileSize.Add(ProjectFileSize)
                End If
            Next
            Return lstProjectsFileSize
        End Function
        ''' <summary>
        ''' The four totals walk the list the same way, and each sums one field as a Long.
        ''' </summary>
        Public Function CalculateTotalProjectsSize() As Long
            Dim totalProjectSize As Long = 0
            For Each prjSize As VeltaLiaServerProjectFileSize In Me
                totalProjectSize += prjSize.TotalSize
            Next
            Return totalProjectSize
        End Function

        Public Function CalculateTotalActiveFilesSize() As Long
            Dim totalActiveFilesSize As Long = 0
            For Each prjSize As VeltaLiaServerProjectFileSize In Me
                totalActiveFilesSize += prjSize.ActiveFilesSize
            Next
            Return totalActiveFilesSize
        End Function

        Public Function CalculateTotalVersionFilesSize() As Long
            Dim totalVersionFilesSize As Long = 0
            For Each prjSize As VeltaLiaServerProjectFileSize In Me
                totalVersionFilesSize += prjSize.VersionFilesSize
            Next
            Return totalVersionFilesSize
        End Function

        Public Function CalculateTotalFileCount() As Long
            Dim TotalFileCount As Long = 0
            For Each prjSize As VeltaLiaServerProjectFileSize In Me
                TotalFileCount += prjSize.FileCount
            Next
            Return TotalFileCount
        End Function
    End Class

End Namespace
