' Collection of a node's properties keyed by property name, which moves values between nodes and
' data rows, data tables and SQL update text. AddProperty creates each property with this set as
' its owner. Column building and row filling agree on names: AddDataTableColumns prefixes each
' property name, and FillDataRow strips the same prefix to find the property again, so both must
' be given the same prefix.
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Dx
Imports System
Imports System.Collections.Generic
Imports System.Data


Namespace Node.Base
    Public Class VeltaLiaNodePropertySet
        Inherits System.Collections.Generic.Dictionary(Of String, VeltaLiaNodeProperty)

        ''' <summary>
        ''' Owner is not assigned anywhere in this class, so the code that creates the set has to
        ''' set it.
        ''' </summary>
        Public Owner As VeltaLiaNode

        Public Sub AddProperty(ByVal def As VeltaLiaNodePropertyDefinition,
                               ByVal dxValue As VeltaLiaDxBase)
            Dim prop As New VeltaLiaNodeProperty(def, dxValue, Me)
            ' The key is the definition's property name; a second property with the same name
            ' throws, as Dictionary.Add rejects duplicate keys.
            Me.Add(def.PropertyName, prop)
        End Sub

        ''' <summary>
        ''' Linear scan with an exact, case-sensitive match on the definition's name; returns
        ''' Nothing when absent.
        ''' </summary>
        Public Function FindPropertyByName(ByVal strPropertyName As String) As VeltaLiaNodeProperty
            For Each prop As VeltaLiaNodeProperty In Me.Values
                If prop.PropertyDefintion.PropertyName = strPropertyName Then Return prop
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The result of the lookup is used unchecked, so the name must exist, and T must match the
        ''' value's actual type or DirectCast throws.
        ''' </summary>
        Public Function GetPropertyValue(Of T As VeltaLiaDxBase)(ByVal strPropertyName As String) As T
            Dim prop As VeltaLiaNodeProperty = FindPropertyByName(strPropertyName)
            Return DirectCast(prop.PropertyValue, T)
        End Function

        ''' <summary>
        ''' Every property is tried even after one fails, adding one line per failure; an empty
        ''' result means no property reported a problem.
        ''' </summary>
        Public Function LoadFromDataRow(ByVal dr As DataRow) As String
            With Me
                Dim strMessagesTotal As String = String.Empty
                For Each prop As VeltaLiaNodeProperty In .Values
                    Dim strMessages As String = prop.LoadFromDatarow(dr)
                    If strMessages <> String.Empty Then
                        strMessagesTotal = strMessagesTotal &
                                                   "Unable to load value from Property '" & prop.PropertyDefintion.PropertyName & "': " & strMessages & vbNewLine
                    End If
                Next
                Return strMessagesTotal
            End With
        End Function

        ''' <summary>
        ''' Builds 'field = value' pairs for properties marked SaveToDatabase, e.g. fields A and B
        ''' give 'A = x,B = y' once the trailing comma is cut.
        ''' </summary>
        Public Function GetDatabaseUpdateFields() As String
            With Me
                Dim strbParams As String = String.Empty
                For Each prop As VeltaLiaNodeProperty In .Values
                    If prop.PropertyDefintion.SaveToDatabase Then
                        strbParams &= prop.PropertyDefintion.DatabaseFieldName & " = " & prop.PropertyValue.ToSqlParamString(False) & ","
                    End If
                Next
                ' The trailing comma is cut only when something was added; with no saved
                ' properties the result stays empty.
                If strbParams <> String.Empty Then strbParams = strbParams.Substring(0, strbParams.LastIndexOf(","c))
                Return strbParams
            End With
        End Function

        Public Function CreateDataTable(ByVal boolIncludeOnlyPropertiesInDatabase As Boolean) As DataTable
            With Me
                CreateDataTable = New DataTable
                For Each prop As VeltaLiaNodeProperty In .Values
                    ' When True, properties not loaded from the database are left out, so the
                    ' table mirrors the database fields.
                    If boolIncludeOnlyPropertiesInDatabase AndAlso Not prop.PropertyDefintion.LoadFromDatabase Then Continue For
                    Dim datacolumn As DataColumn = prop.GetDataColumn()
                    ' Properties whose value has no column type add no column.
                    If datacolumn IsNot Nothing Then CreateDataTable.Columns.Add(prop.GetDataColumn())
                Next
            End With
        End Function

        ''' <summary>
        ''' Adds to an existing table, so a column name already in dt makes Columns.Add throw.
        ''' </summary>
        Public Sub AddDataTableColumns(ByVal dt As DataTable, ByVal strColumnNamePrefix As String)
            With Me
                For Each prop As VeltaLiaNodeProperty In .Values
                    Dim datacolumn As DataColumn = prop.GetDataColumn(strColumnNamePrefix)
                    If datacolumn IsNot Nothing Then dt.Columns.Add(datacolumn)
                Next
            End With
        End Sub

        ''' <summary>
        ''' Will fill a datarow with all of the properties of this propertyset
        ''' will add either a prefix to the column name or select just those having a certain prefix 
        ''' </summary>
        ''' <param name="dr">the row to be filled</param>
        ''' <param name="strColumnNamePrefix"></param>
        ''' <remarks></remarks>
        Public Sub FillDataRow(ByVal dr As DataRow, Optional ByVal strColumnNamePrefix As String = "")
            With Me
                For Each datacolumn As DataColumn In dr.Table.Columns
                    ' Mid is 1-based, so starting at prefix length + 1 drops exactly the prefix:
                    ' column 'Owner.Name' with prefix 'Owner.' (6 characters) leaves 'Name'; with
                    ' an empty prefix the whole column name is used.
                    Dim strColumnName As String = datacolumn.ColumnName
                    ' Loop through data columns in row
                    ' Determine if it starts with the prefix
                    If Not strColumnName.StartsWith(strColumnNamePrefix) Then

                        Continue For
                    End If
                    ' If it does, extract the propertyname
                    Dim strPropertyName As String = Mid(strColumnName, strColumnNamePrefix.Length + 1)
                    ' Search for the propertyname
                    Dim prop As VeltaLiaNodeProperty = FindPropertyByName(strPropertyName)
                    ' If found, fill the datarow with the value of the property
                    If prop IsNot Nothing Then
                        ' The value object writes itself into the named column, so conversion to
                        ' the column's type is left to it.
                        prop.PropertyValue.FillDataRow(dr, datacolumn.ColumnName)
                    End If
                Next
            End With
        End Sub

    End Class
End Namespace
