' Wraps the DataGrid passed to the constructor; because the field is WithEvents, any Handles
' clauses on it rebind whenever the property is reassigned.
Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms

Public Class SwDataGridWrapper
    Private WithEvents mvarDataGrid As DataGrid
    Public Property DataGrid() As DataGrid
        Get
            Return mvarDataGrid
        End Get
        Set(ByVal value As DataGrid)
            mvarDataGrid = value
        End Set
    End Property

    Sub New(dgDataGrid As DataGrid)
        DataGrid = dgDataGrid
    End Sub

End Class

End Namespace
