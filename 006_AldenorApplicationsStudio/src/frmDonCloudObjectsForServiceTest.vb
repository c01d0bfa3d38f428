''' <summary>
''' What the service's cloud share step would work on now: the shared files, the shared folders and
''' the invitations still to be sent, read from the cloud account service on the company database; the
''' expired shares can be removed from here as the service does.
''' </summary>
Public Class frmDonCloudObjectsForServiceTest
    Inherits frmDeveloperTestForm

    ''' <summary>
    ''' Set by Initialize, which must run before Remove Expired is clicked.
    ''' </summary>
    Private mvarCloud As Aldenor.Qt.Server.VeltaLiaCloudFileManager
    Private WithEvents tvwObjects As New TreeView
    Private WithEvents btnRemoveExpired As New Button

    Public Sub New()
        MyBase.New("Cloud Objects For Service Test")
        tvwObjects.SetBounds(12, 12, 600, 380)
        tvwObjects.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        btnRemoveExpired.Text = "Remove Expired"
        btnRemoveExpired.SetBounds(492, 405, 120, 23)
        btnRemoveExpired.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Controls.AddRange(New Control() {tvwObjects, btnRemoveExpired})
    End Sub

    ''' <summary>
    ''' Exposes the tree itself, so callers read the loaded nodes directly.
    ''' </summary>
    Public ReadOnly Property Objects As TreeView
        Get
            Return tvwObjects
        End Get
    End Property

    Public Shadows Sub Initialize(cn As Aldenor.Data.SwDbConnection, ByRef strError As String)
        ' False is passed for boolInteractive, unlike the file list form, which passes True.
        mvarCloud = OpenCloudFileManager(cn, False, strError)
        If mvarCloud Is Nothing Then Exit Sub
        strError = LoadObjects()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch in three groups: files, folders, then invitations. The first
    ''' read error stops the rebuild, leaving the groups built so far without counts and not
    ''' expanded.
    ''' </summary>
    Private Function LoadObjects() As String
        Dim strError As String = String.Empty
        tvwObjects.Nodes.Clear()
        Dim tnFiles As TreeNode = tvwObjects.Nodes.Add("Files")
        ' The share list is enumerated before strError is checked, so a failed read is caught only
        ' after the loop.
        For Each f As Aldenor.Qt.Server.IVeltaLiaCloudFile In mvarCloud.GetCloudShares(strError)
            tnFiles.Nodes.Add(f.FileName & " (project " & f.ProjectId & ", file " & f.StudioFileId & If(f.WasUpdatedInCloud, ", updated in the cloud", "") & ")")
        Next
        If strError <> String.Empty Then Return strError
        Dim tnFolders As TreeNode = tvwObjects.Nodes.Add("Folders")
        For Each s As Aldenor.Qt.Server.IVeltaLiaFolderShare In mvarCloud.GetFolderShares(strError)
            tnFolders.Nodes.Add("Node " & s.NodeId & " (project " & s.ProjectId & If(s.NewFolderShare, ", new", "") & ")")
        Next
        If strError <> String.Empty Then Return strError
        Dim tnInvitations As TreeNode = tvwObjects.Nodes.Add("Invitations")
        For Each inv As Aldenor.Qt.Server.IVeltaLiaCloudShareInvitation In mvarCloud.GetCloudShareInvitations(strError)
            tnInvitations.Nodes.Add(inv.EmailAddress & ": " & inv.Description)
        Next
        ' Counts are appended to the group captions; three shared files give "Files (3)".
        tnFiles.Text &= " (" & tnFiles.Nodes.Count & ")"
        tnFolders.Text &= " (" & tnFolders.Nodes.Count & ")"
        tnInvitations.Text &= " (" & tnInvitations.Nodes.Count & ")"
        tvwObjects.ExpandAll()
        Return strError
    End Function

    Private Sub btnRemoveExpired_Click(sender As Object, e As EventArgs) Handles btnRemoveExpired.Click
        Dim strError As String = String.Empty
        ' The tree reloads only when the removal succeeded; in either case strError is then passed
        ' to ShowError.
        mvarCloud.RemoveAllExpiredFromCloud(strError)
        If strError = String.Empty Then strError = LoadObjects()
        Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(strError, "", False, "")
    End Sub
End Class
