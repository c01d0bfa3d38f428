Namespace UI.Node
Public Class VeltaLiaFormTaskChecklistReports

#Region "Class Level Variables"

   Private ChecklistForm As VeltaLiaFormTaskChecklist

#End Region

#Region "Public Methods"

   ''' <summary>
   ''' Must be called before any report runs; every report reads ChecklistForm, which stays Nothing
   ''' until then.
   ''' </summary>
   Public Sub Initialize(ByVal frmChecklist As VeltaLiaFormTaskChecklist)

      Me.ChecklistForm = frmChecklist

      ' Set the Form's Icon
      Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

      AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
      AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed

   End Sub

#End Region

#Region "Private Events"

#Region "StudioForm Events"

   Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
      ' The reports read the checklist form's grid, so this dialog closes with the project.
      Me.Close()
   End Sub

   Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)

   End Sub

   Private Sub VeltaLiaFormTaskChecklistReports_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
      RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
      RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
   End Sub

#End Region

#Region "Control Events"

   ''' <summary>
   ''' The unfinished-task and background options only affect the checklist report.
   ''' </summary>
   Private Sub EnableDisableControls()
      Me.grpOptionsEmitForUnfinishedTasks.Enabled = Me.optReportTypeChecklist.Checked
      Me.grpOptionsBackground.Enabled = Me.optReportTypeChecklist.Checked
   End Sub

   Private Sub optReportTypeList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optReportTypeList.CheckedChanged
      EnableDisableControls()
   End Sub

   Private Sub optReportTypeStatistics_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optReportTypeStatistics.CheckedChanged
      EnableDisableControls()
   End Sub

   Private Sub optReportTypeChecklist_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optReportTypeChecklist.CheckedChanged
      EnableDisableControls()
   End Sub

   Private Sub optBackgroundNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBackgroundNone.CheckedChanged
      ' The key only shows colours, so it is cleared and disabled when colouring is off.
      Me.chkIncludeKey.Checked = False
      Me.chkIncludeKey.Enabled = False
   End Sub

   Private Sub optBackgroundColors_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBackgroundColors.CheckedChanged
      Me.chkIncludeKey.Enabled = True
   End Sub

   Private Sub optBackgroundGrayScale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBackgroundGrayScale.CheckedChanged
      Me.chkIncludeKey.Enabled = True
   End Sub

   Private Sub btnRunReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRunReport.Click

      Dim strError As String = String.Empty

      Aldenor.Windows.Forms.SwForm.HourglassOn(Me)

      ' The three options share grpReportType, so exactly one is checked; the list report is the
      ' default.
      Try
         If Me.optReportTypeList.Checked Then
            strError = RunTasksReport()
         ElseIf Me.optReportTypeStatistics.Checked Then
            strError = RunStatisticsReport()
         ElseIf Me.optReportTypeChecklist.Checked Then
            strError = RunChecklistReport()
         End If
      Catch ex As Exception
         strError = ex.Message
      Finally
         Aldenor.Windows.Forms.SwForm.HourglassOff(Me)
      End Try

      ' Displays an error message (if there was one).
      If strError <> String.Empty Then
         Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError("Unable to Run Report: " & strError)
      End If

   End Sub

#End Region

#End Region

#Region "Private Reports"

   Public Function RunTasksReport() As String

      Dim strError As String
      Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet
      Dim dgv As System.Windows.Forms.DataGridView
      Dim intRowCount As Integer

      Dim lstVisibleColumns As List(Of DataGridViewColumn)

      strError = String.Empty

      ' Gets the data grid.
      dgv = Me.ChecklistForm.dgvChecklist

      ' Forces any "dead" instances of Excel to be killed first.
      Aldenor.Office.SwExcel.Application.KillAllDeadInstances()

      ' Sets up the workbook and worksheet names.
      xlSheet = Aldenor.Office.SwExcel.Application.NewWorkbook(strError)

      ' Sets the headings.
      If xlSheet Is Nothing Then
         Return strError
      End If

      With xlSheet
         Aldenor.Office.SwExcel.ManualReports.SetHeadings(xlSheet, 1, 1, _
             New String() {"Item Name", "Item Description", "Task Description", _
             "Task Status", "Priority", "Assigned To", "Due Date", "Notes"}, True)
      End With

      lstVisibleColumns = Aldenor.Windows.Forms.SwDataGridView.GetColumnsByDisplayIndex(dgv)

      ' Removes the first columns (Item Name and Item Description), since we are
      ' treating those as the Item Name and Description.
      lstVisibleColumns.RemoveRange(0, Me.ChecklistForm.StaticColumnCount)

      ' Sets the Progress bar values.
      Me.pbStatus.Value = 0
      Me.pbStatus.Maximum = dgv.Rows.Count

      ' Sets the starting row.
      intRowCount = 1

      ' Runs over every grid row and every task column, writing one output row per cell that holds
      ' a task; cells without a task add no row.
      For intRowGrid As Integer = 0 To dgv.Rows.Count - 1
         ' Increments the Progress Bar value.
         Aldenor.Windows.Forms.SwProgressBar.IncrementValue(Me.pbStatus)

         ' Loops through all of the visible colunms.
         For Each dgvColumn As DataGridViewColumn In lstVisibleColumns
            ' Get the Task object.
            Dim tsk As Aldenor.Qt.Node.Tasks.VeltaLiaTaskNode = Me.ChecklistForm.GetTaskForDataGridViewCell(intRowGrid, dgvColumn.Index)

            ' If there is no task, we don't want to produce a row in the output.
            If Not (tsk Is Nothing) Then
               ' Increment the row number.
               intRowCount += 1

               ' Puts the Item Name and Description in.
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRowCount, 1, tsk.ParentNode.Name.Value)
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRowCount, 2, tsk.ParentNode.Description.Value)

               ' Task fields start at column 3, after Item Name and Description in columns 1 and
               ' 2, in the same order as the headings set above.
               Const COL_OFFSET As Integer = 2
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRowCount, COL_OFFSET + 1, tsk.Description.Value)
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRowCount, COL_OFFSET + 2, tsk.Status.Value)
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRowCount, COL_OFFSET + 3, tsk.PriorityDisplayText)
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRowCount, COL_OFFSET + 4, tsk.AssignedToDisplayText(Aldenor.Qt.Node.Tasks.VeltaLiaTaskNode.AssignedToDisplayTextOptions.None))
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRowCount, COL_OFFSET + 5, tsk.DueDate.ToString("mm/dd/yyyy"))
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRowCount, COL_OFFSET + 6, tsk.Note.Value)

            End If
         Next dgvColumn
      Next intRowGrid

      ' Sets the page to landscape
      Aldenor.Office.SwExcel.ManualReports.SetPageSetup(xlSheet, Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape)

      ' Adds Autofilter option to the top header row
      With xlSheet
         .Activate()
         ' Adds filter drop-downs to the header row starting at A1.
         .Range("A1").AutoFilter(Field:=1)
      End With

      ' AutoFit
      Aldenor.Office.SwExcel.Range.AutoFitColumns(xlSheet, 1, 7)

      ' Format Note column: set column width & wrap text
      Aldenor.Office.SwExcel.Range.GetColumn(xlSheet, 8).ColumnWidth = 75
      Aldenor.Office.SwExcel.Range.GetColumn(xlSheet, 8).WrapText = True

      ' Turns screen updating ON for Excel so we can see it.
      xlSheet.Application.Visible = True

      Return strError

   End Function

   Public Function RunStatisticsReport() As String

      Dim strError As String
      Dim dgv As System.Windows.Forms.DataGridView
      Dim intColCount As Integer

      Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet
      Dim lstVisibleColumns As List(Of DataGridViewColumn)
      Dim rngStatusRange As Microsoft.Office.Interop.Excel.Range

      ' Holds each task status.
      Dim strStatusList() As String

      Dim dblPercent As Double

      strError = String.Empty

      ' Gets the data grid.
      dgv = Me.ChecklistForm.dgvChecklist

      ' Sets up the workbook and worksheet names.
      xlSheet = Aldenor.Office.SwExcel.Application.NewWorkbook(strError)

      ' Sets the headings.
      If xlSheet Is Nothing Then
         Return strError
      End If

      ' Get a list of only the visible Columns.
      lstVisibleColumns = Aldenor.Windows.Forms.SwDataGridView.GetColumnsByDisplayIndex(dgv)

      ' Removes the first columns (Item Name and Item Description), since we are
      ' treating those as the Item Name and Description.
      lstVisibleColumns.RemoveRange(0, Me.ChecklistForm.StaticColumnCount)

      ' Add the Task Status as the first column.
      Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, 1, 1, "Task Status")

      ' Sets the starting column out.
      intColCount = 2

      ' Start with 1 in Excel (because they start at 1, not 0).
      For Each dgvCol As System.Windows.Forms.DataGridViewColumn In lstVisibleColumns
         Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, 1, intColCount, dgvCol.HeaderText)
         intColCount += 1
      Next dgvCol

      ' Sets orientation of the header cell and no wrap.
      rngStatusRange = Aldenor.Office.SwExcel.Range.GetRange(xlSheet, 1, 2, 1, lstVisibleColumns.Count + 1)

      ' Vertical headers keep the narrow percentage columns from widening to fit long task names.
      rngStatusRange.Orientation = 90
      rngStatusRange.WrapText = False

      ' Adds the status options to the left column.
      strStatusList = Aldenor.Qt.Node.Tasks.VeltaLiaTaskStatus.GetStatusStringArray()

      ' Sets the Progress bar values.
      Me.pbStatus.Value = 0
      Me.pbStatus.Maximum = lstVisibleColumns.Count

      ' Reset to 1 and increased before each write, so the first task column lands in column 2,
      ' under the first header written above.
      intColCount = 1

      ' Loops through each DataGridViewColumn.
      For Each dgvColumn As DataGridViewColumn In lstVisibleColumns
         ' Increments the Progress Bar value.
         Aldenor.Windows.Forms.SwProgressBar.IncrementValue(Me.pbStatus)

         ' Adds each Task Status.
         If dgvColumn.Index >= Me.ChecklistForm.StaticColumnCount Then
            intColCount += 1

            Dim strStatus As String

            For intI As Integer = 0 To strStatusList.Length - 1

               strStatus = strStatusList(intI)

               ' Adds the count for each cell.
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intI + 2, 1, strStatus)

               Dim intCount As Integer = 0

               For intRow As Integer = 0 To dgv.Rows.Count - 1
                  ' Get the Task object.
                  Dim tsk As Aldenor.Qt.Node.Tasks.VeltaLiaTaskNode = Me.ChecklistForm.GetTaskForDataGridViewCell(intRow, dgvColumn.Index)

                  If Not tsk Is Nothing AndAlso tsk.Status.Value = strStatus Then
                     intCount += 1
                  End If

               Next intRow

               ' Gets the percentage for the current cell.
               dblPercent = 0

               If dgv.Rows.Count > 0 Then
                  ' Share of all grid rows, including rows with no task in this column, e.g. 3
                  ' matching rows of 12 gives 0.25, written as "25%". The guard keeps an empty
                  ' grid at 0% instead of dividing by zero.
                  dblPercent = intCount / dgv.Rows.Count
               End If

               ' Puts that in a cell.
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intI + 2, intColCount, _
                   Math.Round(dblPercent * 100, 0).ToString & "%")
            Next intI

         End If
      Next dgvColumn

      ' Bold the Header Row
      Aldenor.Office.SwExcel.ManualReports.CsvBoldHeadingRow(xlSheet, 1)

      ' AutoFit
      Aldenor.Office.SwExcel.Range.AutoFitColumns(xlSheet, 1, lstVisibleColumns.Count + 1)

      ' Sets the page to landscape
      Aldenor.Office.SwExcel.ManualReports.SetPageSetup(xlSheet, Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape)

      ' Turns screen updating ON for Excel so we can see it.
      xlSheet.Application.Visible = True

      Return strError

   End Function

   ''' <summary>
   ''' Runs the Checklist Report.
   ''' </summary>
   ''' <returns>Returns any error text.</returns>
   ''' <remarks></remarks>
   Public Function RunChecklistReport() As String

      Dim strError As String
      Dim dgv As System.Windows.Forms.DataGridView
      Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet
      Dim intColCount As Integer

      Dim lstVisibleColumns As List(Of DataGridViewColumn)

      Dim rngHeader As Microsoft.Office.Interop.Excel.Range
      Dim rngCheckmark As Microsoft.Office.Interop.Excel.Range

      strError = String.Empty

      ' Gets the data grid.
      dgv = Me.ChecklistForm.dgvChecklist

      ' Sets up the workbook and worksheet names.
      xlSheet = Aldenor.Office.SwExcel.Application.NewWorkbook(strError)

      ' Sets the headings.
      If xlSheet Is Nothing Then
         Return strError
      End If

      lstVisibleColumns = Aldenor.Windows.Forms.SwDataGridView.GetColumnsByDisplayIndex(dgv)

      ' Takes the Data given in the Grid and put it into the Excel File.

      ' First set the Headings
      For intI As Integer = 0 To lstVisibleColumns.Count - 1
         Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, 1, intI + 1, lstVisibleColumns(intI).HeaderText)
      Next intI

      ' Finds the first Checkbox column (if None, then it will be the column count).
      intColCount = dgv.Columns.Count

      ' intColCount becomes the grid index of the first checkbox column. Columns with a lower
      ' index are copied as text, the rest are treated as task cells. With no checkbox column
      ' every column is copied as text.
      For intI As Integer = 0 To dgv.Columns.Count - 1
         If Aldenor.Data.SwType.IsSameClassOrSubclass(dgv.Columns(intI), GetType(DataGridViewCheckBoxColumn)) Then
            intColCount = intI
            Exit For
         End If
      Next intI

      ' Sets the Progress bar values.
      Me.pbStatus.Value = 0
      Me.pbStatus.Maximum = dgv.Rows.Count

      ' Puts each row in the DataGrid into a row in Excel
      For intR As Integer = 0 To dgv.Rows.Count - 1
         ' Increments the Progress Bar value.
         Aldenor.Windows.Forms.SwProgressBar.IncrementValue(Me.pbStatus)

         Dim intC As Integer = 0

         ' Puts the sorted row name, status, description, and notes in each cell in the row.
         For Each dgvColumn As DataGridViewColumn In lstVisibleColumns
            intC += 1

            ' Determine if the column is a regular or checkbox column.
            If dgvColumn.Index < intColCount Then
               Dim strValue As String

               strValue = dgv.Rows(intR).Cells(dgvColumn.Index).Value.ToString()

               ' Plugs a value in.
               Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intR + 2, intC, strValue)

            Else
               ' Get the Task object.
               Dim tsk As Aldenor.Qt.Node.Tasks.VeltaLiaTaskNode = Me.ChecklistForm.GetTaskForDataGridViewCell(intR, dgvColumn.Index)

               If Not (tsk Is Nothing) Then
                  ' Taken before the value is written so the fill and the glyph go on the same
                  ' cell.
                  rngCheckmark = Aldenor.Office.SwExcel.Cell.GetCellAsRange(xlSheet, intR + 2, intC)

                  ' "Not Started" and any unknown status return Color.Empty and leave the cell
                  ' unfilled.
                  If Me.optBackgroundColors.Checked OrElse Me.optBackgroundGrayScale.Checked Then
                     Dim clrX As Color
                     clrX = Me.GetColorForTaskStatus(tsk.Status.Value, Me.optBackgroundGrayScale.Checked)

                     If clrX <> Color.Empty Then
                        rngCheckmark.Interior.Color = ColorToExcelInteriorColor(clrX)
                     End If
                  End If

                  ' Exact, case-sensitive match; it must agree with the "Complete" case in
                  ' GetColorForTaskStatus.
                  If tsk.Status.Value = "Complete" Then
                     ' Completed Task: Shows a Checkmark.
                     Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intR + 2, intC, Chr(254)) ' Check Mark
                     ' Wingdings must be applied to the cell, or the character shows as its
                     ' ordinary glyph instead of a box.
                     SetFontWingdings(xlSheet, intR + 2, intC, 12)
                  ElseIf Me.optUnfinishedAsInitials.Checked Then
                     ' The task is not complete and the user wants the Assigned To Person's Initials.
                     Dim strAssignedTo As String

                     strAssignedTo = tsk.AssignedToDisplayText(Aldenor.Qt.Node.Tasks.VeltaLiaTaskNode.AssignedToDisplayTextOptions.ShowInitials)

                     If strAssignedTo <> String.Empty Then
                        ' There is a defined "Assigned To" Person, so we put their initials in.
                        Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intR + 2, intC, strAssignedTo)
                     Else
                        ' There is no defined "Assigned To" Person, so we put an open checkmark.
                        Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intR + 2, intC, Chr(168)) ' Empty CheckBox
                        SetFontWingdings(xlSheet, intR + 2, intC, 12)
                     End If
                  ElseIf Me.optUnfinishedAsDueDate.Checked Then
                     ' The task is not complete and the user wants the Due Date.
                     Dim strDueDate As String = String.Empty

                     ' An empty date falls back to the empty box, the same as the plain checkbox
                     ' option.
                     If Aldenor.Types.SwDate.IsEmptyDate(tsk.DueDate.Value) Then
                        ' There is no defined Due Date, so we put an open checkmark.
                        Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intR + 2, intC, Chr(168)) ' Empty CheckBox
                        SetFontWingdings(xlSheet, intR + 2, intC, 12)
                     Else
                        ' There is a defined Due Date, so we put it in.
                        Dim rngDueDate As Microsoft.Office.Interop.Excel.Range

                        rngDueDate = Aldenor.Office.SwExcel.Cell.GetCellAsRange(xlSheet, intR + 2, intC)

                        Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intR + 2, intC, Aldenor.Types.SwDate.Format(tsk.DueDate.Value, "mm/dd/yyyy"))

                        ' Applied after the value is written, and shows a date such as 3/7/24.
                        rngDueDate.NumberFormat = "m/d/yy;@"
                     End If
                  Else
                     ' The task is not complete and the user wants the Empty Checkbox
                     Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intR + 2, intC, Chr(168)) ' Empty CheckBox
                     SetFontWingdings(xlSheet, intR + 2, intC, 12)
                  End If
               End If
            End If
         Next dgvColumn
      Next intR

      ' Bold the Header Row
      Aldenor.Office.SwExcel.ManualReports.CsvBoldHeadingRow(xlSheet, 1)

      ' Sets orientation of the header cell and no wrap.
      rngHeader = Aldenor.Office.SwExcel.Range.GetRange(xlSheet, 1, intColCount + 1, 1, dgv.Columns.Count)

      rngHeader.Orientation = 90
      rngHeader.WrapText = False

      ' Sets the Checkbox columns to align center.
      Dim rng As Microsoft.Office.Interop.Excel.Range = Aldenor.Office.SwExcel.Range.GetRangeOfColumns(xlSheet, intColCount + 1, dgv.Columns.Count + 1)

      rng.HorizontalAlignment = Aldenor.Office.SwExcel.Constants.xlCenter

      ' Add a Color Key
      If Me.chkIncludeKey.Checked Then
         ' Starts one column past the last report column, leaving a blank column between the
         ' report and the key.
         AddColorKey(xlSheet, 2, dgv.Columns.Count + 2)
      End If

      ' AutoFit
      Aldenor.Office.SwExcel.Range.AutoFitColumns(xlSheet, 1, dgv.Columns.Count)

      ' Sets the page to landscape
      Aldenor.Office.SwExcel.ManualReports.SetPageSetup(xlSheet, Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape)

      ' Turns screen updating ON for Excel so we can see it.
      xlSheet.Application.Visible = True

      Return strError

   End Function

   ''' <summary>
   ''' Writes the title at intRowStart and one status per row below it, with a swatch cell at
   ''' intColStart and the label to its right. With intRowStart 2, the title is in row 2 and the
   ''' first status in row 3.
   ''' </summary>
   Private Sub AddColorKey(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal intRowStart As Integer, _
                           ByVal intColStart As Integer)

      Dim rng As Microsoft.Office.Interop.Excel.Range
      Dim strStatusList() As String

      strStatusList = Aldenor.Qt.Node.Tasks.VeltaLiaTaskStatus.GetStatusStringArray()

      For intI As Integer = 0 To strStatusList.Length - 1
         Dim intRow As Integer = intRowStart + intI + 1
         Dim rngCheckmark As Microsoft.Office.Interop.Excel.Range

         rngCheckmark = Aldenor.Office.SwExcel.Cell.GetCellAsRange(xlSheet, intRow, intColStart)
         Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColStart, Chr(168)) ' Checkmark

         ' The swatch is an empty box glyph filled with the status colour.
         SetFontWingdings(rngCheckmark, 12)

         ' Uses the same gray-scale option as the report cells, so the key matches them.
         Dim clrX As Color = Me.GetColorForTaskStatus(strStatusList(intI), Me.optBackgroundGrayScale.Checked)

         If clrX <> Color.Empty Then
            rngCheckmark.Interior.Color = ColorToExcelInteriorColor(clrX)
         End If

         Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColStart + 1, strStatusList(intI))
      Next intI

      ' Runs before the title is written, so "Color Key" does not set the swatch column's width.
      Aldenor.Office.SwExcel.Range.AutoFitColumns(xlSheet, intColStart, intColStart + 1)

      ' To Bold
      Aldenor.Office.SwExcel.Cell.SetCellValue(xlSheet, intRowStart, intColStart, "Color Key")
      rng = Aldenor.Office.SwExcel.Cell.GetCellAsRange(xlSheet, intRowStart, intColStart)
      rng.Font.Bold = True
      rng.Font.Underline = True

   End Sub

#Region "Private Performance Methods"

   ''' <summary>
   ''' Status strings must match VeltaLiaTaskStatus exactly; anything else gets no fill. In gray scale
   ''' "On Hold" and "Waiting On Someone" share the same shade.
   ''' </summary>
   Private Function GetColorForTaskStatus(ByVal strTaskStatus As String, ByVal boolGrayScale As Boolean) As Color

      Select Case strTaskStatus
         Case "Not Started"
            Return Color.Empty
         Case "In Progress"
            Return If(boolGrayScale, Color.FromArgb(192, 192, 192), Color.DodgerBlue)
         Case "On Hold"
            Return If(boolGrayScale, Color.FromArgb(160, 160, 160), Color.Tomato)
         Case "Waiting On Someone"
            Return If(boolGrayScale, Color.FromArgb(160, 160, 160), Color.Gold)
         Case "Complete"
            Return If(boolGrayScale, Color.FromArgb(128, 128, 128), Color.FromArgb(0, 255, 0))
         Case Else
            Return Color.Empty
      End Select

   End Function

   ''' <summary>
   ''' DodgerBlue (R 30, G 144, B 255) gives 255*65536 + 144*256 + 30 = 16748574. The Byte values
   ''' widen to Integer when multiplied, and the largest result, 16777215, fits.
   ''' </summary>
   Private Function ColorToExcelInteriorColor(ByVal c As Color) As Integer
      ' Excel stores an interior color as &H00BBGGRR.

      Return c.B * 65536 + c.G * 256 + c.R

   End Function

   ''' <summary>
   ''' Sets the Given Cell as Wingdings (for Check marks).
   ''' </summary>
   ''' <param name="xlSheet">The Excel Workbook</param>
   ''' <param name="intRowExcel">The Excel Row</param>
   ''' <param name="intColExcel">The Excel Column</param>
   ''' <param name="intFontSize">The size of the font in points.</param>
   ''' <remarks></remarks>
   Private Sub SetFontWingdings(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, _
                                ByVal intRowExcel As Integer, ByVal intColExcel As Integer, _
                                Optional ByVal intFontSize As Integer = 12)

      SetFontWingdings(Aldenor.Office.SwExcel.Cell.GetCellAsRange(xlSheet, intRowExcel, intColExcel), intFontSize)

   End Sub

   ''' <summary>
   ''' Sets the Given range as Wingdings (for Check marks).
   ''' </summary>
   ''' <param name="rng">The Excel Range</param>
   ''' <param name="intFontSize">The size of the font in points.</param>
   ''' <remarks></remarks>
   Private Sub SetFontWingdings(ByVal rng As Microsoft.Office.Interop.Excel.Range, _
                                Optional ByVal intFontSize As Integer = 12)

      rng.Font.Name = "Wingdings"
      rng.Font.Size = intFontSize

   End Sub

   ''' <summary>
   ''' "Last, First" gives "FL". Text without a comma is returned unchanged.
   ''' </summary>
   Private Function AssignedToInitals(ByVal strAssignedTo As String) As String

      If InStr(strAssignedTo, ",") > 0 Then
         ' Last Name, First Name
         Return Aldenor.Types.SwString.StrLeft(Aldenor.Types.SwString.StrRightAfterString(strAssignedTo, ",").Trim(), 1) & _
             Aldenor.Types.SwString.StrLeft(strAssignedTo, 1)
      Else
         Return strAssignedTo
      End If
   End Function

#End Region

#End Region

End Class
End Namespace
