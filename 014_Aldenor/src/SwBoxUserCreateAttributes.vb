' Data contract for creating a user; login and name are optional and are left out of the output
' when Nothing.
Imports System.Runtime.Serialization

<DataContract()>
Public Class SwBoxUserCreateAttributes
	<DataMember(Name:="login", isrequired:=False, EmitDefaultValue:=False)>
	Public Property Login As String = Nothing

	<DataMember(Name:="name", isrequired:=False, EmitDefaultValue:=False)>
	Public Property Name As String = Nothing
End Class
