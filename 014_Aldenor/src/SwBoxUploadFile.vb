' Declares the data shapes around uploading a file: a minimal file reference, the pre-flight
' request body of name, parent folder and size, the upload results list, and the upload URL and
' token pair. Every member is required and emitted even when empty. In a request built in code,
' string members left unset therefore go out as empty strings, and an unset parent goes out as
' null.
Imports System.Runtime.Serialization

<DataContract()>
Public Class SwBoxMiniFile
    <DataMember(Name:="sequence_id", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property LoginSequenceId As String = String.Empty
    <DataMember(Name:="etag", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property Etag As String = String.Empty
    <DataMember(Name:="type", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property Type As String = String.Empty
    <DataMember(Name:="id", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property Id As String = String.Empty
    <DataMember(Name:="name", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property Name As String = String.Empty
End Class

<DataContract()>
Public Class SwBoxPreFlightAttributes
    <DataMember(Name:="name", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property Name As String = String.Empty
    <DataMember(Name:="parent", IsRequired:=True, EmitDefaultValue:=True)>
    Private Property mvarParent As SwBoxMiniFolder = Nothing
    Public Property Parent As SwBoxMiniFolder
        Get
            Return mvarParent
        End Get
        Set(value As SwBoxMiniFolder)
            mvarParent = value
        End Set
    End Property
    ''' <summary>
    ''' Size is carried as a string, so a numeric size must be converted to text before it is
    ''' assigned.
    ''' </summary>
    <DataMember(Name:="size", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property Size As String = String.Empty
End Class

<DataContract()>
Public Class SwBoxUploadFileResults
    <DataMember(Name:="total_count", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property TotalCount As Integer = 0
    <DataMember(Name:="entries", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property Entries As SwBoxFileList = New SwBoxFileList()
End Class

<DataContract()>
Public Class SwBoxUploadFileAttributes
    <DataMember(Name:="upload_url", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property UploadUrl As String = String.Empty
    <DataMember(Name:="upload_token", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property UploadToken As String = String.Empty
End Class
