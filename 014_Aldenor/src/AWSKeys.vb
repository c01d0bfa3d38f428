''' <summary>
''' Holds plain data types for AWS work: a key pair, and JSON-mapped records describing one
''' connection string with its list of databases, each paired with an S3 ARN, an overwrite flag and
''' a task ID. SwAwsDatabases owns the list of SwAwsDatabase entries, and Newtonsoft.Json maps their
''' fields to short names such as "cns" and "dbs". SwAwsEbsVolume pairs a volume ID with a size.
''' </summary>
Public Class AWSKeys

#Region "Member Variables"
    Public AWSKey As String = String.Empty
    Public PrivateKey As String = String.Empty
#End Region '/ members

#Region "Constructors"
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Stores both strings as given, with no check for empty or Nothing.
    ''' </summary>
    Public Sub New(ByVal strKey As String, ByVal strPrivate As String)
        AWSKey = strKey
        PrivateKey = strPrivate
    End Sub
#End Region '/ constructors

End Class

<Newtonsoft.Json.JsonObjectAttribute()>
<System.Diagnostics.DebuggerDisplay("{ConnectionString}")>
Public Class SwAwsDatabases
#Region "Constructors"
    Public Sub New()

    End Sub
#End Region '/ constructors

#Region "Properties"


    ''' <summary>
    ''' Required.Always makes deserialization fail when "cns" is absent or null.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty(PropertyName:="cns", Required:=Newtonsoft.Json.Required.Always)>
    Public ConnectionString As String = String.Empty

    ''' <summary>
    ''' Not required, so JSON without "dbs" leaves the empty list created here.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty(PropertyName:="dbs")>
    Public Databases As New List(Of SwAwsDatabase)

#End Region '/ properties

End Class
<Newtonsoft.Json.JsonObjectAttribute()>
<System.Diagnostics.DebuggerDisplay("{DatabaseName}")>
Public Class SwAwsDatabase
#Region "Member Variables"
    <Newtonsoft.Json.JsonProperty(PropertyName:="dbn", Required:=Newtonsoft.Json.Required.Always)>
    Public DatabaseName As String = String.Empty

    <Newtonsoft.Json.JsonProperty(PropertyName:="s3a", Required:=Newtonsoft.Json.Required.Always)>
    Public S3ArnTo As String = String.Empty

    ''' <summary>
    ''' Both integers start at -1, but JSON must always supply "ovr" and "tid".
    ''' </summary>
    <Newtonsoft.Json.JsonProperty(PropertyName:="ovr", Required:=Newtonsoft.Json.Required.Always)>
    Public OverwriteFlag As Integer = -1

    <Newtonsoft.Json.JsonProperty(PropertyName:="tid", Required:=Newtonsoft.Json.Required.Always)>
    Public TaskID As Integer = -1

#End Region '/ members

#Region "Contstructors"
    Public Sub New(ByVal strDBName As String, ByVal strArnTo As String)

        DatabaseName = strDBName
        S3ArnTo = strArnTo
    End Sub
#End Region '/ constructors

End Class

Public Class SwAwsEbsVolume
    Public Property VolumeID As String = String.Empty
    Public Property VolumeSize As Double = 0
End Class
