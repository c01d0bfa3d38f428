' Data contract for an alias list reply. total_count and entries are required, and both are
' written even when they hold 0 or Nothing; Entries simply wraps the private member.
Imports System.Runtime.Serialization

<DataContract()>
Public Class SwBoxUserEmailAliasResponse

	<DataMember(Name:="total_count", isrequired:=True, EmitDefaultValue:=True)>
	Public Property TotalCount As Int32 = 0

	<DataMember(Name:="entries", isrequired:=True, EmitDefaultValue:=True)>
	Private Property mvarEntries As SwBoxUserEmailAliasList = Nothing
	Public Property Entries() As SwBoxUserEmailAliasList
		Get
			Return mvarEntries
		End Get
		Set(Value As SwBoxUserEmailAliasList)
			mvarEntries = Value
		End Set
	End Property

End Class
