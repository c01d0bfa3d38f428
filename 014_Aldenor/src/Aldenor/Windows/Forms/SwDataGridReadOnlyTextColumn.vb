' Sets up a grid column that can't be edited, binding it to a data field and setting its header,
' alignment and optional width.
Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms

Public Class SwDataGridReadOnlyTextColumn
    Inherits SwDataGridReadOnlyColumn

    Public Sub New(strMappingName As String, strHeaderText As String _
                   , intAlignment As HorizontalAlignment, Optional intColumnWidth As Integer = -1)
        MappingName = strMappingName
        [ReadOnly] = True
        HeaderText = strHeaderText
        Alignment = intAlignment
        ' Null values show as a blank cell instead of the grid's default null text.
        NullText = ""

        ' -1 keeps the grid's default width; any other value, including 0, replaces it.
        If intColumnWidth <> -1 Then Width = intColumnWidth
    End Sub

End Class

End Namespace
