' Stand-in for ADO's Fields collection: one Field per column of the recordset's table.
Public Class Fields
    Implements IEnumerable

    Private ReadOnly mvarList As New List(Of Field)

    Friend Sub New(ByVal rs As Recordset, ByVal table As DataTable)
        For Each column As DataColumn In table.Columns
            mvarList.Add(New Field(rs, column))
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return mvarList.Count
        End Get
    End Property

    ''' <summary>By position (0-based) or by name, as ADO takes either.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            If TypeOf Index Is String Then
                For Each fld As Field In mvarList
                    If String.Equals(fld.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return fld
                Next
                ' Real ADO raises a COM error here; this stub throws IndexOutOfRangeException, and
                ' a bad ordinal gets List's ArgumentOutOfRangeException.
                Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            End If
            Return mvarList(CInt(Index))
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mvarList.GetEnumerator()
    End Function
End Class
