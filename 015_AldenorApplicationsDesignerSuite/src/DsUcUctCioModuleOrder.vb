' Builds the CIO module ordering view for one NC2 shape. Initialize takes every shape on the NC2's
' page whose class name starts with the CIO prefix and loads them into two tables with one schema:
' modules with a position above 0 are in use, in position order, and the rest are not in use.
' Remove and Insert Before/After move rows between the tables. After every move, RecalculateTables
' renumbers the in-use rows, so a row's place in DataTableInUse is its position. SaveChanges then
' writes position, name and neighbour names back to each shape.
Imports System.Data
Imports sw = Aldenor.Windows.Forms

''' <summary>
''' Continuum counterpart of DsUcUctSxwModuleOrder: orders the CIO module shapes on the NC2's page
''' and writes each module's position, name and From/To names back to its shape.
''' </summary>
Public Class DsUcUctCioModuleOrder

    Public Property DataTableInUse() As DataTable
    Public Property DataTableNotInUse() As DataTable
    ''' <summary>
    ''' The NC2's P11 value, appended to every in-use module name; empty drops the " on " suffix.
    ''' </summary>
    Private mstrOnBase As String = String.Empty

    Public Function Initialize(ByVal shpNC2 As Microsoft.Office.Interop.Visio.Shape) As String
        Dim listCioShapes As New DsUcCioShapeList

        ' In-use names get " on " plus the NC2's BOM tag.
        mstrOnBase = New DsShape(shpNC2).GetCellStringValue("Prop.P11")
        ' Only the NC2's own page is searched, so CIO shapes on other pages are never listed.
        For Each visShape As Microsoft.Office.Interop.Visio.Shape In shpNC2.ContainingPage.Shapes
            Dim objDsShape As New DsShape(visShape)
            If objDsShape.GetShapeClassName.StartsWith("Ds.Shape.Controller.CIO") Then
                listCioShapes.Add(New DsUcCioShape(objDsShape))
            End If
        Next

        ' The grid columns are defined before CreateDataTables binds the tables to the grids.
        FormatDataGridViews()
        CreateDataTables(listCioShapes)
        ' Always returns an empty string.
        Return String.Empty
    End Function

    Private Sub CreateDataTables(ByVal listShapes As DsUcCioShapeList)
        ' Each spec is a column name and type separated by ":". The Shape column added next holds
        ' the shape object itself, so each row keeps its shape through every move.
        Dim dtInUse As DataTable = Aldenor.Data.SwDataTable.CreateDataTable(New String() {"Position:Integer", "ModuleName:String", "PartNumber:String", "BomTag:String"}, ":")
        dtInUse.Columns.Add("Shape", GetType(DsUcCioShape))
        ' Clone copies the columns without rows, so both tables share one schema and CopyValues
        ' can move rows between them.
        Dim dtNotInUse As DataTable = dtInUse.Clone()

        DataTableInUse = dtInUse
        DataTableNotInUse = dtNotInUse

        ' Shapes with Position 0 or less go to the unused list.
        listShapes.SortByPosition()
        ' Sorting first makes in-use rows enter in their stored order. Gaps collapse on
        ' renumbering: stored positions 2, 5 and 9 become 1, 2 and 3.
        For Each shape As DsUcCioShape In listShapes
            Dim drNew As DataRow
            If shape.Position <= 0 Then
                drNew = dtNotInUse.NewRow
                dtNotInUse.Rows.Add(drNew)
            Else
                drNew = dtInUse.NewRow
                dtInUse.Rows.Add(drNew)
            End If
            ' Position is not filled here; RecalculateTables sets it for both tables.
            drNew.Item("Shape") = shape
            drNew.Item("ModuleName") = shape.ModuleName
            drNew.Item("PartNumber") = shape.PartNumber
            drNew.Item("BomTag") = shape.BomTag
        Next

        RecalculateTables()

        dgvModulesInUse.DataSource = dtInUse
        dgvModulesNotInUse.DataSource = dtNotInUse
    End Sub

    Private Sub FormatDataGridViews()
        With New sw.SwDataGridView.SwDataGridViewColumnInitializer(dgvModulesInUse)
            ' Only the in-use grid shows Position, because every unused row has 0.
            .AddColumnInteger("Position", -1)
            .AddColumnString("ModuleName", "Module Name", DataGridViewContentAlignment.MiddleLeft, -1)
            .AddColumnString("PartNumber", "Part Number", DataGridViewContentAlignment.MiddleLeft, -1)
            .AddColumnString("BomTag", "BOM Tag", DataGridViewContentAlignment.MiddleLeft, -1)
        End With
        sw.SwDataGridView.FormatForReadOnlyTable(dgvModulesInUse, True, True)

        With New sw.SwDataGridView.SwDataGridViewColumnInitializer(Me.dgvModulesNotInUse)
            .AddColumnString("ModuleName", "Module Name", DataGridViewContentAlignment.MiddleLeft, -1)
            .AddColumnString("PartNumber", "Part Number", DataGridViewContentAlignment.MiddleLeft, -1)
            .AddColumnString("BomTag", "BOM Tag", DataGridViewContentAlignment.MiddleLeft, -1)
        End With
        sw.SwDataGridView.FormatForReadOnlyTable(dgvModulesNotInUse, True, True)
    End Sub

    Private Sub RecalculateTables()
        If DataTableInUse Is Nothing Then Exit Sub

        For Position As Integer = 0 To DataTableInUse.Rows.Count - 1
            Dim dr As DataRow = DataTableInUse.Rows(Position)
            Dim shape As DsUcCioShape = CType(dr.Item("Shape"), DsUcCioShape)
            ' Positions are 1-based, while rows are 0-based.
            Dim iPosition As Integer = Position + 1
            dr.Item("Position") = iPosition
            ' The third row with BomTag "M7" and base "NC2" gives "03:M7 on NC2", assuming
            ' StrPadZero pads to 2 digits.
            dr.Item("ModuleName") = Aldenor.Types.SwString.StrPadZero(iPosition, 2) & ":" & shape.BomTag _
                & Aldenor.Types.SwString.IIf(mstrOnBase <> String.Empty, " on " & mstrOnBase, "")
        Next

        For Each dr As DataRow In DataTableNotInUse.Rows
            Dim shape As DsUcCioShape = CType(dr.Item("Shape"), DsUcCioShape)
            dr.Item("Position") = 0
            ' Unused rows get Position 0 and the "?? : " marker in place of a number.
            dr.Item("ModuleName") = "?? : " & shape.BomTag
        Next
    End Sub

    Public Sub EnableDisableControls()
        ' Remove needs a selected in-use row, and both insert buttons need a selected unused row.
        btnRemove.Enabled = (dgvModulesInUse.SelectedRows.Count > 0)
        btnInsertBefore.Enabled = (dgvModulesNotInUse.SelectedRows.Count > 0)
        btnInsertAfter.Enabled = (dgvModulesNotInUse.SelectedRows.Count > 0)
    End Sub

    Private Sub dgvModulesInUse_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvModulesInUse.SelectionChanged
        EnableDisableControls()
    End Sub

    Private Sub dgvModulesNotInUse_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvModulesNotInUse.SelectionChanged
        EnableDisableControls()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim drRemove As DataRow = sw.SwDataGridView.SelectedDataRow(dgvModulesInUse)
        If drRemove Is Nothing Then Exit Sub

        Dim drAdd As DataRow = DataTableNotInUse.NewRow
        ' Values are copied into a new row of the other table before the original is removed,
        ' because a removed row's values can no longer be read.
        Aldenor.Data.SwDataRow.CopyValues(drRemove, drAdd)
        DataTableNotInUse.Rows.Add(drAdd)
        DataTableInUse.Rows.Remove(drRemove)

        ' Selects the last in-use row when the removal left nothing selected, so Remove can be
        ' pressed again at once.
        If dgvModulesInUse.SelectedRows.Count = 0 AndAlso dgvModulesInUse.Rows.Count > 0 _
            Then dgvModulesInUse.Rows(dgvModulesInUse.Rows.Count - 1).Selected = True

        RecalculateTables()
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' intPos runs from 0 to the in-use row count; the row is inserted at that index and later rows
    ''' shift down before renumbering.
    ''' </summary>
    Private Sub InsertAt(ByVal intPos As Integer)
        Dim drAdd As DataRow = sw.SwDataGridView.SelectedDataRow(dgvModulesNotInUse)
        If drAdd Is Nothing Then Exit Sub

        Dim drCopy As DataRow = DataTableInUse.NewRow
        Aldenor.Data.SwDataRow.CopyValues(drAdd, drCopy)
        DataTableInUse.Rows.InsertAt(drCopy, intPos)
        DataTableNotInUse.Rows.Remove(drAdd)

        RecalculateTables()
        ' This selects the grid row at the insertion index, which is the new row as long as the
        ' grid shows rows in table order.
        dgvModulesInUse.Rows(intPos).Selected = True
        EnableDisableControls()
    End Sub

    Private Sub btnInsertBefore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsertBefore.Click
        Dim intInsert As Integer = 0
        ' With nothing selected, the module is inserted at the top.
        If dgvModulesInUse.SelectedRows.Count > 0 Then intInsert = dgvModulesInUse.SelectedRows(0).Index
        InsertAt(intInsert)
    End Sub

    Private Sub btnInsertAfter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsertAfter.Click
        Dim intInsert As Integer = 0
        ' After the selected row; with nothing selected this also inserts at the top, the same as
        ' Insert Before.
        If dgvModulesInUse.SelectedRows.Count > 0 Then intInsert = dgvModulesInUse.SelectedRows(0).Index + 1
        InsertAt(intInsert)
    End Sub

    ''' <summary>
    ''' Writes the in-use modules, then the unused ones (Position 0, no From/To), to their shapes.
    ''' </summary>
    Public Function SaveChanges() As String
        SaveChanges(DataTableInUse, True)
        SaveChanges(DataTableNotInUse, False)
        Return String.Empty
    End Function

    Private Sub SaveChanges(ByVal dt As DataTable, ByVal boolInUse As Boolean)
        Dim drPrevious As DataRow = Nothing
        Dim drNext As DataRow
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows.Item(i)
            Dim shape As DsUcCioShape = CType(dr("Shape"), DsUcCioShape)
            ' For the in-use table, dt is DataTableInUse, so this is the following row; every
            ' unused row and the last in-use row get no next row and an empty To.
            If i = dt.Rows.Count - 1 OrElse Not boolInUse Then drNext = Nothing Else drNext = DataTableInUse.Rows(i + 1)

            ' A missing or empty Position is written as 0.
            shape.DsShape.SetCellDoubleValue(DsCellNames.Controllers.Continuum.CioPosition, Aldenor.Data.SwDataRow.GetDoubleValue(dr, "Position", 0.0, 0.0))
            shape.DsShape.SetCellStringValue(DsCellNames.Controllers.Continuum.CioModuleName, Aldenor.Data.SwDataRow.GetStringValue(dr, "ModuleName", "", ""))
            ' drPrevious stays Nothing for the first in-use row and for every unused row, so they
            ' get no From. For in-use rows 01, 02 and 03, row 02 gets "From: 01:…" and "To: 03:…".
            Dim strFrom As String = Aldenor.Data.SwDataRow.GetStringValue(drPrevious, "ModuleName", "", "")
            shape.DsShape.SetCellStringValue(DsCellNames.Controllers.Continuum.CioFromModuleName, Aldenor.Types.SwString.IIf(strFrom <> String.Empty, "From: " & strFrom, ""))
            Dim strTo As String = Aldenor.Data.SwDataRow.GetStringValue(drNext, "ModuleName", "", "")
            shape.DsShape.SetCellStringValue(DsCellNames.Controllers.Continuum.CioToModuleName, Aldenor.Types.SwString.IIf(strTo <> String.Empty, "To: " & strTo, ""))

            If boolInUse Then drPrevious = dr
        Next
    End Sub

End Class
