Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms

''' <summary>
''' A ListView column that carries how its text sorts (SwListViewItemComparer).
''' </summary>
Public Class SwColumnHeader
    Inherits ColumnHeader

    Public Property ColumnSortType As SwListViewItemComparer.ListViewItemDataTypes = SwListViewItemComparer.ListViewItemDataTypes.String

    Public Sub New()
    End Sub

    Public Sub New(strText As String, sortType As SwListViewItemComparer.ListViewItemDataTypes, alignment As HorizontalAlignment)
        Me.Text = strText
        Me.ColumnSortType = sortType
        Me.TextAlign = alignment
    End Sub

End Class

End Namespace
