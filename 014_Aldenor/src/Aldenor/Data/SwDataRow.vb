Imports System.Reflection

Namespace Aldenor.Data

  ''' <summary>
  ''' Typed reads of DataRow values: a null value gives the IfNull default, a missing column (or no
  ''' row) the IfColumnNotExist default, and a value that will not convert the IfNull default.
  ''' </summary>
  Public Class SwDataRow

    <Flags()>
    Public Enum CompareValuesFlags
      None = 0
      TrimStringsBeforeComparing = 1
    End Enum

    Public Shared Function ColumnExists(dr As DataRow, strColumnName As String) As Boolean
      Return dr IsNot Nothing AndAlso dr.Table IsNot Nothing AndAlso dr.Table.Columns.Contains(strColumnName)
    End Function

    ''' <summary>
    ''' The raw value; DBNull gives objIfNull. A missing column gives objIfColumnNotExist, or throws
    ''' with boolThrowIfColumnNotExist.
    ''' </summary>
    Public Shared Function GetValue(dr As DataRow, strColumnName As String, Optional objIfNull As Object = Nothing, Optional objIfColumnNotExist As Object = Nothing, Optional boolThrowIfColumnNotExist As Boolean = False) As Object
      If Not ColumnExists(dr, strColumnName) Then
        If boolThrowIfColumnNotExist Then Throw New ArgumentException("Column '" & strColumnName & "' does not exist")
        Return objIfColumnNotExist
      End If
      Dim obj As Object = dr(strColumnName)
      If obj Is Nothing OrElse TypeOf obj Is DBNull Then Return objIfNull
      Return obj
    End Function

    Private Shared Function GetAs(Of T)(dr As DataRow, strColumnName As String, tIfNull As T, tIfColumnNotExist As T, fnConvert As Func(Of Object, T)) As T
      If Not ColumnExists(dr, strColumnName) Then Return tIfColumnNotExist
      Dim obj As Object = dr(strColumnName)
      If TypeOf obj Is DBNull Then Return tIfNull
      Try
        Return fnConvert(obj)
      Catch ex As Exception
        Return tIfNull
      End Try
    End Function

    Public Shared Function GetStringValue(dr As DataRow, strColumnName As String, Optional strIfNull As String = "", Optional strIfColumnNotExist As String = "") As String
      Return GetAs(dr, strColumnName, strIfNull, strIfColumnNotExist, Function(o) o.ToString)
    End Function

    Public Shared Function GetIntegerValue(dr As DataRow, strColumnName As String, Optional intIfNull As Integer = 0, Optional intIfColumnNotExist As Integer = 0) As Integer
      Return GetAs(dr, strColumnName, intIfNull, intIfColumnNotExist, Function(o) CInt(o))
    End Function

    Public Shared Function GetLongValue(dr As DataRow, strColumnName As String, Optional lngIfNull As Long = 0, Optional lngIfColumnNotExist As Long = 0) As Long
      Return GetAs(dr, strColumnName, lngIfNull, lngIfColumnNotExist, Function(o) CLng(o))
    End Function

    Public Shared Function GetDoubleValue(dr As DataRow, strColumnName As String, Optional dblIfNull As Double = 0, Optional dblIfColumnNotExist As Double = 0) As Double
      Return GetAs(dr, strColumnName, dblIfNull, dblIfColumnNotExist, Function(o) CDbl(o))
    End Function

    ''' <summary>
    ''' Booleans as they are; numbers are True when not 0; text "True"/"False", numbers, "Yes"/"No".
    ''' </summary>
    Public Shared Function GetBooleanValue(dr As DataRow, strColumnName As String, Optional boolIfNull As Boolean = False, Optional boolIfColumnNotExist As Boolean = False) As Boolean
      Return GetAs(dr, strColumnName, boolIfNull, boolIfColumnNotExist,
                   Function(o)
                     If TypeOf o Is String Then
                       Select Case CStr(o).Trim.ToLower
                         Case "yes", "y", "on" : Return True
                         Case "no", "n", "off" : Return False
                       End Select
                     End If
                     Return CBool(o)
                   End Function)
    End Function

    Public Shared Function GetDateValue(dr As DataRow, strColumnName As String, Optional dtIfNull As Date = Nothing, Optional dtIfColumnNotExist As Date = Nothing) As Date
      Return GetAs(dr, strColumnName, dtIfNull, dtIfColumnNotExist, Function(o) CDate(o))
    End Function

    Public Shared Function GetGuidValue(dr As DataRow, strColumnName As String) As Guid
      Return GetAs(dr, strColumnName, Guid.Empty, Guid.Empty, Function(o) If(TypeOf o Is Guid, CType(o, Guid), New Guid(o.ToString)))
    End Function

    ''' <summary>
    ''' An enum stored as its number or its name.
    ''' </summary>
    Public Shared Function GetEnumValue(Of T As {Structure, IConvertible})(dr As DataRow, strColumnName As String, Optional tIfNull As T = Nothing, Optional tIfColumnNotExist As T = Nothing) As T
      Return GetAs(dr, strColumnName, tIfNull, tIfColumnNotExist,
                   Function(o)
                     If TypeOf o Is String Then Return CType([Enum].Parse(GetType(T), CStr(o), True), T)
                     Return CType([Enum].ToObject(GetType(T), CLng(o)), T)
                   End Function)
    End Function

    Public Shared Function GetObjectValue(Of T)(dr As DataRow, strColumnName As String) As T
      Return GetAs(Of T)(dr, strColumnName, Nothing, Nothing, Function(o) CType(o, T))
    End Function

    ''' <summary>
    ''' Nothing is stored as DBNull.
    ''' </summary>
    Public Shared Sub SetValue(dr As DataRow, strColumnName As String, objValue As Object)
      dr(strColumnName) = If(objValue, DBNull.Value)
    End Sub

    Public Shared Sub CopyValue(drSource As DataRow, drDestination As DataRow, strSourceColumnName As String, strDestinationColumnName As String)
      drDestination(strDestinationColumnName) = drSource(strSourceColumnName)
    End Sub

    ''' <summary>
    ''' Copies each named column; with astrDestinationColumns, into the column at the same index.
    ''' Returns the error (e.g. a missing column) or String.Empty.
    ''' </summary>
    Public Shared Function CopyValues(drSource As DataRow, drDestination As DataRow, Optional astrColumns() As String = Nothing, Optional astrDestinationColumns() As String = Nothing) As String
      Try
        If astrColumns Is Nothing Then astrColumns = (From dc As DataColumn In drSource.Table.Columns Select dc.ColumnName).ToArray
        For intIndex As Integer = 0 To astrColumns.Length - 1
          CopyValue(drSource, drDestination, astrColumns(intIndex), If(astrDestinationColumns Is Nothing, astrColumns(intIndex), astrDestinationColumns(intIndex)))
        Next
      Catch ex As Exception
        Return ex.Message
      End Try
      Return String.Empty
    End Function

    ''' <summary>
    ''' True when both values are null, or equal (as values or as text, so 1 and 1.0 match).
    ''' </summary>
    Public Shared Function CompareValues(drA As DataRow, drB As DataRow, strColumnNameA As String, strColumnNameB As String, Optional intFlags As CompareValuesFlags = CompareValuesFlags.None) As Boolean
      Dim objA As Object = drA(strColumnNameA)
      Dim objB As Object = drB(strColumnNameB)
      If TypeOf objA Is DBNull OrElse TypeOf objB Is DBNull Then Return TypeOf objA Is DBNull AndAlso TypeOf objB Is DBNull
      If (intFlags And CompareValuesFlags.TrimStringsBeforeComparing) <> 0 Then
        If TypeOf objA Is String Then objA = CStr(objA).Trim
        If TypeOf objB Is String Then objB = CStr(objB).Trim
      End If
      Return objA.Equals(objB) OrElse objA.ToString = objB.ToString
    End Function

    ''' <summary>
    ''' A DataView row filter that is true where the bit intBitValue (1, 2, 4 …) is set in the column.
    ''' </summary>
    Public Shared Function ExpressionGetBit(strColumnName As String, strBitValue As String) As String
      Return "([" & strColumnName & "] % " & (2 * CLng(strBitValue)).ToString & ") >= " & CLng(strBitValue).ToString
    End Function

    ''' <summary>
    ''' Sets each public field and writable property of obj that has a non-null column of its name.
    ''' </summary>
    Public Shared Sub LoadObjectFromDataRow(obj As Object, dr As DataRow)
      For Each mi As MemberInfo In obj.GetType.GetMembers(BindingFlags.Public Or BindingFlags.Instance)
        Dim fi As FieldInfo = TryCast(mi, FieldInfo)
        Dim pi As PropertyInfo = TryCast(mi, PropertyInfo)
        If fi Is Nothing AndAlso (pi Is Nothing OrElse Not pi.CanWrite OrElse pi.GetIndexParameters.Length > 0) Then Continue For
        Dim objValue As Object = GetValue(dr, mi.Name)
        If objValue Is Nothing Then Continue For
        Dim typ As Type = If(fi IsNot Nothing, fi.FieldType, pi.PropertyType)
        If typ.IsEnum Then
          objValue = [Enum].ToObject(typ, CLng(objValue))
        ElseIf Not typ.IsInstanceOfType(objValue) Then
          objValue = Convert.ChangeType(objValue, typ)
        End If
        If fi IsNot Nothing Then fi.SetValue(obj, objValue) Else pi.SetValue(obj, objValue, Nothing)
      Next
    End Sub

  End Class

End Namespace
