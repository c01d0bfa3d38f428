Imports System.Runtime.Serialization

''' <summary>
''' Only the private members carry DataMember, so they alone define the JSON keys. The public
''' properties wrap them and turn absent keys into defaults for callers.
''' </summary>
<DataContract()>
Public Class SwBoxFolder : Inherits SwBoxAttributes
#Region " attributes "

    ''' <summary>
    ''' The email uploaded to the user’s account. You can’t edit or delete the email address 
    ''' and it won’t be listed in the folder’s collaboration list or in the API.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="folder_upload_email", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarFolderUploadEmail As String = Nothing
    Public Overloads Property FolderUploadEmail As String
        Get
            ' A missing key and an empty string both read as an empty string, so callers cannot
            ' tell them apart.
            If mvarFolderUploadEmail Is Nothing Then Return String.Empty Else Return mvarFolderUploadEmail
        End Get
        Set(ByVal value As String)
            mvarFolderUploadEmail = value
        End Set
    End Property

    ''' <summary>
    ''' A folder object that contains all of the files and sub-folders in the 
    ''' folder you’re requesting
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="item_collection", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarItemCollection As SwBoxFolderCollection = Nothing
    Public Overloads Property ItemCollection As SwBoxFolderCollection
        Get
            Return mvarItemCollection
        End Get
        Set(ByVal value As SwBoxFolderCollection)
            mvarItemCollection = value
        End Set
    End Property

    ''' <summary>
    ''' Always 0. This is for listing the offset that the page is 
    ''' set to when you request a list of items in an item_collection.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="offset", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarOffset As Nullable(Of Integer) = Nothing
    Public Overloads Property Offset As Integer
        Get
            ' Returning Nothing from an Integer getter yields 0, so an absent offset reads as 0,
            ' the same as an explicit 0.
            If mvarOffset Is Nothing Then Return Nothing Else Return mvarOffset
        End Get
        Set(ByVal value As Integer)
            ' After any set, including 0, the backing value is no longer null, so the offset key
            ' is written instead of being left out.
            mvarOffset = value
        End Set
    End Property

    ''' <summary>
    ''' Always 1000. This is for listing the limit on how many items are returned in a 
    ''' page in the item_collection when you request a list of items.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="limit", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarLimit As Nullable(Of Integer) = Nothing
    Public Overloads Property Limit As Integer
        Get
            ' An absent limit reads as 0, not 1000. Setting it has the same effect as with offset:
            ' the key is written from then on.
            If mvarLimit Is Nothing Then Return Nothing Else Return mvarLimit
        End Get
        Set(ByVal value As Integer)
            mvarLimit = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' This in the item_collection in the folder data object. 
''' </summary>
''' <remarks></remarks>
<DataContract()>
Public Class SwBoxFolderCollection

    ''' <summary>
    ''' The number of items in the item_collection.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="total_count", IsRequired:=True)> Public Property TotalCount As Integer = 0

    ''' <summary>
    ''' list of files and sub folders inside of the current folder or root.
    ''' </summary>

    <DataMember(Name:="entries", IsRequired:=True)> Private Property mvarEntries As SwBoxMiniFolderList = Nothing
    ''' <summary>
    ''' Both total_count and entries are required on read, so a listing without the entries key
    ''' fails to deserialize instead of leaving Entries as Nothing.
    ''' </summary>
    Public Property Entries As SwBoxMiniFolderList
        Get
            Return mvarEntries
        End Get
        Set(ByVal value As SwBoxMiniFolderList)
            mvarEntries = value
        End Set
    End Property

End Class

''' <summary>
''' All four keys are required when read. Name is a public field rather than a property, and
''' DataMember maps it the same way.
''' </summary>
<DataContract()>
Public Class SwBoxMiniFolder

    ''' <summary>
    ''' The value will always be file.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="type", IsRequired:=True)> Public Property Type As String = String.Empty

    ''' <summary>
    ''' The file identifier.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="id", IsRequired:=True)> Public Property Id As String = String.Empty

    ''' <summary>
    ''' A non-zero padded number used to sort files from top to bottom in the Box.net and Windows desktop user interface.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="sequence_id", IsRequired:=True)> Public Property SequenceId As String = String.Empty

    ''' <summary>
    ''' The name of the file being uploaded, captured from the email subject. Can contain a maximum of 255 characters.
    ''' </summary>
    <DataMember(Name:="name", IsRequired:=True)> Public Name As String = String.Empty

End Class

''' <summary>
''' Both access and email must be present when read. Access is kept as free text, and nothing here
''' limits it to open or collaborators.
''' </summary>
<DataContract()>
Public Class SwBoxFolderUploadEmail
    ''' <summary>
    ''' Whether the email alias is enabled for the current folder. This can be one of the following values:
    ''' open — Enabled and collaborators or users outside of the company can send an email that’s uploaded to this folder.
    ''' collaborators — Enabled and only collaborators to this folder can send an email that’s uploaded to this folder.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="access", IsRequired:=True)> Public Property Access As String = String.Empty

    ''' <summary>
    ''' The email uploaded to the user’s account. You can’t edit or delete the email address and it won’t be listed in the folder’s collaboration list or in the API.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="email", IsRequired:=True)> Public Property Email As String = String.Empty

