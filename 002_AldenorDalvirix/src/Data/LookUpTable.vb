' A list of LookUpValue entries for one enumeration, searched linearly by value or by text and
' filterable into new tables. The filters return new LookUpTable instances holding the same entry
' objects, with TableName left unset.
Imports Aldenor.Types

Namespace Data
Public Class LookUpTable
    Inherits List(Of LookUpValue)

    Public Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal value As String)
            m_TableName = value
        End Set
    End Property
    Private m_TableName As String

    ''' <summary>
    ''' Returns the value of the first entry whose text matches for the region, or -1 when none
    ''' does.
    ''' </summary>
    Public Function GetValue(ByVal strText As String, ByVal region As DalvirixRegion) As Integer
        For Each lv As LookUpValue In Me
            If lv.HasText(strText, region) Then
                Return lv.Value
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns the AM short text whatever the current region is, or an empty string when the value
    ''' is absent.
    ''' </summary>
    Public Function GetShortDescription(ByVal intValue As Integer) As String
        For Each lv As LookUpValue In Me
            If lv.Value = intValue Then
                Return lv.AmShortText
            End If
        Next
        Return String.Empty
    End Function

    Public Function FindByValue(ByVal intValue As Integer) As LookUpValue
        For Each lv As LookUpValue In Me
            If lv.Value = intValue Then
                Return lv
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps entries present in the region, but drops any entry whose value is 0 and whose
    ''' DefaultDisplayText is empty.
    ''' </summary>
    Public Function FilterByRegion(ByVal intRegion As DalvirixRegion) As LookUpTable
        Dim tbl As New LookUpTable()
        For Each lv As LookUpValue In Me
            If Not (lv.ExistsInRegion(intRegion) AndAlso _
                (lv.Value <> 0 OrElse lv.DefaultDisplayText <> String.Empty)) Then
                Continue For
            End If
            tbl.Add(lv)
        Next lv
        Return tbl
    End Function

    ''' <summary>
    ''' Applies the same rule as FilterByRegion with the current globals' region, and also requires
    ''' membership in intValues. The result follows this table's order, not the order of intValues.
    ''' </summary>
    Public Function FilterByValues(ByVal intValues As List(Of Integer)) As LookUpTable
        Dim tbl As New LookUpTable()
        For Each lv As LookUpValue In Me
            If Not (intValues.Contains(lv.Value) AndAlso _
                lv.ExistsInRegion(DalvirixGlobals.Current.Region) AndAlso _
                (lv.Value <> 0 OrElse lv.DefaultDisplayText <> String.Empty)) Then
                Continue For
            End If
            tbl.Add(lv)
        Next lv
        Return tbl
    End Function
End Class
End Namespace
