' Defines the shapes used for collaborations on a folder: a list result carrying a total count and
' its entries, and an add request made of the target item, the grantee and an optional role.
' SwBoxCollaborationAdd nests a SwBoxCollaborationFolder and a SwBoxCollaborationAccess, so
' serializing it produces item and accessible_by objects, each with an id and type, plus login for
' the grantee.
Imports System.Runtime.Serialization

<DataContract>
Public Class SwBoxCollaborationsFolder
    <DataMember(Name:="total_count", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property TotalCount As Integer = 0
    ''' <summary>
    ''' Required on input, so a response without entries fails to deserialize; when the object is
    ''' built in code the property starts as Nothing.
    ''' </summary>
    <DataMember(Name:="entries", IsRequired:=True, EmitDefaultValue:=True)>
    Private Property mvarEntries As SwBoxCollaborationList = Nothing
    Public Property Entries As SwBoxCollaborationList
        Get
            Return mvarEntries
        End Get
        Set(value As SwBoxCollaborationList)
            mvarEntries = value
        End Set
    End Property
End Class

<DataContract>
Public Class SwBoxCollaborationAdd

    <DataMember(Name:="item", IsRequired:=True, EmitDefaultValue:=True)>
    Private Property mvarItem As SwBoxCollaborationFolder = Nothing
    Public Property Item As SwBoxCollaborationFolder
        Get
            Return mvarItem
        End Get
        Set(value As SwBoxCollaborationFolder)
            mvarItem = value
        End Set
    End Property
    <DataMember(Name:="accessible_by", IsRequired:=True, EmitDefaultValue:=True)>
    Private Property mvarAccessibleBy As SwBoxCollaborationAccess = Nothing
    Public Property AccessibleBy As SwBoxCollaborationAccess
        Get
            Return mvarAccessibleBy
        End Get
        Set(value As SwBoxCollaborationAccess)
            mvarAccessibleBy = value
        End Set
    End Property
    ''' <summary>
    ''' Optional in the request: while Role has never been set the raw field stays Nothing, and with
    ''' EmitDefaultValue False the role member is left out of the output.
    ''' </summary>
    <DataMember(Name:="role", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarRole As String = Nothing
    Public Property Role As SwBoxCollaborationRole
        Get
            Return If(mvarRole Is Nothing, SwBoxCollaborationRole.unknown, SwEnum.Parse(mvarRole, SwBoxCollaborationRole.unknown, False))
        End Get
        Set(value As SwBoxCollaborationRole)
            mvarRole = SwEnum.GetEnumDescription(value, SwEnum.EnumDescriptionDefaultOptions.ToString)
        End Set
    End Property
End Class

<DataContract>
Public Class SwBoxCollaborationFolder
    <DataMember(Name:="id", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property ID As String = String.Empty
    <DataMember(Name:="type", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property Type As String = String.Empty
End Class

<DataContract>
Public Class SwBoxCollaborationAccess
    <DataMember(Name:="id", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property ID As String = String.Empty
    <DataMember(Name:="type", IsRequired:=True, EmitDefaultValue:=True)>
    Private Property mvarType As String = String.Empty
    ''' <summary>
    ''' Reads the raw string through SwEnum.Parse with unknown as fallback; setting it stores the
    ''' enum description, which is serialized as type.
    ''' </summary>
    Public Property Type As SwBoxCollaborationAccessType
        Get
            Return SwEnum.Parse(mvarType, SwBoxCollaborationAccessType.unknown, False)
        End Get
        Set(value As SwBoxCollaborationAccessType)
            mvarType = SwEnum.GetEnumDescription(value, SwEnum.EnumDescriptionDefaultOptions.ToString)
        End Set
    End Property
    ''' <summary>
    ''' Required and emitted even when empty, so an unset login goes out as an empty string rather
    ''' than being omitted.
    ''' </summary>
    <DataMember(Name:="login", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property Login As String = String.Empty
End Class