End Class

#Region " Create and Update Parameters "

''' <summary>
''' Name and id are left out of written JSON while unset, so a request carries only what was
''' assigned. Reading either while unset gives an empty string.
''' </summary>
<DataContract()>
Public Class SwBoxFolderCreateParameters

    ''' <summary>
    ''' The name of the new parent folder that will contain all the folder’s files and sub-folders. Maximum length of 255 characters.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="name", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarName As String = Nothing
    Public Overloads Property Name As String
        Get
            If mvarName Is Nothing Then Return String.Empty Else Return mvarName
        End Get
        Set(ByVal value As String)
            mvarName = value
        End Set
    End Property

    ''' <summary>
    ''' When the parent is a root folder, use the ID of 0 to indicate that it has no parent folder.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="id", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarId As String = Nothing
    Public Overloads Property Id As String
        Get
            If mvarId Is Nothing Then Return String.Empty Else Return mvarId
        End Get
        Set(ByVal value As String)
            mvarId = value
        End Set
    End Property

    ''' <summary>
    ''' The parent folder for your new folder. 
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="parent", IsRequired:=False, EmitDefaultValue:=False)> Public Property mvarParent As SwBoxMiniFolder = Nothing
    Public Overloads Property Parent As SwBoxMiniFolder
        Get
            Return mvarParent
        End Get
        Set(ByVal value As SwBoxMiniFolder)
            mvarParent = value
        End Set
    End Property

End Class

''' <summary>
''' The owned_by and folder_upload_email members are required and keep the default of emitting
''' nulls. Every written update therefore includes both keys, as null when unset, and reading one
''' without them fails.
''' </summary>
<DataContract()>
Public Class SwBoxFolderUpdateParameters : Inherits SwBoxUpdateParameters

    ''' <summary>
    ''' Use this if you want to move the ownership of the folder to another user. 
    ''' To create a successful transfer, the current owner of the folder must own the parent folder where the 
    ''' destination user is a collaborator. 
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="owned_by", IsRequired:=True)> Private Property mvarOwnedBy As SwBoxMiniUser = Nothing
    Public Overloads Property OwnedBy As SwBoxMiniUser
        Get
            Return mvarOwnedBy
        End Get
        Set(ByVal value As SwBoxMiniUser)
            mvarOwnedBy = value
        End Set
    End Property

    ''' <summary>
    ''' The email alias is a unique email address that is generated by the server that you can’t edit or delete. 
    ''' When you enable sending emails to this address, the system then uploads any email sent as a file. The 
    ''' attachments in the email are the files saved to this folder. Enter the value of open in the access field to 
    ''' enable this feature.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="folder_upload_email", IsRequired:=True)> Private Property mvarFolderUploadEmail As SwBoxFolderUploadEmail = Nothing
    Public Overloads Property FolderUploadEmail As SwBoxFolderUploadEmail
        Get
            Return mvarFolderUploadEmail
        End Get
        Set(ByVal value As SwBoxFolderUploadEmail)
            mvarFolderUploadEmail = value
        End Set
    End Property

End Class

