' Shows the recorded crash dump text from the config folder in a read-only monospace box and lets
' the user delete the file. Initialize, Refresh and Clear all end in ShowDump, which rereads the
' file on every call, so the text and the Clear button's state follow whatever is on disk at that
' moment.
Imports Aldenor.IO
Imports Aldenor.Qt.UI.Application

''' <summary>
''' Shows the last unhandled exception the studio recorded (CoreDump.txt in the config folder,
''' written by the program's exception handler), and clears it.
''' </summary>
Public Class VeltaLiaFormExceptions
    Inherits VeltaLiaFormStudioTool

    Private WithEvents txtDump As New TextBox
    Private WithEvents btnRefresh As New Button
    Private WithEvents btnClear As New Button

    Public Sub New()
        Me.Text = "Exceptions"
        txtDump.Multiline = True
        txtDump.ReadOnly = True
        txtDump.ScrollBars = ScrollBars.Both
        txtDump.WordWrap = False
        txtDump.Font = New Font(FontFamily.GenericMonospace, 9)
        txtDump.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtDump.SetBounds(12, 12, 600, 385)
        btnRefresh.Text = "Refresh"
        btnRefresh.SetBounds(12, 410, 75, 23)
        btnClear.Text = "Clear"
        btnClear.SetBounds(93, 410, 75, 23)
        btnRefresh.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnClear.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.Controls.AddRange(New Control() {txtDump, btnRefresh, btnClear})
    End Sub

    ''' <summary>
    ''' Recomputed on every access. The file name is appended directly, so the path returned by
    ''' ConfigPath(True) has to supply any trailing separator.
    ''' </summary>
    Public Shared ReadOnly Property CoreDumpFilePath As String
        Get
            Return VeltaLiaGlobals.Current.ConfigPath(True) & "CoreDump.txt"
        End Get
    End Property

    Public Overrides Function Initialize() As String
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        ShowDump()
        Return String.Empty
    End Function

    Private Sub ShowDump()
        If SwFile.FileExists(CoreDumpFilePath) Then
            ' Line endings are first folded to LF and then widened back to CRLF, so a file with
            ' bare LF, CRLF or a mix shows one line per line in the multiline TextBox; e.g.
            ' "a\r\nb\nc" becomes "a\r\nb\r\nc".
            txtDump.Text = Global.System.IO.File.ReadAllText(CoreDumpFilePath).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        Else
            txtDump.Text = "No exception has been recorded (" & CoreDumpFilePath & ")."
        End If
        ' The file's existence is checked again here rather than reusing the first test, so Clear
        ' stays disabled whenever there is nothing to delete.
        btnClear.Enabled = SwFile.FileExists(CoreDumpFilePath)
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ShowDump()
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Try
            ' A failed delete, such as a locked file or denied access, is reported. ShowDump still
            ' runs afterwards, so the view shows whatever remains on disk.
            Global.System.IO.File.Delete(CoreDumpFilePath)
        Catch ex As Exception
            VeltaLiaMessageBox.ShowError("Unable to clear the exception: " & ex.Message)
        End Try
        ShowDump()
    End Sub
End Class
