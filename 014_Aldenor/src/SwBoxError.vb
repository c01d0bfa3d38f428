' Holds the two error payload shapes: a detailed explanation with reason, name and message, and a
' short error name with its description. Every member is marked required, so input missing any of
' them fails deserialization.
Imports System.Runtime.Serialization

<DataContract>
Public Class SwBoxErrorExplanation
    <DataMember(Name:="reason", IsRequired:=True)>
    Public Property Reason As String = String.Empty
    <DataMember(Name:="name", IsRequired:=True)>
    Public Property Name As String = String.Empty
    <DataMember(Name:="message", IsRequired:=True)>
    Public Property message As String = String.Empty

End Class

<DataContract>
Public Class SwBoxError
    <DataMember(Name:="error", IsRequired:=True)>
    Public Property ErrorName As String = String.Empty
    <DataMember(Name:="error_description", IsRequired:=True)>
    Public Property ErrorDecription As String = String.Empty

End Class
