' Lets the user reorder the displayed part fields and choose, for each field, whether it shows for
' valve bodies, actuators and valve assemblies. Initialize must run before the form loads: it
' stores the owning options form, builds a DataTable from the given field list and binds it to the
' grid. Load then colours the three flag cells from the current list. The move buttons swap
' neighbouring table rows together with their cell styling. OK rebuilds the list from the row
' order through GetCurrentEntryList and writes it to the options form's INI file.
Imports Aldenor.DbManager
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Windows.Forms
Imports System.Drawing.Color


Public Class frmValveOptionsColumnOrder

#Region "Variables"
    ''' <summary>
    ''' Owning options form, the source of both field lists, the INI file and the database globals;
    ''' Load and FormatCells read it, so it has to be set through Initialize before the form is
    ''' shown.
    ''' </summary>
    Private mvarOptionsForm As frmValveOptions
#End Region

#Region "Properties"

    Public Property OptionsForm() As frmValveOptions
        Get
            Return Me.mvarOptionsForm
        End Get
        Set(ByVal value As frmValveOptions)
            Me.mvarOptionsForm = value
        End Set
    End Property
#End Region

#Region "Methods"

    Private Sub frmOptionsColumnOrder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Button captions are set from character codes rather than text.
        btnMoveUp.Text = Chr(233)
        btnMoveDown.Text = Chr(234)

        FormatCells()
    End Sub

    ''' <summary>
    ''' Cells 1 to 3 of each row are treated as the valve body, actuator and valve assembly flags. A
    ''' flag whose field is available for that category turns green. Otherwise it turns gray and
    ''' read-only, so a field can't be switched on for a category that lacks it. No cell is made
    ''' editable again here.
    ''' </summary>
    Private Sub FormatCells()
        For Each row As DataGridViewRow In dgvColumnOrder.Rows
            Dim rowObject As DataRow = CType(row.DataBoundItem, DataRowView).Row
            Dim strFieldName As String = rowObject.GetStringValue("FieldName", "", "")
            ' Precondition: every field name in the grid must be found in the options form's
            ' current list, since the lookup result is used without a check.
            Dim listEntry As frmDsPartFindValve.MergedFieldListEntry = Me.OptionsForm.EntryListCurrent.FindEntryByFieldName(strFieldName)
            For iColumn As Integer = 1 To 3
                Dim dgvCell As DataGridViewCell
                Dim cellValue As Boolean
                Select Case iColumn
                    Case 1
                        cellValue = listEntry.IsInValveBodies
                    Case 2
                        cellValue = listEntry.IsInActuators
                    Case 3
                        cellValue = listEntry.IsInValveAssemblies
                End Select
                dgvCell = row.Cells(iColumn)
                If cellValue Then
                    dgvCell.Style.BackColor = Color.LightGreen
                Else
                    dgvCell.Style.BackColor = Color.LightGray
                    dgvCell.ReadOnly = True
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns an error string that is empty when setup finishes. The given list also becomes the
    ''' options form's current list, so that assignment stays in place even if the dialog is later
    ''' cancelled.
    ''' </summary>
    Public Function Initialize(ByVal frmOptions As frmValveOptions, ByVal listEntries As frmDsPartFindValve.MergedFieldList) As String
        Dim strError As String = String.Empty

        OptionsForm = frmOptions
        OptionsForm.EntryListCurrent = listEntries

        Dim tblColumns As DataTable = New DataTable
        tblColumns.Columns.Add("FieldName", GetType(String))
        tblColumns.Columns.Add("ColumnName", GetType(String))
        tblColumns.Columns.Add("ValveBodies", GetType(Boolean))
        tblColumns.Columns.Add("Actuators", GetType(Boolean))
        tblColumns.Columns.Add("ValveAssemblies", GetType(Boolean))

        Dim qlib As QLibrary = OptionsForm.DsGlobals.Application.PartsDb.QLib

        For Each entry As frmDsPartFindValve.MergedFieldListEntry In listEntries
            ' A row is added only for a field marked for display that also has a QLib property
            ' under "Database.Part". The property caption fills ColumnName, and fields that fail
            ' either test are left out of the grid and of the list that OK saves.
            If entry.Field.Display Then
                Dim p As QLibProperty = qlib.GetPropertyByLocalName(entry.Field.FieldName, "Database.Part")
                If Not p Is Nothing Then
                    tblColumns.Rows.Add(entry.Field.FieldName, p.Caption, entry.ShowInValveBodies, entry.ShowInActuators, entry.ShowInValveAssemblies)
                End If
            End If
        Next

        ' Sorting is turned off because the row order itself is the column order being edited.
        SwDataGridView.DisableColumnSorting(dgvColumnOrder)

        ' Columns are not generated automatically, so the table binds to the grid's
        ' designer-defined columns by name.
        dgvColumnOrder.AutoGenerateColumns = False
        dgvColumnOrder.DataSource = tblColumns

        Dim mConnection As SwDbConnection = New SwDbConnection(OptionsForm.DsGlobals.Application.PartsDatabasePath)

        Dim strSql As String = "SELECT " & _
                          "DiscountMultiplier " & _
                          "FROM DiscountMultipliers " & _
                          "WHERE VendorID = 'INVS' " & _
                          "AND DiscountCode = 'A'"

        Return strError
    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strError As String = String.Empty

        ' DoEvents lets the wait cursor paint before the list is rebuilt and written.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        OptionsForm.EntryListCurrent = GetCurrentEntryList()
        ' The rebuilt list is stored under the "ColumnOrder" section of the options form's INI
        ' file.
        OptionsForm.EntryListCurrent.WriteEntryListToIniFile(OptionsForm.IniFile, "ColumnOrder")

        Me.Cursor = Cursors.Default
        Application.DoEvents()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Builds a new list in grid row order. Each field is looked up in the master list by name,
    ''' given the three flags from its row, and appended. With rows A, C, B the list comes out A, C,
    ''' B. An empty table gives an empty list.
    ''' </summary>
    Public Function GetCurrentEntryList() As frmDsPartFindValve.MergedFieldList
        Dim listEntries As frmDsPartFindValve.MergedFieldList = New frmDsPartFindValve.MergedFieldList
        Dim tblColumns As DataTable = CType(dgvColumnOrder.DataSource, DataTable)

        ' The loop counts from 1, so row indexes are offset by one.
        For iIndex As Integer = 1 To tblColumns.Rows.Count
            Dim rowColumn As DataRow = tblColumns.Rows(iIndex - 1)
            Dim strFieldName As String = rowColumn.GetStringValue("FieldName", "", "")
            Dim showInValveBodies As Boolean = rowColumn.GetBooleanValue("ValveBodies")
            Dim showInActuators As Boolean = rowColumn.GetBooleanValue("Actuators")
            Dim showInValveAssemblies As Boolean = rowColumn.GetBooleanValue("ValveAssemblies")

            Dim showInFlags As Integer = SwInteger.IIf(showInValveBodies, 1, 0) + _
                                         SwInteger.IIf(showInActuators, 2, 0) + _
                                         SwInteger.IIf(showInValveAssemblies, 4, 0)

            Dim entry As frmDsPartFindValve.MergedFieldListEntry = OptionsForm.EntryListMaster.FindEntryByFieldName(strFieldName)
            entry.ShowInValveBodies = showInValveBodies
            entry.ShowInActuators = showInActuators
            entry.ShowInValveAssemblies = showInValveAssemblies
            listEntries.Add(entry)
        Next
        Return listEntries
    End Function

    Private Sub dgvColumnOrder_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvColumnOrder.SelectionChanged
        If dgvColumnOrder.SelectedRows.Count = 0 Then
            Return
        End If

        Dim selectedRowIndex As Integer = dgvColumnOrder.SelectedRows(0).Index
        ' Move-up is enabled from row index 2 onward. Move-down is enabled from index 1 up to the
        ' second-to-last row, so row 0 enables neither button.
        btnMoveUp.Enabled = selectedRowIndex > 1
        btnMoveDown.Enabled = selectedRowIndex > 0 AndAlso selectedRowIndex <> dgvColumnOrder.RowCount - 1
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        If dgvColumnOrder.SelectedRows.Count = 0 Then
            Return
        End If

        Dim selectedRowIndex As Integer = dgvColumnOrder.SelectedRows(0).Index
        Dim tblColumns As DataTable = CType(dgvColumnOrder.DataSource, DataTable)
        ' Swapping item arrays moves the data but not the grid's per-cell styling, which is why
        ' the ReadOnly and BackColor values are swapped separately below.
        Dim itemArray As Object() = tblColumns.Rows(selectedRowIndex).ItemArray
        tblColumns.Rows(selectedRowIndex).ItemArray = tblColumns.Rows(selectedRowIndex - 1).ItemArray
        tblColumns.Rows(selectedRowIndex - 1).ItemArray = itemArray
        For iColumn As Integer = 1 To 3
            Dim tempReadOnly As Boolean = dgvColumnOrder.Rows(selectedRowIndex).Cells(iColumn).ReadOnly
            dgvColumnOrder.Rows(selectedRowIndex).Cells(iColumn).ReadOnly = dgvColumnOrder.Rows(selectedRowIndex - 1).Cells(iColumn).ReadOnly
            dgvColumnOrder.Rows(selectedRowIndex - 1).Cells(iColumn).ReadOnly = tempReadOnly
            Dim tempBackColor As System.Drawing.Color = dgvColumnOrder.Rows(selectedRowIndex).Cells(iColumn).Style.BackColor
            dgvColumnOrder.Rows(selectedRowIndex).Cells(iColumn).Style.BackColor = dgvColumnOrder.Rows(selectedRowIndex - 1).Cells(iColumn).Style.BackColor
            dgvColumnOrder.Rows(selectedRowIndex - 1).Cells(iColumn).Style.BackColor = tempBackColor
        Next
        ' The selection moves with the row: moving index 3 up swaps rows 3 and 2, then selects row
        ' 2 and scrolls it into view.
        dgvColumnOrder.Rows(selectedRowIndex).Selected = False
        dgvColumnOrder.Rows(selectedRowIndex - 1).Selected = True
        SwDataGridView.EnsureRowVisible(dgvColumnOrder, selectedRowIndex - 1)
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If dgvColumnOrder.SelectedRows.Count = 0 Then
            Return
        End If

        Dim selectedRowIndex As Integer = dgvColumnOrder.SelectedRows(0).Index
        Dim tblColumns As DataTable = CType(dgvColumnOrder.DataSource, DataTable)
        ' Same swap as move-up, but with the following row: index 1 trades data and cell styling
        ' with index 2, and the selection moves to 2.
        Dim itemArray As Object() = tblColumns.Rows(selectedRowIndex).ItemArray
        tblColumns.Rows(selectedRowIndex).ItemArray = tblColumns.Rows(selectedRowIndex + 1).ItemArray
        tblColumns.Rows(selectedRowIndex + 1).ItemArray = itemArray
        For iColumn As Integer = 1 To 3
            Dim tempReadOnly As Boolean = dgvColumnOrder.Rows(selectedRowIndex).Cells(iColumn).ReadOnly
            dgvColumnOrder.Rows(selectedRowIndex).Cells(iColumn).ReadOnly = dgvColumnOrder.Rows(selectedRowIndex + 1).Cells(iColumn).ReadOnly
            dgvColumnOrder.Rows(selectedRowIndex + 1).Cells(iColumn).ReadOnly = tempReadOnly
            Dim tempBackColor As System.Drawing.Color = dgvColumnOrder.Rows(selectedRowIndex).Cells(iColumn).Style.BackColor
            dgvColumnOrder.Rows(selectedRowIndex).Cells(iColumn).Style.BackColor = dgvColumnOrder.Rows(selectedRowIndex + 1).Cells(iColumn).Style.BackColor
            dgvColumnOrder.Rows(selectedRowIndex + 1).Cells(iColumn).Style.BackColor = tempBackColor
        Next
        dgvColumnOrder.Rows(selectedRowIndex).Selected = False
        dgvColumnOrder.Rows(selectedRowIndex + 1).Selected = True
        SwDataGridView.EnsureRowVisible(dgvColumnOrder, selectedRowIndex + 1)
    End Sub


    Private Sub btnResetColumns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetColumns.Click
        SwForm.HourglassOn(Me)
        ' Copies each master entry's availability flags into its show flags. The table is then
        ' rebuilt from the master list, so the row order follows the master list and every
        ' available category is switched back on before the cells are recoloured.
        OptionsForm.EntryListMaster.CopyIsInFieldsToShowInFields()
        Me.Initialize(OptionsForm, OptionsForm.EntryListMaster)
        FormatCells()
        SwForm.HourglassOff(Me)
    End Sub
#End Region

End Class