''' <summary>
''' Each flag is stored and exposed as text, not as a Boolean. DataContractSerializer does not run
''' initializers when reading, so a flag absent from the JSON stays Nothing, the same as an unset
''' flag in code. The getters treat Nothing and empty alike.
''' </summary>
<DataContract()>
Public Class SwBoxPermissions

    ''' <summary>
    ''' Set to true, to allow the current user to download the file. Otherwise, set to false to not allow the current user to download the file.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="can_download", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarCanDownload As String = Nothing
    Public Overloads Property CanDownload As String
        Get
            ' The getter parses the stored text again, so "true" comes back as "True" and "false"
            ' as "False". The written and the read values differ in case.
            If mvarCanDownload Is Nothing Then Return String.Empty Else Return GetBooleanString(mvarCanDownload)
        End Get
        Set(ByVal value As String)
            ' Any letter case is accepted and lowered, so "TRUE" stores "true". Any other text,
            ' including an empty string, replaces the earlier value with an empty string.
            Select Case If(value, String.Empty).ToLower
                ' The empty case body lets true and false fall through to the assignment after End
                ' Select.
                Case "true", "false"
                Case Else
                    mvarCanDownload = String.Empty : Exit Property
            End Select
            mvarCanDownload = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Set to true, to allow the current user to preview the file. Otherwise, set to false to not allow the current user to preview the file.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="can_preview", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarCanPreview As String = Nothing
    ''' <summary>
    ''' Every flag below follows the same pattern as CanDownload. Keep them in step so that all keys
    ''' accept and return the same forms.
    ''' </summary>
    Public Overloads Property CanPreview As String
        Get
            If mvarCanPreview Is Nothing Then Return String.Empty Else Return GetBooleanString(mvarCanPreview)
        End Get
        Set(ByVal value As String)
            Select Case If(value, String.Empty).ToLower
                Case "true", "false"
                Case Else
                    mvarCanPreview = String.Empty : Exit Property
            End Select
            mvarCanPreview = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Set to true, to allow the current user to upload files to the folder. If the current user is outside the enterprise, the folder owner may need to be enabled to invite external collaboration. 
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="can_upload", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarCanUpload As String = Nothing
    Public Overloads Property CanUpload As String
        Get
            If mvarCanUpload Is Nothing Then Return String.Empty Else Return GetBooleanString(mvarCanUpload)
        End Get
        Set(ByVal value As String)
            Select Case If(value, String.Empty).ToLower
                Case "true", "false"
                Case Else
                    mvarCanUpload = String.Empty : Exit Property
            End Select
            mvarCanUpload = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Set to true, to allow the current user to add comments to the file. Otherwise, set to false to not allow the current user to add comments.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="can_comment", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarCanComment As String = Nothing
    Public Overloads Property CanComment As String
        Get
            If mvarCanComment Is Nothing Then Return String.Empty Else Return GetBooleanString(mvarCanComment)
        End Get
        Set(ByVal value As String)
            Select Case If(value, String.Empty).ToLower
                Case "true", "false"
                Case Else
                    mvarCanComment = String.Empty : Exit Property
            End Select
            mvarCanComment = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Set to true, to allow the current user to rename the file. Otherwise, set to false to not allow the current user to rename the file.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="can_rename", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarCanRename As String = Nothing
    Public Overloads Property CanRename As String
        Get
            If mvarCanRename Is Nothing Then Return String.Empty Else Return GetBooleanString(mvarCanRename)
        End Get
        Set(ByVal value As String)
            Select Case If(value, String.Empty).ToLower
                Case "true", "false"
                Case Else
                    mvarCanRename = String.Empty : Exit Property
            End Select
            mvarCanRename = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Set to true, to allow the current user to delete the file. Otherwise, set to false to not allow the current user to delete the file.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="can_delete", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarCanDelete As String = Nothing
    Public Overloads Property CanDelete As String
        Get
            If mvarCanDelete Is Nothing Then Return String.Empty Else Return GetBooleanString(mvarCanDelete)
        End Get
        Set(ByVal value As String)
            Select Case If(value, String.Empty).ToLower
                Case "true", "false"
                Case Else
                    mvarCanDelete = String.Empty : Exit Property
            End Select
            mvarCanDelete = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Set to true, to allow the current user to create a shared link for the file. Otherwise, set to false to not allow the current user to create a shared link. If the can_share parameter to false at the enterprise level, the can_share will always be false, even if you explicitly set the parameter to true.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="can_share", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarCanShare As String = Nothing
    Public Overloads Property CanShare As String
        Get
            If mvarCanShare Is Nothing Then Return String.Empty Else Return GetBooleanString(mvarCanShare)
        End Get
        Set(ByVal value As String)
            Select Case If(value, String.Empty).ToLower
                Case "true", "false"
                Case Else
                    mvarCanShare = String.Empty : Exit Property
            End Select
            mvarCanShare = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Set to true, to allow the current user to change the access level to the shared link of the file. Otherwise, set to false to not allow the current user to change the access level.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="can_set_share_access", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarCanSetShareAccess As String = Nothing
    Public Overloads Property CanSetShareAccess As String
        Get
            If mvarCanSetShareAccess Is Nothing Then Return String.Empty Else Return GetBooleanString(mvarCanSetShareAccess)
        End Get
        Set(ByVal value As String)
            Select Case If(value, String.Empty).ToLower
                Case "true", "false"
                Case Else
                    mvarCanSetShareAccess = String.Empty : Exit Property
            End Select
            mvarCanSetShareAccess = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Set to true, to allow the current user to invite people to collaborate on the file. Otherwise, set to false to not allow the current user to invite collaborators. Paid enterprise accounts will not be able to invite external collaborators if the can_set_share_access is set to false at the enterprise level.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="can_invite_collaborator", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarCanInviteCollaborator As String = Nothing
    Public Overloads Property CanInviteCollaborator As String
        Get
            If mvarCanInviteCollaborator Is Nothing Then Return String.Empty Else Return GetBooleanString(mvarCanInviteCollaborator)
        End Get
        Set(ByVal value As String)
            Select Case If(value, String.Empty).ToLower
                Case "true", "false"
                Case Else
                    mvarCanInviteCollaborator = String.Empty : Exit Property
            End Select
            mvarCanInviteCollaborator = value.ToLower
        End Set
    End Property

    ''' <summary>
    ''' Turns stored text into "True" or "False". Null, empty, or any text CBool cannot convert
    ''' gives an empty string instead of an exception.
    ''' </summary>
    Private Function GetBooleanString(ByVal strValue As String) As String

        Dim Result As String = String.Empty

        If strValue Is Nothing Then Return Result
        If strValue = String.Empty Then Return Result

        Result = String.Empty
        ' CBool throws on text it cannot read, and the catch turns that into an empty string.
        ' Boolean.ToString capitalises its result, so "true" becomes "True".
        Try : Result = CBool(strValue).ToString : Catch : Result = String.Empty : End Try

        Return Result

    End Function

End Class

#End Region
