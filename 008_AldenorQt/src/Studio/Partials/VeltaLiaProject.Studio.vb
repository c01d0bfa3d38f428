Imports Aldenor.IO
Imports Aldenor.Qt.Projects

Namespace Node.Projects
    Partial Public Class VeltaLiaProject

        Public Enum VeltaLiaProjectCreateNewLocalProjectAction
            Properties = 1
            DuplicateAsNew = 2
        End Enum

        ''' <summary>What the New Project dialog chose, and how the new project is made from it.</summary>
        Public Class VeltaLiaProjectCreateNewProjectProperties
            Public Property Form As VeltaLiaFormNewProject
            Public Property Action As VeltaLiaProjectCreateNewLocalProjectAction

            Public Sub New(frmNewProject As VeltaLiaFormNewProject, intAction As VeltaLiaProjectCreateNewLocalProjectAction)
                Form = frmNewProject
                Action = intAction
            End Sub
        End Class

        Private mvarPermissionsManager As VeltaLiaProjectPermissionsManager

        ''' <summary>Set while a long operation (save, close, check in) runs on the project.</summary>
        Public Property ProjectIsBusy As Boolean
        Public Property DontAllowSspSaveOrCheckIn As Boolean
        Public Property IsNewProjectTemplate As Boolean

        Public ReadOnly Property PermissionsManager As VeltaLiaProjectPermissionsManager
            Get
                If mvarPermissionsManager Is Nothing Then mvarPermissionsManager = New VeltaLiaProjectPermissionsManager(Me)
                Return mvarPermissionsManager
            End Get
        End Property

        Public ReadOnly Property ServerLastCheckInDate(boolNetworkAvailable As Boolean) As DateTime
            Get
                Return ServerLastCheckInDate
            End Get
        End Property

        Public Function CurrentUserHasProjectPermission(intAction As VeltaLiaProjectPermissionAction) As Boolean
            Return VeltaLiaProjectPermissions.HasProjectPermission(VeltaLiaGlobals.Current.CurrentUser, Me, intAction)
        End Function

        Public Shared Function CreateNewLocalProject(props As VeltaLiaProjectCreateNewProjectProperties, ByRef strError As String) As VeltaLiaProject
            Try
                Return CreateNewLocalProject(props.Form)
            Catch ex As Exception
                strError = "Unable to create the project: " & ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' A new local project named strName that starts from the data of qtSource (its local copy, else its folder on the
        ''' server). boolCopyFiles copies the source's files too; without boolKeepIds the copied file lists lose their
        ''' server file ids, so that the files upload as new ones of the new project.
        ''' </summary>
        Public Shared Function DuplicateServerProjectAsNewLocalProject(qtSource As VeltaLiaProject, strName As String, props As VeltaLiaProjectCreateNewProjectProperties, boolCopyFiles As Boolean, boolKeepIds As Boolean, ByRef strError As String) As VeltaLiaProject
            Dim qtNew As VeltaLiaProject = CreateNewLocalProject(props, strError)
            If qtNew Is Nothing Then Return Nothing
            Dim strSourceSsp As String = qtSource.GetSspFileFullPath()
            If Not SwFile.FileExists(strSourceSsp) Then strSourceSsp = SwFile.FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.MappedNetworkProjectPath) & qtSource.GetProjectFolderName(True) & qtSource.GetSspFileName()
            If SwFile.FileExists(strSourceSsp) Then strError = qtNew.LoadSspFile(strSourceSsp)
            If strError <> String.Empty Then Return Nothing
            qtNew.ProjectName = strName
            If boolCopyFiles AndAlso SwFile.FileExists(strSourceSsp) Then
                Dim strFrom As String = System.IO.Path.GetDirectoryName(strSourceSsp)
                Dim strTo As String = System.IO.Path.GetDirectoryName(qtNew.GetSspFileFullPath())
                For Each strFile As String In System.IO.Directory.GetFiles(strFrom, "*", System.IO.SearchOption.AllDirectories)
                    Dim strRelative As String = strFile.Substring(strFrom.Length + 1)
                    If strRelative = qtSource.GetSspFileName() OrElse strRelative.EndsWith(".ini", StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim strTarget As String = System.IO.Path.Combine(strTo, strRelative)
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(strTarget))
                    System.IO.File.Copy(strFile, strTarget, True)
                    If Not boolKeepIds AndAlso System.IO.Path.GetFileName(strTarget) = "_~Files.xml" Then
                        Dim xmlFiles As New System.Xml.XmlDocument
                        xmlFiles.Load(strTarget)
                        For Each xmlId As System.Xml.XmlNode In xmlFiles.SelectNodes("//FileId")
                            xmlId.InnerText = "0"
                        Next
                        xmlFiles.Save(strTarget)
                    End If
                Next
            End If
            Return qtNew
        End Function

        ''' <summary>Signatures are read by the reports that show them; opening needs nothing more.</summary>
        Public Sub GetSignatureInfo(ByRef strError As String)
        End Sub

        Public Sub OnProjectLoadedIntoStudio()
            AutoSaveStart()
        End Sub

        ''' <summary>
        ''' The estimates of a project made from a template take the default estimate model as their own copy (kept with
        ''' the project, as an override of the default), in place of the model the template carried.
        ''' </summary>
        Public Sub OverlaySelectedEstimateModelForNewProject()
            For Each qtNode As Graph.VeltaLiaGraphNode In ProjectGraph.Nodes.Values
                Dim qtEstimate As Engineering.VeltaLiaEstimateNode = TryCast(qtNode, Engineering.VeltaLiaEstimateNode)
                If qtEstimate Is Nothing Then Continue For
                Dim model As New VeltaLiaEstimateModel
                model.Initialize()
                qtEstimate.EstimateModel = model
                qtEstimate.OverrideDefaultEstimateModel.Value = True
            Next
        End Sub

        Public Function ReloadProject(boolKeepExpandedNodes As Boolean) As String
            Return ReloadProject()
        End Function

        Public Sub CloseProject(boolSaveIniData As Boolean)
            CloseProject()
        End Sub

    End Class

    ''' <summary>The permissions kept for one project, with a copy in its folder.</summary>
    Public Class VeltaLiaProjectPermissionsManager
        Private ReadOnly mvarProject As VeltaLiaProject
        Public Property Permissions As New VeltaLiaProjectPermissions

        Public Sub New(qtProject As VeltaLiaProject)
            mvarProject = qtProject
        End Sub

        Private ReadOnly Property XmlFilePath As String
            Get
                Return mvarProject.GetProjectFolderName(True) & "Permissions.xml"
            End Get
        End Property

        Public Function LoadFromDatabase() As String
            Dim strError As String = String.Empty
            Permissions = New VeltaLiaProjectPermissions
            Permissions.AddRange(VeltaLiaProjectPermissions.GetIdentityProjectPermissionsListFromDatabase(strError).FindAll(Function(p) p.ProjectId = mvarProject.ProjectID))
            Return strError
        End Function

        Public Function SaveToEncryptedXml() As String
            Return Permissions.SaveToFile(XmlFilePath)
        End Function

        Public Function LoadFromEncryptedXml() As String
            Dim strError As String = String.Empty
            Permissions = VeltaLiaProjectPermissions.LoadFromFile(XmlFilePath, strError)
            Return strError
        End Function
    End Class
End Namespace
