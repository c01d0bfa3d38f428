' Defines a named member of a logic block and a list of members. Each member holds a string value
' and, once classified, a kind of Input, Output or Parameter. Members are built from the same data
' row as their block, with MemberName/MemberValue columns preferred over
' PropertyName/PropertyValue. The list clones its members one by one and finds them by name,
' ignoring case, or by the default-output flag.
Imports Aldenor.Qt.Types
Imports Aldenor.Data
Imports System.Collections.Generic


Namespace PmToBeMoved
Public Class PmLogicBlockMember
    ''' <summary>
    ''' Unknown until block validation or the typed constructor sets it.
    ''' </summary>
    Public MemberType As PmLogicBlockMemberType = PmLogicBlockMemberType.Unknown
    Public MemberName As String = String.Empty
    Public MemberValue As String = String.Empty
    Public MemberDataType As VeltaLiaEngineeringPointDataType = VeltaLiaEngineeringPointDataType.Unknown
    ''' <summary>
    ''' FindDefaultOutput needs this flag together with the Output member type.
    ''' </summary>
    Public IsDefaultOutput As Boolean
    Public PmGenOutputSwidEx As String = String.Empty
    Public PmGenMemberValueIsConstant As Boolean

    Public Sub New()
        'default for Clone()
    End Sub

    ''' <summary>
    ''' Falls back to the Property columns when the Member columns are blank, so a sheet can use
    ''' either set of headers.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        Me.MemberName = SwDataRow.GetStringValue(dr, "MemberName", "", "")
        If Me.MemberName = String.Empty Then
            Me.MemberName = SwDataRow.GetStringValue(dr, "PropertyName", "", "")
        End If

        Me.MemberValue = SwDataRow.GetStringValue(dr, "MemberValue", "", "")
        If Me.MemberValue = String.Empty Then
            Me.MemberValue = SwDataRow.GetStringValue(dr, "PropertyValue", "", "")
        End If
    End Sub

    Public Sub New(ByVal strMemberName As String, ByVal intMemberType As PmLogicBlockMemberType, Optional ByVal strMemberValue As String = "")
        Me.MemberName = strMemberName
        Me.MemberType = intMemberType
        Me.MemberValue = strMemberValue
    End Sub

    ''' <summary>
    ''' Returns a new object with the name, value, member type and data type copied.
    ''' </summary>
    Public Function Clone() As PmLogicBlockMember
        Dim pmLogicBlockMember As New PmLogicBlockMember
        pmLogicBlockMember.MemberName = Me.MemberName
        pmLogicBlockMember.MemberValue = Me.MemberValue
        pmLogicBlockMember.MemberType = Me.MemberType
        pmLogicBlockMember.MemberDataType = Me.MemberDataType

        Return pmLogicBlockMember
    End Function
End Class

Public Class PmLogicBlockMemberList
    Inherits List(Of PmLogicBlockMember)

    Public Function Clone() As PmLogicBlockMemberList
        Dim pmLogicBlockMemberList As New PmLogicBlockMemberList

        For Each pmLogicBlockMember As PmLogicBlockMember In Me
            pmLogicBlockMemberList.Add(pmLogicBlockMember.Clone)
        Next

        Return pmLogicBlockMemberList
    End Function

    ''' <summary>
    ''' Returns the first member whose name matches, ignoring case, or Nothing. The name must not be
    ''' Nothing.
    ''' </summary>
    Public Function FindByMemberName(ByVal strMemberName As String) As PmLogicBlockMember
        strMemberName = strMemberName.ToLower
        For Each pmLogicBlockMember As PmLogicBlockMember In Me
            If pmLogicBlockMember.MemberName.ToLower = strMemberName Then
                Return pmLogicBlockMember
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first member that is both Output and flagged as default, or Nothing if none is.
    ''' </summary>
    Public Function FindDefaultOutput() As PmLogicBlockMember
        For Each pmLogicBlockMember As PmLogicBlockMember In Me
            If pmLogicBlockMember.MemberType = PmLogicBlockMemberType.Output AndAlso pmLogicBlockMember.IsDefaultOutput Then
                Return pmLogicBlockMember
            End If
        Next

        Return Nothing
    End Function
End Class
End Namespace
