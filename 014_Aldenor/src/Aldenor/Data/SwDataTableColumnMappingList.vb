' Maintains a list of SqlBulkCopyColumnMapping entries. Entries added through AddOrUpdateMapping
' are unique by source column name, and the bulk helpers AddAllSourceColumns and AddColumns call
' it with identical source and destination names. Once the mappings are set up,
' FillInSourceColumnOrdinals and FillInDestColumnOrdinals attach column positions taken from
' actual DataTables. The two Get...ColumnList methods return the names in list order.
Imports System.Collections.Generic
Imports System.Data.SqlClient

Namespace Aldenor.Data

    Public Class SwDataTableColumnMappingList
        Inherits Generic.List(Of SqlBulkCopyColumnMapping)
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Returns the first mapping whose source name equals the argument, or Nothing; the
        ''' destination lookup below works the same way on destination names.
        ''' </summary>
        Public Function FindMappingBySourceColumnName(ByVal strSourceColumnName As String) As SqlBulkCopyColumnMapping
            Dim m As SqlBulkCopyColumnMapping

            For Each m In Me
                If m.SourceColumn = strSourceColumnName Then
                    Return m
                End If
            Next

            Return Nothing
        End Function

        Public Function FindMappingByDestColumnName(ByVal strDestColumnName As String) As SqlBulkCopyColumnMapping
            Dim m As SqlBulkCopyColumnMapping

            For Each m In Me
                If m.DestinationColumn = strDestColumnName Then
                    Return m
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' An existing mapping for the same source keeps its object and only receives the new
        ''' destination, so repeated calls never create duplicates. The returned mapping is the
        ''' instance held in the list.
        ''' </summary>
        Public Function AddOrUpdateMapping(ByVal strSourceColumnName As String, ByVal strDestColumnName As String) As SqlBulkCopyColumnMapping
            Dim objNewMapping As SqlBulkCopyColumnMapping = FindMappingBySourceColumnName(strSourceColumnName)

            If objNewMapping Is Nothing Then
                objNewMapping = New SqlBulkCopyColumnMapping(strSourceColumnName, strDestColumnName)
                Add(objNewMapping)
            Else
                objNewMapping.DestinationColumn = strDestColumnName
            End If

            Return objNewMapping
        End Function

        Public Sub AddAllSourceColumns(ByVal dtSource As DataTable)
            Dim dcSource As DataColumn

            For Each dcSource In dtSource.Columns
                AddOrUpdateMapping(dcSource.ColumnName, dcSource.ColumnName)
            Next
        End Sub

        Public Sub AddColumns(ByVal strColumns As IEnumerable(Of String))
            Dim strColumn As String

            For Each strColumn In strColumns
                AddOrUpdateMapping(strColumn, strColumn)
            Next
        End Sub

        ' Find the Ordinal number for each column in the source table.
        Public Sub FillInSourceColumnOrdinals(ByVal dtSource As DataTable)
            Dim dcSource As DataColumn
            Dim objNewMapping As SqlBulkCopyColumnMapping

            ' Only columns that already have a mapping receive an ordinal; columns of dtSource
            ' without one are skipped.
            For Each dcSource In dtSource.Columns
                objNewMapping = FindMappingBySourceColumnName(dcSource.ColumnName)

                If objNewMapping IsNot Nothing Then
                    objNewMapping.SourceOrdinal = dcSource.Ordinal
                    ' Setting SourceOrdinal on a SqlBulkCopyColumnMapping clears its source column
                    ' name. The name is written back so FindMappingBySourceColumnName and
                    ' GetSourceColumnList keep working.
                    objNewMapping.SourceColumn = dcSource.ColumnName
                End If
            Next
        End Sub

        ' Find the Ordinal number for each column in the destination table.
        Public Sub FillInDestColumnOrdinals(ByVal dtDest As DataTable)
            Dim dcDest As DataColumn
            Dim objNewMapping As SqlBulkCopyColumnMapping

            For Each dcDest In dtDest.Columns
                objNewMapping = FindMappingByDestColumnName(dcDest.ColumnName)

                If objNewMapping IsNot Nothing Then
                    objNewMapping.DestinationOrdinal = dcDest.Ordinal
                End If
            Next
        End Sub

        Public Sub CopyMissingSourceColumnNamesFromDestinationColumnNames()
            Dim objNewMapping As SqlBulkCopyColumnMapping

            For Each objNewMapping In Me
                ' In VB string comparison Nothing equals String.Empty, so mappings whose source
                ' name is null are also filled from the destination name.
                If objNewMapping.SourceColumn = String.Empty Then
                    objNewMapping.SourceColumn = objNewMapping.DestinationColumn
                End If
            Next

        End Sub

        Public Function GetSourceColumnList() As Generic.List(Of String)
            Dim strColumnList As Generic.List(Of String) = New Generic.List(Of String)
            Dim objNewMapping As SqlBulkCopyColumnMapping

            For Each objNewMapping In Me
                strColumnList.Add(objNewMapping.SourceColumn)
            Next

            Return strColumnList
        End Function

        Public Function GetDestinationColumnList() As Generic.List(Of String)
            Dim strColumnList As Generic.List(Of String) = New Generic.List(Of String)
            Dim objNewMapping As SqlBulkCopyColumnMapping

            For Each objNewMapping In Me
                strColumnList.Add(objNewMapping.DestinationColumn)
            Next

            Return strColumnList
        End Function

    End Class

End Namespace
