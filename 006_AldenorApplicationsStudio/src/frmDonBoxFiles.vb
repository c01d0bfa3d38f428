''' <summary>
''' The files the company shares in its cloud account (the account service that [Cloud] AccountService
''' names, on the company database): each with its project, Studio file and whether the cloud copy
''' changed; the chosen file can be downloaded.
''' </summary>
Public Class frmDonBoxFiles
    Inherits frmDeveloperTestForm

    ''' <summary>
    ''' Set by Initialize; Nothing before that, or when the service could not be opened.
    ''' </summary>
    Private mvarCloud As Aldenor.Qt.Server.VeltaLiaCloudFileManager
    ''' <summary>
    ''' Kept in the same order as the grid rows, since btnDownload_Click maps the current row index
    ''' straight into this list.
    ''' </summary>
    Private mvarFiles As New List(Of Aldenor.Qt.Server.IVeltaLiaCloudFile)
    Private WithEvents dgvFiles As New DataGridView
    Private WithEvents btnDownload As New Button

    Public Sub New()
        MyBase.New("Box Files")
        dgvFiles.SetBounds(12, 12, 600, 380)
        dgvFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgvFiles.ReadOnly = True
        dgvFiles.AllowUserToAddRows = False
        dgvFiles.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        btnDownload.Text = "Download..."
        btnDownload.SetBounds(512, 405, 100, 23)
        btnDownload.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Controls.AddRange(New Control() {dgvFiles, btnDownload})
    End Sub

    ''' <summary>
    ''' Returns the live list, not a copy; Initialize replaces it, so a reference taken earlier goes
    ''' stale.
    ''' </summary>
    Public ReadOnly Property Files As List(Of Aldenor.Qt.Server.IVeltaLiaCloudFile)
        Get
            Return mvarFiles
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides the base Initialize; each failure exits with strError already set by the step
    ''' that failed.
    ''' </summary>
    Public Shadows Sub Initialize(cn As Aldenor.Data.SwDbConnection, ByRef strError As String)
        mvarCloud = OpenCloudFileManager(cn, True, strError)
        If mvarCloud Is Nothing Then Exit Sub
        ' ToList takes one snapshot of the shares, so the grid rows and the downloads index the
        ' same items.
        mvarFiles = mvarCloud.GetCloudShares(strError).ToList
        If strError <> String.Empty Then Exit Sub
        ' The Boolean columns make the grid show check boxes for NewShare and UpdatedInCloud.
        Dim dt As New DataTable("Files")
        dt.Columns.Add("FileName")
        dt.Columns.Add("ProjectId", GetType(Integer))
        dt.Columns.Add("StudioFileId", GetType(Integer))
        dt.Columns.Add("Version", GetType(Integer))
        dt.Columns.Add("SharedBy", GetType(Integer))
        dt.Columns.Add("NewShare", GetType(Boolean))
        dt.Columns.Add("UpdatedInCloud", GetType(Boolean))
        For Each f As Aldenor.Qt.Server.IVeltaLiaCloudFile In mvarFiles
            ' Values go in column order: Version comes from StudioVersionNumber, and SharedBy from
            ' SharedByStudioUserId.
            dt.Rows.Add(f.FileName, f.ProjectId, f.StudioFileId, f.StudioVersionNumber, f.SharedByStudioUserId, f.NewCloudShare, f.WasUpdatedInCloud)
        Next
        dgvFiles.DataSource = dt
        Me.Text = "Box Files - " & mvarFiles.Count.ToString & " shared"
    End Sub

    Private Sub btnDownload_Click(sender As Object, e As EventArgs) Handles btnDownload.Click
        If dgvFiles.CurrentRow Is Nothing Then Exit Sub
        ' The row index is used directly as the list index, which relies on the rows still being
        ' in load order.
        Dim f As Aldenor.Qt.Server.IVeltaLiaCloudFile = mvarFiles(dgvFiles.CurrentRow.Index)
        Using dlg As New SaveFileDialog
            dlg.FileName = f.FileName
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim strError As String = String.Empty
            ' The download reports through strError, and ShowError receives it even when it is
            ' empty.
            f.DownloadCloudFile(dlg.FileName, strError)
            Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(strError, "", False, "")
        End Using
    End Sub
End Class
