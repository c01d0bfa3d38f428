' Adds the sha1 hash to the inherited file attributes, exposing it as an empty string when the
' input carried none, so callers need no Nothing check.
Imports System.Runtime.Serialization

<DataContract>
Public Class SwBoxFile

    Inherits SwBoxAttributes

    <DataMember(Name:="sha1", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarSha1Hash As String = Nothing
    Public Property Sha1Hash As String
        Get
            Return If(mvarSha1Hash Is Nothing, String.Empty, mvarSha1Hash)
        End Get
        Set(value As String)
            mvarSha1Hash = value
        End Set
    End Property

End Class
