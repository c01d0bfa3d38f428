''' <summary>
''' The part images in the part images folder (named after the manufacturer's part number), each with
''' the part of the parts database it shows; the chosen image is previewed and can be deleted.
''' </summary>
Public Class VeltaLiaFormPzPartImageList
    Inherits VeltaLiaFormStudioTool

    ''' <summary>
    ''' Compared with the file's extension in lower case, so .JPG and .jpg both count.
    ''' </summary>
    Private Shared ReadOnly IMAGE_EXTENSIONS() As String = {".jpg", ".jpeg", ".png", ".bmp", ".gif"}
    Private WithEvents dgvImages As New DataGridView
    Private WithEvents picImage As New PictureBox
    Private WithEvents btnDelete As New Button

    Public Sub New()
        Me.Text = "My Part Images"
        dgvImages.SetBounds(12, 12, 400, 385)
        dgvImages.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgvImages.ReadOnly = True
        dgvImages.AllowUserToAddRows = False
        dgvImages.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvImages.MultiSelect = False
        picImage.SetBounds(420, 12, 192, 192)
        picImage.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        picImage.SizeMode = PictureBoxSizeMode.Zoom
        picImage.BorderStyle = BorderStyle.FixedSingle
        btnDelete.Text = "Delete"
        btnDelete.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnDelete.SetBounds(12, 410, 75, 23)
        Me.Controls.AddRange(New Control() {dgvImages, picImage, btnDelete})
    End Sub

    Public ReadOnly Property Images As DataTable
        Get
            Return TryCast(dgvImages.DataSource, DataTable)
        End Get
    End Property

    ''' <summary>
    ''' Builds one row per image file in the part images folder; strError is set when there is no
    ''' connection or the Parts query fails, and the grid is then left as it was.
    ''' </summary>
    Public Overloads Sub Initialize(intLocale As Pz.PzLocale, cn As Aldenor.Data.SwDbConnection, ByRef strError As String)
        If cn Is Nothing Then
            strError = "No parts database connection."
            Exit Sub
        End If
        ' Read once; each file is matched against these rows in memory.
        Dim dtParts As DataTable = cn.ExecuteDataTable("SELECT MfgID, MfgPartNumber, Description FROM Parts", "Parts", strError)
        If dtParts Is Nothing Then Exit Sub
        Dim dt As New DataTable("Images")
        dt.Columns.Add("FileName")
        dt.Columns.Add("MfgID")
        dt.Columns.Add("MfgPartNumber")
        dt.Columns.Add("Description")
        ' A missing folder gives an empty list rather than an error.
        Dim strFolder As String = VeltaLiaGlobals.Current.PartImagesPath(True)
        If Aldenor.IO.SwDirectory.DirectoryExists(strFolder) Then
            For Each strFile As String In Global.System.IO.Directory.GetFiles(strFolder)
                If Not IMAGE_EXTENSIONS.Contains(Global.System.IO.Path.GetExtension(strFile).ToLowerInvariant) Then Continue For
                Dim strPartNumber As String = Global.System.IO.Path.GetFileNameWithoutExtension(strFile)
                ' The file name without its extension is taken as the part number and compared
                ' case-insensitively; the first part with that number wins, so ABC-12.JPG finds a
                ' part numbered abc-12.
                Dim drPart As DataRow = dtParts.AsEnumerable.FirstOrDefault(Function(r) String.Equals(r("MfgPartNumber").ToString, strPartNumber, StringComparison.OrdinalIgnoreCase))
                If drPart Is Nothing Then
                    ' Files with no matching part stay in the list, with an empty MfgID and a note
                    ' in Description, so they can still be viewed and deleted.
                    dt.Rows.Add(Global.System.IO.Path.GetFileName(strFile), "", strPartNumber, "(no part with this number)")
                Else
                    dt.Rows.Add(Global.System.IO.Path.GetFileName(strFile), drPart("MfgID"), drPart("MfgPartNumber"), drPart("Description"))
                End If
            Next
        End If
        ' The grid shows the DefaultView, so rows appear sorted by file name.
        dt.DefaultView.Sort = "FileName"
        dgvImages.DataSource = dt
        Me.Text = "My Part Images - " & dt.Rows.Count.ToString & " in " & strFolder
    End Sub

    Private Function SelectedFile() As String
        If dgvImages.CurrentRow Is Nothing Then Return String.Empty
        ' The file name is appended directly to the path that PartImagesPath(True) returns.
        Return VeltaLiaGlobals.Current.PartImagesPath(True) & dgvImages.CurrentRow.Cells("FileName").Value.ToString
    End Function

    Private Sub dgvImages_SelectionChanged(sender As Object, e As EventArgs) Handles dgvImages.SelectionChanged
        ' The previous preview is disposed before it is replaced, so each selection change frees
        ' its bitmap.
        If picImage.Image IsNot Nothing Then picImage.Image.Dispose()
        picImage.Image = Nothing
        Dim strFile As String = SelectedFile()
        If strFile = String.Empty OrElse Not Aldenor.IO.SwFile.FileExists(strFile) Then Exit Sub
        ' A file that cannot be read as an image just leaves the preview empty.
        Try
            ' The file is loaded, copied into a new Bitmap, and the loaded image disposed at once,
            ' so the preview holds no lock on the file and Delete can remove it.
            Using img As Image = Image.FromFile(strFile)
                picImage.Image = New Bitmap(img)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim strFile As String = SelectedFile()
        If strFile = String.Empty Then Exit Sub
        If picImage.Image IsNot Nothing Then picImage.Image.Dispose()
        picImage.Image = Nothing
        Dim strError As String = String.Empty
        ' The grid row is removed only when FileDelete reports success; the error text is then
        ' passed to ShowError in either case.
        If Aldenor.IO.SwFile.FileDelete(strFile, True, strError) Then dgvImages.Rows.Remove(dgvImages.CurrentRow)
        Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(strError)
    End Sub
End Class
