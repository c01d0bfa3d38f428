' Decides whether a user may perform an action on a project by checking a list of denials: an
' action is allowed unless a matching entry is found. The list is read from and saved to a project
' permissions XML file in a configuration folder. When no list is passed, the global list is used,
' and if none exists the action is allowed. A separate helper keeps at most one project summary
' window open at a time.
Imports Aldenor.Qt.Node.Projects

' Project-level permissions of users and groups, and the hover summary of a project.

Public Enum VeltaLiaProjectPermissionAction
    ''' <summary>
    ''' XmlSerializer writes enum values by member name, so renaming a member would stop saved
    ''' entries from loading.
    ''' </summary>
    Read = 1
    OpenProject = 2
    UploadData = 3
    SPR_PA_CHECK_OUT = 4
    EditGroupProjectAssociation = 5
End Enum

Public Class VeltaLiaIdentity
    Public Property User As VeltaLiaUserNode
End Class

''' <summary>A denied action of one user on one project.</summary>
Public Class VeltaLiaProjectPermission
    Public Property UserNumber As Integer
    Public Property ProjectId As Integer
    Public Property Action As VeltaLiaProjectPermissionAction
End Class

Public Class VeltaLiaProjectPermissions
    Inherits List(Of VeltaLiaProjectPermission)

    Private Const XML_FILE_NAME As String = "Project Permissions.xml"

    ''' <summary>IT administrators hold every action; others hold all actions not denied to them.</summary>
    Public Shared Function HasProjectPermission(identity As VeltaLiaIdentity, project As VeltaLiaProject, intAction As VeltaLiaProjectPermissionAction, Optional list As VeltaLiaProjectPermissions = Nothing, Optional boolAllowForITAdmin As Boolean = True) As Boolean
        If identity Is Nothing Then Return False
        ' A missing identity is refused, and otherwise the decision is the same as for its user.
        Return HasProjectPermission(identity.User, project, intAction, list, boolAllowForITAdmin)
    End Function

    Public Shared Function HasProjectPermission(user As VeltaLiaUserNode, project As VeltaLiaProject, intAction As VeltaLiaProjectPermissionAction, Optional list As VeltaLiaProjectPermissions = Nothing, Optional boolAllowForITAdmin As Boolean = True) As Boolean
        If user Is Nothing OrElse project Is Nothing Then Return False
        ' If boolAllowForITAdmin is False, IT administrators are checked against the list like any
        ' other user.
        If boolAllowForITAdmin AndAlso user.IsITAdmin.Value Then Return True
        If list Is Nothing Then list = TryCast(VeltaLiaGlobals.Current.IdentityProjectPermissions, VeltaLiaProjectPermissions)
        If list Is Nothing Then Return True
        ' For example, an entry of user 7, project 12, UploadData makes UploadData return False
        ' for that user and project. Every other action on that project still returns True.
        Return Not list.Exists(Function(p) p.UserNumber = user.CustomerUserNumber.Value AndAlso p.ProjectId = project.ProjectID AndAlso p.Action = intAction)
    End Function

    ''' <summary>Reads the list kept in the network configuration folder.</summary>
    Public Shared Function GetIdentityProjectPermissionsListFromDatabase(ByRef strError As String) As VeltaLiaProjectPermissions
        Dim strPath As String = VeltaLiaGlobals.Current.NetworkSystemConfigPath(True) & XML_FILE_NAME
        Return LoadFromFile(strPath, strError)
    End Function

    Public Shared Function LoadFromFile(strPath As String, ByRef strError As String) As VeltaLiaProjectPermissions
        Dim list As New VeltaLiaProjectPermissions
        ' A missing file gives an empty list and sets no error, which means every action is
        ' allowed.
        If Not Global.System.IO.File.Exists(strPath) Then Return list
        Try
            Using stream As New Global.System.IO.FileStream(strPath, Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.Read)
                Dim serializer As New Global.System.Xml.Serialization.XmlSerializer(GetType(List(Of VeltaLiaProjectPermission)))
                ' AddRange runs only after deserialization succeeds, so a failed read returns an
                ' empty list with strError set. On success, strError keeps whatever value the
                ' caller passed in.
                list.AddRange(DirectCast(serializer.Deserialize(stream), List(Of VeltaLiaProjectPermission)))
            End Using
        Catch ex As Exception
            strError = "Unable to read project permissions: " & ex.Message
        End Try
        Return list
    End Function

    Public Function SaveToEncryptedXml(boolNetwork As Boolean) As String
        ' True saves to the network config folder that
        ' GetIdentityProjectPermissionsListFromDatabase reads from; False saves to the local
        ' config folder.
        Return SaveToFile(If(boolNetwork, VeltaLiaGlobals.Current.NetworkSystemConfigPath(True), VeltaLiaGlobals.Current.ConfigPath(True)) & XML_FILE_NAME)
    End Function

    Public Function SaveToFile(strPath As String) As String
        Try
            Using stream As New Global.System.IO.FileStream(strPath, Global.System.IO.FileMode.Create, Global.System.IO.FileAccess.Write)
                Dim serializer As New Global.System.Xml.Serialization.XmlSerializer(GetType(List(Of VeltaLiaProjectPermission)))
                ' A plain List copy is written so that the root type matches the one LoadFromFile
                ' deserializes. FileMode.Create replaces any existing file.
                serializer.Serialize(stream, New List(Of VeltaLiaProjectPermission)(Me))
            End Using
        Catch ex As Exception
            Return "Unable to save project permissions: " & ex.Message
        End Try
        Return String.Empty
    End Function
End Class

''' <summary>The small window that shows a project's summary while the pointer rests on it.</summary>
Public Class VeltaLiaProjectSummaryDisplay
    Public Shared Property ProjectSummaryDisplayForm As Form

    Public Shared Function GenerateForm(intProjectType As VeltaLiaProjectType, intProjectId As Integer) As Form
        ' Any previous summary window is closed first, so only the newest one is kept.
        CloseForm()
        Dim form As New Form
        form.FormBorderStyle = FormBorderStyle.FixedToolWindow
        form.ShowInTaskbar = False
        ' Manual placement leaves the caller to set the location and to show the returned form.
        form.StartPosition = FormStartPosition.Manual
        form.Size = New Size(240, 80)
        form.Text = "Project Summary"
        Dim lbl As New Label
        lbl.Dock = DockStyle.Fill
        lbl.Text = "Project ID: " & intProjectId.ToString & vbCrLf & "Project Type: " & intProjectType.ToString
        form.Controls.Add(lbl)
        ProjectSummaryDisplayForm = form
        Return form
    End Function

    Public Shared Sub CloseForm()
        If ProjectSummaryDisplayForm Is Nothing Then Exit Sub
        ProjectSummaryDisplayForm.Close()
        ProjectSummaryDisplayForm.Dispose()
        ' Clearing the property makes a second call do nothing, and lets GenerateForm start fresh.
        ProjectSummaryDisplayForm = Nothing
    End Sub
End Class
