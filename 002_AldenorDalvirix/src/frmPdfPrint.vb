' Lets the user pick which schedule rows that have an assembly datasheet should be printed.
' Initialize keeps only rows with a datasheet, sorts them and binds them to the grid. The user
' ticks colInclude cells, either one by one or with Select All and Unselect. Print closes the form
' with OK, and the caller then reads SelectedRows, which maps the ticked grid rows back to their
' bound ScheduleRow objects.
Imports Aldenor

Public Class frmPdfPrint
    Public ReadOnly Property SelectedRows() As List(Of ScheduleRow)
        Get
            Dim listSelectedRows As New List(Of ScheduleRow)
            Dim boolInclude As Boolean

            For Each r As DataGridViewRow In dgvScheduleRows.Rows
                ' An unset (Nothing) cell converts to False, so untouched rows are left out.
                boolInclude = CBool(r.Cells("colInclude").Value)
                If boolInclude Then
                    listSelectedRows.Add(DirectCast(r.DataBoundItem, ScheduleRow))
                End If
            Next

            Return listSelectedRows
        End Get
    End Property

    Public Sub Initialize(ByVal listScheduleRows As List(Of ScheduleRow))
        Windows.Forms.SwDataGridView.FormatForReadOnlyTable(dgvScheduleRows, True, False)
        Dim listPdfRows As New List(Of ScheduleRow)

        For Each row As ScheduleRow In listScheduleRows
            If row.AssemblyDatasheet <> String.Empty Then
                listPdfRows.Add(row)
            End If
        Next
        ' Rows (B,1), (A,5), (A,2) as (Application, PosNumeric) sort to (A,2), (A,5), (B,1).
        listPdfRows.Sort(AddressOf SortPdfList)
        dgvScheduleRows.DataSource = listPdfRows
    End Sub

    Public Function SortPdfList(ByVal x As ScheduleRow, ByVal y As ScheduleRow) As Integer
        If x.Application = y.Application Then
            Return x.PosNumeric.CompareTo(y.PosNumeric)
        Else
            Return x.Application.CompareTo(y.Application)
        End If
    End Function

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' OK lets the code that showed the dialog tell Print apart from Cancel before reading
        ' SelectedRows.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        SetSelectedState(True)
    End Sub

    Private Sub btnUnselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnselect.Click
        SetSelectedState(False)
    End Sub

    Private Sub SetSelectedState(ByVal boolSelected As Boolean)
        For Each r As DataGridViewRow In dgvScheduleRows.Rows
            r.Cells("colInclude").Value = boolSelected
        Next
    End Sub
End Class
