' Loads the Enumerations table into a shared dictionary of lookup tables keyed by lower-cased
' PropertyName, and serves lookups from it. LoadLookUpTables must run before FindLookUpTable,
' which reads the shared property directly; Reset clears it until the next load. The new
' dictionary is fully built before it is assigned, so an early return leaves the previous set in
' place.
Imports Aldenor.Types
Imports Aldenor.Data

Namespace Data
''' <summary>
''' Marker attribute with no members, restricted to properties.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class LookUpTableAttribute
    Inherits Attribute
End Class

Public Class LookUpTableDictionary
    Inherits Dictionary(Of String, LookUpTable)

    Public Shared Property LookUpTables() As LookUpTableDictionary
        Get
            Return m_LookUpTables
        End Get
        Set(ByVal value As LookUpTableDictionary)
            m_LookUpTables = value
        End Set
    End Property
    Private Shared m_LookUpTables As LookUpTableDictionary

    ''' <summary>
    ''' Runs two queries, all rows and then the distinct names, and groups rows per name with
    ''' DataTable.Select; empty names are skipped. Keys are lower-cased, so two names differing only
    ''' in case would make Add throw.
    ''' </summary>
    Public Shared Sub LoadLookUpTables(ByVal connDest As SwDbConnection)
        Dim strSql As String = "SELECT * FROM Enumerations"
        Dim strError As String = String.Empty
        Dim dt As DataTable = connDest.ExecuteDataTable(strSql, "Enumerations", strError)
        ' When a query yields no table, the method returns without touching LookUpTables.
        If dt Is Nothing Then Return

        strSql = "SELECT DISTINCT PropertyName FROM Enumerations"
        Dim dtProperty As DataTable = connDest.ExecuteDataTable(strSql, "PropertyNames", strError)
        If dtProperty Is Nothing Then Return
        Dim myLookUpTables As New LookUpTableDictionary
        For Each drProperty As DataRow In dtProperty.Rows
            Dim strPropertyName As String = drProperty.GetStringValue("PropertyName", "")
            If strPropertyName = String.Empty Then Continue For
            Dim rgdr() As DataRow = dt.Select("PropertyName='" & strPropertyName & "'")
            If rgdr.Length = 0 Then Continue For
            Dim tbl As New LookUpTable()
            tbl.TableName = strPropertyName
            For Each dr As DataRow In rgdr
                Dim lv As New LookUpValue(dr)
                tbl.Add(lv)
            Next dr
            myLookUpTables.Add(tbl.TableName.ToLower, tbl)
        Next drProperty
        LookUpTables = myLookUpTables
    End Sub

    ''' <summary>
    ''' Lower-casing makes the lookup case-insensitive; an unknown name returns Nothing.
    ''' </summary>
    Public Shared Function FindLookUpTable(ByVal strTableName As String) As LookUpTable
        strTableName = strTableName.ToLower
        If LookUpTables.ContainsKey(strTableName.ToLower) Then
            Return LookUpTables(strTableName)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns a region-filtered copy of the table, or Nothing when the name is unknown.
    ''' </summary>
    Public Shared Function FindLookUpTable(ByVal strTableName As String, ByVal intRegion As DalvirixRegion) As LookUpTable
        Dim tbl As LookUpTable = Data.LookUpTableDictionary.FindLookUpTable(strTableName)
        If tbl IsNot Nothing Then Return tbl.FilterByRegion(intRegion)
        Return Nothing
    End Function

    ''' <summary>
    ''' After this call, FindLookUpTable needs another LoadLookUpTables before it can be used.
    ''' </summary>
    Public Shared Sub Reset()
        LookUpTables = Nothing
    End Sub

End Class
End Namespace
