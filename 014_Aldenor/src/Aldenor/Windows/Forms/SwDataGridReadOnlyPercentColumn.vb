' Builds a read-only, centre-aligned grid column that shows values as percentages, with the number
' of decimal places taken from the argument.
Imports System.Windows.Forms
Imports Aldenor.Types

Namespace Aldenor.Windows.Forms

Public Class SwDataGridReadOnlyPercentColumn
    Inherits SwDataGridReadOnlyTextColumn

    Public Sub New(strMappingName As String, strHeaderText As String, Optional intDecimalPlaces As Integer = 0, Optional intColumnWidth As Integer = -1)
        MyBase.New(strMappingName, strHeaderText, HorizontalAlignment.Center)
        ' The % format multiplies by 100: with 0 places 0.5 shows as 50%, with 2 places 0.1234
        ' shows as 12.34%.
        If intDecimalPlaces = 0 Then
            Format = "0%"
        Else
            ' The "0" is repeated once per decimal place, so 3 gives "0.000%".
            Format = "0." & SwString.StrRepeat("0", intDecimalPlaces) & "%"
        End If
        ' The base call passes no width, so width is only set here.
        If intColumnWidth <> -1 Then Width = intColumnWidth
    End Sub
End Class

End Namespace
