' Lazily loads the ButterflyValveFlowChart table and keeps it in a shared field, so later reads
' return the same DataTable without querying; a Nothing result is not kept, so the next read
' queries again.
Imports Aldenor.Data

Public Class DalvirixButterflyTable
    Private Shared mvarButterflyTable As DataTable

    Public Shared ReadOnly Property ButterflyTable() As DataTable
        Get
            If mvarButterflyTable IsNot Nothing Then
                Return mvarButterflyTable
            End If

            Dim strSQL As String = "SELECT * FROM ButterflyValveFlowChart"
            Dim strError As String = String.Empty
            mvarButterflyTable = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(strSQL, "Butterfly", strError)

            Return mvarButterflyTable
        End Get
    End Property

End Class
