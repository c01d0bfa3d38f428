''' <summary>
''' Lists the possible values of one property, each shown with its display text, in a list view
''' titled after that property. The values come from the table the property returns for
''' "PropertyValue"; if it returns Nothing, the list is left empty. Rows whose value reads as 0 are
''' skipped, and items are appended without clearing the list, so repeated calls add to the earlier
''' entries.
''' </summary>
Public Class frmQLibPropertyValueList
    Public QLibProp As QLibProperty

    Public Sub LoadPropertyValues(ByVal qlProp As QLibProperty)
        QLibProp = qlProp
        Text = "Possible Values for " + qlProp.PropertyName
        Dim tableProperties As DataTable = qlProp.GetPropertyValueTable("PropertyValue")
        If (Not tableProperties Is Nothing) Then
            For Each row As DataRow In tableProperties.Rows
                Dim propertyValue As Integer = Aldenor.Data.SwDataRow.GetIntegerValue(row, "PropertyValue", 0, 0)
                If (propertyValue <> 0) Then
                    ' The first column is left blank; the value goes in the second column and its
                    ' display text in the third.
                    Dim lvi As New ListViewItem("")
                    lvi.SubItems.Add(propertyValue.ToString())
                    lvi.SubItems.Add(Aldenor.Data.SwDataRow.GetStringValue(row, "PropertyDisplayText", "", "").ToString())
                    lvPropertyValues.Items.Add(lvi)
                End If
            Next
        End If
    End Sub
End Class
