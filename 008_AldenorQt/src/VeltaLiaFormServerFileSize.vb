' Shows a dialog that lists server file sizes for each project, with a totals row in separate text
' boxes. Initialize must be called before the form is shown. It restores the saved form size,
' stores the list, and builds six sortable columns. It then restores the column widths and calls
' LoadProjectSizes to fill the rows and totals. When the form closes, the form size and column
' widths are written back to the same ini file that Initialize read them from.
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Windows.Forms


Public Class VeltaLiaFormServerFileSize

#Region " Properties / Fields "

    ''' <summary>
    ''' Backing field for ProjectSizes, assigned by Initialize and then read by LoadProjectSizes.
    ''' </summary>
    Private mvarProjectSizes As VeltaLiaServerProjectFileSizeList

    Public Property ProjectSizes() As VeltaLiaServerProjectFileSizeList
        Get
            Return mvarProjectSizes
        End Get
        Set(ByVal value As VeltaLiaServerProjectFileSizeList)
            mvarProjectSizes = value
        End Set
    End Property

#End Region

#Region " Public Methods "

    Public Sub Initialize(ByVal listProjectSizes As VeltaLiaServerProjectFileSizeList)

        ' The saved size is applied before any content is built, so the list view is populated at
        ' its final dimensions.
        Aldenor.Windows.Forms.SwForm.LoadFormSizeFromIniFile(Me, VeltaLiaGlobals.Current.IniFile)

        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then
            Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        End If

        ProjectSizes = listProjectSizes

        'ListView Project Sizes
        lvProjectSizes.FormatListView(System.Windows.Forms.View.Details, True, False)
        lvProjectSizes.FormatSetSortingArrows()

        ' Each column's data type tells the list view comparer how to sort that column when its
        ' header is clicked.
        lvProjectSizes.Columns.Add(New SwColumnHeader("Project Name", SwListViewItemComparer.ListViewItemDataTypes.String, HorizontalAlignment.Left))
        lvProjectSizes.Columns.Add(New SwColumnHeader("Total Size", SwListViewItemComparer.ListViewItemDataTypes.LargeInteger, HorizontalAlignment.Left))
        lvProjectSizes.Columns.Add(New SwColumnHeader("File Count", SwListViewItemComparer.ListViewItemDataTypes.Integer, HorizontalAlignment.Left))
        lvProjectSizes.Columns.Add(New SwColumnHeader("Total Active File Size", SwListViewItemComparer.ListViewItemDataTypes.LargeInteger, HorizontalAlignment.Left))
        lvProjectSizes.Columns.Add(New SwColumnHeader("Total Version File Size", SwListViewItemComparer.ListViewItemDataTypes.LargeInteger, HorizontalAlignment.Left))
        lvProjectSizes.Columns.Add(New SwColumnHeader("Percent Version Files", SwListViewItemComparer.ListViewItemDataTypes.String, HorizontalAlignment.Left))

        ' Widths are loaded only after all six columns have been added, because only existing
        ' columns can receive a stored width.
        SwListView.LoadColumnWidthsFromIniFile(Me, lvProjectSizes, VeltaLiaGlobals.Current.IniFile, 100)

        ' Rows are added last, once the columns they fill are in place.
        LoadProjectSizes()

    End Sub

#End Region

#Region " Private Methods "

    Private Sub LoadProjectSizes()

        Dim itmx As ListViewItem
        Dim strPercentVersionFiles As String

        'Create a listviewitem for each project size
        For Each projList As VeltaLiaServerProjectFileSize In ProjectSizes
            ' Sub-items are added in the same order as the column headers, so each value lands
            ' under the matching heading.
            itmx = New ListViewItem(projList.ProjectName)
            itmx.SubItems.Add(SwString.StrFormatByteCountMB(projList.TotalSize))
            itmx.SubItems.Add(projList.FileCount.ToString())
            itmx.SubItems.Add(SwString.StrFormatByteCountMB(projList.ActiveFilesSize))
            itmx.SubItems.Add(SwString.StrFormatByteCountMB(projList.VersionFilesSize))


            Dim dblPercentVersionFiles As Double = 0.0
            ' Guards against dividing by zero for an empty project. For example, version files of
            ' 250 bytes out of a 1000-byte total give 25.0, and a zero total stays 0.0.
            If projList.TotalSize > 0 Then
                dblPercentVersionFiles = projList.VersionFilesSize * 100.0 / projList.TotalSize
            End If
            strPercentVersionFiles = SwDouble.Format(dblPercentVersionFiles, "0.0", False)
            itmx.SubItems.Add(strPercentVersionFiles & "%")

            lvProjectSizes.Items.Add(itmx)
        Next

        'Calculate Totals
        Dim ntotalProjectsSize As Long
        Dim nTotalActiveFileSize As Long
        Dim nTotalVersionFileSize As Long
        Dim ntotalCount As Long
        ' Totals come from the list's own methods rather than from summing the displayed rows.
        ntotalProjectsSize = ProjectSizes.CalculateTotalProjectsSize()
        nTotalActiveFileSize = ProjectSizes.CalculateTotalActiveFilesSize()
        nTotalVersionFileSize = ProjectSizes.CalculateTotalVersionFilesSize()
        ntotalCount = ProjectSizes.CalculateTotalFileCount()


        Dim dblTotalPercentVersionFiles As Double = 0.0
        ' Uses the same zero guard and percentage formula as the per-project rows, applied to the
        ' summed sizes.
        If ntotalProjectsSize > 0 Then
            dblTotalPercentVersionFiles = nTotalVersionFileSize * 100.0 / ntotalProjectsSize
        End If


        ' The totals use StrFormatByteCount, while the rows use the MB variant.
        txtTotalSize.Text = SwString.StrFormatByteCount(ntotalProjectsSize)
        txtTotalFileCount.Text = ntotalCount.ToString()
        txtActiveFileSize.Text = SwString.StrFormatByteCount(nTotalActiveFileSize)
        txtVersionFileSize.Text = SwString.StrFormatByteCount(nTotalVersionFileSize)
        txtPercentVersionFiles.Text = SwDouble.Format(dblTotalPercentVersionFiles, "0.0", False) & "%"
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Persists the size and column widths that Initialize loaded, so the next opening restores
    ''' them.
    ''' </summary>
    Private Sub VeltaLiaFormServerFileSize_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Aldenor.Windows.Forms.SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile)

        Aldenor.Windows.Forms.SwListView.SaveColumnWidthsToIniFile(Me, Me.lvProjectSizes, VeltaLiaGlobals.Current.IniFile)
    End Sub

#End Region

End Class
