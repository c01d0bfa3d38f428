' Stand-in for ADO's Recordset: a forward/backward cursor over the rows of a System.Data DataTable.
Public Class Recordset
    Private ReadOnly mvarTable As DataTable
    Private mvarPosition As Integer

    Friend Sub New(ByVal table As DataTable)
        mvarTable = table
        Fields = New Fields(Me, table)
    End Sub

    Public ReadOnly Property Fields As Fields

    Public ReadOnly Property EOF As Boolean
        Get
            Return mvarPosition >= mvarTable.Rows.Count
        End Get
    End Property

    Public ReadOnly Property BOF As Boolean
        Get
            Return mvarPosition < 0 OrElse mvarTable.Rows.Count = 0
        End Get
    End Property

    Public Sub MoveFirst()
        mvarPosition = 0
    End Sub

    Public Sub MoveNext()
        If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
        mvarPosition += 1
    End Sub

    ' Closing releases the cursor's rows.
    Public Sub Close()
        ' Real ADO closes the recordset and later use raises an error; here the rows are only
        ' emptied, so BOF and EOF read True.
        mvarTable.Clear()
        mvarPosition = 0
    End Sub

    Friend ReadOnly Property CurrentRow As DataRow
        Get
            If BOF OrElse EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Return mvarTable.Rows(mvarPosition)
        End Get
    End Property
End Class
