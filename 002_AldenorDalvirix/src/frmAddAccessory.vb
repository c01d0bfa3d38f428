' A dialog that lists the accessories available for one schedule row and lets the user tick which
' to keep. Initialize must run before the form is shown. It maps the caller's tab name to a
' schedule table, loads the accessory rows, builds one list item per row with the DataRow in its
' Tag, and ticks the items whose part numbers the row already has. Add passes the ticked DataRows
' back to the row through UpdateAccessoriesList, while Cancel closes without touching it. For the
' EU region the datasheet and price columns and the PDF button are removed.
Imports Aldenor.Data

Public Class frmAddAccessory

    Private mvarScheduleTableName As ScheduleTableName
    Private Property ScheduleTableName() As ScheduleTableName
        Get
            Return mvarScheduleTableName
        End Get
        Set(ByVal Value As ScheduleTableName)
            mvarScheduleTableName = Value
        End Set
    End Property
    Private mvarSRow As ScheduleRow
    Public Property SRow() As ScheduleRow
        Get
            Return mvarSRow
        End Get
        Set(ByVal Value As ScheduleRow)
            mvarSRow = Value
        End Set
    End Property

    Public Sub Initialize(ByVal selectedRow As ScheduleRow, ByVal intRegion As DalvirixRegion, ByVal tabName As String)
        ' An unrecognized tab name leaves ScheduleTableName at its current value, which on a new
        ' form is the enum's default.
        Select Case tabName
            Case "tcWater"
                ScheduleTableName = ScheduleTableName.Water
            Case "tcSteam"
                ScheduleTableName = ScheduleTableName.Steam
            Case "tcPressureIndependent"
                ScheduleTableName = ScheduleTableName.PressureIndependent
            Case "tcDamperActuator"
                ScheduleTableName = ScheduleTableName.DamperActuator
            Case "tcRetrofit"
                ScheduleTableName = ScheduleTableName.Retrofit
        End Select
        colPartNumber.Name = "colPartNumber"
        colDescription.Name = "colDescription"
        colPrice.Name = "colPrice"

        DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")

        Dim dtAccessories As System.Data.DataTable = ScheduleRow.GetAccessories(selectedRow.ValveMfgPartNumber, selectedRow.ActuatorMfgPartNumber, selectedRow.ActuatorProductLine, selectedRow, ScheduleTableName)
        ' With no accessories table the list stays empty and SRow is never set, so a later Add
        ' changes nothing.
        If dtAccessories Is Nothing Then Exit Sub
        Dim lstCurrentAccessories As List(Of String) = selectedRow.GetCurrentAccessories()
        btnViewPdf.Enabled = False
        ' Datasheet and price subitems are added below only for AM, so columns and subitems stay
        ' aligned in both regions.
        If intRegion = DalvirixRegion.EU Then
            lvAccessories.Columns.Remove(colDatasheet)
            lvAccessories.Columns.Remove(colPrice)
            btnViewPdf.Visible = False
        End If
        For Each drAccessory As System.Data.DataRow In dtAccessories.Rows
            Dim lvItem As New ListViewItem(drAccessory.GetStringValue("MfgPartNumber", "", ""))
            lvItem.SubItems.Add(drAccessory.GetStringValue("Description", "", ""))
            If intRegion = DalvirixRegion.AM Then
                lvItem.SubItems.Add(drAccessory.GetStringValue("DataSheet", "", ""))
                ' Uses the current culture's currency format with two decimals, so 12.5 shows as
                ' $12.50 under en-US.
                lvItem.SubItems.Add(drAccessory.GetDoubleValue("ListPrice", 0.0, 0.0).ToString("C2"))
            End If
            lvItem.Tag = drAccessory

            ' List.Contains makes an exact, case-sensitive match against the part number text.
            lvItem.Checked = lstCurrentAccessories.Contains(lvItem.Text)
            lvAccessories.Items.Add(lvItem)
        Next
        Me.SRow = selectedRow
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The OK result is set before the update runs, so the caller sees OK once the form closes.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        UpdateAccessories()
        Me.Close()
    End Sub
    Private Sub UpdateAccessories()
        Dim lstAccessoriesSelected As New List(Of System.Data.DataRow)
        For Each lstItem As ListViewItem In lvAccessories.CheckedItems
            lstAccessoriesSelected.Add(CType(lstItem.Tag, System.Data.DataRow))
        Next
        ' Only the ticked rows are passed, and the list is empty when nothing is ticked.
        ' Without an accessories table no row was set, and the row's accessories stay as they are.
        If SRow Is Nothing Then Exit Sub
        SRow.UpdateAccessoriesList(lstAccessoriesSelected)
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnViewPdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewPdf.Click
        If lvAccessories.SelectedItems.Count = 0 Then Exit Sub
        Dim lvItem As ListViewItem = lvAccessories.SelectedItems(0)
        ' Subitem 2 is the datasheet column, which exists only for AM, the only region where this
        ' button is visible.
        Dim strDatasheet As String = lvItem.SubItems(2).Text
        If strDatasheet <> String.Empty Then
            DalvirixGlobals.Current.ShowPdfFile(strDatasheet)
        End If

    End Sub

    Private Sub lvAccessories_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAccessories.SelectedIndexChanged
        ' The PDF button was disabled in Initialize and is enabled only while a row is selected.
        btnViewPdf.Enabled = (lvAccessories.SelectedItems.Count > 0)
    End Sub

End Class
