Imports System.IO
Imports System.Net
Imports System.Web
Imports Aldenor.Net
Imports Aldenor.Data
Imports Aldenor.Types
Imports Newtonsoft.Json.Linq

''' <summary>
''' Wraps the Box API for one cloud account. Most methods report failure through a ByRef strError
''' that is empty on success; the return value is then Nothing, False or empty. Tokens are read from
''' and written back to the database through SwCloudAccount, keyed by CloudAccountId.
''' </summary>
Public Class SwBox

    ''' <summary>
    ''' The number of attempts a request gets when Box answers 401, and in Communicate also 409.
    ''' Between attempts GetWebExceptionMessage has already called Authorize, so the next attempt
    ''' carries the refreshed access token. With 2, a request is sent at most twice.
    ''' </summary>
    Private Const UNAUTHORIZED_TRYS = 2

    ''' <summary>
    ''' Marker stored in VeltaLiaCloudShares.CloudFileShareID for shares with no Box item. The SQL in
    ''' ClearBoxInformationFromFile and GetStudioFileCloudShareIDsUpdatedSinceLastSync spells it as
    ''' a literal, so a change here must be made there too.
    ''' </summary>
    Public Const NOT_CREATED As String = "Not Created"

    ''' <summary>
    ''' The Box.com URLs for uploading new and versions of files. Note these are different from the rest.
    ''' </summary>
    ''' <remarks></remarks>
    Const UPLOAD_NEW_URL As String = "https://upload.box.com/api/2.0/files/content"
    ''' <summary>
    ''' {0} is replaced with the file id through String.Format in UploadFileVersion.
    ''' </summary>
    Const UPLOAD_VERSION_URL As String = "https://upload.box.com/api/2.0/files/{0}/content"

    ''' <summary>
    ''' The Box.com URL for authenticating.
    ''' </summary>
    ''' <remarks></remarks>
    Const AUTH_URL As String = "https://app.box.com/api/oauth2/token"

    ''' <summary>
    ''' The maximum time the application will wait for a response back from Box API
    ''' </summary>
    ''' <remarks></remarks>
    Const MAX_WAIT As Integer = 60

    ''' <summary>
    ''' The basic base URL used to communicate with Box.com API
    ''' </summary>
    ''' <remarks></remarks>
    Const BASE_URL As String = "https://api.box.com/"

    ''' <summary>
    ''' Raised after a login or refresh has produced new tokens and before they are saved, so
    ''' handlers receive them even if the save fails.
    ''' </summary>
    Public Event NewTokensAvailable As EventHandler(Of SwCloudAuthenticationAttributesEvent)

    ''' <summary>
    ''' The Tokens
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Tokens As SwBoxAuthenticationAttributes = Nothing

    ''' <summary>
    ''' Provides a data connection to the Studio Keeper SQL Server.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DbConnection As SwDbConnection = Nothing

    ''' <summary>
    ''' The Studio unique account ID for this Instance of Box.com
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CloudAccountId() As String = String.Empty

    ''' <summary>
    ''' The icon to be displayed if the authentication window appears. If null, the system icon will be used.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CancelIcon() As System.Drawing.Icon = Nothing

    ''' <summary>
    ''' The port number for the authentication server, where the temporary authentication token will be returned to.
    ''' </summary>
    ''' <remarks></remarks>
    Private Property BoxAuthenticationPort() As Int32 = 0

    ''' <summary>
    ''' The next stream position of the Box events feed.
    ''' </summary>
    ''' <remarks></remarks>
    Private Property NextStreamPosition() As String = String.Empty

    ''' <summary>
    ''' The proxy used for the web requests.
    ''' </summary>
    ''' <remarks></remarks>
    Private ProxySettings As IWebProxy = Nothing

    Public Sub New()
        ' This constructor loads nothing. DbConnection and CloudAccountId stay empty, so any call
        ' that reads or saves credentials or queries VeltaLiaCloudShares needs them set first.
        Tokens = New SwBoxAuthenticationAttributes()
    End Sub

    ''' <summary>
    ''' A validation failure returns early with strError set and Tokens left Nothing. Authorize
    ''' creates an empty Tokens if it is called later.
    ''' </summary>
    Public Sub New(intBoxAuthenticationPort As Int32, strCloudAccountId As String, conn As SwDbConnection, ByRef strError As String, boolAllowUserLogin As Boolean, Optional icoIcon As System.Drawing.Icon = Nothing, Optional proxy As IWebProxy = Nothing, Optional boolForceReauthentication As Boolean = False)

        BoxAuthenticationPort = intBoxAuthenticationPort

        If conn Is Nothing Then
            strError = "Database Connection cannot be nothing."
            Exit Sub
        End If

        If strCloudAccountId = String.Empty Then
            strError = "Cloud Account ID cannot be empty."
            Exit Sub
        End If

        CloudAccountId = strCloudAccountId
        DbConnection = conn
        CancelIcon = icoIcon
        ProxySettings = proxy

        ' Stored credentials and the saved event stream position come from the database before
        ' Authorize runs. An unexpired access token is then reused, and an expired one is
        ' refreshed with the stored refresh token instead of prompting the user.
        Dim attributes As SwBoxAuthenticationAttributes = GetAuthenticationAttributes(strError)
        If strError <> String.Empty Then Exit Sub
        Tokens = attributes
        NextStreamPosition = attributes.NextStreamPosition

        ' boolAllowUserLogin decides whether a missing or unrefreshable token may open the login
        ' window. When it is False, strError explains that the tokens must be renewed in Studio.
        Authorize(icoIcon, strError, boolAllowUserLogin, boolForceReauthentication)
        If strError <> String.Empty Then Exit Sub

    End Sub

    ''' <summary>
    ''' Creates a new folder in a Parent Folder
    ''' </summary>
    ''' <param name="strFolderName">The Folder Name</param>
    ''' <param name="strParentId">The Parent Folder ID</param>
    ''' <param name="strError">Error String</param>
    ''' <returns>The new folder class</returns>
    ''' <remarks></remarks>
    Public Function CreateNewFolder(strFolderName As String, strParentId As String, ByRef strError As String) As SwBoxFolder

        Dim theNewFolder As SwBoxFolder = Nothing

        If strFolderName = String.Empty Then
            strError = "New folder name missing"
            Exit Function
        End If

        If strParentId = String.Empty Then
            strError = "Parent folder ID is missing"
            Exit Function
        End If

        Dim newFolder As New SwBoxFolderCreateParameters()
        newFolder.Name = strFolderName
        newFolder.Parent = New SwBoxMiniFolder()
        newFolder.Parent.Id = strParentId
        newFolder.Id = strParentId

        Dim strNewFolder As String = SwJson.SerializeJson(newFolder, strError)
        If strError <> String.Empty Then Exit Function

        ' If a folder with this name already exists in the parent, Box answers 409. Communicate
        ' then deletes that folder recursively, with everything in it, and sends the create again.
        theNewFolder = SendToBoxWebService(Of SwBoxFolder)(TransactionType.CreateFolder, String.Empty, String.Empty, strNewFolder, String.Empty, strError)
        If strError <> String.Empty Then Return theNewFolder

        Return theNewFolder

    End Function

    ''' <summary>
    ''' Deletes a given folder
    ''' </summary>
    ''' <param name="strFolderId">The Folder ID</param>
    ''' <param name="strError">Error</param>
    ''' <param name="strETag">ETag</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteFolder(strFolderId As String, ByRef strError As String, Optional strETag As String = "") As Boolean

        Dim returnValue As Boolean = False
        Dim strResult As String = String.Empty

        ' recursive=true lets Box delete a folder that still has contents.
        Dim strUri = BuildUri(TransactionType.DeleteFolder, strFolderId, "?recursive=true", strError)
        If strError <> String.Empty Then Exit Function

        strResult = Communicate(TransactionType.DeleteFolder, strUri, String.Empty, strETag, strError)
        If strError <> String.Empty Then Exit Function

        ' A successful DELETE returns no body, so an empty response means success. A body returned
        ' without an error yields False.
        returnValue = (strResult = String.Empty)
        Return returnValue

    End Function

    ''' <summary>
    ''' Returns a listing of files and folders in the root folder. Call the GetFolder function with the folder id to obtain further information on each folder. This information can be filtered using the GetFiles function below. 
    ''' </summary>
    ''' <param name="strError">The error message if an error occurred</param>
    ''' <returns>The Folder Results Box Class</returns>
    ''' <remarks></remarks>
    Public Function GetAllFiles(ByRef strError As String) As SwBoxMiniFolderList
        ' "0" is the id Box gives every account's root folder.
        Return GetFolders("0", strError)
    End Function

    ''' <summary>
    ''' Returns all folders for a given folder id. If no top folder id is entered in the store record, it will be the root.
    ''' </summary>
    ''' <param name="strFolderId">The Folder ID of the folder we are trying to examine</param>
    ''' <param name="strError">The error message if an error occured</param>
    ''' <returns>The Folder List</returns>
    ''' <remarks></remarks>
    Public Function GetFolders(strFolderId As String, ByRef strError As String) As SwBoxMiniFolderList

        Dim lstFolders As SwBoxMiniFolderList = Nothing

        ' The folder response carries only the first page of its items. ItemCollection.TotalCount
        ' gives how many exist in all.
        Dim theFolder As SwBoxFolder = SendToBoxWebService(Of SwBoxFolder)(TransactionType.Folder, strFolderId, String.Empty, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        ' Returns Nothing when the folder response has no item collection.
        If theFolder.ItemCollection IsNot Nothing Then

            'Handle offsets.
            If theFolder.ItemCollection.Entries IsNot Nothing AndAlso theFolder.ItemCollection.TotalCount > theFolder.ItemCollection.Entries.Count Then
                ' Each request asks for the next offset, and its entries are appended until the
                ' list reaches TotalCount. With TotalCount 250 and 100 entries per page, requests
                ' go out at offsets 100 and 200, and the list ends at 250.
                Dim intOffset As Integer = theFolder.Offset
                lstFolders = New SwBoxMiniFolderList
                Do While lstFolders.Count < theFolder.ItemCollection.TotalCount

                    For Each aF As SwBoxMiniFolder In theFolder.ItemCollection.Entries
                        lstFolders.Add(aF)
                    Next
                    intOffset += theFolder.ItemCollection.Entries.Count

                    'Get the next bunch of records
                    theFolder = SendToBoxWebService(Of SwBoxFolder)(TransactionType.Folder, strFolderId, "?offset=" + intOffset.ToString(), String.Empty, String.Empty, strError)
                    ' A failed page stops the loop, and the entries gathered so far are returned
                    ' with strError set.
                    If strError <> String.Empty Then Exit Do
                Loop
            ElseIf theFolder.ItemCollection.Entries Is Nothing Then
                lstFolders = New SwBoxMiniFolderList
            Else
                lstFolders = theFolder.ItemCollection.Entries
            End If
        End If

        Return lstFolders

    End Function

    ''' <summary>
    ''' Gets the folder items for a given folder ID
    ''' </summary>
    ''' <param name="strFolderId">The folder ID</param>
    ''' <param name="strError">Error String</param>
    ''' <returns>The Mini Folder List</returns>
    ''' <remarks></remarks>
    Public Function GetFolderItems(strFolderId As String, ByRef strError As String) As SwBoxMiniFolderList

        Dim lstFolders As SwBoxMiniFolderList = Nothing
        ' "/items" reads the folder's item listing, which is paged the same way.
        Dim returnValue As SwBoxPathCollection = SendToBoxWebService(Of SwBoxPathCollection)(TransactionType.Folder, strFolderId, "/items", String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        'Handle offsets.
        If returnValue.Entries IsNot Nothing AndAlso returnValue.TotalCount > returnValue.Entries.Count Then
            Dim intOffset As Integer = returnValue.Offset
            lstFolders = New SwBoxMiniFolderList
            Do While lstFolders.Count < returnValue.TotalCount

                For Each aF As SwBoxMiniFolder In returnValue.Entries
                    lstFolders.Add(aF)
                Next
                intOffset += returnValue.Entries.Count

                'Get the next bunch of records
                returnValue = SendToBoxWebService(Of SwBoxPathCollection)(TransactionType.Folder, strFolderId, "/items?offset=" + intOffset.ToString(), String.Empty, String.Empty, strError)
                If strError <> String.Empty Then Exit Do
            Loop
        Else
            ' When everything fit in one response, its entry list is returned as is, which may be
            ' Nothing.
            lstFolders = returnValue.Entries
        End If

        Return lstFolders

    End Function

    ''' <summary>
    ''' Returns the folder information and permissions.
    ''' </summary>
    ''' <param name="strFolderId">The folder ID. If zero, returns the root folder.</param>
    ''' <param name="strError">The error message if an error occurred</param>
    ''' <returns>The Folder Box Class</returns>
    ''' <remarks>Since this runs a request twice, permissions only show if the call is issued to the owner the file</remarks>
    Public Function GetFolderInformation(strFolderId As String, ByRef strError As String) As SwBoxFolder

        Dim theFolder As SwBoxFolder = Nothing

        ' Two requests are made: the plain folder, then ?fields=permissions, which returns only
        ' that field.
        theFolder = SendToBoxWebService(Of SwBoxFolder)(TransactionType.Folder, strFolderId, String.Empty, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Return theFolder

        Dim per As SwBoxField = SendToBoxWebService(Of SwBoxField)(TransactionType.Folder, strFolderId, "?fields=permissions", String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Return theFolder

        If Not per Is Nothing AndAlso Not theFolder Is Nothing Then
            ' A folder without permissions gets an empty SwBoxPermissions, so callers need not
            ' test for Nothing.
            If per.Permissions Is Nothing Then
                theFolder.Permissions = New SwBoxPermissions
            Else
                theFolder.Permissions = per.Permissions
            End If
        End If

        Return theFolder

    End Function

    ''' <summary>
    ''' Gets the folders with modified contents, based on the given date range
    ''' </summary>
    ''' <param name="dateStart">The start date</param>
    ''' <param name="dateEnd">The End Date</param>
    ''' <param name="strError">The error message if an error occurred</param>
    ''' <returns>The Attributes List</returns>
    ''' <remarks></remarks>
    Public Function GetFoldersWithModifiedContents(dateStart As Date, dateEnd As Date, ByRef strError As String) As SwBoxAttributesList

        'Get all files modified between the start and end date.
        Dim strdata = "?query=Studio&updated_at_range="
        Dim theFilesCollection As SwBoxSearchResults
        Dim theSelectedFiles As SwBoxAttributesList = Nothing

        ' Both dates are required. An empty date ends the call before any request is made.
        If SwDate.IsEmptyDate(dateEnd) OrElse SwDate.IsEmptyDate(dateStart) Then
            strError = "Dates cannot be empty"
            Exit Function
        End If

        ' The query becomes ?query=Studio&updated_at_range=<start>,<end>, so only items matching
        ' the term Studio are searched.
        strdata += HttpUtility.UrlEncode(ConvertDateForBox(dateStart, strError))
        If strError <> String.Empty Then Exit Function
        strdata += ","
        strdata += HttpUtility.UrlEncode(ConvertDateForBox(dateEnd, strError))
        If strError <> String.Empty Then Exit Function

        theFilesCollection = SendToBoxWebService(Of SwBoxSearchResults)(TransactionType.Search, String.Empty, strdata, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        ' A search with no hits yields an empty list, not Nothing.
        If theFilesCollection.Entries Is Nothing Then
            theSelectedFiles = New SwBoxAttributesList
        Else
            theSelectedFiles = theFilesCollection.Entries
        End If

        'Handle offsets.
        If theFilesCollection.Entries IsNot Nothing AndAlso theFilesCollection.TotalCount > theFilesCollection.Entries.Count Then
            Dim theTempFilesCollection As SwBoxSearchResults = Nothing
            Dim intOffset As Integer = theFilesCollection.Offset + theFilesCollection.Entries.Count
            Do
                theTempFilesCollection = SendToBoxWebService(Of SwBoxSearchResults)(TransactionType.Search, String.Empty, strdata & "&offset=" & intOffset.ToString(), String.Empty, String.Empty, strError)
                If strError <> String.Empty OrElse theTempFilesCollection Is Nothing OrElse theTempFilesCollection.Entries Is Nothing OrElse theTempFilesCollection.Entries.Count = 0 Then Exit Do
                For Each aF As SwBoxAttributes In theTempFilesCollection.Entries
                    theSelectedFiles.Add(aF)
                Next
                intOffset += theTempFilesCollection.Entries.Count
            Loop Until theTempFilesCollection.TotalCount <= intOffset
        End If

        Return theSelectedFiles

    End Function

    ''' <summary>
    ''' Updates all information for a one or more users or groups who have access to the share, including both people who are specifically invited to collaborate, and people who are accessing the share through a Company or Public access.
    ''' </summary>
    ''' <param name="strFolderId">The Folder Id</param>
    ''' <param name="updateParameters">The Box Folder Update Information</param>
    ''' <param name="strError">The error message if an error occurred</param>
    ''' <param name="strETag">The ETag. Optional</param>
    ''' <returns>The updated folder information</returns>
    ''' <remarks></remarks>
    Public Function UpdateFolderInformation(strFolderId As String, updateParameters As SwBoxFolderUpdateParameters, ByRef strError As String, Optional strETag As String = "") As SwBoxFolder

        Dim theFolder As SwBoxFolder = Nothing
        Dim uploadString As String = SwJson.SerializeJson(updateParameters, strError)
        If strError <> String.Empty Then Exit Function

        ' Only the serialized fields are sent with PUT. A non-empty ETag is sent as If-Match, and
        ' Box answers 412 if the folder has changed since it was read.
        theFolder = SendToBoxWebService(Of SwBoxFolder)(TransactionType.UpdateFolderInformation, strFolderId, String.Empty, uploadString, strETag, strError)
        If strError <> String.Empty Then Return theFolder

        Return theFolder

    End Function

    ''' <summary>
    ''' Shares the folder with the given access method
    ''' </summary>
    ''' <param name="strFolderId">The folder ID</param>
    ''' <param name="strError">The Error</param>
    ''' <param name="intAccess">The Access Type. Defaults to open</param>
    ''' <returns>The Folder Box Class</returns>
    ''' <remarks></remarks>
    Public Function ShareFolder(strFolderId As String, ByRef strError As String, Optional intAccess As SwBoxAccessTypes = SwBoxAccessTypes.open) As SwBoxFolder

        ' Unknown is the enum's zero value, so an unset access type is refused before any request.
        If intAccess = SwBoxAccessTypes.Unknown Then
            strError = "Invalid folder access code - " & intAccess
            Exit Function
        End If

        Dim theSharableLink As New SwBoxCreateSharedLink()
        theSharableLink.Access = intAccess

        'Data String
        Dim dataString As String = SwJson.SerializeJson(theSharableLink, strError)
        If strError <> String.Empty Then Exit Function
        ' Box expects the link settings under the item's shared_link property, so the serialized
        ' link becomes {"shared_link": <link>} in the PUT body.
        dataString = "{""shared_link"": " + dataString + "}"

        'Send the command to share on the box folder.
        Dim theNewFolder As SwBoxFolder = SendToBoxWebService(Of SwBoxFolder)(TransactionType.UpdateFolderInformation, strFolderId, String.Empty, dataString, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        Return theNewFolder

    End Function

    ''' <summary>
    ''' Sends a command to turn a shared link to a folder off
    ''' </summary>
    ''' <param name="strFolderId">The Folder ID</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The udpated folder contents</returns>
    ''' <remarks></remarks>
    Public Function UnShareFolder(strFolderId As String, ByRef strError As String) As SwBoxFolder

        ' Setting shared_link to null in the PUT removes the folder's shared link.
        Dim dataString As String = "{""shared_link"" : null}"

        Dim theNewFolder As SwBoxFolder = SendToBoxWebService(Of SwBoxFolder)(TransactionType.UpdateFolderInformation, strFolderId, String.Empty, dataString, String.Empty, strError)
        If strError <> String.Empty Then Return theNewFolder

        Return theNewFolder

    End Function

    ''' <summary>
    ''' Adds a user as a collaborator to a given folder.
    ''' </summary>
    ''' <param name="strFolderId">The Folder ID</param>
    ''' <param name="strUserId">The Box user ID</param>
    ''' <param name="intRole">The collaboration role</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The created collaboration</returns>
    ''' <remarks></remarks>
    Public Function AddUserCollaborationToFolder(strFolderId As String, strUserId As String, intRole As SwBoxCollaborationRole, ByRef strError As String) As SwBoxCollaboration

        Dim theCollaboration As SwBoxCollaboration = Nothing
        Dim newCollaboration As New SwBoxCollaborationAdd()

        If strFolderId = String.Empty Then
            strError = "Folder Id cannot be empty."
            Exit Function
        End If

        If strUserId = String.Empty Then
            strError = "User Id cannot be empty."
            Exit Function
        End If

        ' The collaboration body names the folder and the user it is shared with. The role sets
        ' that user's permission level.
        newCollaboration.Item = New SwBoxCollaborationFolder()
        newCollaboration.Item.ID = strFolderId
        newCollaboration.Item.Type = "folder"
        newCollaboration.AccessibleBy = New SwBoxCollaborationAccess()
        newCollaboration.AccessibleBy.ID = strUserId
        newCollaboration.AccessibleBy.Type = SwBoxCollaborationAccessType.user
        newCollaboration.Role = intRole

        Dim strNewCollaboration As String = SwJson.SerializeJson(newCollaboration, strError)
        If strError <> String.Empty Then Exit Function

        theCollaboration = SendToBoxWebService(Of SwBoxCollaboration)(TransactionType.AddCollaborations, String.Empty, String.Empty, strNewCollaboration, String.Empty, strError)
        If strError <> String.Empty Then
            ' Any 400 from this call is reported as an existing collaboration, and Box's own error
            ' text is replaced.
            If strError.Contains("(400) Bad Request") Then strError = "The user is already a collaborator to this folder."
        End If

        Return theCollaboration

    End Function

    ''' <summary>
    ''' Adds a user as a collaborator to a given folder, passing the user's login as well.
    ''' </summary>
    ''' <param name="strFolderId">The Folder ID</param>
    ''' <param name="strLogin">The user's login</param>
    ''' <param name="strUserId">The Box user ID</param>
    ''' <param name="intRole">The collaboration role</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The created collaboration</returns>
    ''' <remarks></remarks>
    Public Function AddUserCollaborationToFolder(strFolderId As String, strLogin As String, strUserId As String, intRole As SwBoxCollaborationRole, ByRef strError As String) As SwBoxCollaboration

        Dim theCollaboration As SwBoxCollaboration = Nothing
        Dim newCollaboration As New SwBoxCollaborationAdd()

        If strFolderId = String.Empty Then
            strError = "Folder Id cannot be empty."
            Exit Function
        End If

        If strUserId = String.Empty Then
            strError = "User Id cannot be empty."
            Exit Function
        End If

        newCollaboration.Item = New SwBoxCollaborationFolder()
        newCollaboration.Item.ID = strFolderId
        newCollaboration.Item.Type = "folder"
        newCollaboration.AccessibleBy = New SwBoxCollaborationAccess()
        newCollaboration.AccessibleBy.ID = strUserId
        newCollaboration.AccessibleBy.Type = SwBoxCollaborationAccessType.user
        ' This overload also sends the user's login with the id.
        newCollaboration.AccessibleBy.Login = strLogin
        newCollaboration.Role = intRole

        Dim strNewCollaboration As String = SwJson.SerializeJson(newCollaboration, strError)
        If strError <> String.Empty Then Exit Function

        theCollaboration = SendToBoxWebService(Of SwBoxCollaboration)(TransactionType.AddCollaborations, String.Empty, String.Empty, strNewCollaboration, String.Empty, strError)
        If strError <> String.Empty Then
            If strError.Contains("(400) Bad Request") Then strError = "The user is already a collaborator to this folder."
        End If

        Return theCollaboration

    End Function

    ''' <summary>
    ''' Terminates the collaboration on a given folder.
    ''' </summary>
    ''' <param name="strCollborationId">The Collaboration ID</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Public Function RemoveFolderCollaboration(strCollborationId As String, strError As String) As Boolean

        Dim returnValue As Boolean = False
        Dim strResult As String = String.Empty

        ' The collaboration id, not the folder id, identifies what is removed.
        Dim strUri = BuildUri(TransactionType.RemoveCollaboration, strCollborationId, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        strResult = Communicate(TransactionType.RemoveCollaboration, strUri, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        returnValue = (strResult = String.Empty)
        Return returnValue

    End Function

    ''' <summary>
    ''' Gets the collaborations in box for a given folder
    ''' </summary>
    ''' <param name="strFolderId">The Folder ID</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The Box folder collaboratios</returns>
    ''' <remarks></remarks>
    Public Function GetFolderCollaborations(strFolderId As String, ByRef strError As String) As SwBoxCollaborationsFolder

        Dim theCollaborations As SwBoxCollaborationsFolder = Nothing
        If strFolderId = String.Empty Then
            strError = "Folder Id cannot be empty."
            Exit Function
        End If

        ' Collaborations are read through the folder path 2.0/folders/{id}/collaborations.
        theCollaborations = SendToBoxWebService(Of SwBoxCollaborationsFolder)(TransactionType.Collaborations, strFolderId, "/collaborations", String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Return theCollaborations

        Return theCollaborations

    End Function

    '''FILES        
    ''' <summary>
    ''' Returns a single file in the Box account. Unfortunately, this API does not return whether the file is shared or not. The ShareFile method will return that information.
    ''' </summary>
    ''' <param name="strFileId">The File ID</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The Box File Class</returns>
    ''' <remarks></remarks>
    Public Function GetFileInformation(strFileId As String, ByRef strError As String) As SwBoxFile

        Dim theFile As SwBoxFile = Nothing

        ' Three requests are made: the file, its permissions, then its tags. If the permissions
        ' request returns nothing, the file comes back without permissions or tags.
        theFile = SendToBoxWebService(Of SwBoxFile)(TransactionType.File, strFileId, String.Empty, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Return theFile

        '1. Get permissions.
        Dim per As SwBoxField = SendToBoxWebService(Of SwBoxField)(TransactionType.File, strFileId, "?fields=permissions", String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Return theFile

        If per Is Nothing OrElse theFile Is Nothing Then Return theFile
        If per.Permissions Is Nothing Then
            theFile.Permissions = New SwBoxPermissions
        Else
            theFile.Permissions = per.Permissions
        End If

        'Get the tags separately because they generate an error otherwise.
        per = SendToBoxWebService(Of SwBoxField)(TransactionType.File, strFileId, "?fields=tags", String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Return theFile

        If Not per Is Nothing Then
            If per.Tags Is Nothing Then
                theFile.Tags = New SwBoxTags
            Else
                theFile.Tags = per.Tags
            End If
        End If

        Return theFile

    End Function

    ''' <summary>
    ''' Gets rid of all Box.com file ids associated with a given file id.
    ''' </summary>
    ''' <param name="strFileId">The File ID</param>
    ''' <param name="strError">The Error</param>
    ''' <remarks></remarks>
    Private Sub ClearBoxInformationFromFile(strFileId As String, ByRef strError As String)

        ' There is nothing to clear for an empty id or one already reset to the marker.
        If strFileId = String.Empty OrElse strFileId = NOT_CREATED Then Exit Sub

        ' Every share pointing at this Box file is reset to the NOT_CREATED marker.
        Dim strSql = String.Format("UPDATE VeltaLiaCloudShares SET CloudFileShareID = 'Not Created' WHERE CloudFileShareID = {0}", SwString.StrSql(strFileId))

        DbConnection.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then Exit Sub

    End Sub

    ''' <summary>
    ''' Updates the given file information on the server with the given parameters passed back from the user.
    ''' </summary>
    ''' <param name="strFileId">The File ID to be updated</param>
    ''' <param name="fileParams">The new file parameters</param>
    ''' <param name="strError">The error status</param>
    ''' <param name="strETag">The ETag. Optional</param>
    ''' <returns>The updated file information</returns>
    ''' <remarks></remarks>
    Public Function UpdateFileInformation(strFileId As String, fileParams As SwBoxUpdateParameters, ByRef strError As String, Optional strETag As String = "") As SwBoxFile

        Dim theFile As SwBoxFile = Nothing
        Dim uploadString As String = SwJson.SerializeJson(fileParams, strError)
        If strError <> String.Empty Then Exit Function

        ' A non-empty ETag is sent as If-Match, so Box refuses the update with 412 if the file has
        ' changed since it was read.
        theFile = SendToBoxWebService(Of SwBoxFile)(TransactionType.UpdateFileInformation, strFileId, String.Empty, uploadString, strETag, strError)
        If strError <> String.Empty Then Return theFile

        Return theFile

    End Function

    ''' <summary>
    ''' Checks whether a file can be uploaded into the given folder.
    ''' </summary>
    ''' <param name="strFileName">The File Name</param>
    ''' <param name="strParentFolderId">The Parent Folder ID</param>
    ''' <param name="strError">The Error</param>
    ''' <param name="intFileSize">Optional. The file size</param>
    ''' <returns>The Box Upload File Attributes</returns>
    ''' <remarks></remarks>
    Public Function PreFlightCheck(strFileName As String, strParentFolderId As String, ByRef strError As String, Optional intFileSize As Int32 = 0) As SwBoxUploadFileAttributes

        Dim boolIsReadyToUpload As Boolean = False

        'Create the Preflight Check
        Dim thePreFlight As New SwBoxPreFlightAttributes
        thePreFlight.Parent = New SwBoxMiniFolder
        thePreFlight.Parent.Id = strParentFolderId
        thePreFlight.Name = strFileName
        ' The size goes to Box as text. The default 0 is sent when the caller does not know the
        ' size.
        thePreFlight.Size = intFileSize.ToString

        Dim strPreFlightUpload As String = SwJson.SerializeJson(thePreFlight, strError)
        If strError <> String.Empty Then Exit Function

        ' With UploadFile and "/content", BuildUri gives 2.0/files/content on BASE_URL.
        ' Communicate sends it as an OPTIONS request with the JSON description, which is Box's
        ' pre-flight check. A 409 for an existing file of that name makes Communicate delete the
        ' file and check again.
        Dim theUploadCheck As SwBoxUploadFileAttributes = SendToBoxWebService(Of SwBoxUploadFileAttributes)(TransactionType.UploadFile, String.Empty, "/content", strPreFlightUpload, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        Return theUploadCheck

    End Function

    ''' <summary>
    ''' Deletes a given file
    ''' </summary>
    ''' <param name="strFileId">The File ID</param>
    ''' <param name="strError">The Error String</param>
    ''' <param name="strETag">The ETag. Optional</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Public Function DeleteFile(strFileId As String, ByRef strError As String, Optional strETag As String = "") As Boolean

        Dim returnValue As Boolean = False
        Dim strResult As String = String.Empty

        ' When an ETag is given, it is sent as If-Match so that a file changed since it was read
        ' is not deleted.
        Dim strUri = BuildUri(TransactionType.DeleteFile, strFileId, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        strResult = Communicate(TransactionType.DeleteFile, strUri, String.Empty, strETag, strError)
        If strError <> String.Empty Then Exit Function

        returnValue = (strResult = String.Empty)
        Return returnValue

    End Function

    ''' <summary>
    ''' Uploads a new version of an existing file in a users account.
    ''' </summary>
    ''' <param name="strFileId">The File ID to be overwritten.</param>
    ''' <param name="strEtag">The Etag of the file that is overwritten</param>
    ''' <param name="strFileName">The file name </param>
    ''' <param name="byteFile">The bytes describing the file</param>
    ''' <param name="strError">The Error string</param>
    ''' <returns>The Upload Results</returns>
    ''' <remarks></remarks>
    Public Function UploadFileVersion(strFileId As String, strEtag As String, strFileName As String, byteFile As Byte(), ByRef strError As String) As SwBoxUploadFileResults

        Dim theUploadResults As SwBoxUploadFileResults = Nothing

        ' All three values are required: the id forms the URL, and the ETag goes into If-Match.
        If strFileName = String.Empty Then
            strError = "Upload File Version - Filename cannot be empty."
            Exit Function
        End If

        If strEtag = String.Empty Then
            strError = "Upload File Version - E Tag cannot be empty."
            Exit Function
        End If

        If strFileId = String.Empty Then
            strError = "Upload File Version - File Id cannot be empty."
            Exit Function
        End If

        Dim strResult As String = String.Empty
        ' The status of the last failed attempt; it stays Unused until an exception is caught.
        Dim intErrorCode As Net.HttpStatusCode = HttpStatusCode.Unused
        Dim intErrorNumber As Int32 = 0
        Dim boolMasterError As Boolean

        ' Each attempt builds a new boundary and request, because an HttpWebRequest is sent only
        ' once. After a 401 the next attempt picks up the Tokens.TokenAccess refreshed by
        ' GetWebExceptionMessage.
        Do

            'Set aside the boundary.
            Dim boundary As Guid = Guid.NewGuid()

            'We need to define a URL and write it into the request object.
            Dim strUploadNewFileToUrl As String = String.Format(UPLOAD_VERSION_URL, strFileId)

            'Define the request object.
            Dim WebRequestObject As HttpWebRequest = CType(WebRequest.Create(strUploadNewFileToUrl), HttpWebRequest)

            'Set the HTTP method, header parameters and corresponding values including multipart form data start, and boundary
            WebRequestObject.Headers.Add("Authorization", "Bearer " & Tokens.TokenAccess)
            ' If-Match makes Box refuse the new version with 412 when the file has changed since
            ' strEtag was read.
            WebRequestObject.Headers.Add("If-Match", strEtag)
            WebRequestObject.Proxy = ProxySettings
            WebRequestObject.Method = "POST"
            WebRequestObject.ContentType = "multipart/form-data; boundary=" & boundary.ToString() & vbCrLf & vbCrLf

            'Define the message body "header" details.  The header for the payload.
            Dim strhdrfile As String = vbCrLf & "--" & boundary.ToString & vbCrLf
            strhdrfile += "Content-Disposition: form-data; name=""filename""; filename=""" & strFileName & """" & vbCrLf
            strhdrfile += "Content-Type: application/octet-stream" & vbCrLf & vbCrLf
            Dim byteHeaderFile() As Byte = System.Text.Encoding.UTF8.GetBytes(strhdrfile)

            'Define the message body "footer" details.
            Dim strfooter As String = vbCrLf & "--" & boundary.ToString & "--" & vbCrLf
            ' The footer is CRLF, --, the 36-character GUID, -- and CRLF: 44 bytes.
            Dim byteFooter() As Byte = System.Text.Encoding.ASCII.GetBytes(strfooter)

            'Load "header and file and footer" into the web request.
            WebRequestObject.ContentLength = byteHeaderFile.Length
            ' ContentLength must match the bytes written below exactly. A 150-byte header, a
            ' 1,000-byte file and the 44-byte footer give 1,194.
            WebRequestObject.ContentLength += byteFile.Length
            WebRequestObject.ContentLength += byteFooter.Length

            Try

                'Send the request by getting the request stream.
                Using requestStream As Stream = WebRequestObject.GetRequestStream()

                    'Load the dataafile.
                    requestStream.Write(byteHeaderFile, 0, byteHeaderFile.Length)
                    ' The write order must match the ContentLength sum: header, file, footer.
                    requestStream.Write(byteFile, 0, byteFile.Length)
                    requestStream.Write(byteFooter, 0, byteFooter.Length)
                End Using

                'Get the response by asking for it, forcing it in uhh I mean converting the response to an HttpWebResponse, making the next step a cinchio.
                Using theResponse As HttpWebResponse = TryCast(WebRequestObject.GetResponse(), HttpWebResponse)
                    Using responseStream As Stream = theResponse.GetResponseStream()
                        Using streamReader As New StreamReader(responseStream, System.Text.Encoding.UTF8)

                            'Read back the response into the Json string.
                            strResult = streamReader.ReadToEnd()

                        End Using
                    End Using
                End Using

            Catch ex As WebException

                'This is a web exception.
                strError = "Upload File Version Failure: " & ex.Message
                strError &= vbCrLf & GetWebExceptionMessage(ex, intErrorCode)
                ' Only a 401 is retried. Any other failure ends the call at once, returning
                ' Nothing with strError set.
                If intErrorCode <> HttpStatusCode.Unauthorized Then Exit Function
                intErrorNumber += 1

            End Try

            ' Repeats only after a 401, while fewer than UNAUTHORIZED_TRYS attempts have failed.
            boolMasterError = (intErrorCode = HttpStatusCode.Unauthorized AndAlso intErrorNumber < UNAUTHORIZED_TRYS)

        Loop While boolMasterError

        theUploadResults = SwJson.DeserializeJson(Of SwBoxUploadFileResults)(strResult, strError)
        If strError <> String.Empty Then Return theUploadResults

        Return theUploadResults

    End Function

    ''' <summary>
    ''' Uploads a new file into the given folder.
    ''' </summary>
    ''' <param name="strFileName">The File Name</param>
    ''' <param name="strParentFolderId">The Parent Box Folder</param>
    ''' <param name="byteFile">The File byte information</param>
    ''' <param name="strError">The Error message if any</param>
    ''' <param name="intFileSize">Optional. The file size</param>
    ''' <returns>The Upload Results</returns>
    ''' <remarks></remarks>
    Public Function UploadNewFile(strFileName As String, strParentFolderId As String, byteFile As Byte(), ByRef strError As String, Optional intFileSize As Int32 = 0) As SwBoxUploadFileResults

        Dim theUploadResults As SwBoxUploadFileResults = Nothing

        If strFileName = String.Empty Then
            strError = "Upload New File - Filename cannot be empty."
            Exit Function
        End If

        If strParentFolderId = String.Empty Then
            strError = "Upload New File - Parent Folder Id cannot be empty."
            Exit Function
        End If

        'Do the preflight check. This method will call for a new access code in case the information stored therein has expired.
        PreFlightCheck(strFileName, strParentFolderId, strError, intFileSize)
        ' The pre-flight result is discarded, and only its error stops the upload. A 409 during
        ' the check makes Communicate delete the same-named file already in the folder, so the
        ' upload below arrives as a new file.
        If strError <> String.Empty Then Exit Function

        Dim strResult As String = String.Empty
        Dim intErrorCode As Net.HttpStatusCode = HttpStatusCode.Unused
        Dim intErrorNumber As Int32 = 0
        Dim boolMasterError As Boolean

        Do

            'Set aside the boundary.
            Dim boundary As Guid = Guid.NewGuid()

            'Define the request object.
            Dim WebRequestObject As HttpWebRequest = CType(WebRequest.Create(UPLOAD_NEW_URL), HttpWebRequest)

            'Set the HTTP method, header parameters and corresponding values including multipart form data start, and boundary
            WebRequestObject.Proxy = ProxySettings
            WebRequestObject.Headers.Add("Authorization", "Bearer " & Tokens.TokenAccess)
            WebRequestObject.Method = "POST"
            WebRequestObject.ContentType = "multipart/form-data; boundary=" & boundary.ToString() & vbCrLf & vbCrLf

            'Define the message body "header" details.  The header for the payload.
            Dim strhdrfile As String = vbCrLf & "--" & boundary.ToString & vbCrLf
            strhdrfile += "Content-Disposition: form-data; name=""filename""; filename=""" & strFileName & """" & vbCrLf
            strhdrfile += "Content-Type: application/octet-stream" & vbCrLf & vbCrLf
            Dim byteHeaderFile() As Byte = System.Text.Encoding.UTF8.GetBytes(strhdrfile)

            'Define the message body first "header" details. 
            Dim strHdrParentFolderId As String = vbCrLf & "--" & boundary.ToString & vbCrLf
            strHdrParentFolderId += "Content-Disposition: form-data; name=""parent_id""" & vbCrLf & vbCrLf
            strHdrParentFolderId += strParentFolderId & vbCrLf
            ' The parts go in the order file, parent_id, closing boundary. The parent_id part
            ' starts with the CRLF that also ends the file part, so the footer here has no leading
            ' CRLF and is 42 bytes.
            Dim byteHeaderParentFolderId() As Byte = System.Text.Encoding.ASCII.GetBytes(strHdrParentFolderId)

            'Define the message body "footer" details.
            Dim strfooter As String = "--" & boundary.ToString & "--" & vbCrLf
            Dim byteFooter() As Byte = System.Text.Encoding.ASCII.GetBytes(strfooter)

            'Load "header and file and footer" into the web request.
            WebRequestObject.ContentLength = byteHeaderFile.Length
            ' ContentLength counts all four pieces, which are written below in the same order.
            WebRequestObject.ContentLength += byteFile.Length
            WebRequestObject.ContentLength += byteHeaderParentFolderId.Length
            WebRequestObject.ContentLength += byteFooter.Length

            Try

                'Send the request by getting the request stream.
                Using requestStream As Stream = WebRequestObject.GetRequestStream()

                    'Load the data
                    requestStream.Write(byteHeaderFile, 0, byteHeaderFile.Length)
                    requestStream.Write(byteFile, 0, byteFile.Length)
                    requestStream.Write(byteHeaderParentFolderId, 0, byteHeaderParentFolderId.Length)
                    requestStream.Write(byteFooter, 0, byteFooter.Length)
                    requestStream.Close()
                End Using

                'Get the response by asking for it, forcing it in uhh I mean converting the response to an HttpWebResponse, making the next step a cinchio.
                Using theResponse As HttpWebResponse = TryCast(WebRequestObject.GetResponse(), HttpWebResponse)
                    Using responseStream As Stream = theResponse.GetResponseStream()
                        Using streamReader As New StreamReader(responseStream, System.Text.Encoding.UTF8)

                            'Read back the response into the Json string.
                            strResult = streamReader.ReadToEnd()

                        End Using
                    End Using
                End Using

            Catch ex As WebException

                'This is a web exception.
                strError = "File upload failure: " & ex.Message

                'Get the error exception from the web exception. If unauthorized, try increase the validity period by accessing the
                'refresh token.
                strError &= vbCrLf & GetWebExceptionMessage(ex, intErrorCode)
                ' Only a 401 is retried; any other failure returns Nothing with strError set.
                If intErrorCode <> HttpStatusCode.Unauthorized Then Exit Function
                intErrorNumber += 1

            End Try

            'Are we done with this loop?
            boolMasterError = intErrorCode = HttpStatusCode.Unauthorized AndAlso intErrorNumber < UNAUTHORIZED_TRYS

        Loop While boolMasterError

        'Convert Json to the result class.
        theUploadResults = SwJson.DeserializeJson(Of SwBoxUploadFileResults)(strResult, strError)
        If strError <> String.Empty Then Return theUploadResults

        Return theUploadResults

    End Function

    ''' <summary>
    ''' Downloads a file from Box.com to the specified path
    ''' </summary>
    ''' <param name="strFileId">The File ID</param>
    ''' <param name="strSavePath">The Save Path</param>
    ''' <param name="strError">An error message in case there is one</param>
    ''' <returns>True if success</returns>
    ''' <remarks></remarks>
    Public Function DownloadFile(strFileId As String, strSavePath As String, ByRef strError As String, Optional ByVal frmProgress As Aldenor.Windows.Forms.frmSwProgressForm = Nothing) As Boolean

        Dim boolSuccess As Boolean = False

        If strFileId = String.Empty Then
            strError = "Field Id can not be empty"
            Exit Function
        End If

        ' The error set here ends the call at the check after BuildUri, because BuildUri leaves
        ' strError untouched when it succeeds.
        If strSavePath = String.Empty Then strError = "Save path can not be empty"

        'Step 1. Get the redirect Url
        Dim strUrl = BuildUri(TransactionType.File, strFileId, "/content", strError)
        If strError <> String.Empty Then Exit Function

        Dim strResult As String = String.Empty
        Dim intErrorCode As Net.HttpStatusCode
        Dim theRequest As HttpWebRequest = Nothing

        Dim theResponse As HttpWebResponse = Nothing
        Dim intError As Int32 = 0
        Do
            ' A new request is built on every attempt, so a retry after a 401 carries the
            ' current access token.
            strError = String.Empty
            intErrorCode = HttpStatusCode.Unused
            theRequest = CType(WebRequest.Create(strUrl), HttpWebRequest)
            theRequest.Proxy = ProxySettings
            theRequest.Method = "GET"
            theRequest.Headers.Add("Authorization", "Bearer " & Tokens.TokenAccess)
            Try
                theResponse = TryCast(theRequest.GetResponse(), HttpWebResponse)
            Catch ex As WebException

                'Handle unauthorized attempts.
                strError = ex.Message
                strError &= GetWebExceptionMessage(ex, intErrorCode)
                If intErrorCode <> HttpStatusCode.Unauthorized Then Exit Function
                intError += 1

            End Try

        Loop Until intErrorCode <> HttpStatusCode.Unauthorized OrElse intError >= UNAUTHORIZED_TRYS

        ' After UNAUTHORIZED_TRYS 401 responses the call returns False with strError set.
        If intError >= UNAUTHORIZED_TRYS Then Exit Function

        'Do the download
        theRequest = CType(WebRequest.Create(theResponse.ResponseUri), HttpWebRequest)
        theRequest.Method = "GET"

        Try

            Using theDownloadResponse As HttpWebResponse = TryCast(theRequest.GetResponse(), HttpWebResponse)
                Using responseStream As Stream = theDownloadResponse.GetResponseStream()

                    Dim intCurrentPercent As Int32 = 0
                    Dim intLastPercent As Int32 = 0

                    ' VB array bounds are inclusive, so this buffer holds ContentLength + 1 bytes;
                    ' a 1,000-byte file gets 1,001. The loop therefore ends when Read returns 0,
                    ' not when iBytesToRead reaches 0. Only iTotalBytesRead bytes are written to
                    ' disk.
                    Dim abyBuffer As Byte() = New Byte(CType(theDownloadResponse.ContentLength, Int32)) {}
                    Dim iBytesToRead As Int32 = abyBuffer.Length
                    Dim iTotalBytesRead As Int32 = 0

                    ' ResetMainProgress(100) sets a 100-step bar. One step is added each time the
                    ' whole percentage changes.
                    If frmProgress IsNot Nothing Then
                        frmProgress.ResetMainProgress(100)
                        frmProgress.Show()
                    End If

                    While iBytesToRead > 0

                        'Read may return anything from 0 to iBytesToRead.
                        Dim iBytesRead As Int32 = responseStream.Read(abyBuffer, iTotalBytesRead, iBytesToRead)

                        'Break when the end of stream is reached.
                        If iBytesRead = 0 Then
                            Exit While
                        End If

                        iTotalBytesRead += iBytesRead
                        iBytesToRead -= iBytesRead

                        intLastPercent = intCurrentPercent
                        ' The share of bytes received, as a whole percentage: 250,000 of 1,000,000
                        ' bytes gives 25.
                        intCurrentPercent = CType(SwDouble.Divide(iTotalBytesRead, theDownloadResponse.ContentLength, 0) * 100, Int32)

                        If frmProgress IsNot Nothing AndAlso intLastPercent <> intCurrentPercent Then
                            frmProgress.MainMessage = String.Format("Downloaded {0:###,###,###,##0} bytes out of {1:###,###,###,##0}", iTotalBytesRead, theDownloadResponse.ContentLength)
                            frmProgress.IncrementMainProgress()
                            ' DoEvents lets the progress form repaint while the download runs on
                            ' the calling thread.
                            System.Windows.Forms.Application.DoEvents()
                        End If

                    End While

                    ' FileMode.Create replaces any file already at strSavePath.
                    Using theOutputFile As New IO.FileStream(strSavePath, IO.FileMode.Create, IO.FileAccess.Write)
                        theOutputFile.Write(abyBuffer, 0, iTotalBytesRead)
                        theOutputFile.Close()
                    End Using
                    responseStream.Close()
                    responseStream.Dispose()
                    theResponse.Close()
                    theDownloadResponse.Close()
                End Using
            End Using

        Catch ex As WebException

            strError = "File download failure: " & ex.Message
            strError &= GetWebExceptionMessage(ex, intErrorCode)
            Exit Function

        Finally
            theResponse.Close()
        End Try

        boolSuccess = True
        Return boolSuccess

    End Function

    ''' <summary>
    ''' Shares the file with the given access method
    ''' </summary>
    ''' <param name="strFileId">The file ID</param>
    ''' <param name="strError">The Error</param>
    ''' <param name="intAccess">The Access Type. Defaults to open</param>
    ''' <returns>The file Box Class</returns>
    ''' <remarks></remarks>
    Public Function ShareFile(strFileId As String, ByRef strError As String, Optional intAccess As SwBoxAccessTypes = SwBoxAccessTypes.open) As SwBoxFile

        If intAccess = SwBoxAccessTypes.Unknown Then
            strError = "Invalid folder access code - " & intAccess
            Exit Function
        End If

        Dim theSharableLink As New SwBoxCreateSharedLink()
        theSharableLink.Access = intAccess

        'Data String
        Dim dataString As String = SwJson.SerializeJson(theSharableLink, strError)
        If strError <> String.Empty Then Exit Function
        ' As for folders, the link settings go under shared_link in the PUT body.
        dataString = "{""shared_link"": " + dataString + "}"

        'Send the command to share on the box folder.
        Dim theNewFile As SwBoxFile = SendToBoxWebService(Of SwBoxFile)(TransactionType.UpdateFileInformation, strFileId, String.Empty, dataString, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        Return theNewFile

    End Function

    ''' <summary>
    ''' Sends a command to turn a shared link to a file off
    ''' </summary>
    ''' <param name="strFileId">The File ID</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The udpated file contents</returns>
    ''' <remarks></remarks>
    Public Function UnShareFile(strFileId As String, ByRef strError As String) As SwBoxFile

        ' Setting shared_link to null in the PUT removes the file's shared link.
        Dim dataString As String = "{""shared_link"" : null}"

        Dim theNewFile As SwBoxFile = SendToBoxWebService(Of SwBoxFile)(TransactionType.UpdateFileInformation, strFileId, String.Empty, dataString, String.Empty, strError)
        If strError <> String.Empty Then Return theNewFile

        Return theNewFile

    End Function

    ''' <summary>
    ''' Check if there is a conflict and takes care of the file version. If the conflict exists the item in conflict will be fetched. At this moment the file will replaced by the new version. Other versions may be unaffected?
    ''' </summary>
    ''' <param name="strResult">The Json String</param>
    ''' <param name="intTransactionType">The Transaction Type</param>
    ''' <param name="strError">The Error</param>
    ''' <remarks></remarks>
    Private Sub DeleteConflictedFolderAndFile(strResult As String, intTransactionType As TransactionType, ByRef strError As String)

        'Clean up the information first.
        strResult = SwString.StrLeftBeforeLastString("{" & SwString.StrRightAfterString(strResult, "{", ""), "}", "") & "}"

        ' Runs only for a 409 on the upload pre-flight check or a folder create. It finds the id
        ' of the item that already holds the name and deletes it, so Communicate's next attempt
        ' can succeed. A conflicting folder goes through DeleteFolder with recursive=true, so its
        ' contents are deleted too.
        Try

            Dim theOutput As JObject = JObject.Parse(strResult)
            If theOutput Is Nothing Then
                strError = "Invalid Object Returned"
                Exit Sub
            End If

            ' Box places the conflicting item under context_info.
            Dim theContextInfo As JToken = theOutput.Value(Of JToken)("context_info")
            Dim theID As String = String.Empty

            If intTransactionType = TransactionType.UploadFile Then

                'Find the child.
                Dim theChildren = theContextInfo.Children
                ' For an upload, the first property of context_info holds the conflicting file,
                ' and .First on that property gives its value.
                Dim theChild As JToken = theChildren.First()
                theChild = theChild.First

                'Get the ID. Now, the ID property is available for both File and folder so we shouldn't
                'have any problem doing this.
                theID = theChild.Value(Of String)("id")

            ElseIf intTransactionType = TransactionType.CreateFolder Then
                ' For a folder, context_info.conflicts is an array, and the id of its first entry
                ' is taken.
                Dim theArray As JArray = Nothing
                theArray = theContextInfo.Value(Of JArray)("conflicts")
                For Each aChild As JProperty In theArray(0).Children
                    ' The name is compared in upper case, so "id" and "ID" both match.
                    If aChild.Name.ToUpper = "ID" Then theID = aChild.Value.ToString

                Next

            Else
                'This is some other transaction, this function does not apply.
                Exit Sub
            End If

            If theID = String.Empty Then
                strError = "No ID For Conflict Given"
                Exit Sub
            End If

            'We now have the id, call off the appropriate function to delete it.
            If intTransactionType = TransactionType.CreateFolder Then
                DeleteFolder(theID, strError)
                If strError <> String.Empty Then Exit Sub
            ElseIf intTransactionType = TransactionType.UploadFile Then
                DeleteFile(theID, strError)
                If strError <> String.Empty Then Exit Sub
            Else
                Exit Sub
            End If

        Catch ex As Exception
            ' Any parse or navigation failure surfaces as strError, and Communicate then returns
            ' without another attempt.
            strError = ex.Message
        End Try


    End Sub

    ''' <summary>
    ''' Gets the Edited Cloud Share IDs. Again, this method first looks to see if an upload has occurred in either a video file or partner file and flags that folder as edited and needing synchronization.
    ''' </summary>    
    ''' <param name="strError">The error message if any.</param>
    ''' <param name="dateAsOf">The date to be used to pick up the events. If empty, will pick up the min(shared_files.last_sync_utc)</param>
    ''' <param name="intNumberOfFiles">The number of files to return with each request. The lower the value, the fewer files we get at once, but the faster the response is
    ''' from the cloudprovider. If zero is entered, defaults all the way to 500.</param>
    ''' <param name="intAPICalls">The number of API calls to the Box Server. This number can be used to control the flow and rate of Cloud Requests.</param>
    ''' <returns>The List of cloud-share-ids</returns>
    ''' <remarks></remarks>
    Public Function GetEditedFilesCloudShareIDs(ByRef strError As String, Optional dateAsOf As Date = #12:00:00 AM#, Optional intNumberOfFiles As Int32 = 500, Optional ByRef intAPICalls As Int32 = 0) As List(Of Int32)

        'Begin with the basic request string. We will add to this string as we go along.
        'See: http://developers.box.com/docs/#events-the-get-event-feed-call for a full description
        'of the API calls for stream type and event type.
        'Additionally, this request needsto have a stream_type parameter. Admin logs will return ALL the events 
        'including those that the API user has no permissions for.
        Dim strAddToRequestString As String = "?stream_type=admin_logs&event_type=EDIT"

        'Make sure the maximum number of files is set within the range.
        If intNumberOfFiles > 500 OrElse intNumberOfFiles <= 0 Then intNumberOfFiles = 500

        'Get the first stream position. Again, box will set a stream position cursor on the server so that the next request
        'will continue right where it left off. Since we are collecting data in the database, we must allow for the 
        '"next request" job to conclude 5 minutes or more AFTER the previous job has completed. Thus, we need to save the stream position in the database to recall it during the next pass.
        Dim strNextStreamPosition As String = Tokens.NextStreamPosition

        'Add the limit parameter after the begining of the string
        strAddToRequestString &= String.Format("&limit={0}", intNumberOfFiles)

        'Add the stream position if it exists, otherwise, add a "created after" statement.
        'We also get the max_last_sync_utc to test for a later date.
        If strNextStreamPosition <> String.Empty Then
            ' A stored position comes first: Box resumes the admin_logs stream right after the
            ' last event read. created_after is then added only when the caller passed dateAsOf.
            strAddToRequestString &= String.Format("&stream_position={0}", strNextStreamPosition)
        Else

            'There is no next stream Position. Get the parameters we need for the start date.
            If SwDate.IsEmptyDate(dateAsOf) Then
                ' Without a stream position, the start is the latest LastSyncUtc of any share.
                ' Date.MinValue is the fallback when the query returns no value.
                Dim strSql As String = "SELECT MAX(LastSyncUtc) FROM VeltaLiaCloudShares"
                dateAsOf = DbConnection.ExecuteScalarDate(strSql, strError, Date.MinValue)
                If strError <> String.Empty Then Exit Function
            Else
                'Convert the datasomething is edited date into UTC
                dateAsOf = dateAsOf.ToUniversalTime()
            End If
        End If

        'Add the new date parameter to the string
        If Not SwDate.IsEmptyDate(dateAsOf) Then strAddToRequestString &= String.Format("&created_after={0:yyyy-MM-ddTHH:mm:ss-00:00}", dateAsOf)

        '2. Build the Uri
        Dim strEvent As String = BuildUri(TransactionType.GetChangedFileEvents, String.Empty, strAddToRequestString, strError)
        ' The URI now reads 2.0/events?stream_type=admin_logs&event_type=EDIT&limit=n, followed by
        ' stream_position or created_after. created_after is written with a fixed -00:00 offset,
        ' so dateAsOf must be UTC by then. A caller's date is converted above, and the database
        ' value is used as is.
        If strError <> String.Empty Then Exit Function

        '2. Communicate and get the results string as they come back from Box. 
        Dim strResults As String = Communicate(TransactionType.GetChangedFileEvents, strEvent, String.Empty, String.Empty, strError)
        ' intAPICalls is ByRef and is passed down the recursion, so it ends as the total number of
        ' event requests made.
        If strError <> String.Empty Then Exit Function

        'Count the number of API calls.
        intAPICalls += 1

        '3. Now parse the results into a JSON Format
        Dim theFinishedResults As JObject = JObject.Parse(strResults)
        If theFinishedResults Is Nothing Then
            strError = "Invalid Object Returned"
            Exit Function
        End If

        Try

            '4. We should save the next stream position to the database
            Dim strNextBoxStreamPosition As String = theFinishedResults.Value(Of String)("next_stream_position")
            Dim intChunkSize As Int32 = theFinishedResults.Value(Of Int32)("chunk_size")
            ' The new position is kept in Tokens so the recursive call below continues from it. It
            ' reaches the database only through SaveAccessTokens.
            Tokens.NextStreamPosition = strNextBoxStreamPosition
            Dim strItemIdsList As New List(Of String)

            For Each aEntry As JToken In theFinishedResults.Value(Of JToken)("entries")

                'Add in the source item ID to the list.
                Dim strSourceItemID As String = aEntry.Value(Of JToken)("source").Value(Of String)("item_id")
                strItemIdsList.Add(strSourceItemID)
            Next
            ' A file edited several times yields several events, so the ids are de-duplicated.
            strItemIdsList = SwList.UniqueValues(strItemIdsList)

            'Mark files as edited only if there is something to edit. Otherwise, there is no need since we will update the last sync when the file has been acted upon.
            If strItemIdsList.Count > 0 Then
                ' The position is saved only when events were found. With none, the database keeps
                ' the earlier position while Tokens in memory holds the new one.
                SaveAccessTokens(Tokens, strError)
                If strError <> String.Empty Then Exit Function
            End If

            '5. Match item IDs in Studio
            Dim strSQL As String = "SELECT ShareID FROM VeltaLiaCloudShares WHERE ShareRemoved Is NULL And CloudFileShareID IN ('',"
            For Each aVideoFolderID As String In strItemIdsList
                strSQL &= SwString.StrSqlParam(aVideoFolderID, False)
            Next
            strSQL = SwString.StrLeftBeforeLastString(strSQL, ",", "") & ")"
            Dim theCloudShareIDs As List(Of Int32) = DbConnection.ExecuteIntegerList(strSQL, strError)
            If strError <> String.Empty Then Exit Function

            'If the number of entries returned is consistent with the number of files requested, then we have (probably) not finished updating information
            'for this time period, get the next set.
            If theFinishedResults.Value(Of Int32)("chunk_size") = intNumberOfFiles Then
                'We need to make sure we get all the updated events and not just a few of them. If we do have some more to look for, add them to the list
                'of IDs.
                Dim theResults As List(Of Int32) = GetEditedFilesCloudShareIDs(strError, dateAsOf, intNumberOfFiles, intAPICalls)
                ' A full chunk means more events may be waiting. The recursive call reads on from
                ' the updated stream position with the same limit and adds its ids. With a limit
                ' of 500 and 1,200 pending events, three requests return 500, 500 and 200, and the
                ' third ends the recursion.
                If strError <> String.Empty Then Exit Function

                For Each aResult As Int32 In theResults
                    theCloudShareIDs.Add(aResult)
                Next

                ' Several levels can match the same share, so the merged list is de-duplicated.
                theCloudShareIDs = SwList.UniqueValues(theCloudShareIDs)
            End If

            Return theCloudShareIDs

        Catch ex As Exception

            ' Any failure while reading the events returns Nothing, with the message and stack
            ' trace in strError.
            strError = String.Format("Error getting changed files: {0} {1}", ex.Message, vbCrLf) & ex.StackTrace
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns a list of all the cloud cloud-share-ids on this server that have had their content edited
    ''' </summary>
    ''' <param name="strError">The error message if any.</param>
    ''' <param name="intNumberOfFiles">The number of files to return with each request. The lower the value, the fewer files we get at once, but the faster the response is
    ''' from the cloudprovider. If zero is entered, defaults all the way to 500.</param>
    ''' <param name="intAPICalls">The number of API calls to Box for the day. Used to make sure we do not exceed our API call quotas.</param>
    ''' <param name="dateLastSyncUTC">The date to check the last sync</param>
    ''' <returns>A list of cloud-share-ids that have had been edited since the last sync</returns>
    ''' <remarks>Note that it is not possible nor it is desirable (in Studio) to search the entire BOX data records for all the files that have been edited. 
    ''' Thus, this method uses the 
    ''' Events API (http://developers.box.com/docs/#events-the-get-event-feed-call) to control which files need to be returned by
    ''' looking explicitly at the "content edited" event, and marking the earliest edit date as the time when we move the files over to the cut-sheets folder.</remarks>
    Public Function GetEditedFilesCloudShareIDsUsers(ByRef strError As String, Optional intNumberOfFiles As Int32 = 500, Optional ByRef intAPICalls As Int32 = 0, Optional dateLastSyncUTC As DateTime = #1/1/1960#) As List(Of Int32)

        'Begin with the basic request string. We will add to this string as we go along.
        'See: http://developers.box.com/docs/#events-the-get-event-feed-call for a full description
        'of the API calls for stream type and event type.
        Dim strAddToRequestString As String = "?stream_type=changes"

        'Make sure the maximum number of files is set within the range.
        If intNumberOfFiles > 500 OrElse intNumberOfFiles <= 0 Then intNumberOfFiles = 500

        'Get the first stream position. Again, box will set a stream position cursor on the server so that the next request
        'will continue right where it left off. Since we are collecting data in the database, we must allow for the 
        '"next request" job to conclude 5 minutes or more AFTER the previous job has completed. Thus, we need to save the stream position in the database to recall it during the next pass.
        Dim strNextStreamPosition As String = Tokens.NextStreamPosition

        'Add the limit parameter after the begining of the string
        strAddToRequestString &= String.Format("&limit={0}", intNumberOfFiles)

        'Add the stream position if it exists, otherwise, add a "created after" statement.
        'We also get the max_last_sync_utc to test for a later date.
        If strNextStreamPosition <> String.Empty Then strAddToRequestString &= String.Format("&stream_position={0}", strNextStreamPosition)

        '2. Build the last sync UTC test and Uri
        If SwDate.IsEmptyDate(dateLastSyncUTC) OrElse SwDate.IsEffectivelyEqual(dateLastSyncUTC, #1/1/1960#) Then
            ' The default parameter value counts as no date. The cut-off is then the latest
            ' LastSyncUTC of any share.
            Dim strSql As String = "SELECT MAX(LastSyncUTC) FROM VeltaLiaCloudShares"
            dateLastSyncUTC = DbConnection.ExecuteScalarDate(strSql, strError, Date.MinValue)
            If strError <> String.Empty Then Exit Function
        End If
        ' Here the stream position is the only cursor. No created_after is sent; the last-sync
        ' date only filters the entries below.
        Dim strEvent As String = BuildUri(TransactionType.GetChangedFileEvents, String.Empty, strAddToRequestString, strError)
        If strError <> String.Empty Then Exit Function

        '2. Communicate and get the results string as they come back from Box. 
        Dim strResults As String = Communicate(TransactionType.GetChangedFileEvents, strEvent, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        'Count the number of API calls.
        intAPICalls += 1

        '3. Now parse the results into a JSON Format
        Dim theFinishedResults As JObject = JObject.Parse(strResults)
        If theFinishedResults Is Nothing Then
            strError = "Invalid Object Returned"
            Exit Function
        End If

        Try

            '4. We should save the next stream position to the database
            Dim strNextBoxStreamPosition As String = theFinishedResults.Value(Of String)("next_stream_position")
            Dim intChunkSize As Int32 = theFinishedResults.Value(Of Int32)("chunk_size")
            Tokens.NextStreamPosition = strNextBoxStreamPosition
            Dim strItemIdsList As New List(Of String)

            'Parse out item entries
            For Each aEntry As JToken In theFinishedResults.Value(Of JToken)("entries")
                ' Each entry is parsed in its own Try, so an entry that is missing a field is
                ' skipped without losing the rest.
                Try

                    'Get the information for ItemUpload, File Creation
                    Dim intEventID As String = aEntry.Value(Of String)("event_id")
                    Dim strEventType As String = aEntry.Value(Of String)("event_type")
                    ' Only ITEM_UPLOAD events on files are considered. The date tests below
                    ' separate edits from first uploads.
                    If strEventType.ToUpper <> "ITEM_UPLOAD" Then Continue For

                    'Make sure there is a source attached and that the source is of type "File"
                    Dim theSource As JToken = aEntry.Value(Of JToken)("source")
                    Dim strSourceType As String = theSource.Value(Of String)("type")
                    If strSourceType.ToUpper <> "FILE" Then Continue For

                    'Now, we need to do a date test. If there is a created date and a modified date, then this is a file that was created and not edited for viewing. If, however,
                    'the modified data is different, then it is an edited file that needs to be checked. Also, of course, there is a date test that allows for the files that 
                    'that have been modified after the last sync.
                    Dim datCreated As Date = theSource.Value(Of Date)("content_created_at")
                    ' Both dates are converted to UTC before they are compared with each other and
                    ' with dateLastSyncUTC.
                    datCreated = SwObjectExtensions.ConvertToUtc(datCreated, Nothing)
                    Dim datModified As Date = theSource.Value(Of Date)("content_modified_at")
                    datModified = SwObjectExtensions.ConvertToUtc(datModified, Nothing)

                    'First check, for new files created and modified files that are not edited. We only want files that are edited.
                    If SwDate.IsEffectivelyEqual(datCreated, datModified) Then Continue For

                    'Second check, we want a list of all the files that have been modified since the last sync.
                    If Not SwDate.IsEmptyDate(dateLastSyncUTC) AndAlso Not SwDate.IsBefore(dateLastSyncUTC, datModified) Then Continue For

                    'Ok, if we made it this far, then we have an edited item that needs to be accounted for. Get the file ID and save it. Note that 
                    'a video or partner file should have only ONE edit event. However, we want to examine the chunk size and choose some upper threshold for the limit
                    'of files we return. 
                    Dim strFileId As String = theSource.Value(Of String)("id")
                    ' The source id is the Box file id, which is matched against CloudFileShareID
                    ' below.
                    strItemIdsList.Add(strFileId)

                Catch ex As Exception
                    'Do nothing, we just skip the entry
                End Try

            Next
            strItemIdsList = SwList.UniqueValues(strItemIdsList)

            '5. Build the request string to figure out which files need to be marked for synchronization.            
            SaveAccessTokens(Tokens, strError)
            ' Unlike the admin_logs variant, the stream position is saved here even when no ids
            ' were found.
            If strError <> String.Empty Then Exit Function

            '5. Match item IDs in Studio
            Dim strSQL As String = "SELECT ShareID FROM VeltaLiaCloudShares WHERE ShareFileType = 'File' AND ShareRemoved IS NULL AND CloudFileShareID IN ('',"
            ' The IN list is built the same way as in the admin_logs variant, limited to shares of
            ' type 'File'.
            For Each aVideoFolderID As String In strItemIdsList
                strSQL &= SwString.StrSqlParam(aVideoFolderID, False)
            Next
            strSQL = SwString.StrLeftBeforeLastString(strSQL, ",", "") & ")"
            Dim theCloudShareIDs As List(Of Int32) = DbConnection.ExecuteIntegerList(strSQL, strError)
            If strError <> String.Empty Then Exit Function

            'If the number of entries returned is consistent with the number of files requested, then we have (probably) not finished updating information
            'for this time period, get the next set.
            If theFinishedResults.Value(Of Int32)("chunk_size") = intNumberOfFiles Then

                'We need to make sure we get all the updated events and not just a few of them. If we do have some more to look for, add them to the list
                'of IDs.
                Dim theResults As List(Of Int32) = GetEditedFilesCloudShareIDsUsers(strError, intNumberOfFiles, intAPICalls, dateLastSyncUTC)
                ' The resolved dateLastSyncUTC is passed down, so deeper calls skip the database
                ' read unless it came back empty.
                If strError <> String.Empty Then Exit Function

                For Each aResult As Int32 In theResults
                    theCloudShareIDs.Add(aResult)
                Next

                theCloudShareIDs = SwList.UniqueValues(theCloudShareIDs)
            End If

            Return theCloudShareIDs

        Catch ex As Exception

            strError = String.Format("Error getting changed files: {0} {1}", ex.Message, vbCrLf) & ex.StackTrace
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Gets the file and folder events from Box.com as a JSON string
    ''' </summary>
    ''' <param name="strError">The Error</param>
    ''' <returns>The Edited Files as a Json string</returns>
    ''' <remarks></remarks>
    Public Function GetEditedFilesJSON(ByRef strError As String) As String

        'Begin with the basic request string. We will add to this string as we go along.
        'See: http://developers.box.com/docs/#events-the-get-event-feed-call for a full description
        'of the API calls for stream type and event type.
        Dim strAddToRequestString As String = "?stream_type=changes"

        'Get the first stream position. Again, box will set a stream position cursor on the server so that the next request
        'will continue right where it left off. Since we are collecting data in the database, we must allow for the 
        '"next request" job to conclude 5 minutes or more AFTER the previous job has completed. Thus, we need to save the stream position in the database to recall it during the next pass.
        Dim strNextStreamPosition As String = Tokens.NextStreamPosition

        'Add the limit parameter after the begining of the string
        strAddToRequestString &= "&limit=500"

        'Add the stream position if it exists, otherwise, add a "created after" statement.
        'We also get the max_last_sync_utc to test for a later date.
        If strNextStreamPosition <> String.Empty Then strAddToRequestString &= String.Format("&stream_position={0}", strNextStreamPosition)

        '2. Build the last sync UTC test and Uri
        Dim strUri = BuildUri(TransactionType.GetChangedFileEvents, String.Empty, strAddToRequestString, strError)
        If strError <> String.Empty Then Return String.Empty

        '2. Communicate and get the results string as they come back from Box. 
        Dim strResults As String = Communicate(TransactionType.GetChangedFileEvents, strUri, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Return String.Empty

        ' Tokens.NextStreamPosition is neither advanced nor saved here. Repeated calls therefore
        ' return the same page of events from the stored position.
        Return strResults

    End Function
    ''' <summary>
    ''' Gets the CloudShareIDs for all the studio files which have been updated since the last sync.
    ''' </summary>
    ''' <param name="strError">The Error</param>
    ''' <returns>The Cloud Share IDs</returns>
    ''' <remarks></remarks>
    Public Function GetStudioFileCloudShareIDsUpdatedSinceLastSync(ByRef strError As String) As List(Of Int32)

        ' The condition on VeltaLiaFiles.LastUpdatedUtc drops shares with no matching file row, so the
        ' LEFT JOIN keeps only matched rows. Shares whose LastSyncUtc is NULL never pass the
        ' comparison.
        Dim strSQL As String = "SELECT * FROM VeltaLiaCloudShares LEFT JOIN
                                (SELECT * FROM VeltaLiaFiles) VeltaLiaFiles
                                ON VeltaLiaCloudShares.FileID = VeltaLiaFiles.FileID
                                WHERE ShareRemoved IS NULL AND CloudFileShareID <> 'Not Created' AND VeltaLiaCloudShares.ShareFileType = 'File'
                                AND VeltaLiaFiles.LastUpdatedUtc > VeltaLiaCloudShares.LastSyncUtc"

        Dim dtResults As DataTable = DbConnection.ExecuteDataTable(strSQL, strError)
        If strError <> String.Empty Then Exit Function

        Dim theList As List(Of Int32) = SwDataTable.GetIntegerColumn(dtResults, "ShareID", strError)
        If strError <> String.Empty Then Exit Function

        Return theList

    End Function

    ''' <summary>
    ''' Obtains authorization to the connected server
    ''' </summary>
    ''' <param name="strError">The error string which may contain any occurring errors while trying to authorize the account.</param>
    ''' <remarks>This method will automatically check whether it has a valid session, whether it should refresh a session, or whether it should ask the user to log in.
    ''' If failure occurs, it will return error message.</remarks>
    Public Sub Authorize(ByRef strError As String)
        ' This overload is what GetWebExceptionMessage calls on a 401. It refreshes an expired
        ' token without allowing a login here. GetAccessToken can still open the login window when
        ' Box rejects the refresh token.
        Authorize(CancelIcon, strError, False, False)
    End Sub

    ''' <summary>
    ''' Obtains authorization to the connected server
    ''' </summary>
    ''' <param name="strError">The error string which may contain any occurring errors while trying to authorize the account.</param>
    ''' <param name="icoIcon">The icon to be shown in the login screen. Defaults to the system icon if nothing is entered.</param>
    ''' <param name="boolCallUserLogin">Defines whether the system can display the login screen to the User if the user's token has expired. 
    ''' Since it is generally not advisable to just show the login screen on System's initiative,
    ''' this parameter must be explitly entered.</param>
    ''' <remarks>This method will automatically check whether it has a valid session, whether it should refresh a session, or whether it should ask the user to log in.
    ''' If failure occurs, it will return error message.</remarks>
    Public Sub Authorize(icoIcon As System.Drawing.Icon, ByRef strError As String, boolCallUserLogin As Boolean, Optional ByVal boolForceReauthentication As Boolean = False)

        If Tokens Is Nothing Then Tokens = New SwBoxAuthenticationAttributes
        ' A complete, unexpired token ends the call here unless boolForceReauthentication is set.
        ' AccessHasExpired also returns True when any of the four token fields is empty.
        If Not AccessHasExpired(strError) AndAlso Not boolForceReauthentication Then Exit Sub

        'If there is no authentication token, proceed to ask the user to re-log in.
        'This is generally an exceptional case, for an account that has never been accessed for some time.
        'Otherwise, if the access has expired, try to obtain a new authentication token, using
        'the refresh token.
        If Tokens.TokenAccess = String.Empty OrElse boolForceReauthentication Then
            ' Without an access token there is nothing to refresh, so only a user login can
            ' recover.
            If boolCallUserLogin Then
                LogUserIntoBox(icoIcon, strError)
                If strError <> String.Empty Then Exit Sub
            Else
                strError = "Authentication - Tokens are not available. Need to log into Box account and refresh tokens." & vbCrLf & "In Studio go to Admin -> Cloud Accounts to manage the accounts and update tokens and authorization parameters."
            End If
        Else
            ' When an access token is present, the refresh token is tried first.
            RefreshAccess(strError)
            If strError <> String.Empty Then
                ' Only an error text containing "expired" falls back to a login, and only if the
                ' caller allows it. Any other refresh failure is returned as is.
                If strError.Contains("expired") AndAlso boolCallUserLogin Then

                    'If the error is caused by an expired
                    'access, then try to re-authorize the account by logging back in. 
                    strError = String.Empty
                    LogUserIntoBox(icoIcon, strError)
                    If strError <> String.Empty Then Exit Sub

                Else
                    Exit Sub
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the Authentication Attributes
    ''' </summary>
    ''' <param name="strError">The Error</param>
    ''' <returns>The Authentication Attributes</returns>
    ''' <remarks></remarks>
    Public Function GetAuthenticationAttributes(ByRef strError As String) As SwBoxAuthenticationAttributes

        Dim theCloudAccount As New SwCloudAccount(DbConnection)
        ' Credentials are looked up by CloudAccountId, so it must be set before this call.
        Return theCloudAccount.GetCloudCredentials(CloudAccountId, strError)

    End Function

    ''' <summary>
    ''' Saves the Access Tokens
    ''' </summary>
    ''' <param name="tokens">The Tokens</param>
    ''' <param name="strError">The Error</param>
    ''' <remarks></remarks>
    Public Sub SaveAccessTokens(tokens As SwBoxAuthenticationAttributes, ByRef strError As String)

        Dim theCloudAccount As New SwCloudAccount(DbConnection)
        theCloudAccount.SaveCloudCredentials(CloudAccountId, tokens, strError)
        If strError <> String.Empty Then Exit Sub

    End Sub

    ''' <summary>
    ''' Tests whether the current access has expired so we need to refresh it. 
    ''' </summary>
    ''' <param name="strError">The error string which may contain any occurring errors while trying to authorize the account.</param>
    ''' <returns>A boolean value indicating whether or not the current session needs to be refreshed.</returns>
    ''' <remarks>This method does not test wheher the session is a good session.</remarks>
    Private Function AccessHasExpired(ByRef strError As String) As Boolean

        'Make sure the tokens are not nothing
        AccessHasExpired = True
        ' The result defaults to True, so missing tokens, incomplete tokens or an unreadable
        ' expiry date all lead to reauthorization.
        If Tokens Is Nothing Then Exit Function

        'If there is no authentication attribute, then return true in case someone tries to open it up... it'll come back ok when it's refreshed.
        If Not AreTokensValid() Then Exit Function

        'Get the expire date and time. If this fails for some reason, just assume there is no error and
        'reset the authentication process.
        Dim expireDate As Date = SwDate.EmptyDate()
        Try
            ' CDate reads the stored text with the current culture. Text it cannot parse counts as
            ' expired.
            expireDate = CDate(Tokens.AccessExpireDate)
        Catch

            'If it fails, just reset the authentication process.
            Exit Function

        End Try

        'Otherwise, return whether or not the authentication message has expired.
        AccessHasExpired = (Now > expireDate)
        ' The expiry is compared with local Now, so AccessExpireDate must be stored in local time.
        Return AccessHasExpired

    End Function

    ''' <summary>
    ''' Tests whether the Access and Refresh Token information exist
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Private Function AreTokensValid() As Boolean
        Dim boolValid As Boolean = False

        ' All four fields must be non-empty. A failed token request clears TokenRenewal, which
        ' makes this False.
        boolValid = Tokens.TokenAccess <> String.Empty
        boolValid = boolValid AndAlso Tokens.TokenRenewal <> String.Empty
        boolValid = boolValid AndAlso Tokens.AccessExpireDate <> String.Empty
        boolValid = boolValid AndAlso Tokens.TokenType <> String.Empty

        Return boolValid

    End Function

    ''' <summary>
    ''' Gets the access token from the JSON string
    ''' </summary>
    ''' <param name="strToken">The Token</param>
    ''' <param name="boolIsRefresh">Whether the token is for refresh or athorization. If true, returns a refresh token otherwise, returns the authorization token</param>
    ''' <param name="strError">Error string</param>
    ''' <returns>The Box Authentication Attributes</returns>
    ''' <remarks>If the request fails, the refresh token of the current tokens is cleared and the current tokens are returned.</remarks>
    Private Function GetAccessToken(strToken As String, boolIsRefresh As Boolean, ByRef strError As String) As SwBoxAuthenticationAttributes

        Dim theBoxAuth As SwBoxAuthenticationAttributes = Nothing

        'Url
        Dim strUrl As String = AUTH_URL

        'The data to be posted.
        Dim strData As String = String.Empty
        ' The form body for the token endpoint carries the authorization code from the login
        ' window or the refresh token. It also carries the client id and secret kept in
        ' Tokens.UserId and Tokens.Password. Values are URL-encoded because Communicate posts the
        ' body as application/x-www-form-urlencoded.
        If Not boolIsRefresh Then
            strData = "grant_type=authorization_code&code="
        Else
            strData = "grant_type=refresh_token&refresh_token="
        End If
        strData &= HttpUtility.UrlEncode(strToken) & "&client_id=" & HttpUtility.UrlEncode(Tokens.UserId) & "&client_secret=" & HttpUtility.UrlEncode(Tokens.Password)

        'Parse out the new access code.
        Dim strResult As String = Communicate(TransactionType.Authorize, strUrl, strData, String.Empty, strError)
        If strError <> String.Empty Then

            ' An error text containing "Invalid refresh token" opens the login window here. This
            ' happens whatever boolCallUserLogin was in Authorize.
            If boolIsRefresh AndAlso strError Like "*Invalid refresh token*" Then
                strError = String.Empty
                LogUserIntoBox(CancelIcon, strError)
                If strError <> String.Empty Then
                    ' On failure the current Tokens come back with TokenRenewal cleared, and the
                    ' caller assigns them to Tokens. AreTokensValid is then False, so the next
                    ' Authorize does not skip.
                    Tokens.TokenRenewal = String.Empty
                    Return Tokens
                End If
                Return GetAccessToken(Tokens.TokenRenewal, boolIsRefresh, strError)
            Else
                Tokens.TokenRenewal = String.Empty
                Return Tokens
            End If

        End If

        theBoxAuth = SwJson.DeserializeJson(Of SwBoxAuthenticationAttributes)(strResult, strError)
        If strError <> String.Empty Then
            Tokens.TokenRenewal = String.Empty
            Return Tokens
        End If

        'Save other items
        theBoxAuth.UserId = Tokens.UserId
        theBoxAuth.Password = Tokens.Password
        Return theBoxAuth

    End Function

    ''' <summary>
    ''' Logs user into Box.com on a Dialog Box, and then stores the information in Tokens
    ''' </summary>
    ''' <param name="icoIcon">The Icon in the login form</param>
    ''' <param name="strError">The Error</param>
    ''' <remarks></remarks>
    Private Sub LogUserIntoBox(icoIcon As System.Drawing.Icon, ByRef strError As String)

        Dim theNewLogin As New frmBoxLogin()

        ' BoxAuthenticationPort is where the login form receives the temporary code Box sends
        ' back.
        theNewLogin.Initialize(icoIcon, Tokens.UserId, BoxAuthenticationPort, strError)
        theNewLogin.ShowDialog()

        'Convert token into an access token and save the access token.
        If theNewLogin.ReturnedToken <> String.Empty Then
            ' Nothing happens when the window returns no code; strError then holds only what
            ' Initialize set.
            Tokens = GetAccessToken(theNewLogin.ReturnedToken, False, strError)
            If strError <> String.Empty Then Exit Sub

            'Event
            Dim theResults = New SwCloudAuthenticationAttributesEvent(Tokens, SwCloudAccountType.Box)
            ' Handlers receive the tokens before they are saved.
            RaiseEvent NewTokensAvailable(Me, theResults)

            'Save and get the authentication attributes.
            SaveAccessTokens(Tokens, strError)
            If strError <> String.Empty Then Exit Sub
            ' Reloaded so that Tokens matches the stored record.
            Tokens = GetAuthenticationAttributes(strError)
            If strError <> String.Empty Then Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Refresh the current access token
    ''' </summary>
    ''' <param name="strError">The Error</param>
    ''' <remarks></remarks>
    Private Sub RefreshAccess(ByRef strError As String)

        'Convert token into an access token and save the access token.
        Tokens = GetAccessToken(Tokens.TokenRenewal, True, strError)
        ' On failure Tokens has still been replaced, by the same object with TokenRenewal cleared.
        If strError <> String.Empty Then Exit Sub

        'Event
        Dim theResults = New SwCloudAuthenticationAttributesEvent(Tokens, SwCloudAccountType.Box)
        RaiseEvent NewTokensAvailable(Me, theResults)

        'Save and get the authentication attributes.
        SaveAccessTokens(Tokens, strError)
        If strError <> String.Empty Then Exit Sub
        ' Reloaded so that Tokens matches the stored record.
        Tokens = GetAuthenticationAttributes(strError)
        If strError <> String.Empty Then Exit Sub

    End Sub

    'USERS

    ''' <summary>
    ''' Gets the user information for a given Box ID.
    ''' </summary>
    ''' <param name="strUserId">The UserId to be returned. If empty beter than empty, this method will return the information for the user whose account is being used.</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The Box User</returns>
    ''' <remarks></remarks>
    Public Function GetUserInformation(strUserId As String, ByRef strError As String) As SwBoxUser

        Dim theUser As SwBoxUser = Nothing

        ' The plain user response has no enterprise, so it is fetched with ?fields=enterprise and
        ' merged. A missing enterprise becomes an empty SwBoxMiniUser.
        theUser = SendToBoxWebService(Of SwBoxUser)(TransactionType.UserInformation, strUserId, String.Empty, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Return theUser

        'Get the enterprise connections.
        Dim theUserEnterprise As SwBoxMiniEnterpriseUser = SendToBoxWebService(Of SwBoxMiniEnterpriseUser)(TransactionType.UserInformation, strUserId, "?fields=enterprise", String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Return theUser

        If theUserEnterprise.Enterprise Is Nothing Then
            theUser.Enterprise = New SwBoxMiniUser()
        Else
            theUser.Enterprise = theUserEnterprise.Enterprise
        End If

        Return theUser

    End Function

    ''' <summary>
    ''' Gets a list of all the users for a given Enterprise
    ''' </summary>
    ''' <param name="strError">The Error</param>
    ''' <returns>All Box Users</returns>
    ''' <remarks></remarks>
    Public Function GetEnterpriseUsers(ByRef strError As String) As DataTable

        Dim dtbl As DataTable = Nothing

        ' Without an id, BuildUri gives 2.0/users, Box's list of enterprise users. No offset is
        ' sent, so the table holds the entries of that one response.
        Dim theResults As SwBoxUsersEnterprise = SendToBoxWebService(Of SwBoxUsersEnterprise)(TransactionType.UserInformation, String.Empty, String.Empty, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        dtbl = theResults.Entries.GetDataTableFromList()

        Return dtbl

    End Function

    ''' <summary>
    ''' Creates a user in the Enterprise account. The Tokens Class must be that of the enterprise account!
    ''' </summary>
    ''' <param name="strLogin">The login email address</param>
    ''' <param name="strRealName">The user's real name</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The created user information</returns>
    ''' <remarks></remarks>
    Public Function CreateEnterpriseUser(strLogin As String, strRealName As String, ByRef strError As String) As SwBoxUser

        Dim newUser As New SwBoxUser()
        newUser.Name = strRealName
        newUser.Login = strLogin

        Dim strNewUser As String = SwJson.SerializeJson(newUser, strError)
        If strError <> String.Empty Then Exit Function

        Dim returnValue As SwBoxUser = SendToBoxWebService(Of SwBoxUser)(TransactionType.CreateUser, String.Empty, String.Empty, strNewUser, String.Empty, strError)
        If strError <> String.Empty Then Return returnValue

        Return returnValue

    End Function

    ''' <summary>
    ''' Deletes a user in the Enterprise account. The Tokens Class must be that of the enterprise account!
    ''' </summary>
    ''' <param name="strUserId">The Box user ID to be deleted</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The User Box Class</returns>
    ''' <remarks></remarks>
    Public Function DeleteEnterpriseUser(strUserId As String, ByRef strError As String) As Boolean

        Dim returnValue As Boolean = False
        Dim strResult As String = String.Empty

        Dim strUri = BuildUri(TransactionType.DeleteUser, strUserId, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        strResult = Communicate(TransactionType.DeleteUser, strUri, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        returnValue = (strResult = String.Empty)
        Return returnValue

    End Function

    ''' <summary>
    ''' Updates the user information for a user in the Enterprise account. The Tokens Class must be that of the enterprise account!
    ''' </summary>
    ''' <param name="userBox">The user information to be updated</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The updated user information</returns>
    ''' <remarks></remarks>
    Public Function UpdateUserInformation(userBox As SwBoxUser, ByRef strError As String) As SwBoxUser

        Dim returnValue As SwBoxUser = Nothing
        If userBox Is Nothing Then
            strError = "User Data cannot be nothing."
            Exit Function
        End If

        Dim strUser As String = SwJson.SerializeJson(userBox, strError)
        If strError <> String.Empty Then Exit Function

        ' An empty serialization sends nothing and returns Nothing without an error.
        If strUser = String.Empty Then Exit Function

        ' PUT to 2.0/users/{userBox.Id}.
        returnValue = SendToBoxWebService(Of SwBoxUser)(TransactionType.UpdateUser, userBox.Id, String.Empty, strUser, String.Empty, strError)
        If strError <> String.Empty Then Return returnValue

        Return returnValue

    End Function

    ''' <summary>
    ''' Returns a list of all email alias objects
    ''' </summary>
    ''' <param name="strUserId">The user ID for emails</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The Email Alias Response Entries</returns>
    ''' <remarks></remarks>
    Public Function GetUserEmailAliases(strUserId As String, ByRef strError As String) As SwBoxUserEmailAliasList

        Dim lstEmailAliases As SwBoxUserEmailAliasList = Nothing

        ' The user id sits inside the path 2.0/users/{id}/email_aliases, and BuildUri does not
        ' append it again.
        Dim theResults As SwBoxUserEmailAliasResponse = SendToBoxWebService(Of SwBoxUserEmailAliasResponse)(TransactionType.EmailAliases, strUserId, String.Empty, String.Empty, String.Empty, strError)
        If strError <> String.Empty Then Exit Function

        lstEmailAliases = theResults.Entries

        Return lstEmailAliases

    End Function

    ''' <summary>
    ''' Creates a new email alias for a given user. Box asks that you send a verification email before you apply the email alias to the user account 
    ''' </summary>
    ''' <param name="strUserId">The User ID</param>
    ''' <param name="strEmailAddress">The Email Address</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The Email Alias</returns>
    ''' <remarks></remarks>
    Public Function AddEmailAliasForUser(strUserId As String, strEmailAddress As String, ByRef strError As String) As SwBoxUserEmailAlias

        Dim returnValue As SwBoxUserEmailAlias = Nothing

        ' The body is built by hand as {"email": "<address>"}.
        Dim strNewAlias As String = "{""email"": """ & strEmailAddress & """}"

        returnValue = SendToBoxWebService(Of SwBoxUserEmailAlias)(TransactionType.AddEmailAlias, strUserId, String.Empty, strNewAlias, String.Empty, strError)
        If strError <> String.Empty Then Return returnValue

        Return returnValue

    End Function

    ''' <summary>
    ''' Sends Commands to the Box.com web service
    ''' </summary>
    ''' <typeparam name="T">The Return Type</typeparam>
    ''' <param name="intOperation">The Operation to be performed</param>
    ''' <param name="strId">The Id associated with this operation</param>
    ''' <param name="strData">Additional telling the kind of meta data that needs to be returned</param>
    ''' <param name="strJson">A JSON method to be posted to the cloud server. If nothing is posted, no JSON is posted.</param>
    ''' <param name="strEtag">The Etag, a unique identifier defined so that updates are not clobbered</param>
    ''' <param name="strError">A String describing occurring errors. If there are no errors, this string will be empty.</param>
    ''' <returns>A class representing obtained Box data.</returns>
    ''' <remarks>If anything beside a 200 response is sent back to the application, the process needs to yield an error message.
    ''' Since Box.com uses standard HTTP Responses, and such standards define the following error codes, we need to handle accordingly:
    ''' <b><i>301 Moved Temporarily</i></b>: The resource that we are trying to access has moved to a different location.
    ''' Assume the website deletes the user session information so on top of having bookmarks that only work sometimes, the browser needs to redirect.
    ''' The POST body is also dropped when the temporary redirect is followed.
    ''' <b><i>304 Not Modified</i></b>: 
    ''' <b><i>400 Bad Request</i></b>: Often, after an initial call to Box and subsequent calls, the authorization token provided by Box expires.
    ''' The first request to Box says: get me a token, will you? The token is returned along with an expiration date. Every request tothat point 
    ''' must use the same token. Tokens have a lifetime of 8 hours. If a bad request is returned, try to refresh the token first to see if it
    ''' solves the problem. If not, there could be another issue to solve.
    ''' <b><i>401 Unauthorized</i></b>: Make sure to include an Header Parameter called “Authorization”.
    ''' The value of the Authorization header parameter must be in the format  “<authentication_type>=<authentication_value> ”. The Authorization Header Parameter is required. Errors during authention can be set for the following reasons/error codes.
    ''' Note that [Exceptional] means that we have not encountered these codes yet but the Box.com manual says they exist and they may.
    ''' The ones we have encountered have an [Encountered] statement to make it obvious...
    ''' <b><i>202 Accepted</i></b>: The request has been accepted for processing but will not be processed until later. The request may or may not eventually be acted upon, as it may be disallowed when processing actually takes place. No guarantees to whether or not the request is connected to be completed are guaranteed by this response. The 202 response is for tasks that were requested and recieved by the serving application but could not be completed as immediately as was desired. This method does not allow for a status to be returned but does allow for another indication of progress that can be polled either by another asynchronous request or continued connection.
    ''' <b><i>201 Created</i></b>:
    ''' <b><i>204 No Content</i></b>:
    ''' <b><i>302 Found</i></b>:
    ''' <b><i>400 Bad Request</i></b>: [Exceptional] Missing to badly formatted request. Check that the request is in the correct format and that the path parameters are correctly set. For example, when creating a folder, make sure the folder name is valid.
    ''' <b><i>401 Unauthorized</i></b>: [Encountered] Invalid Credentials. This is normal if the credentials have expired. When placin the web request for a file, make sure to also reatain the HTTP Response for the URI, which needs to be accessed next, hence the while/loop... not so elegant but works. When sending a request, after receiving the response, then make sure to close all the streams and set the response to nothing before making a new request. If the token is definitely not expired...
    ''' The Tokens Class typically obtains the information from the Studio Keeper SQL Server database, but also relies on the resource provider.
    ''' It is possible, but not likely, that Studio Keeper has failed to synchronize the tokens during an interrupted logout session.
    ''' If that is the case, then delete the tokens using Studio. It will try to signal the cloud provider to correct the situation, but if this fails,
    ''' the right way to connect is to delete the tokens, then manually connect to Box.com, and get the tokens fresh from the browser. You can
    ''' delete the tokens in Studio via File/Option/Advanced/C1 Tables and manually change the Cloud Accounts table.
    ''' If that is not the case, then there is some other error message that we are not catching! </b></i>: Cannot authenticate this request.
    ''' It’s possible that the user just hasn’t logged in lately. The Authorization token expires after a while and needs to be renewed. [Encountered] There are two time stamps that are important. Both these time dates need to be greater than today’s date for a command to successfully execute. The two time stamps are access_token_expires date and refresh_token_expires date and are set when a successful call to get a refresh token is issued. Once these dates expire, you will need  to user Oauth 2 to get a new access_token and refresh_token.<b><i>403 Forbidden</i></b>: [Encountered] The Box API Web Service responds with a JSON result stating the request is forbidden and returns a code describing the error in more detail. This error occurs when a client asks to perform an action that they do not have permissions to do, such as accessing a file or folder to which they do not have access.
    ''' <b><i>404 Not Found</i></b>: [Encountered] The requested item was not found on the server. The error message is also passed in the JSON formats that include... Folder not found for the given folder id.
    ''' <b><i>405 Method Not Allowed</i></b>: The request was sent with a method that is not allowed such as POST, GET, PUT, DELETE. This code does not necessarily indicate that the resource allows the requested method but includes an Allow Header Field to allow the client to inquire further of that fact. So, in other words, check the methods that are in question if the 405 error code is returned.
    ''' <b><i>409 Conflict</i></b>: When a file is uploaded using the content API and a file already exists in the same location with the same name,
    ''' the API will return an error code of 409 Conflict, with a JSON hash containing information about the conflicting box item.
    ''' Once a file with a unique name is uploaded, it must be compared against potential conflicts as the file is not necessarily written until a successful response is received. There are two ways to locate the ID of the conflicting file: search and listing the folder contents.
    ''' <b><i>412 PreconditionFailed</i></b>: An Etag header did not match the server Etag. The Etag value is located in the headers of a response from the API. It's a unique identifier of that state. Requests to update information must return the ETag header that was presented by the server. This tells the server to update only if the currently stored information has not been modified (same version on the server as on the client side, including any implicit actions by the server). This prevents accidental overwrite of updates made bewteen the client pulling the information and trying to write it back. The update doesn't happen if the file has been edited since we last pulled it. Assume that someone has edited the file. Run the Download File using File Id to get the Etag.
    ''' <b><i>429 TooManyRequests</i></b>: A call got throttled and needs to be retried after a certain time. This means that the client application needs to reassess the way it is doing things. The client application should not simply retry the tasks that failed. Rather, it should measure it's success rate and adapt its polling rates to stay under the radar. The client should be able to dynamally tune its polling rate. In addition, the client application wait time should follow an exponentially increasing wait time between attempts until it gets an OK. Each successive wait time is the previous wait time times 2, plus a small random number. For example a sequence would look like 1,2,16,32,...(with a random number of miliseconds added in).
    ''' <b><i>500 Internal Server Error</i></b>: A general error occured during processing, make the call again. When the status is set to 500, or one of the other 5xx statuses, this definitely means a server error has occured and that the server could not draw on the request. If this happens, one is advised to retry the request after waiting for over a minute.
    '''<b><i>503 Bad Gateway</i></b> = Service Unavailable. What you are supposed to do here according to Box is follow the BOX API Status Feed for any issues until the status is resolved.</remarks>
    Private Function SendToBoxWebService(Of T)(intOperation As TransactionType, strId As String, strData As String, strJson As String, strEtag As String, ByRef strError As String) As T

        Dim strResult As String = String.Empty

        'The return class.
        Dim theReturnClass As T = Nothing

        ' A failure at any step returns Nothing, the default of T, with strError set.
        Dim strBoxOperation As String = BuildUri(intOperation, strId, strData, strError)
        If strError <> String.Empty Then Exit Function

        'Communicate
        strResult = Communicate(intOperation, strBoxOperation, strJson, strEtag, strError)
        If strError <> String.Empty Then Exit Function

        'Resulting return is a json code. Most of these code are very simple.
        theReturnClass = SwJson.DeserializeJson(Of T)(strResult, strError)
        If strError <> String.Empty Then Return theReturnClass

        Return theReturnClass

    End Function

    ''' <summary>
    ''' The Transaction type.
    ''' </summary>
    ''' <remarks>Some of the methods are not implemented currently. In addition, many of the functions were required because
    ''' the structure of the file, though somewhat similar is also different.</remarks>
    Private Enum TransactionType

        'Box Specific Commands
        Unknown = 1
        ''' <summary>
        ''' Each member needs a base path in BuildUri and an HTTP method in Communicate. A member
        ''' missing from either gives "Invalid Operation" or "Unknown action in Communicate". The
        ''' values are neither stored nor sent.
        ''' </summary>
        Authorize = 2
        Folder = 3
        File = 4

        'Commands that command CRUD type actions (create, modify, delete).
        CreateFolder = 5
        UpdateFileInformation = 6
        UpdateFolderInformation = 7
        UploadFile = 8
        DeleteFolder = 9
        DeleteFile = 10

        'User functions.
        UserInformation = 11
        CreateUser = 12
        DeleteUser = 13
        UpdateUser = 14

        'Collaboration functions.
        Collaborations = 15
        AddCollaborations = 16
        RemoveCollaboration = 17

        'Search
        Search = 18

        'Email Aliases
        EmailAliases = 19
        AddEmailAlias = 20

        'Events API
        GetChangedFileEvents = 21

    End Enum

    ''' <summary>
    ''' The Access Types available on Box.com. Collaborators means only people who are invited 
    ''' to the folder can obtain access to the folder. Company means that if people in the company are logged in, they have access but people outside the company do not. Ops means that anyone who logs into the folder
    ''' can see the files.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SwBoxAccessTypes
        ''' <summary>
        ''' Unknown is the zero value and is refused by ShareFolder and ShareFile. The other members
        ''' are spelled in lower case like Box's access values.
        ''' </summary>
        Unknown
        open
        company
        collaborators
    End Enum

#Region "Communicate"

    ''' <summary>
    ''' Communicates with the Box web service, and returns the information and message.
    ''' </summary>
    ''' <param name="intOperation">The Operation to be performed., Whether this is an authorization, or some other type of operation.</param>
    ''' <param name="strUri">The full URI</param>
    ''' <param name="strEtag">The ETag in case there is one. May be Empty if unused</param>
    ''' <param name="strJson">The jason information</param>
    ''' <param name="strError">The Error String. Method will write erorrs here.</param>
    ''' <returns>The Return Result. </returns>
    ''' <remarks> </remarks>
    Private Function Communicate(intOperation As TransactionType, strUri As String, strJson As String, strEtag As String, ByRef strError As String) As String

        Dim strResult As String = String.Empty
        Dim intErrorCode As HttpStatusCode = HttpStatusCode.Unused
        Dim intErrorNumber As Int32 = 0
        Dim boolMasterErrorResponse As Boolean

        Try

            Do

                'Reset the error settings.
                strError = String.Empty
                ' Both values are cleared at the start of each attempt. A success after a failed
                ' attempt therefore ends the loop with strError empty.
                intErrorCode = HttpStatusCode.Unused

                'Build the web requst
                Dim theRequest As WebRequest = WebRequest.Create(strUri)
                ' A new request is built on every attempt, because an HttpWebRequest cannot be
                ' sent twice.
                theRequest.Proxy = ProxySettings

                Select Case intOperation
                    Case TransactionType.Folder, TransactionType.File, TransactionType.UserInformation, _
                        TransactionType.Collaborations, TransactionType.Search, TransactionType.EmailAliases, _
                        TransactionType.GetChangedFileEvents
                        theRequest.Method = WebRequestMethods.Http.Get

                    Case TransactionType.CreateFolder, TransactionType.CreateUser, TransactionType.AddCollaborations, _
                        TransactionType.AddEmailAlias
                        theRequest.Method = WebRequestMethods.Http.Post
                        If strJson <> String.Empty Then

                            'Add this to the file upload
                            theRequest.ContentType = "application/json"

                            'Pass the JSON
                            Dim theWriteStream As IO.Stream = theRequest.GetRequestStream()
                            Dim byteString() As Byte = System.Text.Encoding.UTF8.GetBytes(strJson)
                            theWriteStream.Write(byteString, 0, byteString.Length)
                            theWriteStream.Close()
                        End If
                    Case TransactionType.UploadFile
                        ' UploadFile is used only for Box's pre-flight check, an OPTIONS request
                        ' carrying the JSON description of the file. The content itself goes
                        ' through UploadNewFile and UploadFileVersion.
                        theRequest.Method = "OPTIONS"
                        If strJson <> String.Empty Then

                            'Add this to the file upload
                            theRequest.ContentType = "application/json"

                            'Pass the JSON
                            Dim theWriteStream As IO.Stream = theRequest.GetRequestStream()
                            Dim byteString() As Byte = System.Text.Encoding.UTF8.GetBytes(strJson)
                            theWriteStream.Write(byteString, 0, byteString.Length)
                            theWriteStream.Close()
                        End If

                    Case TransactionType.Authorize

                        'Send an authorization request.
                        theRequest.Method = WebRequestMethods.Http.Post

                        'Add this to the file upload
                        theRequest.ContentType = "application/x-www-form-urlencoded"

                        'Pass the JSON
                        Dim theWriteStream As IO.Stream = theRequest.GetRequestStream()
                        ' The token request is a form post encoded in UTF-8, and it goes out
                        ' without a bearer header.
                        Dim byteString() As Byte = System.Text.Encoding.UTF8.GetBytes(strJson)
                        theWriteStream.Write(byteString, 0, byteString.Length)
                        theWriteStream.Close()

                    Case TransactionType.UpdateFileInformation, TransactionType.UpdateFolderInformation, TransactionType.UpdateUser
                        theRequest.Method = "PUT"
                        If strJson <> String.Empty Then

                            'Add this to the file upload
                            theRequest.ContentType = "application/json"

                            'Pass the JSON
                            Dim theWriteStream As IO.Stream = theRequest.GetRequestStream()
                            Dim byteString() As Byte = System.Text.Encoding.UTF8.GetBytes(strJson)
                            theWriteStream.Write(byteString, 0, byteString.Length)
                            theWriteStream.Close()
                        End If

                    Case TransactionType.DeleteFolder, TransactionType.DeleteFile, TransactionType.DeleteUser, _
                        TransactionType.RemoveCollaboration
                        theRequest.Method = "DELETE"

                    Case Else

                        'Some other operation. We can't do anything here.
                        strError = "Unknown action in Communicate"
                        Return strResult

                End Select

                'Make sure that the authentication tokens are not empty.
                If Tokens Is Nothing Then
                    strError = "Authorization Token is nothing"
                    Return strResult
                End If

                ' The header is read here on every attempt, after any Authorize that the previous
                ' attempt triggered, so a retry always sends the current access token.
                If intOperation <> TransactionType.Authorize Then theRequest.Headers.Add("Authorization", "Bearer " & Tokens.TokenAccess)
                ' If-Match makes Box reject the change with 412 when the item's ETag no longer
                ' matches.
                If strEtag <> String.Empty Then theRequest.Headers.Add("If-Match", strEtag)

                'Call the web serice
                Try

                    'Get the response.
                    Using theResponse As HttpWebResponse = TryCast(theRequest.GetResponse(), HttpWebResponse)

                        'Decode the response stream.
                        Using responseStream As Stream = theResponse.GetResponseStream()
                            Using streamReader As New StreamReader(responseStream, System.Text.Encoding.UTF8)

                                'Read back the results.
                                strResult = streamReader.ReadToEnd()

                            End Using
                        End Using
                    End Using

                Catch ex As WebException

                    'Try getting the Web Exception message.
                    Dim strMessage As String = GetWebExceptionMessage(ex, intErrorCode)

                    'Set the initial error message here.
                    strError = ex.Message
                    strError &= vbCrLf & strMessage

                    'Handle a conflict with the file.
                    If intErrorCode = HttpStatusCode.Conflict AndAlso (intOperation = TransactionType.UploadFile OrElse intOperation = TransactionType.CreateFolder) Then
                        strError = String.Empty
                        ' A 409 here means an item with the same name already exists. The check
                        ' covers only the upload pre-flight and folder creation.
                        ' DeleteConflictedFolderAndFile deletes the item that holds the name, and
                        ' the loop then sends the request again. If the delete fails, its error is
                        ' returned.
                        DeleteConflictedFolderAndFile(strMessage, intOperation, strError)
                        If strError <> String.Empty Then Return strResult
                    ElseIf intErrorCode <> HttpStatusCode.Unauthorized Then
                        ' Any status other than 401 and the handled 409 ends the call here with an
                        ' empty result.
                        Return strResult
                    End If

                    'Increase the error setting
                    intErrorNumber += 1

                End Try

                'Finally, the error is master error if the system tried enough times to redirect a file.
                boolMasterErrorResponse = (intErrorCode = HttpStatusCode.Unauthorized OrElse intErrorCode = HttpStatusCode.Conflict) AndAlso intErrorNumber < UNAUTHORIZED_TRYS
            Loop While boolMasterErrorResponse

        Catch ex As Exception
            ' Failures outside the HTTP call, such as writing the request body, end the loop. The
            ' message gets a prefix by operation, and operations not listed get the bare message.
            Select Case intOperation
                Case TransactionType.Authorize
                    strError = "Authorization Failure: "
                Case TransactionType.UploadFile
                    strError = "File Upload Failure: "
                Case TransactionType.UpdateFileInformation, TransactionType.UpdateFolderInformation, TransactionType.UpdateUser
                    strError = "Update Failure: "
                Case TransactionType.DeleteFolder, TransactionType.DeleteFile, TransactionType.DeleteUser
                    strError = "Deletion Failure: "
                Case TransactionType.RemoveCollaboration
                    strError = "Collaboration Removal Failure: "
            End Select
            strError &= ex.Message

        End Try

        'Return the result.
        Return strResult

    End Function

    ''' <summary>
    ''' Builds the Box web service request
    ''' </summary>
    ''' <param name="intOperation">The Operation to be performed</param>
    ''' <param name="strId">The ID of the item to be modified.</param>
    ''' <param name="strData">The Data being sent back to the server</param>
    ''' <param name="strError">Returns error messages</param>
    ''' <returns>The full URI</returns>
    ''' <remarks></remarks>
    Private Function BuildUri(intOperation As TransactionType, strId As String, strData As String, ByRef strError As String) As String
        ' Example: File with id 123 and data /content gives BASE_URL followed by
        ' 2.0/files/123/content.
        Dim strUri As String = BASE_URL

        'Define the URL to be used with accessing Box.com web services.
        Select Case intOperation

            'These use the Files API web service
            Case TransactionType.File, TransactionType.UpdateFileInformation, TransactionType.UploadFile, TransactionType.DeleteFile : strUri &= "2.0/files"

            'These use the Folders Web Service
            Case TransactionType.Folder, TransactionType.CreateFolder, TransactionType.UpdateFolderInformation, TransactionType.DeleteFolder, TransactionType.Collaborations
                strUri &= "2.0/folders"

            'These use the Users commands
            Case TransactionType.UserInformation, TransactionType.CreateUser, TransactionType.DeleteUser, TransactionType.UpdateUser : strUri &= "2.0/users"

            'These commands work with collaborations
            Case TransactionType.AddCollaborations, TransactionType.RemoveCollaboration
                strUri &= "2.0/collaborations"

            'Search
            Case TransactionType.Search : strUri &= "2.0/search"

            'Email address web services
            Case TransactionType.EmailAliases, TransactionType.AddEmailAlias
                ' Email aliases carry the id inside the path, so it is not appended below.
                strUri &= "2.0/users/" & strId & "/email_aliases"

            Case TransactionType.GetChangedFileEvents : strUri &= "2.0/events"

            Case Else
                ' An unknown operation sets strError but still returns BASE_URL with the id and
                ' data appended.
                strError = "Invalid Operation"
        End Select

        'Add the Id (if required)
        If strId <> String.Empty AndAlso intOperation <> TransactionType.EmailAliases AndAlso intOperation <> TransactionType.AddEmailAlias Then strUri &= "/" & strId

        'Add any other information 
        If strData <> String.Empty Then strUri &= strData

        Return strUri

    End Function

    ''' <summary>
    ''' Tries to get as much information as possible from the WebException class.
    ''' </summary>
    ''' <param name="ex">The webException.</param>
    ''' <param name="intErrorCode">The Error Code (if any)</param>
    ''' <remarks>Generates a string describing the functions available to parse the 
    ''' web exception message.</remarks>
    Private Function GetWebExceptionMessage(ex As WebException, ByRef intErrorCode As HttpStatusCode) As String

        Dim strThrowBack As String = String.Empty
        Dim strResult As String = String.Empty
        ' Unused remains when the exception carries no HTTP response, for example after a
        ' connection failure.
        intErrorCode = System.Net.HttpStatusCode.Unused

        'Get the Web Response and the input message
        Using theWebResponse As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)

            If theWebResponse IsNot Nothing Then

                'Read the contents.
                intErrorCode = theWebResponse.StatusCode

                Using theErrorStream As System.IO.Stream = theWebResponse.GetResponseStream()

                    If theErrorStream IsNot Nothing Then
                        Using theStreamReader As New IO.StreamReader(theErrorStream, System.Text.Encoding.UTF8)
                            strResult = theStreamReader.ReadToEnd()
                        End Using
                    End If

                End Using
            End If

        End Using

        'Test the Error Code
        Dim strError As String = String.Empty
        Select Case intErrorCode

            Case HttpStatusCode.BadRequest
                Dim theError As SwBoxError = SwJson.DeserializeJson(Of SwBoxError)(strResult, strError)
                If strError = String.Empty Then strThrowBack &= "Name: " & theError.ErrorName & " Description: " & theError.ErrorDecription

                'Unauthorized code:
            Case HttpStatusCode.Unauthorized
                ' A 401 runs Authorize here to refresh Tokens. This side effect is what lets the
                ' retry loops in Communicate, UploadNewFile, UploadFileVersion and DownloadFile
                ' succeed on their next attempt. A successful refresh leaves the returned text
                ' empty.
                Authorize(strThrowBack)
                If strThrowBack <> String.Empty Then Exit Select

            ' A 500 returns an empty text, so the caller's message comes from the exception alone.
            Case HttpStatusCode.InternalServerError

            Case HttpStatusCode.Forbidden
                Dim theError As SwBoxError = SwJson.DeserializeJson(Of SwBoxError)(strResult, strError)
                If strError = String.Empty Then
                    strThrowBack &= "Name: " & theError.ErrorName & " Description: " & theError.ErrorDecription
                Else
                    strThrowBack = strError & " strResult:" & strResult
                End If

            Case Else
                ' Other statuses, and a missing response, are read as SwBoxErrorExplanation. If
                ' that fails, the parse error is returned instead.
                Dim theError As SwBoxErrorExplanation = SwJson.DeserializeJson(Of SwBoxErrorExplanation)(strResult, strError)
                If strError = String.Empty Then
                    strThrowBack = theError.message
                Else
                    strThrowBack = strError
                End If
        End Select

        Return strThrowBack

    End Function

    ''' <summary>
    ''' Converts the given date into a Box date string
    ''' </summary>
    ''' <param name="dateToBeConverted">The Date to be converted</param>
    ''' <param name="strError">The Error</param>
    ''' <returns>The date as a string object</returns>
    ''' <remarks></remarks>
    Private Function ConvertDateForBox(dateToBeConverted As Date, ByRef strError As String) As String

        Dim strReturnString As String = String.Empty
        If SwDate.IsEmptyDate(dateToBeConverted) Then
            strError = "Date cannot be empty"
            Return strReturnString
        End If


        Dim theTimeZoneInfo As TimeZone
        theTimeZoneInfo = TimeZone.CurrentTimeZone
        ' The offset is taken for that date, so daylight saving counts. The TimeSpan text
        ' -05:00:00 is cut at its last colon to -05:00.
        Dim strTimeZone As String = theTimeZoneInfo.GetUtcOffset(dateToBeConverted).ToString
        strTimeZone = strTimeZone.Substring(0, strTimeZone.LastIndexOf(":"))
        If Not strTimeZone.StartsWith("-") Then strTimeZone = "+" & strTimeZone

        ' The result is yyyy-MM-ddTHH:mm:ss followed by the offset. For 14:30:00 local time at
        ' offset -05:00, the time part reads T14:30:00-05:00.
        strReturnString = String.Format("{0:yyyy-MM-dd}T{1:HH:mm:ss}{2}", dateToBeConverted, dateToBeConverted, strTimeZone)

        Return strReturnString

    End Function

#End Region

End Class
