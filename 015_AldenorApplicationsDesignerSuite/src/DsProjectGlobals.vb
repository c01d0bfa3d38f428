' Holds the open project's state and descriptive fields, and derives the project's folder and
' database file from the path of its Ds2 file.
Imports System
Imports Aldenor.IO

Public Class DsProjectGlobals

    Public IsProjectOpen As Boolean
    Public Ds2FileFullPath As String
    Public IsProjectChanged As Boolean

    ''Default is false.
    Public UseTemporaryProjectDatabase As Boolean

    Public DsLauncher As DsLauncher
    Public RootTreeNode As ProjectTreeNode

    Public ProjectName As String
    Public ProjectNumber As String
    Public ProjectOwner As String
    Public ProjectAddress1 As String
    Public ProjectAddress2 As String
    Public ProjectEngineer As String
    Public ProjectContractor As String
    Public ProjectArchitect As String

    Public ProjectCreatedBy As String
    Public ProjectCreatedOn As Date

    ''' <summary>
    ''' Derived on each call from Ds2FileFullPath, so it follows any change to that field.
    ''' </summary>
    Public Function ProjectRootPath() As String
        Return SwFile.FileSpecPath(Ds2FileFullPath, False)
    End Function


    ''' <summary>
    ''' Appends a backslash and one of two fixed file names to ProjectRootPath, choosing the
    ''' temporary database when UseTemporaryProjectDatabase is True.
    ''' </summary>
    Public Function ProjectDbFullPath() As String

        Dim strTempFilePath As String = ProjectRootPath()

        If UseTemporaryProjectDatabase Then
            Return strTempFilePath & "\Pdb Temp.mdb"
        Else
            Return strTempFilePath & "\Project Database.mdb"
        End If

    End Function


End Class
