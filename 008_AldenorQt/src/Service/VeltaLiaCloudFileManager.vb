' Declares the contracts for sharing studio files, folders and e-mail invitations in the cloud,
' and a manager that passes each account-level call on to an account service chosen at run time.
' The manager builds that service once in its constructor from a type name in the ini file and
' keeps it for its lifetime. All six of its interface members hand their arguments and the ByRef
' error text straight through, so strError comes back exactly as the service set it. Callers can
' use the manager or the interface interchangeably, since both expose the same members.
Imports Aldenor.Data

Namespace Server
    ''' <summary>A studio file shared in the cloud.</summary>
    Public Interface IVeltaLiaCloudFile
        ReadOnly Property FileName As String
        ReadOnly Property ProjectId As Integer
        ReadOnly Property StudioFileId As Integer
        ReadOnly Property StudioVersionNumber As Integer
        ReadOnly Property SharedByStudioUserId As Integer
        ReadOnly Property UpdatedByStudioUserId As Integer
        ReadOnly Property NewCloudShare As Boolean
        ReadOnly Property WasUpdatedInCloud As Boolean
        Sub UpdateFileInCloud(strFilePath As String, intStudioUserId As Integer, ByRef strError As String)
        Sub DownloadCloudFile(strFilePath As String, ByRef strError As String)
        Sub MarkCloudFileInSync(ByRef strError As String)
        Sub SetLatestVersionModifiedBy(ByRef strError As String)
    End Interface

    ''' <summary>A studio folder (node) shared in the cloud: its Normal files are shared with it.</summary>
    Public Interface IVeltaLiaFolderShare
        ReadOnly Property NodeId As Integer
        ReadOnly Property ProjectId As Integer
        ReadOnly Property SharedBy As Integer
        ReadOnly Property NewFolderShare As Boolean
        Sub CreateFolderInCloud(ByRef strError As String)
    End Interface

    ''' <summary>An e-mail invitation to a cloud share that is still to be sent.</summary>
    Public Interface IVeltaLiaCloudShareInvitation
        Property FileUrl As String
        ReadOnly Property EmailAddress As String
        ReadOnly Property Description As String
        Sub MarkAsProcessed(ByRef strError As String)
    End Interface

    ''' <summary>The cloud account of a company, as the studio's service uses it.</summary>
    Public Interface IVeltaLiaCloudAccountServiceInterface
        ''' <summary>
        ''' The enumerables come back together with error text rather than an exception, so callers
        ''' must check strError as well as the returned sequence.
        ''' </summary>
        Function GetFolderShares(ByRef strError As String) As IEnumerable(Of IVeltaLiaFolderShare)
        Sub AddNewCloudShareRecord(drStudioFile As DataRow, intSharedBy As Integer, ByRef strError As String)
        Function GetCloudShares(ByRef strError As String) As IEnumerable(Of IVeltaLiaCloudFile)
        Function GetCloudShareInvitations(ByRef strError As String) As IEnumerable(Of IVeltaLiaCloudShareInvitation)
        ''' <summary>
        ''' Unlike the other members, this one has no strError parameter, so it has no way to report
        ''' a failure as text.
        ''' </summary>
        Sub EnsureInvitationUrl(invitation As IVeltaLiaCloudShareInvitation)
        Sub RemoveAllExpiredFromCloud(ByRef strError As String)
    End Interface

    ''' <summary>
    ''' The cloud shares of the company whose database conn is. Its work is done by the account
    ''' service of the cloud in use, the class named by the setting [Cloud] AccountService
    ''' (assembly-qualified), made with (conn, boolInteractive).
    ''' </summary>
    Public Class VeltaLiaCloudFileManager
        Implements IVeltaLiaCloudAccountServiceInterface

        ''' <summary>
        ''' Assigned only in the constructor. Every interface member of this class forwards to it,
        ''' so the type of this object decides how the whole manager behaves.
        ''' </summary>
        Private ReadOnly mvarAccountService As IVeltaLiaCloudAccountServiceInterface

        ''' <summary>
        ''' conn and boolInteractive are not used here. They are passed unchanged to the account
        ''' service's constructor, so the configured type must have a constructor taking
        ''' (SwDbConnection, Boolean).
        ''' </summary>
        Public Sub New(conn As SwDbConnection, boolInteractive As Boolean)
            ' The third argument is the assembly-qualified type name used when the ini file has no
            ' [Cloud] AccountService entry.
            Dim strType As String = VeltaLiaGlobals.Current.IniFile.ReadEntry("Cloud", "AccountService", "Box.VeltaLiaBoxAccountService, Box", False)
            ' Type.GetType with True throws when the name cannot be resolved. CreateInstance
            ' throws when no matching constructor exists, and DirectCast throws when the created
            ' type does not implement the interface. None of these are caught, so a bad setting
            ' makes the constructor itself fail.
            mvarAccountService = DirectCast(Activator.CreateInstance(Type.GetType(strType, True), conn, boolInteractive), IVeltaLiaCloudAccountServiceInterface)
        End Sub

        ''' <summary>
        ''' Pure forwarding; any error text is whatever the account service wrote into strError.
        ''' </summary>
        Public Function GetFolderShares(ByRef strError As String) As IEnumerable(Of IVeltaLiaFolderShare) Implements IVeltaLiaCloudAccountServiceInterface.GetFolderShares
            Return mvarAccountService.GetFolderShares(strError)
        End Function

        ''' <summary>
        ''' drStudioFile is passed on as is; which of its columns are read is decided by the account
        ''' service.
        ''' </summary>
        Public Sub AddNewCloudShareRecord(drStudioFile As DataRow, intSharedBy As Integer, ByRef strError As String) Implements IVeltaLiaCloudAccountServiceInterface.AddNewCloudShareRecord
            mvarAccountService.AddNewCloudShareRecord(drStudioFile, intSharedBy, strError)
        End Sub

        Public Function GetCloudShares(ByRef strError As String) As IEnumerable(Of IVeltaLiaCloudFile) Implements IVeltaLiaCloudAccountServiceInterface.GetCloudShares
            Return mvarAccountService.GetCloudShares(strError)
        End Function

        Public Function GetCloudShareInvitations(ByRef strError As String) As IEnumerable(Of IVeltaLiaCloudShareInvitation) Implements IVeltaLiaCloudAccountServiceInterface.GetCloudShareInvitations
            Return mvarAccountService.GetCloudShareInvitations(strError)
        End Function

        Public Sub EnsureInvitationUrl(invitation As IVeltaLiaCloudShareInvitation) Implements IVeltaLiaCloudAccountServiceInterface.EnsureInvitationUrl
            mvarAccountService.EnsureInvitationUrl(invitation)
        End Sub

        ''' <summary>
        ''' Like the other members, this adds no checks of its own before or after the service call.
        ''' </summary>
        Public Sub RemoveAllExpiredFromCloud(ByRef strError As String) Implements IVeltaLiaCloudAccountServiceInterface.RemoveAllExpiredFromCloud
            mvarAccountService.RemoveAllExpiredFromCloud(strError)
        End Sub
    End Class
End Namespace
