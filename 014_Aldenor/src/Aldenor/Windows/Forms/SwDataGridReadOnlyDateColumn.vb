' Read-only text column that shows bound dates centred in month/day/year form without leading
' zeros; a width of -1 keeps the default.
Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms

Public Class SwDataGridReadOnlyDateColumn
    Inherits SwDataGridReadOnlyTextColumn

    Public Sub New(strMappingName As String, strHeaderText As String, Optional intColumnWidth As Integer = -1)
        MyBase.New(strMappingName, strHeaderText, HorizontalAlignment.Center)
        Format = "M/d/yyyy"

        If intColumnWidth <> -1 Then Width = intColumnWidth
    End Sub

End Class

End Namespace
