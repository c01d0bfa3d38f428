' Collects the SXW controller shapes from every page of a Visio document and splits them into an
' in-use table and a not-in-use table, based on each shape's stored position. The two tables are
' shown in two read-only grids. The Remove and Insert buttons move rows between the tables, and
' every change calls RecalculateTables, which renumbers positions, keeps a running power balance,
' rebuilds module names and posts ordering warnings. SaveChanges writes each row's position, name
' and neighbour names back into the shape's cells. The other methods rely on the two tables that
' LoadFromDrawing creates.
Imports System.Windows.Forms
Imports Aldenor.Data
Imports System.Collections.Generic
Imports System.Data
Imports Aldenor.Windows.Forms
Imports Aldenor.Types
Imports sw = Aldenor.Windows.Forms
Imports System.Drawing

Public Class DsUcUctSxwModuleOrder

    ''' <summary>
    ''' The order of rows in this table is the module order: RecalculateTables sets each row's
    ''' Position from its row index.
    ''' </summary>
    Public Property DataTableInUse() As DataTable
    ''' <summary>
    ''' Holds shapes whose stored position is zero or less, plus rows the user removed from the
    ''' in-use list. Its columns match the in-use table because it is created with Clone.
    ''' </summary>
    Public Property DataTableNotInUse() As DataTable

    Public Function Initialize(ByVal visDoc As Microsoft.Office.Interop.Visio.Document) As String
        Dim strResult As String = String.Empty

        strResult = LoadFromDrawing(visDoc)
        If strResult <> String.Empty Then
        Else
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Grid columns are set up before CreateDataTables binds the tables to the grids. As written,
    ''' the returned result is always empty.
    ''' </summary>
    Public Function LoadFromDrawing(ByVal visDoc As Microsoft.Office.Interop.Visio.Document) As String
        Dim strResult As String = String.Empty
        Dim listSxwShapes As DsUcSxwShapeList

        listSxwShapes = GetSxwShapes(visDoc)
        FormatDataGridViews()
        CreateDataTables(listSxwShapes)

        Return strResult
    End Function

    ''' <summary>
    ''' Looks at every shape in each page's Shapes collection and keeps only those whose class name
    ''' starts with the SXW controller prefix. A document with no match gives an empty list.
    ''' </summary>
    Private Function GetSxwShapes(ByVal visDoc As Microsoft.Office.Interop.Visio.Document) As DsUcSxwShapeList
        Dim result As New DsUcSxwShapeList

        For Each visPage As Microsoft.Office.Interop.Visio.Page In visDoc.Pages
            For Each visShape As Microsoft.Office.Interop.Visio.Shape In visPage.Shapes
                Dim objDsShape As New DsShape(visShape)
                If (objDsShape.GetShapeClassName.StartsWith("Ds.Shape.Controller.SXW")) Then
                    result.Add(New DsUcSxwShape(objDsShape))
                End If
            Next
        Next

        Return result
    End Function
    Private Sub CreateDataTables(ByVal listShapes As DsUcSxwShapeList)


        ' The extra Shape column carries the shape object itself, so later steps can reach it from
        ' a row. Clone copies the columns without the rows, and CopyValues relies on both tables
        ' having the same columns when rows move between them.
        Dim dtInUse As DataTable = swDataTable.CreateDataTable(New String() {"Position:Integer", "ModuleName:String", "PartNumber:String", "BomTag:String", "PowerBalance:Double"}, ":")
        dtInUse.Columns.Add("Shape", GetType(DsUcSxwShape))

        Dim dtNotInUse As DataTable = dtInUse.Clone()

        DataTableInUse = dtInUse
        DataTableNotInUse = dtNotInUse

        ' Sorting first makes the in-use rows start in stored order. For example, stored positions
        ' 3, 0 and 1 give in-use rows for 1 then 3, and the 0 goes to not-in-use. Position and
        ' PowerBalance are left empty here for RecalculateTables to fill.
        listShapes.SortByPosition()

        Dim cIndex As Integer = 0
        Dim dPower As Double = 0.0
        Dim drNew As DataRow = Nothing
        For Each shape In listShapes
            If shape.Position <= 0 Then
                drNew = dtNotInUse.NewRow
                dtNotInUse.Rows.Add(drNew)
            Else
                drNew = dtInUse.NewRow
                dtInUse.Rows.Add(drNew)
            End If

            drNew.Item("Shape") = shape
            drNew.Item("ModuleName") = shape.ModuleName
            drNew.Item("PartNumber") = shape.PartNumber
            drNew.Item("BomTag") = shape.BomTag
        Next

        ' Runs before the tables are bound, so no grid rows exist yet and colouring is skipped.
        ' Colours are applied on later recalculations, such as the one on VisibleChanged.
        RecalculateTables()

        dgvModulesInUse.DataSource = dtInUse
        dgvModulesNotInUse.DataSource = dtNotInUse

    End Sub

    Private Sub FormatDataGridViews()
        With New sw.SwDataGridView.SwDataGridViewColumnInitializer(dgvModulesInUse)
            .AddColumnInteger("Position", -1)
            .AddColumnString("ModuleName", "Module Name", DataGridViewContentAlignment.MiddleLeft, -1)
            .AddColumnString("PartNumber", "Part Number", DataGridViewContentAlignment.MiddleLeft, -1)
            .AddColumnString("BomTag", "BOM Tag", DataGridViewContentAlignment.MiddleLeft, -1)
            .AddColumnDouble("PowerBalance", "Power Balance", "0.0 'Watts'", -1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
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

        ' Guards against calls made before LoadFromDrawing, such as a visibility change.
        If DataTableInUse Is Nothing Then Exit Sub

        ClearWarnings()

        Dim scAS As DsUcSxwShape = Nothing
        Dim strOnBase As String = String.Empty
        ' The first in-use shape whose controller class starts with "SXW-AS-" supplies the BomTag
        ' used as the "on" suffix for the other modules.
        For Each dr As DataRow In DataTableInUse.Rows
            Dim shape As DsUcSxwShape = dr("Shape")
            If shape.ControllerClassName.StartsWith("SXW-AS-") Then
                scAS = shape
                strOnBase = shape.BomTag
                Exit For
            End If
        Next

        Dim dPower As Double = 0
        Dim bAdditonalPS As Boolean = False
        ' Each module subtracts its consumption from a running total. For example, consumptions of
        ' 10 and 5 give balances of -10 then -15. A negative consumption raises the balance.
        For Position As Integer = 0 To DataTableInUse.Rows.Count - 1
            Dim dr As DataRow = DataTableInUse.Rows(Position)
            Dim shape As DsUcSxwShape = dr.Item("Shape")

            Dim iPosition As Integer = Position + 1
            dr.Item("Position") = iPosition

            dPower -= shape.PowerConsumption
            dr.Item("PowerBalance") = dPower

            ' Uses the same index for the grid row and the table row, and colours a cell only if
            ' that grid row already exists.
            If dgvModulesInUse.Rows.Count > Position Then
                ' Every row below the nudMinimumPower value turns red and sets the flag, but only
                ' one "additional supply" warning is added after the loop.
                If dPower < nudMinimumPower.Value Then
                    dgvModulesInUse.Rows(Position).Cells("PowerBalance").Style.ForeColor = Color.Red
                    bAdditonalPS = True
                Else
                    dgvModulesInUse.Rows(Position).Cells("PowerBalance").Style.ForeColor = Nothing
                End If
            End If

            ' For example, position 3 with BomTag "M" and base tag "B" gives "03:M on B". The AS
            ' shape itself gets no suffix, and neither does any row when no AS shape was found.
            dr.Item("ModuleName") = SwString.StrPadZero(iPosition, 2) & ":" & shape.BomTag _
                & SwString.IIf(shape IsNot scAS AndAlso strOnBase <> String.Empty, " on " & strOnBase, "")

            ' Only the first two rows are checked, and they match with Contains on the
            ' controller's ShapeClass rather than with the StartsWith test above.
            If Position = 0 AndAlso shape.GetController.ShapeClass.Contains("SXW-PS") = False Then AddWarning("The Power Supply must come first")
            If Position = 1 AndAlso shape.GetController.ShapeClass.Contains("SXW-AS") = False Then AddWarning("The AS must come second")
        Next

        If bAdditonalPS Then AddWarning("Additional Power Supply Suggested")

        ' Unplaced rows get position 0 and a "?? : " name, and SaveChanges writes these values to
        ' their shapes.
        For Each dr As DataRow In DataTableNotInUse.Rows
            Dim shape As DsUcSxwShape = dr.Item("Shape")
            dr.Item("Position") = 0
            dr.Item("ModuleName") = "?? : " & shape.BomTag
        Next

    End Sub

    ''' <summary>
    ''' "None" is the marker for an empty list; AddWarning replaces it with the first warning.
    ''' </summary>
    Public Sub ClearWarnings()
        txtWarnings.Text = "None"
        lblWarnings.ForeColor = System.Drawing.Color.Black
        txtWarnings.ForeColor = System.Drawing.Color.Black

    End Sub

    Public Sub AddWarning(ByVal strWarning As String)
        If txtWarnings.Text = "None" Then txtWarnings.Text = String.Empty

        ' Later warnings are joined with "; ", for example "The AS must come second; Additional
        ' Power Supply Suggested".
        If txtWarnings.Text <> String.Empty Then txtWarnings.Text &= "; "
        txtWarnings.Text &= strWarning

        lblWarnings.ForeColor = System.Drawing.Color.Red
        txtWarnings.ForeColor = System.Drawing.Color.Red

    End Sub

    ''' <summary>
    ''' Remove depends on the in-use selection, while both Insert buttons depend on the not-in-use
    ''' selection.
    ''' </summary>
    Public Sub EnableDisableControls()
        btnRemove.Enabled = (dgvModulesInUse.SelectedRows.Count > 0)
        btnInsertBefore.Enabled = (dgvModulesNotInUse.SelectedRows.Count > 0)
        btnInsertAfter.Enabled = (dgvModulesNotInUse.SelectedRows.Count > 0)

    End Sub

    Private Sub DsUcUctSxwModuleOrder_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        RecalculateTables()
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

        ' A DataRow cannot belong to two tables, so its values are copied into a new row of the
        ' other table before the original is removed.
        Dim drAdd As DataRow = DataTableNotInUse.NewRow
        swDataRow.CopyValues(drRemove, drAdd)
        DataTableNotInUse.Rows.Add(drAdd)

        DataTableInUse.Rows.Remove(drRemove)

        ' If removing the row cleared the selection, the last remaining row is selected so Remove
        ' stays usable.
        If dgvModulesInUse.SelectedRows.Count = 0 AndAlso dgvModulesInUse.Rows.Count > 0 _
            Then dgvModulesInUse.Rows(dgvModulesInUse.Rows.Count - 1).Selected = True

        RecalculateTables()
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' intPos is a table row index. Inserting at Rows.Count, as Insert After does on the last row,
    ''' appends the row.
    ''' </summary>
    Private Sub InsertAt(ByVal intPos As Integer)
        Dim drAdd As DataRow = sw.SwDataGridView.SelectedDataRow(dgvModulesNotInUse)
        If drAdd Is Nothing Then Exit Sub

        Dim drCopy As DataRow = DataTableInUse.NewRow
        swDataRow.CopyValues(drAdd, drCopy)
        DataTableInUse.Rows.InsertAt(drCopy, intPos)

        DataTableNotInUse.Rows.Remove(drAdd)

        RecalculateTables()

        ' Selects the grid row at the same index as the new table row, after RecalculateTables has
        ' refreshed the numbering.
        dgvModulesInUse.Rows(intPos).Selected = True
        EnableDisableControls()

    End Sub

    Private Sub btnInsertBefore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsertBefore.Click
        Dim intInsert As Integer = 0
        ' With no in-use selection, both Insert Before and Insert After place the module at the
        ' top.
        If dgvModulesInUse.SelectedRows.Count > 0 Then intInsert = dgvModulesInUse.SelectedRows(0).Index

        InsertAt(intInsert)

    End Sub

    Private Sub btnInsertAfter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsertAfter.Click

        Dim intInsert As Integer = 0
        If dgvModulesInUse.SelectedRows.Count > 0 Then intInsert = dgvModulesInUse.SelectedRows(0).Index + 1

        InsertAt(intInsert)

    End Sub

    ''' <summary>
    ''' Changing the threshold only recolours the balances and refreshes the warnings; the stored
    ''' balances do not change.
    ''' </summary>
    Private Sub nudMinimumPower_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudMinimumPower.ValueChanged
        RecalculateTables()

    End Sub

    Public Function SaveChanges() As String
        Dim strResult As String = String.Empty


        ' The in-use table is written first, and the first non-empty result stops the save.
        strResult = SaveChanges(DataTableInUse, True)
        If strResult <> String.Empty Then
            Return strResult
        Else
            strResult = SaveChanges(DataTableNotInUse, False)
            If Not strResult = String.Empty Then Return strResult
        End If

        Return strResult

    End Function

    ''' <summary>
    ''' Writes one table's values into its shapes. For in-use rows, the previous and next rows give
    ''' the From and To names; the first row has no previous row and the last has no next. For
    ''' not-in-use rows, both neighbours stay Nothing.
    ''' </summary>
    Private Function SaveChanges(ByVal dt As DataTable, ByVal boolInUse As Boolean) As String
        Dim strResult As String = String.Empty

        Dim drPrevious As DataRow = Nothing
        Dim drNext As DataRow = Nothing

        For i As Integer = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows.Item(i)

            Dim shape As DsUcSxwShape = dr("Shape")

            If i = dt.Rows.Count - 1 OrElse Not boolInUse Then

                drNext = Nothing

            Else

                ' Reads DataTableInUse directly, which is the same table as dt because this branch
                ' runs only when boolInUse is true.
                drNext = DataTableInUse.Rows(i + 1)

            End If

            shape.DsShape.SetCellDoubleValue("User.SxwPosition", swDataRow.GetDoubleValue(dr, "Position", 0.0, 0.0))
            shape.DsShape.SetCellStringValue("User.SxwModuleName", swDataRow.GetStringValue(dr, "ModuleName", "", ""))

            Dim strFrom As String = swDataRow.GetStringValue(drPrevious, "ModuleName", "", "")
            shape.DsShape.SetCellStringValue("User.SxwFromModuleName", SwString.IIf(strFrom <> String.Empty, "From: " & strFrom, ""))

            Dim strTo As String = swDataRow.GetStringValue(drNext, "ModuleName", "", "")
            shape.DsShape.SetCellStringValue("User.SxwToModuleName", SwString.IIf(strTo <> String.Empty, "To: " & strTo, ""))

            ' Only in-use rows become the previous row, so not-in-use rows never pass a From name
            ' to each other.
            If boolInUse Then drPrevious = dr

        Next

        Return strResult

    End Function

End Class
