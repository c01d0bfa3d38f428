Imports System.Runtime.Serialization

''' <summary>
''' The type, id and etag keys must be present when this is read, or deserialization fails.
''' Permissions and tags are optional and are left out of written JSON while null.
''' </summary>
<DataContract()>
Public Class SwBoxField

#Region " Public Properties "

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
    ''' Can be used for optimized uploading. 
    ''' Is sent in a response header and to get 
    ''' a folder without previously retrieved data. 
    ''' Like id, is the identifier that can be used in conditional GET requests.
    ''' </summary>
    ''' <returns></returns>
    <DataMember(Name:="etag", IsRequired:=True)> Public Property eTag As String = String.Empty

    ''' <summary>
    ''' Only this private member is mapped to the permissions key. The public property below is not
    ''' serialized and only reads and writes it, so a missing key leaves Permissions as Nothing.
    ''' </summary>
    <DataMember(Name:="permissions", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarPermissions As SwBoxPermissions = Nothing
    ''' <summary>
    ''' Object of key-value pairs of the action that can be performed by the current User. 
    ''' If a value is true, the User can perform the action. If it’s false, the User can’t perform the action. 
    ''' If it isn’t included, then the action might not apply to this type of item 
    ''' (for example, the can_download option for a folder).
    ''' </summary>
    ''' <returns></returns>
    Public Property Permissions As SwBoxPermissions
        Get
            Return mvarPermissions
        End Get
        Set(ByVal value As SwBoxPermissions)
            mvarPermissions = value
        End Set
    End Property

    <DataMember(Name:="tags", IsRequired:=False, EmitDefaultValue:=False)> Private Property mvarTags As SwBoxTags = Nothing
    ''' <summary>
    ''' The list of tags for a file or folder. When a file or folder is created, 
    ''' this information isn’t included and null is shown.
    ''' </summary>
    ''' <returns></returns>
    Public Property Tags As SwBoxTags
        Get
            Return mvarTags
        End Get
        Set(ByVal value As SwBoxTags)
            mvarTags = value
        End Set
    End Property

#End Region

End Class
