' Compares a workstation's system library folder with the server's copy and copies selected files
' between them, and shows the library's categories, properties and values as a tree. Initialize
' creates the local folder, fills the file list and then loads the properties tree. Publish, Get,
' Add and Remove each change files on disk and then reload the list through LoadFiles. Because
' reloading clears the list, the selection is lost and the selection-dependent buttons are
' disabled again until the user picks rows.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Qt.UI.Application

''' <summary>
''' The multi-file system library: the files of this workstation's library (SystemLibraryPath)
''' beside the server's copy (Distribution\System Library, which workstations copy from at start),
''' publishing files to the server and getting them from it; and the library's categories and
''' properties (MF Library Properties.mdb).
''' </summary>
Public Class VeltaLiaFormSystemLibraryManager
    Inherits VeltaLiaFormStudioTool

    Public Const PROPERTIES_DATABASE_NAME As String = "MF Library Properties.mdb"

#Region "Member Variables"
    Private WithEvents lvFiles As New ListView
    Private WithEvents tvProperties As New TreeView
    Private WithEvents btnAdd As New Button
    Private WithEvents btnPublish As New Button
    Private WithEvents btnGet As New Button
    Private WithEvents btnRemove As New Button
#End Region

    Public Sub New()
        Me.Text = "Multi-File System Library"
        Me.Size = New Size(820, 480)
        ' The close button and the four action buttons share the same bottom row, at a y of 410.
        btnClose.SetBounds(720, 410, 75, 23)
        lvFiles.View = View.Details
        lvFiles.FullRowSelect = True
        lvFiles.HideSelection = False
        lvFiles.Columns.Add("File", 200)
        lvFiles.Columns.Add("Workstation", 110)
        lvFiles.Columns.Add("Server", 110)
        lvFiles.Columns.Add("Status", 90)
        lvFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lvFiles.SetBounds(12, 12, 530, 385)
        tvProperties.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        tvProperties.SetBounds(550, 12, 245, 385)
        btnAdd.Text = "Add..."
        btnAdd.SetBounds(12, 410, 75, 23)
        btnPublish.Text = "Publish to Server"
        btnPublish.SetBounds(93, 410, 110, 23)
        btnGet.Text = "Get from Server"
        btnGet.SetBounds(209, 410, 110, 23)
        btnRemove.Text = "Remove"
        btnRemove.SetBounds(325, 410, 75, 23)
        ' Only the anchors are shared; the Add button's enabled state is never changed, while the
        ' other three follow the selection in EnableButtons.
        For Each btn As Button In New Button() {btnAdd, btnPublish, btnGet, btnRemove}
            btn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Next
        Me.Controls.AddRange(New Control() {lvFiles, tvProperties, btnAdd, btnPublish, btnGet, btnRemove})
    End Sub

    Private Shared ReadOnly Property LocalPath As String
        Get
            Return VeltaLiaGlobals.Current.SystemLibraryPath(True)
        End Get
    End Property

    Private Shared ReadOnly Property ServerPath As String
        Get
            Return VeltaLiaGlobals.Current.SystemLibraryServerPath(True)
        End Get
    End Property

    Public Overrides Function Initialize() As String
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        ' Only the local folder is created here. A missing server folder gives no names in
        ' FileNames, so every local file then shows as "Local only".
        SwDirectory.DirectoryEnsureExists(LocalPath)
        LoadFiles()
        Return LoadProperties()
    End Function

    Private Shared Function FileNames(strFolder As String) As IEnumerable(Of String)
        If Not Global.System.IO.Directory.Exists(strFolder) Then Return New String() {}
        ' Only the bare file names are kept, without subfolders, so each row matches one file by
        ' name in both folders.
        Return Global.System.IO.Directory.GetFiles(strFolder).Select(Function(f) Global.System.IO.Path.GetFileName(f))
    End Function

    ''' <summary>Lists each file of either library with its dates and how the two copies compare.</summary>
    Private Sub LoadFiles()
        lvFiles.Items.Clear()
        ' Union drops a name found in both folders, so each file gets one row. The file name is
        ' appended directly to each folder path.
        For Each strName As String In FileNames(LocalPath).Union(FileNames(ServerPath)).OrderBy(Function(n) n)
            Dim fiLocal As New Global.System.IO.FileInfo(LocalPath & strName)
            Dim fiServer As New Global.System.IO.FileInfo(ServerPath & strName)
            Dim strStatus As String
            ' The status compares UTC write times, while the two date columns show local time. For
            ' example, a local copy written at 10:05 and a server copy at 10:00 gives "Local
            ' newer"; equal times give "Same".
            If Not fiServer.Exists Then
                strStatus = "Local only"
            ElseIf Not fiLocal.Exists Then
                strStatus = "Server only"
            ElseIf fiLocal.LastWriteTimeUtc > fiServer.LastWriteTimeUtc Then
                strStatus = "Local newer"
            ElseIf fiLocal.LastWriteTimeUtc < fiServer.LastWriteTimeUtc Then
                strStatus = "Server newer"
            Else
                strStatus = "Same"
            End If
            Dim lvi As New ListViewItem(strName)
            lvi.SubItems.Add(If(fiLocal.Exists, fiLocal.LastWriteTime.ToString("g"), ""))
            lvi.SubItems.Add(If(fiServer.Exists, fiServer.LastWriteTime.ToString("g"), ""))
            lvi.SubItems.Add(strStatus)
            lvFiles.Items.Add(lvi)
        Next
        EnableButtons()
    End Sub

    ''' <summary>Categories, their properties and the property values of MF Library Properties.mdb.</summary>
    Private Function LoadProperties() As String
        Dim strError As String = String.Empty
        tvProperties.Nodes.Clear()
        ' The properties database is read from the database files folder, not from either library
        ' folder.
        Dim strDbFileName As String = VeltaLiaGlobals.Current.DatabaseFilesPath(True) & PROPERTIES_DATABASE_NAME
        ' A missing database is not an error: the tree shows a single message node and an empty
        ' string is returned.
        If Not SwFile.FileExists(strDbFileName) Then
            tvProperties.Nodes.Add("No " & PROPERTIES_DATABASE_NAME)
            Return String.Empty
        End If
        Dim dbConnection As New SwDbConnection(strDbFileName)
        ' Each query stops on its first error and returns it, before any category node is added,
        ' so the tree stays empty.
        Dim dtCategories As DataTable = dbConnection.ExecuteDataTable("SELECT * FROM Categories ORDER BY CategoryGroup, CategoryName", "Categories", strError)
        If strError <> String.Empty Then Return strError
        Dim dtProperties As DataTable = dbConnection.ExecuteDataTable("SELECT * FROM Properties ORDER BY CategoryID, PropertyID", "Properties", strError)
        If strError <> String.Empty Then Return strError
        Dim dtPropertyValues As DataTable = dbConnection.ExecuteDataTable("SELECT * FROM PropertyValues ORDER BY CategoryID, PropertyID, PropertyValueCode", "PropertyValues", strError)
        If strError <> String.Empty Then Return strError
        For Each drCategory As DataRow In dtCategories.Rows
            ' A row without a CategoryID reads as 0, so it matches only properties and values that
            ' also have category 0.
            Dim intCategoryId As Integer = SwDataRow.GetIntegerValue(drCategory, "CategoryID", 0, 0)
            Dim tnCategory As TreeNode = tvProperties.Nodes.Add(SwDataRow.GetStringValue(drCategory, "CategoryGroup", "", "") & "\" & SwDataRow.GetStringValue(drCategory, "CategoryName", "", ""))
            For Each drProperty As DataRow In dtProperties.Select("CategoryID = " & intCategoryId.ToString)
                Dim intPropertyId As Integer = SwDataRow.GetIntegerValue(drProperty, "PropertyID", 0, 0)
                ' Without a PropertyName column, the property's numeric ID is used as the node
                ' text.
                Dim tnProperty As TreeNode = tnCategory.Nodes.Add(If(dtProperties.Columns.Contains("PropertyName"), SwDataRow.GetStringValue(drProperty, "PropertyName", "", ""), intPropertyId.ToString))
                ' The filter is built from integers that were already read, so no quoting is
                ' needed. Each value node is placed under its category and property pair.
                For Each drValue As DataRow In dtPropertyValues.Select("CategoryID = " & intCategoryId.ToString & " AND PropertyID = " & intPropertyId.ToString)
                    tnProperty.Nodes.Add(SwDataRow.GetStringValue(drValue, "PropertyValueCode", "", ""))
                Next
            Next
        Next
        Return String.Empty
    End Function

    Private Function SelectedNames() As List(Of String)
        ' The first column's text is the file name, which is the key used to build both paths.
        Return lvFiles.SelectedItems.Cast(Of ListViewItem).Select(Function(lvi) lvi.Text).ToList
    End Function

    Private Sub EnableButtons()
        Dim boolSelected As Boolean = lvFiles.SelectedItems.Count > 0
        btnPublish.Enabled = boolSelected
        btnGet.Enabled = boolSelected
        btnRemove.Enabled = boolSelected
    End Sub

    ''' <summary>Copies the named files from one library folder to the other, keeping their dates.</summary>
    Private Function CopyFiles(listNames As List(Of String), strFrom As String, strTo As String) As String
        Try
            SwDirectory.DirectoryEnsureExists(strTo)
            For Each strName As String In listNames
                ' A selected name that exists only in the target folder is skipped without error.
                ' This covers "Server only" rows when publishing and "Local only" rows when
                ' getting.
                If Not SwFile.FileExists(strFrom & strName) Then Continue For
                ' A file already in the target is overwritten. If one copy fails, the loop stops,
                ' and the files copied before it stay copied.
                Global.System.IO.File.Copy(strFrom & strName, strTo & strName, True)
            Next
        Catch ex As Exception
            Return "Unable to copy the files: " & ex.Message
        Finally
            ' The list is reloaded whether or not the copy succeeded, so it shows whatever state
            ' the folders reached.
            LoadFiles()
        End Try
        Return String.Empty
    End Function

    ''' <summary>Copies the named files of this workstation's library to the server's copy.</summary>
    Public Function PublishToServer(listNames As List(Of String)) As String
        Return CopyFiles(listNames, LocalPath, ServerPath)
    End Function

    ''' <summary>Copies the named files of the server's copy to this workstation's library.</summary>
    Public Function GetFromServer(listNames As List(Of String)) As String
        Return CopyFiles(listNames, ServerPath, LocalPath)
    End Function

    Private Sub lvFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvFiles.SelectedIndexChanged
        EnableButtons()
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Using dlg As New OpenFileDialog With {.Multiselect = True, .Title = "Add Files to the System Library"}
            ' Cancelling leaves before the reload, so the list and its selection stay as they
            ' were.
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Try
                For Each strFile As String In dlg.FileNames
                    ' Files are added to the local library only, keeping their names and replacing
                    ' any local file with the same name. They reach the server only through
                    ' Publish.
                    Global.System.IO.File.Copy(strFile, LocalPath & Global.System.IO.Path.GetFileName(strFile), True)
                Next
            Catch ex As Exception
                ' The reload below still runs after an error, so files copied before the failing
                ' one appear in the list.
                VeltaLiaMessageBox.ShowError("Unable to add the files: " & ex.Message)
            End Try
        End Using
        LoadFiles()
    End Sub

    Private Sub btnPublish_Click(sender As Object, e As EventArgs) Handles btnPublish.Click
        ' The returned text, which is empty on success, is passed straight to ShowError.
        VeltaLiaMessageBox.ShowError(PublishToServer(SelectedNames()))
    End Sub

    Private Sub btnGet_Click(sender As Object, e As EventArgs) Handles btnGet.Click
        VeltaLiaMessageBox.ShowError(GetFromServer(SelectedNames()))
    End Sub

    ''' <summary>Deletes the selected files from this workstation's library; the server's copy stays.</summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        If VeltaLiaMessageBox.ShowConfirmMessage("Remove the selected file(s) from this workstation's library?") <> DialogResult.Yes Then Exit Sub
        For Each strName As String In SelectedNames()
            ' Rows whose file exists only on the server are skipped, and they stay in the list as
            ' "Server only".
            If SwFile.FileExists(LocalPath & strName) Then Global.System.IO.File.Delete(LocalPath & strName)
        Next
        LoadFiles()
    End Sub
End Class
