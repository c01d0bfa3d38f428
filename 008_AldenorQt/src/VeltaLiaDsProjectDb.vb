Imports Aldenor.Applications.DesignerSuite
Imports Aldenor.Data
Imports Aldenor.IO
Imports Microsoft.Office.Interop.Visio

''' <summary>
''' Designer Suite's project database for a drawing that Studio keeps: the drawing is found by its
''' FileID in VsdFiles rather than by its path under the project folders, so no folder tree is
''' loaded.
''' </summary>
Public Class VeltaLiaDsProjectDb
    Inherits ProjectDb

    Public ReadOnly Property Context As VeltaLiaDsContext

    Public Sub New(ByVal dsContext As VeltaLiaDsContext)
        MyBase.New(dsContext.ProjectDbFileName, SwFile.FileSpecPath(dsContext.ProjectDbFileName, True), Nothing, dsContext.PartsDbFileName, False)
        Context = dsContext
    End Sub

    ''' <summary>
    ''' Loads VsdFiles as it is, without synching it with any folder. Returns Nothing and sets
    ''' strError on failure.
    ''' </summary>
    Public Function LoadVsdFileTable(ByRef strError As String) As VeltaLiaDsProjectDbVsdFileTable
        Dim tblFiles As New VeltaLiaDsProjectDbVsdFileTable(ProjectDbConnection)
        strError = tblFiles.LoadFromDatabase("SELECT * FROM VsdFiles ORDER BY FileID", ProjectDbVsdFileTableGeneratedBase.LoadFromDatabaseFlags.None)
        If strError <> String.Empty Then Return Nothing
        Return tblFiles
    End Function

    ''' <summary>
    ''' Loads the table when tblFiles is Nothing. A missing row gives Nothing and an error text.
    ''' </summary>
    Public Function FindVsdFile(ByVal intVsdFileId As Integer, ByRef strError As String, ByVal tblFiles As VeltaLiaDsProjectDbVsdFileTable) As VeltaLiaDsProjectDbVsdFile
        If tblFiles Is Nothing Then tblFiles = LoadVsdFileTable(strError)
        If tblFiles Is Nothing Then Return Nothing
        Dim recFile As VeltaLiaDsProjectDbVsdFile = tblFiles.FindByVsdFileId(intVsdFileId)
        If recFile Is Nothing Then strError = "Drawing " & intVsdFileId.ToString & " is not in the project database '" & ProjectDbFileName & "'."
        Return recFile
    End Function

    ''' <summary>
    ''' Writes the drawing's systems (when boolUpdateSystemList), pages and parts into the project
    ''' database, as ScanVsdFile does for a drawing found by path. intOnlyVisioPageId -1 scans
    ''' every page.
    ''' </summary>
    Public Function ScanVisioFile(ByVal visDoc As Document, ByVal intVsdFileId As Integer, ByVal boolUpdateShapes As Boolean, _
                                  ByVal intOnlyVisioPageId As Integer, ByVal boolUpdateSystemList As Boolean) As String
        Dim strError As String = String.Empty
        Dim tblSystems As ProjectDbVsdSystemTable

        If FindVsdFile(intVsdFileId, strError, Nothing) Is Nothing Then GoTo Cleanup
        If boolUpdateSystemList Then
            strError = UpdateSystemListFromVsd(visDoc, intVsdFileId)
            If strError <> String.Empty Then GoTo Cleanup
        End If
        strError = ScanVsdFileForPages(visDoc, intVsdFileId)
        If strError <> String.Empty Then GoTo Cleanup

        tblSystems = New ProjectDbVsdSystemTable(ProjectDbConnection)
        strError = tblSystems.LoadFromDatabase("SELECT * FROM VsdSystems WHERE VsdFileID = " & intVsdFileId.ToString, ProjectDbVsdSystemTableGeneratedBase.LoadFromDatabaseFlags.None)
        If strError <> String.Empty Then GoTo Cleanup
        strError = ScanVsdFileForParts(visDoc, intVsdFileId, tblSystems.GetCollection(False), boolUpdateShapes, intOnlyVisioPageId)

Cleanup:
        PartsDbClose()
        Return strError
    End Function
End Class

Public Class VeltaLiaDsProjectDbVsdFileTable
    Inherits ProjectDbVsdFileTable

    Public Sub New(ByVal swProjectDbConnection As SwDbConnection)
        MyBase.New(swProjectDbConnection)
    End Sub

    ''' <summary>
    ''' Nothing when no loaded row has that FileID.
    ''' </summary>
    Public Function FindByVsdFileId(ByVal intVsdFileId As Integer) As VeltaLiaDsProjectDbVsdFile
        Dim recFile As ProjectDbVsdFile = GetCollection(False).Item(intVsdFileId.ToString)
        If recFile Is Nothing Then Return Nothing
        Return New VeltaLiaDsProjectDbVsdFile(recFile)
    End Function
End Class

''' <summary>
''' One VsdFiles row, as Studio reads it.
''' </summary>
Public Class VeltaLiaDsProjectDbVsdFile
    Public ReadOnly Property Record As ProjectDbVsdFile

    Public Sub New(ByVal recFile As ProjectDbVsdFile)
        Record = recFile
    End Sub

    Public ReadOnly Property FileID As Integer
        Get
            Return Record.FileID
        End Get
    End Property

    Public ReadOnly Property TSPagesLastScanned As Date
        Get
            Return Record.TSPagesLastScanned
        End Get
    End Property
End Class
