Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms

''' <summary>
''' A DataGrid text column that never opens an editor, so its cells can only be read.
''' </summary>
Public Class SwDataGridReadOnlyColumn
    Inherits DataGridTextBoxColumn

    Protected Overrides Sub Edit(source As CurrencyManager, rowNum As Integer, bounds As Rectangle, [readOnly] As Boolean, displayText As String, cellIsVisible As Boolean)
    End Sub

End Class

End Namespace
