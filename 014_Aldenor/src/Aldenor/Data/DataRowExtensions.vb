' Adds extension-method forms of the shared SwDataRow readers and writer, so a caller can write
' row.GetStringValue("Name") instead of passing the row in. Each single-column member passes its
' arguments unchanged to the SwDataRow method of the same name, and that method decides what null
' and missing-column cases return. The optional fallbacks default to 0, an empty string or False.
' The two overloads that take a sequence of column names are the only ones with logic of their
' own: they find the first name that SwDataRow.ColumnExists accepts and read only that column.
Imports System.Runtime.CompilerServices

Namespace Aldenor.Data
    Public Module DataRowExtensions

        ''' <summary>
        ''' intIfNull and intIfColumnNotExist are passed through as given, and
        ''' SwDataRow.GetIntegerValue decides which of them, if either, is returned.
        ''' </summary>
        <Extension()>
        Public Function GetIntegerValue(dr As DataRow, strColumnName As String, Optional intIfNull As Integer = 0, Optional intIfColumnNotExist As Integer = 0) As Integer

            Return SwDataRow.GetIntegerValue(dr, strColumnName, intIfNull, intIfColumnNotExist)

        End Function
        ''' <summary>
        ''' Tries the names in order and reads only the first column that exists. For example, with
        ''' {"Qty", "Quantity"} on a row that has only Quantity, that column is read, and no later
        ''' names are checked once one matches.
        ''' </summary>
        <Extension()>
        Public Function GetIntegerValue(dr As DataRow, listColumnNamesToTry As IEnumerable(Of String), Optional intIfNull As Integer = 0, Optional intIfColumnNotExist As Integer = 0) As Integer

            For Each strColumnName As String In listColumnNamesToTry
                If Not SwDataRow.ColumnExists(dr, strColumnName) Then
                Else
                    ' A null value in the matched column does not move the search on to the next
                    ' name; the result is whatever SwDataRow returns for that column.
                    Return SwDataRow.GetIntegerValue(dr, strColumnName, intIfNull, intIfColumnNotExist)
                End If
            Next

            ' Reached when the sequence is empty or none of its names exists in the row.
            Return intIfColumnNotExist

        End Function
        <Extension()>
        Public Function GetLongValue(dr As DataRow, strColumnName As String, Optional lngIfNull As Long = 0, Optional lngIfColumnNotExist As Long = 0) As Long

            Return SwDataRow.GetLongValue(dr, strColumnName, lngIfNull, lngIfColumnNotExist)

        End Function
        ''' <summary>
        ''' T is constrained to Structure and IConvertible, the usual way to accept enum types
        ''' generically; the next overload takes explicit fallbacks instead of leaving them to
        ''' SwDataRow.
        ''' </summary>
        <Extension()>
        Public Function GetEnumValue(Of T As {Structure, IConvertible})(dr As DataRow, strColumnName As String) As T

            Return SwDataRow.GetEnumValue(Of T)(dr, strColumnName)

        End Function
        <Extension()>
        Public Function GetEnumValue(Of T As {Structure, IConvertible})(dr As DataRow, strColumnName As String, tIfNull As T, tIfColumnNotExist As T) As T

            Return SwDataRow.GetEnumValue(Of T)(dr, strColumnName, tIfNull, tIfColumnNotExist)

        End Function
        <Extension()>
        Public Function GetDoubleValue(dr As DataRow, strColumnName As String, Optional dblIfNull As Double = 0, Optional dblIfColumnNotExist As Double = 0) As Double

            Return SwDataRow.GetDoubleValue(dr, strColumnName, dblIfNull, dblIfColumnNotExist)

        End Function
        <Extension()>
        Public Function GetStringValue(dr As DataRow, strColumnName As String, Optional strIfNull As String = "", Optional strIfColumnNotExist As String = "") As String

            Return SwDataRow.GetStringValue(dr, strColumnName, strIfNull, strIfColumnNotExist)

        End Function
        ''' <summary>
        ''' Same first-existing-column search as the Integer overload above, returning
        ''' strIfColumnNotExist when no name matches or the sequence is empty.
        ''' </summary>
        <Extension()>
        Public Function GetStringValue(dr As DataRow, listColumnNamesToTry As IEnumerable(Of String), Optional strIfNull As String = "", Optional strIfColumnNotExist As String = "") As String

            For Each strColumnName As String In listColumnNamesToTry
                If Not SwDataRow.ColumnExists(dr, strColumnName) Then
                Else
                    Return SwDataRow.GetStringValue(dr, strColumnName, strIfNull, strIfColumnNotExist)
                End If
            Next

            Return strIfColumnNotExist

        End Function
        <Extension()>
        Public Function GetBooleanValue(dr As DataRow, strColumnName As String, Optional boolIfNull As Boolean = False, Optional boolIfColumnNotExist As Boolean = False) As Boolean

            Return SwDataRow.GetBooleanValue(dr, strColumnName, boolIfNull, boolIfColumnNotExist)

        End Function
        <Extension()>
        Public Function GetDateValue(dr As DataRow, strColumnName As String) As Date

            Return SwDataRow.GetDateValue(dr, strColumnName)

        End Function
        <Extension()>
        Public Function GetObjectValue(Of T)(dr As DataRow, strColumnName As String) As T

            Return SwDataRow.GetObjectValue(Of T)(dr, strColumnName)

        End Function
        <Extension()>
        Public Function GetValue(dr As DataRow, strColumnName As String) As Object

            Return SwDataRow.GetValue(dr, strColumnName)

        End Function
        ''' <summary>
        ''' Write counterpart of GetValue, forwarded unchanged to SwDataRow.SetValue.
        ''' </summary>
        <Extension()>
        Public Sub SetValue(dr As DataRow, strColumnName As String, objValue As Object)

            Call SwDataRow.SetValue(dr, strColumnName, objValue)

        End Sub
    End Module
End Namespace
