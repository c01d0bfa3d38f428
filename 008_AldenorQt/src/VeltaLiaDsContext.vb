''' <summary>
''' What a Designer Suite call in Studio works on: the project database file and the drawing's
''' FileID in its VsdFiles table. An empty database name and id 0 stand for no project, as when
''' parts are only browsed.
''' </summary>
Public Class VeltaLiaDsContext
    Public Property ProjectDbFileName As String = String.Empty
    Public Property VsdFileId As Integer
    ''' <summary>
    ''' Taken from the Studio settings when they are loaded.
    ''' </summary>
    Public Property PartsDbFileName As String = String.Empty

    Public Sub New()
        If VeltaLiaGlobals.Current IsNot Nothing Then PartsDbFileName = VeltaLiaGlobals.Current.PartsDatabasePath
    End Sub

    Public Sub New(ByVal strProjectDbFileName As String, ByVal intVsdFileId As Integer)
        Me.New()
        ProjectDbFileName = strProjectDbFileName
        VsdFileId = intVsdFileId
    End Sub
End Class
