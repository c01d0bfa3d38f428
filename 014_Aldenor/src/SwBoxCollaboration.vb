' Maps a collaboration record between its serialized member names and typed properties, adding to
' what it inherits from SwBoxTimestamp. The serializer reads and writes only the private mvar
' properties marked DataMember, so raw strings travel on the wire and the public properties
' convert them. Date strings go through ConvertToDateTime on every read. Status and role text is
' parsed to enums on read and rewritten from the enum description on write. The date properties
' are read-only, so their values can only arrive through deserialization.
Imports System.Runtime.Serialization

<DataContract>
Public Class SwBoxCollaboration
    Inherits SwBoxTimestamp

    ''' <summary>
    ''' IsRequired makes deserialization fail when type or id is missing from the input, and
    ''' EmitDefaultValue writes them even when empty.
    ''' </summary>
    <DataMember(Name:="type", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property Type As String = String.Empty
    <DataMember(Name:="id", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property ID As String = String.Empty
    <DataMember(Name:="created_by", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarCreatedBy As SwBoxMiniUser = Nothing
    Public Property CreatedBy As SwBoxMiniUser
        Get
            Return mvarCreatedBy
        End Get
        Set(value As SwBoxMiniUser)
            mvarCreatedBy = value
        End Set
    End Property
    <DataMember(Name:="created_at", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarCreatedAt As String = String.Empty
    ''' <summary>
    ''' Converted on each read, not cached; when created_at is absent from the input the raw field
    ''' is Nothing rather than String.Empty, because the serializer does not run property
    ''' initializers.
    ''' </summary>
    Public ReadOnly Property CreatedAt As Date
        Get
            Return ConvertToDateTime(mvarCreatedAt)
        End Get
    End Property
    <DataMember(Name:="modified_at", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarModifiedAt As String = String.Empty
    Public ReadOnly Property ModifiedAt As Date
        Get
            Return ConvertToDateTime(mvarModifiedAt)
        End Get
    End Property
    <DataMember(Name:="expires_at", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarExpiresAt As String = String.Empty
    Public ReadOnly Property ExpiresAt As Date
        Get
            Return ConvertToDateTime(mvarExpiresAt)
        End Get
    End Property
    <DataMember(Name:="status", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarStatus As String = Nothing
    Public Property Status As SwBoxCollaborationStatusType
        Get
            ' Parses whatever raw text is stored, passing unknown as the fallback value.
            Return SwEnum.Parse(mvarStatus, SwBoxCollaborationStatusType.unknown, False)
        End Get
        Set(value As SwBoxCollaborationStatusType)
            ' Assigning Status replaces the raw text with the enum description, which is what gets
            ' serialized back out as status.
            mvarStatus = SwEnum.GetEnumDescription(value, SwEnum.EnumDescriptionDefaultOptions.ToString)
        End Set
    End Property
    <DataMember(Name:="accessible_by", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarAccessibleBy As SwBoxMiniUser = Nothing
    Public Property AccessibleBy As SwBoxMiniUser
        Get
            Return mvarAccessibleBy
        End Get
        Set(value As SwBoxMiniUser)
            mvarAccessibleBy = value
        End Set
    End Property
    <DataMember(Name:="role", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarRole As String = Nothing
    Public Property Role As SwBoxCollaborationRole
        Get
            ' Unlike Status, an absent role short-circuits to unknown without calling
            ' SwEnum.Parse.
            Return If(mvarRole Is Nothing, SwBoxCollaborationRole.unknown, SwEnum.Parse(mvarRole, SwBoxCollaborationRole.unknown, False))
        End Get
        Set(value As SwBoxCollaborationRole)
            mvarRole = SwEnum.GetEnumDescription(value, SwEnum.EnumDescriptionDefaultOptions.ToString)
        End Set
    End Property
    <DataMember(Name:="acknowledged_at", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarAcknowledgedAt As String = Nothing
    Public ReadOnly Property AcknowledgedAt As Date
        Get
            Return ConvertToDateTime(mvarAcknowledgedAt)
        End Get
    End Property
    <DataMember(Name:="item", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarItem As SwBoxMiniFolder = Nothing
    Public Property Item As SwBoxMiniFolder
        Get
            Return mvarItem
        End Get
        Set(value As SwBoxMiniFolder)
            mvarItem = value
        End Set
    End Property
End Class
