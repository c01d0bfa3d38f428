' Data contract for one email alias entry. It exposes the serialized is_confirmed string as a
' Boolean and the email as a string that is never Nothing.
Imports System.Runtime.Serialization

<DataContract()>
Public Class SwBoxUserEmailAlias

	<DataMember(Name:="type", isrequired:=False, EmitDefaultValue:=False)>
	Public Property [Type] As String = Nothing

	<DataMember(Name:="id", isrequired:=False, EmitDefaultValue:=False)>
	Public Property Id As String = Nothing

	<DataMember(Name:="is_confirmed", isrequired:=True, EmitDefaultValue:=False)>
	Private Property mvarIsConfirmed As String = Nothing
	Public Property IsConfirmed As Boolean
		Get
			' A missing, empty or unconvertible value reads as False. For example, "true" or "1"
			' convert to True, while "yes" makes CBool throw and yields False.
			Dim ret As Boolean = False
			If mvarIsConfirmed Is Nothing Then Return ret
			If mvarIsConfirmed = String.Empty Then Return ret
			Try
				ret = CBool(mvarIsConfirmed)
			Catch
				ret = False
			End Try
			Return ret
		End Get
		Set(Value As Boolean)
			' The member is a string, so the flag is stored as lowercase "true" or "false" text.
			If Value Then mvarIsConfirmed = "true" Else mvarIsConfirmed = "false"
		End Set
	End Property


	<DataMember(Name:="email", isrequired:=False, EmitDefaultValue:=False)>
	Private Property mvarEmail As String = Nothing
	Public Property Email As String
		Get
			' Nothing reads as an empty string, but the setter stores Nothing as given, so the
			' member is then omitted.
			If mvarEmail Is Nothing Then Return String.Empty Else Return mvarEmail
		End Get
		Set(Value As String)
			mvarEmail = Value
		End Set
	End Property
End Class
