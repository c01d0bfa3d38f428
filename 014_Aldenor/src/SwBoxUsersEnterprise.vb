' Data contract for a user list reply in which both members are optional and omitted when Nothing.
' TotalCount is nullable, so a missing count differs from zero.
Imports System.Runtime.Serialization

<DataContract()>
Public Class SwBoxUsersEnterprise

	<DataMember(Name:="total_count", isrequired:=False, EmitDefaultValue:=False)>
	Public Property TotalCount As Int32? = Nothing

	<DataMember(Name:="entries", isrequired:=False, EmitDefaultValue:=False)>
	Private Property mvarEntries As SwBoxUserList = Nothing
	Public Property Entries() As SwBoxUserList
		Get
			Return mvarEntries
		End Get
		Set(Value As SwBoxUserList)
			mvarEntries = Value
		End Set
	End Property

End Class
