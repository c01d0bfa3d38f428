' Holds the dialogs the studio's menus open. Most inherit VeltaLiaFormStudioTool, which sets the
' default size and position, a Close button and an Initialize that returns an empty error text.
' Subclasses add overloads taking arguments or override the parameterless one. Dialogs that report
' a choice expose it through properties (CloseDialogResult, LocalFolderPath, MoveFiles) for the
' caller to read after ShowDialog returns. Emergency recovery is two shared methods sharing one
' CSV file under the config path: one writes the list of local files, the other reads it back and
' copies those files to the network project folder, each advancing a progress bar.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Projects

' Dialogs the studio's menus open. Each holds the controls of its job; the windows whose job has no
' code here (administration and developer tools) open as titled windows.

''' <summary>A window with a title, a close button and an Initialize that reports success.</summary>
Public Class VeltaLiaFormStudioTool
    Inherits Form

    ''' <summary>
    ''' Protected so subclasses that resize the window can move the button to fit.
    ''' </summary>
    Protected WithEvents btnClose As New Button

    Public Sub New()
        Me.Size = New Size(640, 480)
        Me.StartPosition = FormStartPosition.CenterScreen
        btnClose.Text = "Close"
        ' Cancel as DialogResult plus CancelButton means Escape or the button ends a modal window
        ' with Cancel.
        btnClose.DialogResult = DialogResult.Cancel
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.SetBounds(540, 410, 75, 23)
        Me.Controls.Add(btnClose)
        Me.CancelButton = btnClose
    End Sub

    ''' <summary>
    ''' Empty means success. Subclasses override this or add overloads with their own arguments.
    ''' </summary>
    Public Overridable Function Initialize() As String
        Return String.Empty
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Also needed for windows opened with Show, since DialogResult only closes modal dialogs.
        Me.Close()
    End Sub
End Class

''' <summary>Asks whether the open project is saved when the studio closes.</summary>
Public Class VeltaLiaFormConfirmClose
    Inherits Form

    Public Enum CloseDialogResults
        Cancel = 0
        NotSave = 1
        Save = 2
    End Enum

    ''' <summary>
    ''' Stays Cancel when the window is closed without a button, for example from the title bar.
    ''' </summary>
    Public Property CloseDialogResult As CloseDialogResults = CloseDialogResults.Cancel

    Public Sub New()
        Me.Text = "Close Project"
        Me.Size = New Size(380, 140)
        Me.StartPosition = FormStartPosition.CenterParent
        Dim lbl As New Label With {.Text = "Save the changes to the project before closing?"}
        lbl.SetBounds(12, 12, 340, 30)
        Me.Controls.Add(lbl)
        AddButton("Save", CloseDialogResults.Save, 105)
        AddButton("Don't Save", CloseDialogResults.NotSave, 190)
        AddButton("Cancel", CloseDialogResults.Cancel, 275)
    End Sub

    Private Sub AddButton(strText As String, intResult As CloseDialogResults, intLeft As Integer)
        Dim btn As New Button With {.Text = strText}
        btn.SetBounds(intLeft, 60, 80, 23)
        ' The lambda captures each call's own intResult, so each button sets its own result before
        ' closing.
        AddHandler btn.Click, Sub()
                                  CloseDialogResult = intResult
                                  Me.Close()
                              End Sub
        Me.Controls.Add(btn)
    End Sub
End Class

''' <summary>Shows and rechecks the state of the file server and the SQL server.</summary>
Public Class VeltaLiaFormConnectivity
    Inherits VeltaLiaFormStudioTool

    Private WithEvents txtStatus As New TextBox
    Private WithEvents btnRecheck As New Button

    Public Sub New()
        Me.Text = "Connectivity"
        Me.Size = New Size(480, 260)
        ' The base puts Close at 540,410 for a 640x480 window; after shrinking to 480x260 it has
        ' to be moved back into view.
        btnClose.SetBounds(380, 190, 75, 23)
        txtStatus.Multiline = True
        txtStatus.ReadOnly = True
        txtStatus.SetBounds(12, 12, 440, 165)
        btnRecheck.Text = "Recheck"
        btnRecheck.SetBounds(295, 190, 75, 23)
        Me.Controls.Add(txtStatus)
        Me.Controls.Add(btnRecheck)
    End Sub

    Public Overrides Function Initialize() As String
        ShowStatus()
        Return String.Empty
    End Function

    Private Sub ShowStatus()
        Dim c As VeltaLiaConnectivity = VeltaLiaGlobals.Current.Connectivity
        ' LastError is appended as the third line, under the two statuses.
        txtStatus.Text = "File server: " & c.FileServerStatus.ToString & vbCrLf &
                         "SQL server: " & c.SqlServerStatus.ToString & vbCrLf & c.LastError
    End Sub

    Private Sub btnRecheck_Click(sender As Object, e As EventArgs) Handles btnRecheck.Click
        ' The statuses are reset and the network is tested again before ShowStatus, so the text
        ' shows the new results.
        VeltaLiaGlobals.Current.Connectivity.Reset()
        VeltaLiaGlobals.Current.NetworkAvailable(True)
        ShowStatus()
    End Sub
End Class

