' Maps JSON item records to .NET objects and back through data contracts. Each wire value sits in
' a private DataMember property, and public wrappers reshape it on read: null strings come back
' empty, null integers come back as 0, and timestamp strings become DateTime through the
' SwBoxTimestamp converters. SwBoxAttributes describes an item as received and inherits those
' converters. SwBoxUpdateParameters is built in code as a request body, and its ParentId setter
' fills Parent. SwBoxPathCollection carries a list of folders with counts and paging values.
Imports System.Runtime.Serialization


Namespace Aldenor.Data


    ''' <summary>
    ''' Item record as deserialized; it inherits SwBoxTimestamp only to reuse its string-to-DateTime
    ''' converters in the read-only date properties.
    ''' </summary>
    <DataContract()>
    Public Class SwBoxAttributes
        Inherits SwBoxTimestamp

        ''' <summary>
        ''' Required, so deserializing JSON that lacks "type" fails instead of leaving the property
        ''' null.
        ''' </summary>
        <DataMember(Name:="type", IsRequired:=True, EmitDefaultValue:=False)>
        Private Property mvarType As String


        Public Property Type As String
            Get
                ' A missing or null value reads as an empty string, so callers can compare without
                ' null checks; the setter stores Value unchanged, so an assigned Nothing also
                ' reads back as empty.
                Return If(mvarType Is Nothing, String.Empty, mvarType)
            End Get
            Set
                mvarType = Value
            End Set
        End Property


        <DataMember(Name:="id", IsRequired:=True, EmitDefaultValue:=False)>
        Private Property mvarId As String


        Public Property Id As String
            Get
                Return If(mvarId Is Nothing, String.Empty, mvarId)
            End Get
            Set
                mvarId = Value
            End Set
        End Property


        ''' <summary>
        ''' Optional members like this stay Nothing when absent and, with EmitDefaultValue False,
        ''' are left out again on serialization.
        ''' </summary>
        <DataMember(Name:="sequence_id", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarSequenceId As String


        Public Property SequenceId As String
            Get
                Return If(mvarSequenceId Is Nothing, String.Empty, mvarSequenceId)
            End Get
            Set
                mvarSequenceId = Value
            End Set
        End Property


        <DataMember(Name:="etag", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarEtag As String


        Public Property Etag As String
            Get
                Return If(mvarEtag Is Nothing, String.Empty, mvarEtag)
            End Get
            Set
                mvarEtag = Value
            End Set
        End Property


        <DataMember(Name:="name", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarName As String


        Public Property Name As String
            Get
                Return If(mvarName Is Nothing, String.Empty, mvarName)
            End Get
            Set
                mvarName = Value
            End Set
        End Property


        ''' <summary>
        ''' The raw string is kept; CreatedAt parses it anew on each read and caches nothing.
        ''' </summary>
        <DataMember(Name:="created_at", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarCreatedAt As String


        Public ReadOnly Property CreatedAt As DateTime
            Get
                ' An absent, empty or "null" value gives SwDate.EmptyDate, and an unparsable one
                ' gives Date.MinValue.
                Return ConvertToDateTime(mvarCreatedAt)
            End Get
        End Property


        <DataMember(Name:="modified_at", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarModifiedAt As String


        Public ReadOnly Property ModifiedAt As DateTime
            Get
                Return ConvertToDateTime(mvarModifiedAt)
            End Get
        End Property


        ''' <summary>
        ''' Reads the same raw modified_at string as ModifiedAt, but through the UTC converter.
        ''' </summary>
        Public ReadOnly Property ModifiedAtUtc As DateTime
            Get
                Return ConvertToDateTimeUtc(mvarModifiedAt)
            End Get
        End Property


        <DataMember(Name:="description", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarDescription As String


        Public Property Description As String
            Get
                Return If(mvarDescription Is Nothing, String.Empty, mvarDescription)
            End Get
            Set

            End Set
        End Property


        ''' <summary>
        ''' Nullable, so an absent size stays Nothing and is not written back; setting Size to 0
        ''' stores 0, which is not the default of Integer? and so is written.
        ''' </summary>
        <DataMember(Name:="size", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarSize As Integer?

        Public Property Size As Integer
            Get
                ' Absent and a real size of 0 both read as 0, so this getter cannot tell them
                ' apart.
                Return If(mvarSize Is Nothing, 0, mvarSize)
            End Get
            Set
                mvarSize = Value
            End Set
        End Property

        ''' <summary>
        ''' Object members get no fallback like the strings do: when absent in the JSON, this and
        ''' the members below read as Nothing, and callers must check.
        ''' </summary>
        <DataMember(Name:="path_collection", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarPathCollection As SwBoxPathCollection


        Public Property PathCollection As SwBoxPathCollection
            Get
                Return mvarPathCollection
            End Get
            Set
                mvarPathCollection = Value
            End Set
        End Property


        ''' <summary>
        ''' Holds whatever created_by object the JSON carried, or Nothing.
        ''' </summary>
        <DataMember(Name:="created_by", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarCreatedBy As SwBoxMiniUser


        Public Property CreatedBy As SwBoxMiniUser
            Get
                Return mvarCreatedBy
            End Get
            Set
                mvarCreatedBy = Value
            End Set
        End Property


        <DataMember(Name:="modified_by", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarModifiedBy As SwBoxMiniUser


        Public Property ModifiedBy As SwBoxMiniUser
            Get
                Return mvarModifiedBy
            End Get
            Set
                mvarModifiedBy = Value
            End Set
        End Property


        ''' <summary>
        ''' Trash and purge times go through the same conversion, so an item with neither reads
        ''' SwDate.EmptyDate for both.
        ''' </summary>
        <DataMember(Name:="trashed_at", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarTrashedAt As String

        Public ReadOnly Property TrashedAt As DateTime
            Get
                Return ConvertToDateTime(mvarTrashedAt)
            End Get
        End Property


        <DataMember(Name:="purged_at", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarPurgedAt As String

        Public ReadOnly Property PurgedAt As DateTime
            Get
                Return ConvertToDateTime(mvarPurgedAt)
            End Get
        End Property


        <DataMember(Name:="content_created_at", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarContentCreatedAt As String


        Public ReadOnly Property ContentCreatedAt As DateTime
            Get
                Return ConvertToDateTime(mvarContentCreatedAt)
            End Get
        End Property


        <DataMember(Name:="content_modified_at", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarContentModifiedAt As String


        Public ReadOnly Property ContentModifiedAt As DateTime
            Get
                Return ConvertToDateTime(mvarContentModifiedAt)
            End Get
        End Property


        <DataMember(Name:="owned_by", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarOwnedBy As SwBoxMiniUser

        Public Property OwnedBy As SwBoxMiniUser
            Get
                Return mvarOwnedBy
            End Get
            Set

            End Set
        End Property


        <DataMember(Name:="shared_link", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarSharedLink As SwBoxSharedLink

        Public Property SharedLink As SwBoxSharedLink
            Get
                Return mvarSharedLink
            End Get
            Set
                mvarSharedLink = Value
            End Set
        End Property


        ''' <summary>
        ''' The folder that holds the item, if the record includes one.
        ''' </summary>
        <DataMember(Name:="parent", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarParent As SwBoxMiniFolder

        Public Property Parent As SwBoxMiniFolder
            Get
                Return mvarParent
            End Get
            Set
                mvarParent = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept as the raw string; nothing here checks it against a fixed set of values.
        ''' </summary>
        <DataMember(Name:="item_status", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarItemStatus As String

        Public Property ItemStatus As String
            Get
                Return If(mvarItemStatus Is Nothing, String.Empty, mvarItemStatus)
            End Get
            Set
                mvarItemStatus = Value
            End Set
        End Property


        <DataMember(Name:="permissions", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarPermissions As SwBoxPermissions


        Public Property Permissions As SwBoxPermissions
            Get
                Return mvarPermissions
            End Get
            Set
                mvarPermissions = Value
            End Set
        End Property

        <DataMember(Name:="tags", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarTags As SwBoxTags


        Public Property Tags As SwBoxTags
            Get
                Return mvarTags
            End Get
            Set
                mvarTags = Value
            End Set
        End Property


    End Class


    ''' <summary>
    ''' Plain typed list of item records with no members of its own, for code that passes several of
    ''' them around together.
    ''' </summary>
    Public Class SwBoxAttributesList
        Inherits List(Of SwBoxAttributes)

    End Class


    ''' <summary>
    ''' Folder list with counts; unlike the item record, it has no date members and no base class.
    ''' </summary>
    <DataContract()>
    Public Class SwBoxPathCollection

        ''' <summary>
        ''' Required and always emitted, so a total of 0 is still written; the initializer only
        ''' matters for objects built in code, because deserialization must supply the value.
        ''' </summary>
        <DataMember(Name:="total_count", IsRequired:=True, EmitDefaultValue:=True)>
        Public Property TotalCount As Integer = 0

        ''' <summary>
        ''' Required and emitted even when Nothing; the getter hands back the stored list itself.
        ''' </summary>
        <DataMember(Name:="entries", IsRequired:=True, EmitDefaultValue:=True)>
        Private Property mvarEntries As SwBoxMiniFolderList


        Public Property Entries As SwBoxMiniFolderList
            Get
                Return mvarEntries
            End Get
            Set
                mvarEntries = Value
            End Set
        End Property

        ''' <summary>
        ''' Offset and limit are optional; each reads 0 when absent, the same as an explicit 0.
        ''' </summary>
        <DataMember(Name:="offset", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarOffset As Integer?


        Public Property Offset As Integer
            Get
                Return If(mvarOffset Is Nothing, 0, mvarOffset)
            End Get
            Set
                mvarOffset = Value
            End Set
        End Property


        <DataMember(Name:="limit", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarLimit As Integer?


        Public Property Limit As Integer
            Get
                Return If(mvarLimit Is Nothing, 0, mvarLimit)
            End Get
            Set
                mvarLimit = Value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Request body for changing an item. All members are optional with EmitDefaultValue False, so
    ''' only members holding a non-null value are written, and a request touches just the fields the
    ''' caller set. Assigning String.Empty writes an empty string, while Nothing omits the member,
    ''' even though both read back as empty.
    ''' </summary>
    <DataContract()>
    Public Class SwBoxUpdateParameters

        <DataMember(Name:="name", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarName As String


        Public Property Name As String
            Get
                Return If(mvarName Is Nothing, String.Empty, mvarName)
            End Get
            Set
                mvarName = Value
            End Set
        End Property


        <DataMember(Name:="description", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarDescription As String


        Public Property Description As String
            Get
                Return If(mvarDescription Is Nothing, String.Empty, mvarDescription)
            End Get
            Set
                mvarDescription = Value
            End Set
        End Property


        <DataMember(Name:="parent", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarParent As SwBoxMiniFolder


        ''' <summary>
        ''' Assigning Parent directly does not update ParentId, so ParentId can then disagree with
        ''' Parent.Id.
        ''' </summary>
        Public Property Parent As SwBoxMiniFolder
            Get
                Return mvarParent
            End Get
            Set
                mvarParent = Value
            End Set
        End Property

        ''' <summary>
        ''' Not written itself: setting it sets Parent to a folder of this id, so the value is written
        ''' as the "id" inside "parent", where Box reads the folder an item moves to.
        ''' </summary>
        Private Property mvarParentId As String

        ''' <summary>
        ''' Whichever of ParentId and Parent is set last decides the serialized "parent".
        ''' </summary>
        Public Property ParentId As String
            Get
                Return If(mvarParentId Is Nothing, String.Empty, mvarParentId)
            End Get
            Set
                mvarParentId = Value
                ' Replaces any earlier Parent with a new folder that carries only Id; assigning
                ' Nothing still creates a folder, with a null Id.
                mvarParent = New SwBoxMiniFolder With {.Id = Value}
            End Set
        End Property

        <DataMember(Name:="shared_link", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarSharedLink As SwBoxSharedLink


        Public Property SharedLink As SwBoxSharedLink
            Get
                Return mvarSharedLink
            End Get
            Set
                mvarSharedLink = Value
            End Set
        End Property


        ''' <summary>
        ''' Sent as a plain string; no allowed values are enforced here.
        ''' </summary>
        <DataMember(Name:="access", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarAccess As String


        Public Property Access As String
            Get
                Return If(mvarAccess Is Nothing, String.Empty, mvarAccess)
            End Get
            Set
                mvarAccess = Value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the timestamps in SwBoxAttributes, this is stored and sent as text, with no
        ''' parsing.
        ''' </summary>
        <DataMember(Name:="unshared_at", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarUnsharedAt As String


        Public Property UnsharedAt As String
            Get
                Return If(mvarUnsharedAt Is Nothing, String.Empty, mvarUnsharedAt)
            End Get
            Set
                mvarUnsharedAt = Value
            End Set
        End Property


        <DataMember(Name:="permissions", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarPermissions As SwBoxPermissions


        Public Property Permissions As SwBoxPermissions
            Get
                Return mvarPermissions
            End Get
            Set
                mvarPermissions = Value
            End Set
        End Property

        <DataMember(Name:="tags", IsRequired:=False, EmitDefaultValue:=False)>
        Private Property mvarTags As SwBoxTags


        Public Property Tags As SwBoxTags
            Get
                Return mvarTags
            End Get
            Set
                mvarTags = Value
            End Set
        End Property


    End Class


    ''' <summary>
    ''' Declares no data members, so it adds nothing to the serialized form; it only supplies the
    ''' two converters used by derived records.
    ''' </summary>
    <DataContract()>
    Public Class SwBoxTimestamp

        ''' <summary>
        ''' Turns a timestamp string into a DateTime, reporting absence and parse failure with two
        ''' separate fallback values instead of throwing.
        ''' </summary>
        Public Function ConvertToDateTime(ByVal strDateTime As String) As DateTime
            Dim dtRet As DateTime = Types.SwDate.EmptyDate
            If strDateTime Is Nothing Then Return dtRet
            If strDateTime = String.Empty Then Return dtRet
            ' The literal text "null" counts as absent, the same as Nothing or an empty string.
            If strDateTime = "null" Then Return dtRet
            ' Every 'T' becomes a space, so yyyy-MM-ddTHH:mm:ss reaches the parser as yyyy-MM-dd
            ' HH:mm:ss.
            strDateTime = strDateTime.Replace("T"c, " "c)
            Try
                ' CDate parses using the current culture's rules.
                dtRet = CDate(strDateTime)
            Catch
                ' Any parse failure is swallowed and returns Date.MinValue rather than
                ' SwDate.EmptyDate.
                dtRet = Date.MinValue
            End Try
            Return dtRet
        End Function

        ''' <summary>
        ''' Uses the same guards and 'T' replacement as ConvertToDateTime, but parses with
        ''' Date.Parse and then passes the result through ConvertToUtc.
        ''' </summary>
        Public Function ConvertToDateTimeUtc(ByVal strDateTime As String) As DateTime
            Dim dtRet As DateTime = Types.SwDate.EmptyDate
            If strDateTime Is Nothing Then Return dtRet
            If strDateTime = String.Empty Then Return dtRet
            If strDateTime = "null" Then Return dtRet
            strDateTime = strDateTime.Replace("T"c, " "c)
            Try
                dtRet = Date.Parse(strDateTime)
                ' Called with Nothing as its argument; an exception thrown here also lands in the
                ' Catch below.
                dtRet = dtRet.ConvertToUtc(Nothing)
            Catch
                ' Any failure in parsing or conversion returns Date.MinValue.
                dtRet = Date.MinValue
            End Try
            Return dtRet
        End Function
    End Class


End Namespace
