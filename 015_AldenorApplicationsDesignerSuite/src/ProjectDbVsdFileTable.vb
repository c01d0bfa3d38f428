' Adds to the file table a project database reference, the database file name, and constructors
' taking project globals, a connection or a path. It also adds a lookup by physical path.
' FindByFileNameFullPath turns the path into a name relative to a snapshot tree node and hands it
' to FindByFileName, so LookupTable must already be loaded.
#If DSVersion >= 70 Then
Public Class ProjectDbVsdFileTable
    Inherits ProjectDbVsdFileTableGeneratedBase

    Private mvarProjectDb As ProjectDb
    Private mvarProjectDbFileName As String
    Private mvarProjectRootPath As String

    Public Property ProjectDb() As ProjectDb
        Get
            Return mvarProjectDb
        End Get
        Set(ByVal value As ProjectDb)
            mvarProjectDb = value
        End Set
    End Property

    Public Property ProjectDbFileName() As String
        Get
            Return mvarProjectDbFileName
        End Get
        Set(ByVal Value As String)
            mvarProjectDbFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the project database path from the globals' project.
    ''' </summary>
    Public Sub New(ByVal dsGlobals As DsGlobals)
        MyClass.New(dsGlobals.Project.ProjectDbFullPath())
    End Sub

    Public Sub New(ByVal swProjectDbConnection As Aldenor.Data.SwDbConnection)
        MyBase.New(swProjectDbConnection)
        ' Records the connection's file name so ProjectDbFileName matches the other constructors.
        ProjectDbFileName = swProjectDbConnection.FileName
    End Sub

    Public Sub New(ByVal strProjectDbFileName As String)
        MyBase.New(strProjectDbFileName)
        ProjectDbFileName = strProjectDbFileName
    End Sub

    Public Overloads Function FindByFileNameFullPath(ByVal stnRoot As DsSnapshotTreeNode, _
            ByVal strFileNameFullPath As String, Optional ByRef strError As String = "") As ProjectDbVsdFile
        Dim strRelativeFileName As String

        strRelativeFileName = stnRoot.MapPhysicalFilePathToRelativeFilePath(strFileNameFullPath)
        If strRelativeFileName = String.Empty Then
            ' Never the root node
            Return Nothing
        End If

        ' strError is passed on ByRef, so a lookup error reaches the caller.
        Return FindByFileName(strRelativeFileName, strError)
    End Function

End Class
#End If
