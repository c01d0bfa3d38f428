' Stand-in for the Box cloud account: keeps the shares in <folder>\shares.xml and their files in <folder>\files\<ShareId>\ ([Cloud] Folder in the ini);
' a file shared with a folder share is kept in that share's folder.
Imports System.IO
Imports System.Xml.Serialization
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Qt.Server

Public Class BoxShare
    Public Property ShareId As Integer
    Public Property ShareFileType As String = "File"
    Public Property FolderShareId As Integer
    Public Property FileId As Integer
    Public Property NodeId As Integer
    Public Property ProjectId As Integer
    Public Property FileName As String = String.Empty
    Public Property SharedBy As Integer
    Public Property UpdatedBy As Integer
    Public Property StudioVersionNumber As Integer
    Public Property CreatedInCloud As Boolean
    Public Property LastSyncUtc As Date
    Public Property InvitationEmail As String = String.Empty
    Public Property InvitationProcessed As Boolean
    Public Property Url As String = String.Empty
    Public Property Expires As Date = Date.MaxValue
    Public Property Removed As Boolean
End Class

Public Class VeltaLiaBoxAccountService
    Implements IVeltaLiaCloudAccountServiceInterface

    Friend ReadOnly Conn As SwDbConnection
    Friend ReadOnly Folder As String
    Friend ReadOnly Shares As List(Of BoxShare)

    Public Sub New(conn As SwDbConnection, boolInteractive As Boolean)
        Me.Conn = conn
        Folder = VeltaLiaGlobals.Current.IniFile.ReadEntry("Cloud", "Folder", VeltaLiaGlobals.Current.AppDataPath(True) & "Box", False)
        Shares = If(File.Exists(SharesFile), DirectCast(New XmlSerializer(GetType(List(Of BoxShare))).Deserialize(New StringReader(File.ReadAllText(SharesFile))), List(Of BoxShare)), New List(Of BoxShare))
    End Sub

    Private ReadOnly Property SharesFile As String
        Get
            Return Path.Combine(Folder, "shares.xml")
        End Get
    End Property

    Friend Function ShareFolder(share As BoxShare) As String
        Return Path.Combine(Folder, "files", If(share.FolderShareId = 0, share.ShareId, share.FolderShareId).ToString)
    End Function

    Friend Function FilePath(share As BoxShare) As String
        Return Path.Combine(ShareFolder(share), share.FileName)
    End Function

    Friend Sub Save()
        Directory.CreateDirectory(Folder)
        Using writer As New StreamWriter(SharesFile)
            Call New XmlSerializer(GetType(List(Of BoxShare))).Serialize(writer, Shares)
        End Using
    End Sub

    Public Function GetFolderShares(ByRef strError As String) As IEnumerable(Of IVeltaLiaFolderShare) Implements IVeltaLiaCloudAccountServiceInterface.GetFolderShares
        Return Shares.Where(Function(s) s.ShareFileType = "Folder" AndAlso Not s.Removed).Select(Function(s) New BoxFolderShare(Me, s)).ToList
    End Function

    Public Sub AddNewCloudShareRecord(drStudioFile As DataRow, intSharedBy As Integer, ByRef strError As String) Implements IVeltaLiaCloudAccountServiceInterface.AddNewCloudShareRecord
        Dim share As New BoxShare With {.ShareId = If(Shares.Count = 0, 1, Shares.Max(Function(s) s.ShareId) + 1), .SharedBy = intSharedBy, .UpdatedBy = intSharedBy,
            .FileId = SwDataRow.GetIntegerValue(drStudioFile, "FileId", 0, 0), .NodeId = SwDataRow.GetIntegerValue(drStudioFile, "NodeId", 0, 0),
            .ProjectId = SwDataRow.GetIntegerValue(drStudioFile, "ProjectId", 0, 0), .FileName = SwDataRow.GetStringValue(drStudioFile, "FileName", "", "")}
        share.FolderShareId = Shares.Where(Function(s) s.ShareFileType = "Folder" AndAlso Not s.Removed AndAlso s.NodeId = share.NodeId AndAlso s.ProjectId = share.ProjectId).Select(Function(s) s.ShareId).FirstOrDefault
        strError = VeltaLiaStudioSql.ExecuteNonQuery(Conn, "INSERT INTO VeltaLiaCloudShares (FileID, ShareFileType, SharedBy, CloudFileShareID) VALUES (?, 'File', ?, ?)", share.FileId, intSharedBy, share.ShareId.ToString)
        If strError <> String.Empty Then Exit Sub
        Shares.Add(share)
        Save()
    End Sub

    Public Function GetCloudShares(ByRef strError As String) As IEnumerable(Of IVeltaLiaCloudFile) Implements IVeltaLiaCloudAccountServiceInterface.GetCloudShares
        Return Shares.Where(Function(s) s.ShareFileType = "File" AndAlso Not s.Removed).Select(Function(s) New BoxCloudFile(Me, s)).ToList
    End Function

    Public Function GetCloudShareInvitations(ByRef strError As String) As IEnumerable(Of IVeltaLiaCloudShareInvitation) Implements IVeltaLiaCloudAccountServiceInterface.GetCloudShareInvitations
        Return Shares.Where(Function(s) s.InvitationEmail <> String.Empty AndAlso Not s.InvitationProcessed AndAlso Not s.Removed).Select(Function(s) New BoxInvitation(Me, s)).ToList
    End Function

    ''' <summary>The shared link of the stand-in is the share's folder on this machine.</summary>
    Public Sub EnsureInvitationUrl(invitation As IVeltaLiaCloudShareInvitation) Implements IVeltaLiaCloudAccountServiceInterface.EnsureInvitationUrl
        Dim share As BoxShare = DirectCast(invitation, BoxInvitation).Share
        share.Url = New Uri(ShareFolder(share) & Path.DirectorySeparatorChar).AbsoluteUri
        Save()
        invitation.FileUrl = share.Url
    End Sub

    Public Sub RemoveAllExpiredFromCloud(ByRef strError As String) Implements IVeltaLiaCloudAccountServiceInterface.RemoveAllExpiredFromCloud
        For Each share As BoxShare In Shares.Where(Function(s) s.Expires < Date.Now AndAlso Not s.Removed)
            strError = VeltaLiaStudioSql.ExecuteNonQuery(Conn, "UPDATE VeltaLiaCloudShares SET ShareRemoved = GetDate() WHERE CloudFileShareID = ?", share.ShareId.ToString)
            If strError <> String.Empty Then Exit For
            share.Removed = True
            If share.FolderShareId <> 0 Then
                If File.Exists(FilePath(share)) Then File.Delete(FilePath(share))
            ElseIf Directory.Exists(ShareFolder(share)) Then
                Directory.Delete(ShareFolder(share), True)
            End If
        Next
        Save()
    End Sub
End Class

Public Class BoxFolderShare
    Implements IVeltaLiaFolderShare

    Private ReadOnly mvarAccount As VeltaLiaBoxAccountService
    Private ReadOnly mvarShare As BoxShare

    Public Sub New(account As VeltaLiaBoxAccountService, share As BoxShare)
        mvarAccount = account
        mvarShare = share
    End Sub

    Public ReadOnly Property NodeId As Integer Implements IVeltaLiaFolderShare.NodeId
        Get
            Return mvarShare.NodeId
        End Get
    End Property

    Public ReadOnly Property ProjectId As Integer Implements IVeltaLiaFolderShare.ProjectId
        Get
            Return mvarShare.ProjectId
        End Get
    End Property

    Public ReadOnly Property SharedBy As Integer Implements IVeltaLiaFolderShare.SharedBy
        Get
            Return mvarShare.SharedBy
        End Get
    End Property

    Public ReadOnly Property NewFolderShare As Boolean Implements IVeltaLiaFolderShare.NewFolderShare
        Get
            Return Not mvarShare.CreatedInCloud
        End Get
    End Property

    Public Sub CreateFolderInCloud(ByRef strError As String) Implements IVeltaLiaFolderShare.CreateFolderInCloud
        Directory.CreateDirectory(mvarAccount.ShareFolder(mvarShare))
        mvarShare.CreatedInCloud = True
        mvarAccount.Save()
    End Sub
End Class

Public Class BoxCloudFile
    Implements IVeltaLiaCloudFile

    Private ReadOnly mvarAccount As VeltaLiaBoxAccountService
    Private ReadOnly mvarShare As BoxShare

    Public Sub New(account As VeltaLiaBoxAccountService, share As BoxShare)
        mvarAccount = account
        mvarShare = share
    End Sub

    Public ReadOnly Property FileName As String Implements IVeltaLiaCloudFile.FileName
        Get
            Return mvarShare.FileName
        End Get
    End Property

    Public ReadOnly Property ProjectId As Integer Implements IVeltaLiaCloudFile.ProjectId
        Get
            Return mvarShare.ProjectId
        End Get
    End Property

    Public ReadOnly Property StudioFileId As Integer Implements IVeltaLiaCloudFile.StudioFileId
        Get
            Return mvarShare.FileId
        End Get
    End Property

    Public ReadOnly Property StudioVersionNumber As Integer Implements IVeltaLiaCloudFile.StudioVersionNumber
        Get
            Return mvarShare.StudioVersionNumber
        End Get
    End Property

    Public ReadOnly Property SharedByStudioUserId As Integer Implements IVeltaLiaCloudFile.SharedByStudioUserId
        Get
            Return mvarShare.SharedBy
        End Get
    End Property

    Public ReadOnly Property UpdatedByStudioUserId As Integer Implements IVeltaLiaCloudFile.UpdatedByStudioUserId
        Get
            Return mvarShare.UpdatedBy
        End Get
    End Property

    Public ReadOnly Property NewCloudShare As Boolean Implements IVeltaLiaCloudFile.NewCloudShare
        Get
            Return Not mvarShare.CreatedInCloud
        End Get
    End Property

    Public ReadOnly Property WasUpdatedInCloud As Boolean Implements IVeltaLiaCloudFile.WasUpdatedInCloud
        Get
            Return mvarShare.CreatedInCloud AndAlso File.GetLastWriteTimeUtc(mvarAccount.FilePath(mvarShare)) > mvarShare.LastSyncUtc
        End Get
    End Property

    Public Sub UpdateFileInCloud(strFilePath As String, intStudioUserId As Integer, ByRef strError As String) Implements IVeltaLiaCloudFile.UpdateFileInCloud
        Try
            Directory.CreateDirectory(mvarAccount.ShareFolder(mvarShare))
            File.Copy(strFilePath, mvarAccount.FilePath(mvarShare), True)
            mvarShare.UpdatedBy = intStudioUserId
            mvarShare.CreatedInCloud = True
            mvarAccount.Save()
        Catch ex As Exception
            strError = ex.Message
        End Try
    End Sub

    Public Sub DownloadCloudFile(strFilePath As String, ByRef strError As String) Implements IVeltaLiaCloudFile.DownloadCloudFile
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(strFilePath))
            File.Copy(mvarAccount.FilePath(mvarShare), strFilePath, True)
        Catch ex As Exception
            strError = ex.Message
        End Try
    End Sub

    ''' <summary>The cloud copy now matches the studio's latest version.</summary>
    Public Sub MarkCloudFileInSync(ByRef strError As String) Implements IVeltaLiaCloudFile.MarkCloudFileInSync
        Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(mvarAccount.Conn, "SELECT VersionNumber FROM VeltaLiaFiles WHERE FileId = ?", strError, mvarShare.FileId)
        If strError <> String.Empty Then Exit Sub
        If dt.Rows.Count > 0 Then mvarShare.StudioVersionNumber = SwDataRow.GetIntegerValue(dt.Rows(0), "VersionNumber", 0, 0)
        mvarShare.LastSyncUtc = File.GetLastWriteTimeUtc(mvarAccount.FilePath(mvarShare))
        mvarAccount.Save()
    End Sub

    ''' <summary>The studio's latest version of the file is the one the cloud user changed.</summary>
    Public Sub SetLatestVersionModifiedBy(ByRef strError As String) Implements IVeltaLiaCloudFile.SetLatestVersionModifiedBy
        strError = VeltaLiaStudioSql.ExecuteNonQuery(mvarAccount.Conn, "UPDATE VeltaLiaFiles SET UpdatedBy = ? WHERE FileId = ?", mvarShare.UpdatedBy, mvarShare.FileId)
    End Sub
End Class

Public Class BoxInvitation
    Implements IVeltaLiaCloudShareInvitation

    Private ReadOnly mvarAccount As VeltaLiaBoxAccountService
    Friend ReadOnly Share As BoxShare

    Public Sub New(account As VeltaLiaBoxAccountService, share As BoxShare)
        mvarAccount = account
        Me.Share = share
        FileUrl = If(share.Url = String.Empty, Nothing, share.Url)
    End Sub

    Public Property FileUrl As String Implements IVeltaLiaCloudShareInvitation.FileUrl

    Public ReadOnly Property EmailAddress As String Implements IVeltaLiaCloudShareInvitation.EmailAddress
        Get
            Return Share.InvitationEmail
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IVeltaLiaCloudShareInvitation.Description
        Get
            Return "'" & Share.FileName & "' for " & Share.InvitationEmail
        End Get
    End Property

    Public Sub MarkAsProcessed(ByRef strError As String) Implements IVeltaLiaCloudShareInvitation.MarkAsProcessed
        Share.InvitationProcessed = True
        mvarAccount.Save()
    End Sub
End Class