''' <summary>Chooses a new folder for the local project files, and whether the files move with it.</summary>
Public Class VeltaLiaFormChangeLocalFolderPath
    Inherits Form

    Private WithEvents txtPath As New TextBox
    Private WithEvents btnBrowse As New Button
    Private WithEvents chkMoveFiles As New CheckBox
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button

    ''' <summary>
    ''' Read straight from the text box, so it must be read before the form is disposed. It returns
    ''' whatever was typed, not a checked path.
    ''' </summary>
    Public ReadOnly Property LocalFolderPath As String
        Get
            Return txtPath.Text
        End Get
    End Property

    Public ReadOnly Property MoveFiles As Boolean
        Get
            Return chkMoveFiles.Checked
        End Get
    End Property

    Public Sub New()
        Me.Text = "Change Local Files Folder"
        Me.Size = New Size(480, 170)
        Me.StartPosition = FormStartPosition.CenterParent
        txtPath.SetBounds(12, 12, 360, 20)
        btnBrowse.Text = "Browse..."
        btnBrowse.SetBounds(380, 10, 75, 23)
        chkMoveFiles.Text = "Move the existing files to the new folder"
        ' Moving the files is the default.
        chkMoveFiles.Checked = True
        chkMoveFiles.SetBounds(12, 45, 360, 24)
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(295, 95, 75, 23)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(380, 95, 75, 23)
        Me.Controls.AddRange(New Control() {txtPath, btnBrowse, chkMoveFiles, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Public Sub Initialize()
        txtPath.Text = VeltaLiaGlobals.Current.LocalProjectPath
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using dlg As New FolderBrowserDialog
            dlg.SelectedPath = txtPath.Text
            ' The browser starts at the current text; cancelling it leaves the text unchanged.
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtPath.Text = dlg.SelectedPath
        End Using
    End Sub
End Class

Public Class VeltaLiaFormServerBackdoor
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "Server Backdoor"
    End Sub
End Class

Public Class VeltaLiaFormEnterpriseManager
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "Enterprise Management"
    End Sub
    Public Overloads Function Initialize(connections As VeltaLiaTzConnections) As String
        ' Checks only that a data connection is present; nothing is stored.
        If connections Is Nothing OrElse connections.DataConnection Is Nothing Then Return "No database connection."
        Return String.Empty
    End Function
End Class

''' <summary>Emergency recovery: lists the local project files to a CSV file, and copies them back to the server from it.</summary>
Public Class VeltaLiaFormServerEmergencyRecover2
    Inherits VeltaLiaFormStudioTool

    Public Sub New()
        Me.Text = "Emergency Recover"
    End Sub

    Protected Shared ReadOnly Property CsvFilePath As String
        Get
            ' One fixed file name under the config path links the two recovery steps, so the list
            ' that is read back is the last one written.
            Return VeltaLiaGlobals.Current.ConfigPath(True) & "Local Files.csv"
        End Get
    End Property

    Public Shared Sub LocalFileListToCsv(pb As ProgressBar)
        Dim strRoot As String = VeltaLiaGlobals.Current.LocalProjectPath
        ' Every file under the local project folder, subfolders included, is collected first so
        ' the bar's maximum is known before writing starts.
        Dim files As String() = Global.System.IO.Directory.GetFiles(strRoot, "*", Global.System.IO.SearchOption.AllDirectories)
        ' Keeps the maximum at least 1 when the folder has no files.
        pb.Maximum = Math.Max(files.Length, 1)
        pb.Value = 0
        ' False overwrites any earlier list.
        Using writer As New Global.System.IO.StreamWriter(CsvFilePath, False)
            writer.WriteLine("RelativePath,Size,LastWriteTime")
            For Each strFile As String In files
                Dim fi As New Global.System.IO.FileInfo(strFile)
                ' The root prefix and leading slashes are cut, so C:\Proj\Sub\a.dwg under root
                ' C:\Proj becomes "Sub\a.dwg". The path is quoted and the time uses the sortable
                ' "s" format.
                writer.WriteLine("""" & strFile.Substring(strRoot.Length).TrimStart("\"c, "/"c) & """," & fi.Length.ToString & "," & fi.LastWriteTime.ToString("s"))
                pb.Value += 1
            Next
        End Using
    End Sub

    Public Shared Sub CopyLocalFilesFromCsv(pb As ProgressBar)
        ' The relative paths have no leading slash, so they are joined directly to this root and
        ' to the server path.
        Dim strRoot As String = SwFile.FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.LocalProjectPath)
        Dim strServer As String = VeltaLiaGlobals.Current.NetworkProjectPath(True)
        Dim lines As String() = Global.System.IO.File.ReadAllLines(CsvFilePath)
        pb.Maximum = Math.Max(lines.Length - 1, 1)
        pb.Value = 0
        ' Starts at 1 to skip the header line.
        For intI As Integer = 1 To lines.Length - 1
            ' Splitting on the quote character gives the text inside the first pair of quotes as
            ' item 1, which is the relative path.
            Dim strRelative As String = lines(intI).Split(""""c)(1)
            Dim strTarget As String = strServer & strRelative
            ' Creates any missing folders on the server side before copying.
            Global.System.IO.Directory.CreateDirectory(Global.System.IO.Path.GetDirectoryName(strTarget))
            ' Existing server files are overwritten. An exception stops the loop there, and the
            ' files before it stay copied.
            Global.System.IO.File.Copy(strRoot & strRelative, strTarget, True)
            pb.Value += 1
        Next
    End Sub
End Class

Public Class VeltaLiaFormServerEmergencyRecover
    Inherits VeltaLiaFormServerEmergencyRecover2
End Class

Public Class VeltaLiaFormAccessDatabaseTests
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "Access Database Time Tests"
    End Sub
End Class

Public Class VeltaLiaFormConstellationTestBench
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "Constellation Testbench"
    End Sub
End Class

Public Class VeltaLiaFormWebServerTestBench
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "Web Server Testbench"
    End Sub
End Class

