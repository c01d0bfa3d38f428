' Data contract classes map serialized member names onto properties for shared links, link
' creation requests and user records. Most wire values sit in private backing members that carry
' the DataMember attributes, so the serializer reads and writes the raw values. The public
' properties convert those raw values: a missing string reads as empty, a missing count as 0, a
' date string as a Date, and a status or access string as an enum. SwBoxUser builds on
' SwBoxMiniUser, which builds on SwBoxTimestamp, and SwBoxUser can also be filled from a DataRow.
Imports System.Runtime.Serialization
Imports Aldenor.Types
Imports Aldenor.Data


''' <summary>
''' Only url is required and always written. Every other member has EmitDefaultValue False, so a
''' backing value left at Nothing is left out of the output entirely.
''' </summary>
<DataContract()>
Public Class SwBoxSharedLink
    <DataMember(Name:="url", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property URL As String = String.Empty
    <DataMember(Name:="download_url", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarDownLoadUrl As String = Nothing
    Public Property DownloadUrl As String
        Get
            If mvarDownLoadUrl Is Nothing Then Return String.Empty Else Return mvarDownLoadUrl
        End Get
        Set(value As String)
            mvarDownLoadUrl = value
        End Set
    End Property
    <DataMember(Name:="vanity_url", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarVanityUrl As String = Nothing
    Public Property VanityUrl As String
        Get
            If mvarVanityUrl Is Nothing Then Return String.Empty Else Return mvarVanityUrl
        End Get
        Set(value As String)
            mvarVanityUrl = value
        End Set
    End Property
    <DataMember(Name:="effective_access", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarEffectiveAccess As String = Nothing
    Public Property EffectiveAccess As String
        Get
            If mvarEffectiveAccess Is Nothing Then Return String.Empty Else Return mvarEffectiveAccess
        End Get
        Set(value As String)
            mvarEffectiveAccess = value
        End Set
    End Property
    <DataMember(Name:="is_password_enabled", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarIsPasswordEnabled As String = Nothing
    Public ReadOnly Property IsPasswordEnabled As Boolean
        Get
            ' Nothing gives False. "True" or "False" go through CBool, and any text CBool rejects
            ' throws and is caught as False.
            Dim blResult As Boolean = False
            If mvarIsPasswordEnabled Is Nothing Then Return blResult
            Try
                blResult = CBool(mvarIsPasswordEnabled)
            Catch
                blResult = False
            End Try
            Return blResult
        End Get
    End Property
    <DataMember(Name:="unshared_at", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarUnSharedAt As String = Nothing
    Public Property UnshareAt As Date
        Get
            ' The getter returns the date part of SwDate.EmptyDate for a value that is Nothing or
            ' empty. It tries the exact MM/dd/yyyy form first, so "03/15/2024" gives 15 March
            ' 2024. Any other text, such as a full timestamp, falls through to CDate. If CDate
            ' throws, the result is EmptyDate. Every path ends with .Date, so the time part is
            ' always dropped.
            Dim dtResult As Date = SwDate.EmptyDate
            If mvarUnSharedAt Is Nothing Then Return dtResult.Date
            If mvarUnSharedAt = String.Empty Then Return dtResult.Date
            Try
                If Not Date.TryParseExact(mvarUnSharedAt, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dtResult) Then
                    dtResult = CDate(mvarUnSharedAt)
                End If
            Catch
                dtResult = SwDate.EmptyDate
            End Try
            Return dtResult.Date
        End Get
        Set(value As Date)
            ' Only the date part is written, formatted with the invariant culture so the
            ' slashes stay slashes.
            mvarUnSharedAt = value.Date.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        End Set
    End Property
    <DataMember(Name:="download_count", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarDownLoadCount As Integer? = Nothing
    Public ReadOnly Property DownLoadCount As Integer
        Get
            If mvarDownLoadCount Is Nothing Then Return 0
            Return CInt(mvarDownLoadCount)
        End Get
    End Property
    <DataMember(Name:="preview_count", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarPreviewCount As Integer? = Nothing
    Public ReadOnly Property PreviewCount As Integer
        Get
            If mvarPreviewCount Is Nothing Then Return 0
            Return CInt(mvarPreviewCount)
        End Get
    End Property
    <DataMember(Name:="access", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarAccess As String = Nothing
    Public Property Access As String
        Get
            If mvarAccess Is Nothing Then Return String.Empty Else Return mvarAccess
        End Get
        Set(value As String)
            mvarAccess = value
        End Set
    End Property
    <DataMember(Name:="permissions", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarPermissions As SwBoxPermissions = Nothing
    Public Property Permissions As SwBoxPermissions
        Get
            Return mvarPermissions
        End Get
        Set(value As SwBoxPermissions)
            mvarPermissions = value
        End Set
    End Property
End Class

''' <summary>
''' This is the body for creating a link. access is required and emitted even at Nothing, so an
''' Access that was never set goes out as a null value rather than being left out.
''' </summary>
<DataContract()>
Public Class SwBoxCreateSharedLink
    <DataMember(Name:="access", IsRequired:=True, EmitDefaultValue:=True)>
    Private Property mvarAccess As String = Nothing
    Public Property Access As SwBox.SwBoxAccessTypes
        Get
            ' An absent value reads as Unknown. Otherwise the stored text is parsed back with
            ' SwEnum.Parse, the inverse of the description the setter writes.
            If mvarAccess Is Nothing Then Return SwBox.SwBoxAccessTypes.Unknown
            Return SwEnum.Parse(Of SwBox.SwBoxAccessTypes)(mvarAccess, Nothing, False)
        End Get
        Set(value As SwBox.SwBoxAccessTypes)
            ' The enum is stored as the text SwEnum.GetEnumDescription gives for it, not as its
            ' number.
            mvarAccess = SwEnum.GetEnumDescription(value, SwEnum.EnumDescriptionDefaultOptions.ToString)
        End Set
    End Property
    <DataMember(Name:="unshared_at", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarUnSharedAt As String = Nothing
    ''' <summary>
    ''' This holds the same MM/dd/yyyy rules as SwBoxSharedLink.UnshareAt, so a change of format
    ''' must be made in both classes to keep them matching.
    ''' </summary>
    Public Property UnshareAt As Date
        Get
            Dim dtResult As Date = SwDate.EmptyDate
            If mvarUnSharedAt Is Nothing Then Return dtResult.Date
            If mvarUnSharedAt = String.Empty Then Return dtResult.Date
            Try
                If Not Date.TryParseExact(mvarUnSharedAt, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dtResult) Then
                    dtResult = CDate(mvarUnSharedAt)
                End If
            Catch
                dtResult = SwDate.EmptyDate
            End Try
            Return dtResult.Date
        End Get
        Set(value As Date)
            mvarUnSharedAt = value.Date.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        End Set
    End Property
    <DataMember(Name:="permissions", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarPermissions As SwBoxPermissions = Nothing
    Public Property Permissions As SwBoxPermissions
        Get
            Return mvarPermissions
        End Get
        Set(value As SwBoxPermissions)
            mvarPermissions = value
        End Set
    End Property
End Class

<DataContract()>
Partial Public Class SwBoxUser
    Inherits SwBoxMiniUser

    ''' <summary>
    ''' Unlike most backing members, this one is public. Conversion to a Date is left entirely to
    ''' ConvertToDateTime.
    ''' </summary>
    <DataMember(Name:="created_at", IsRequired:=False, EmitDefaultValue:=False)>
    Public Property mvarCreatedAt As String = Nothing
    Public ReadOnly Property CreatedAt As Date
        Get
            Return ConvertToDateTime(mvarCreatedAt)
        End Get
    End Property

    <DataMember(Name:="modified_at", IsRequired:=False, EmitDefaultValue:=False)>
    Public Property mvarModifiedAt As String = Nothing
    Public ReadOnly Property ModifiedAt As Date
        Get
            Return ConvertToDateTime(mvarModifiedAt)
        End Get
    End Property

    <DataMember(Name:="language", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarLanguage As String = Nothing
    Public Property Language As String
        Get
            If mvarLanguage Is Nothing Then Return String.Empty Else Return mvarLanguage
        End Get
        Set(value As String)
            mvarLanguage = value
        End Set
    End Property

    <DataMember(Name:="timezone", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarTimeZone As String = Nothing
    Public Property TimeZone As String
        Get
            If mvarTimeZone Is Nothing Then Return String.Empty Else Return mvarTimeZone
        End Get
        Set(value As String)
            mvarTimeZone = value
        End Set
    End Property

    ''' <summary>
    ''' The three size members are Long? so that an absent value reads as 0. Once a setter runs, the
    ''' member holds a value and is emitted even when that value is 0.
    ''' </summary>
    <DataMember(Name:="space_amount", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarSpaceAmount As Long? = Nothing
    Public Property SpaceAmount As Long
        Get
            If mvarSpaceAmount Is Nothing Then Return 0
            Return CLng(mvarSpaceAmount)
        End Get
        Set(value As Long)
            mvarSpaceAmount = value
        End Set
    End Property

    <DataMember(Name:="space_used", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarSpaceUsed As Long? = Nothing
    Public Property SpaceUsed As Long
        Get
            If mvarSpaceUsed Is Nothing Then Return 0
            Return CLng(mvarSpaceUsed)
        End Get
        Set(value As Long)
            mvarSpaceUsed = value
        End Set
    End Property

    <DataMember(Name:="max_upload_size", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarMaxLoadSize As Long? = Nothing
    Public Property MaxLoadSize As Long
        Get
            If mvarMaxLoadSize Is Nothing Then Return 0
            Return CLng(mvarMaxLoadSize)
        End Get
        Set(value As Long)
            mvarMaxLoadSize = value
        End Set
    End Property

    <DataMember(Name:="status", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarStatus As String = Nothing
    ''' <summary>
    ''' Status is resolved in two steps. SwEnum.Parse runs first, and any exception it throws is
    ''' treated as Unknown.
    ''' </summary>
    Public Property Status As SwBoxUserStatusType
        Get
            Dim stResult As SwBoxUserStatusType = SwBoxUserStatusType.Unknown
            If mvarStatus Is Nothing Then Return stResult
            If mvarStatus = String.Empty Then Return stResult
            Try
                stResult = SwEnum.Parse(Of SwBoxUserStatusType)(mvarStatus, SwBoxUserStatusType.Unknown, False)
            Catch
                stResult = SwBoxUserStatusType.Unknown
            End Try
            ' The lowercase table below runs only when the parse gave Unknown. It maps wire
            ' spellings to members, for example "CANNOT_DELETE_EDIT_UPLOAD" lowercases to
            ' "cannot_delete_edit_upload" and becomes CannotDeleteEditOrUpload. Any other text
            ' stays Unknown.
            If stResult <> SwBoxUserStatusType.Unknown Then Return stResult
            Select Case mvarStatus.ToLower
                Case "active" : stResult = SwBoxUserStatusType.Active
                Case "inactive" : stResult = SwBoxUserStatusType.Inactive
                Case "cannot_delete_edit" : stResult = SwBoxUserStatusType.CannotDeleteOrEdit
                Case "cannot_delete_edit_upload" : stResult = SwBoxUserStatusType.CannotDeleteEditOrUpload
                Case Else : stResult = SwBoxUserStatusType.Unknown
            End Select
            Return stResult
        End Get
        Set(value As SwBoxUserStatusType)
            ' Writing stores the enum's description text, so the value that goes back out uses
            ' whatever SwEnum.GetEnumDescription returns, not necessarily the original wire
            ' spelling.
            mvarStatus = SwEnum.GetEnumDescription(value, SwEnum.EnumDescriptionDefaultOptions.ToString)
        End Set
    End Property

    <DataMember(Name:="job_title", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarJobTitle As String = Nothing
    Public Property JobTitle As String
        Get
            If mvarJobTitle Is Nothing Then Return String.Empty Else Return mvarJobTitle
        End Get
        Set(value As String)
            mvarJobTitle = value
        End Set
    End Property

    <DataMember(Name:="phone", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarPhone As String = Nothing
    Public Property Phone As String
        Get
            If mvarPhone Is Nothing Then Return String.Empty Else Return mvarPhone
        End Get
        Set(value As String)
            mvarPhone = value
        End Set
    End Property

    <DataMember(Name:="avatar_url", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarAvatarUrl As String = Nothing
    Public Property AvatarUrl As String
        Get
            If mvarAvatarUrl Is Nothing Then Return String.Empty Else Return mvarAvatarUrl
        End Get
        Set(value As String)
            mvarAvatarUrl = value
        End Set
    End Property

    ''' <summary>
    ''' The enterprise reuses SwBoxMiniUser, so it carries type, id, name and login members like a
    ''' user does.
    ''' </summary>
    <DataMember(Name:="enterprise", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarEnterprise As SwBoxMiniUser = Nothing
    Public Property Enterprise As SwBoxMiniUser
        Get
            Return mvarEnterprise
        End Get
        Set(value As SwBoxMiniUser)
            mvarEnterprise = value
        End Set
    End Property

    ''' <summary>
    ''' This value is the same for every instance and is not a DataMember, so it never appears in
    ''' serialized output.
    ''' </summary>
    Public ReadOnly Property AccountType As String
        Get
            Return SwEnum.GetEnumDescription(SwCloudAccountType.Box, SwEnum.EnumDescriptionDefaultOptions.ToString)
        End Get
    End Property

    ''' <summary>
    ''' This constructor sets nothing, so every backing member stays Nothing and is omitted on
    ''' output until it is assigned.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' This constructor fills the user from a table row. Enterprise gets an empty SwBoxMiniUser
    ''' first, so after this constructor it is never Nothing, unlike after New(). The login comes
    ''' from the "UserName" column, and each read passes empty strings as its last two arguments.
    ''' </summary>
    Public Sub New(drRow As DataRow)
        Enterprise = New SwBoxMiniUser
        '
        Id = SwDataRow.GetStringValue(drRow, "Id", "", "")
        Name = SwDataRow.GetStringValue(drRow, "Name", "", "")
        Login = SwDataRow.GetStringValue(drRow, "UserName", "", "")
        ' The column text is parsed to the enum and then written back through the Status setter. A
        ' value the parse does not recognise is therefore stored as Unknown's description rather
        ' than as the raw column text.
        Status = SwEnum.Parse(Of SwBoxUserStatusType)(SwDataRow.GetStringValue(drRow, "Status", "", ""), SwBoxUserStatusType.Unknown, False)
        JobTitle = SwDataRow.GetStringValue(drRow, "JobTitle", "", "")
        Phone = SwDataRow.GetStringValue(drRow, "Phone", "", "")
    End Sub
End Class

''' <summary>
''' These are plain auto properties that default to Nothing, so each one is written only once it has
''' been given a value. Members inherited from SwBoxTimestamp come along with them.
''' </summary>
<DataContract()>
Public Class SwBoxMiniUser
    Inherits SwBoxTimestamp

    <DataMember(Name:="type", IsRequired:=False, EmitDefaultValue:=False)>
    Public Property Type As String = Nothing

    <DataMember(Name:="id", IsRequired:=False, EmitDefaultValue:=False)>
    Public Property Id As String = Nothing

    <DataMember(Name:="name", IsRequired:=False, EmitDefaultValue:=False)>
    Public Property Name As String = Nothing

    <DataMember(Name:="login", IsRequired:=False, EmitDefaultValue:=False)>
    Public Property Login As String = Nothing

End Class

''' <summary>
''' This class does not inherit SwBoxMiniUser or SwBoxTimestamp. It carries only type, id and a
''' nested enterprise, with no name, login or timestamps.
''' </summary>
<DataContract()>
Public Class SwBoxMiniEnterpriseUser

    <DataMember(Name:="type", IsRequired:=False, EmitDefaultValue:=False)>
    Public Property Type As String = Nothing

    <DataMember(Name:="id", IsRequired:=False, EmitDefaultValue:=False)>
    Public Property Id As String = Nothing

    <DataMember(Name:="enterprise", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarEnterprise As SwBoxMiniUser = Nothing
    Public Property Enterprise As SwBoxMiniUser
        Get
            Return mvarEnterprise
        End Get
        Set(value As SwBoxMiniUser)
            mvarEnterprise = value
        End Set
    End Property

End Class
