' Maps a paged search response to and from named JSON fields through data-contract attributes. The
' entry list and total count are always emitted. Offset and limit are kept in nullable private
' members, so they are left out when unset and read back as 0 when absent. A plain list of strings
' follows for tags.
Imports AldenorCore
Imports Aldenor.Data
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

<DataContract()>
Public Class SwBoxSearchResults

    <DataMember(Name:="total_count", IsRequired:=True, EmitDefaultValue:=True)>
    Public Property TotalCount As Integer = 0

    <DataMember(Name:="entries", IsRequired:=True, EmitDefaultValue:=True)>
    Private Property mvarEntries As SwBoxAttributesList = Nothing

    Public Property Entries As SwBoxAttributesList
        Get
            Return mvarEntries
        End Get
        Set(value As SwBoxAttributesList)
            mvarEntries = value
        End Set
    End Property


    <DataMember(Name:="offset", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarOffset As Integer?

    Public Property Offset As Integer
        Get
            If mvarOffset.HasValue = False Then Return 0 Else Return CInt(mvarOffset)
        End Get
        Set(value As Integer)
            ' Any assignment, even 0, gives the backing field a value, so Offset = 0 is then
            ' written out as "offset": 0 rather than omitted.
            mvarOffset = value
        End Set
    End Property

    <DataMember(Name:="limit", IsRequired:=False, EmitDefaultValue:=False)>
    Private Property mvarLimit As Integer?

    Public Property Limit As Integer
        Get
            If mvarLimit.HasValue = False Then Return 0 Else Return CInt(mvarLimit)
        End Get
        Set(value As Integer)
            mvarLimit = value
        End Set
    End Property

End Class

Public Class SwBoxTags
    Inherits List(Of String)


    Public Sub New()
        MyBase.New()

    End Sub



End Class
