' Helpers for the Windows Forms DataGrid that clear row selection, size each column to its
' content, print column widths and build a read-only table style from a DataTable. Widths can only
' be set on column styles, so AutoFitDataGrid calls CreateDefaultTableStyle when the grid has no
' style yet.
Imports Aldenor.Types
Imports Aldenor.Data

Namespace Aldenor.Windows.Forms
Public Class SwDataGrid
   ''' <summary>
   ''' The caller supplies the row count; rows 0 up to intRowCount - 1 are checked.
   ''' </summary>
   Public Shared Sub UnselectAllRows(ByVal dg As DataGrid, ByVal intRowCount As Integer)
      For intCtr% = 0 To intRowCount - 1
         If dg.IsSelected(intCtr) Then dg.UnSelect(intCtr)
      Next
   End Sub
   Public Shared Sub AutoFitDataGrid(ByVal dg As DataGrid, ByVal dt As DataTable, Optional ByVal intColumnPadding As Integer = 0, Optional ByVal intOnlyFirstNRows As Integer = 0, Optional ByVal intMaxCharacters As Integer = 0)
      Dim g As Graphics = Nothing
      Dim intWidth, intMaxWidth As Integer
      Dim strTemp As String = ""
      Dim dr As DataRow
      Dim strValue As String
      Dim cs As DataGridColumnStyle

      If dg.TableStyles.Count = 0 Then
         dg.TableStyles.Add(CreateDefaultTableStyle(dt))
      End If

      Dim intRowCount As Integer
      ' Zero means all rows; otherwise the count is capped at the table size, so asking for 50 of
      ' 20 rows gives 20.
      If intOnlyFirstNRows = 0 Then
         intRowCount = dt.Rows.Count
      Else
         intRowCount = Math.Min(intOnlyFirstNRows, dt.Rows.Count)
      End If
      Try
         g = dg.CreateGraphics()
         ' Only the first table style is sized.
         For Each cs In dg.TableStyles(0).GridColumnStyles
            For intRow% = 0 To intRowCount - 1
               dr = dt.Rows(intRow%)
               Try
                  strValue = SwDataRow.GetStringValue(dr, cs.MappingName, "", "").Trim
                  ' Keeps the longest trimmed value seen so far in this column; a read failure
                  ' resets it to empty.
                  If strTemp.Length < strValue.Length Then strTemp = strValue
               Catch
                  strTemp = ""
               End Try
               ' Once the longest value reaches intMaxCharacters it is cut to that length and the
               ' remaining rows are skipped, since no longer value could count.
               If intMaxCharacters > 0 Then
                  If strTemp.Length >= intMaxCharacters Then
                     strTemp = SwString.StrLeft(strTemp, intMaxCharacters)
                     Exit For
                  End If
               End If
            Next
            'Adjust the column width to the width of the longest string.
            intMaxWidth = g.MeasureString(strTemp, dg.Font).ToSize.Width + intColumnPadding
            intWidth = g.MeasureString(cs.HeaderText, dg.HeaderFont).ToSize.Width + intColumnPadding
            ' The wider of content and header wins, each padded: content of 80 pixels, a header of
            ' 60 and padding of 10 give 90.
            If intWidth > intMaxWidth Then cs.Width = intWidth Else cs.Width = intMaxWidth
            strTemp = ""
            ' Lets the form repaint and handle input between columns on large tables.
            Application.DoEvents()
         Next
         dg.Refresh()
      Catch
      Finally
         ' Any error stops the sizing without notice, but the Graphics object is still released
         ' here.
         If Not g Is Nothing Then
            g.Dispose()
         End If
      End Try
   End Sub
   Public Shared Sub DumpColumnWidths(ByVal dg As DataGrid)
      For Each cs As DataGridColumnStyle In dg.TableStyles(0).GridColumnStyles
         ' Debug.WriteLine writes only in debug builds, one tab-separated name and width per
         ' column.
         Debug.WriteLine(cs.MappingName & vbTab & cs.Width)
      Next
   End Sub
   Public Shared Function CreateDefaultTableStyle(ByVal dt As DataTable) As DataGridTableStyle
      Dim dgts As New DataGridTableStyle
      ' The style applies to the grid only when this matches the name of the bound table.
      dgts.MappingName = dt.TableName
      dgts.RowHeadersVisible = False
      For Each dc As DataColumn In dt.Columns
         Dim dgtb As New DataGridTextBoxColumn
         dgtb.MappingName = dc.ColumnName
         dgtb.ReadOnly = True
         ' DataColumn.Caption falls back to the column name when unset, so headers usually show
         ' the column name.
         If dc.Caption <> "" Then
            dgtb.HeaderText = CStr(dc.Caption)
         End If
         dgts.GridColumnStyles.Add(dgtb)
      Next
      Return dgts
   End Function
End Class
End Namespace
