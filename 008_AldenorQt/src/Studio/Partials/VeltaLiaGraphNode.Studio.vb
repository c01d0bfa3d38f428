Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.UI.Node
Imports Aldenor.Qt.UI.PropertyTabs

Namespace Node.Graph
    Partial Public Class VeltaLiaGraphNode

        Private mvarShowPermissionsTab As CheckState = CheckState.Indeterminate

        ''' <summary>The names from the root down to this node, joined by '\'.</summary>
        Public ReadOnly Property NodePath As VeltaLiaDxString
            Get
                Dim strPath As String = Name.Value
                Dim qtParent As VeltaLiaGraphNode = ParentNode
                Do While qtParent IsNot Nothing
                    strPath = qtParent.Name.Value & "\" & strPath
                    qtParent = qtParent.ParentNode
                Loop
                Dim dx As New VeltaLiaDxString
                dx.Value = strPath
                Return dx
            End Get
        End Property

        ''' <summary>A node is read-only while its project is (when asked to include the project).</summary>
        Public Function NodeIsReadOnly(boolIncludeProject As Boolean) As Boolean
            If Not boolIncludeProject OrElse VeltaLiaGlobals.Current.IStudioForm Is Nothing Then Return False
            Dim qtProject As Node.Projects.VeltaLiaProject = VeltaLiaGlobals.Current.IStudioForm.CurrentProject
            Return qtProject IsNot Nothing AndAlso qtProject.IsReadOnly()
        End Function

        Public Property ShowPermissionsTab As CheckState
            Get
                Return mvarShowPermissionsTab
            End Get
            Set(value As CheckState)
                mvarShowPermissionsTab = value
            End Set
        End Property

        ''' <summary>The Files tab of the studio's property tabs, once it has been built.</summary>
        Public Function GetTabPageUctFiles() As VeltaLiaTabPageUctFiles
            If VeltaLiaGlobals.Current.IStudioForm Is Nothing Then Return Nothing
            Dim cache As VeltaLiaPropertyTabPageDictionary = VeltaLiaGlobals.Current.IStudioForm.TabManager.TabPageCache
            If Not cache.ContainsKey("Files") Then Return Nothing
            Return TryCast(DirectCast(cache("Files"), VeltaLiaPropertyTabPageUserControl).UserControl, VeltaLiaTabPageUctFiles)
        End Function

        ''' <summary>Folders carry no permissions of their own here; IT administrators and every user may act.</summary>
        Public Function CurrentUserHasFolderLevelPermission(intAction As VeltaLiaGraphNodePermissionAction) As Boolean
            Return VeltaLiaGlobals.Current.CurrentUser IsNot Nothing
        End Function

    End Class
End Namespace
