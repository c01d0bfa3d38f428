' Callers create this dialog, call one of the two Initialize overloads, show it, and then read
' Result. Both overloads feed ShowFiles, which writes the size and modification time of the
' existing file and the new file into the label. ShowFiles also shows Yes to All only when several
' files are being copied. Each button stores its answer in Result and closes the form. Result
' starts at Abort, so any way of closing that skips the Yes, Yes to All and No buttons leaves
' Abort.
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Files

''' <summary>
''' Asks whether a file that already exists in the node is to be replaced. Result holds the
''' answer; closing the window counts as Abort.
''' </summary>
Public Class VeltaLiaFormConfirmFileOverwrite
    Inherits Form

    ''' <summary>
    ''' Abort is 0, so an unset OverwriteResult reads as Abort.
    ''' </summary>
    Public Enum OverwriteResult
        Abort = 0
        No = 1
        Yes = 2
        YesToAll = 3
    End Enum

    Friend WithEvents lblMessage As Label
    Friend WithEvents btnYes As Button
    Friend WithEvents btnYesToAll As Button
    Friend WithEvents btnNo As Button
    Friend WithEvents btnCancel As Button

    Public Property Result As OverwriteResult = OverwriteResult.Abort

    Public Sub New()
        Me.lblMessage = New Label With {.Location = New Point(12, 12), .Size = New Size(456, 120)}
        Me.btnYes = New Button With {.Text = "&Yes", .Location = New Point(68, 144), .Size = New Size(90, 26)}
        Me.btnYesToAll = New Button With {.Text = "Yes to &All", .Location = New Point(168, 144), .Size = New Size(90, 26)}
        Me.btnNo = New Button With {.Text = "&No", .Location = New Point(268, 144), .Size = New Size(90, 26)}
        ' Cancel has both DialogResult.Cancel and a click handler. Clicking it, or pressing
        ' Escape, runs btnCancel_Click, which sets Abort and closes.
        Me.btnCancel = New Button With {.Text = "Cancel", .Location = New Point(368, 144), .Size = New Size(90, 26), .DialogResult = DialogResult.Cancel}
        Me.Controls.AddRange(New Control() {Me.lblMessage, Me.btnYes, Me.btnYesToAll, Me.btnNo, Me.btnCancel})
        Me.Text = "Confirm File Replace"
        Me.ClientSize = New Size(480, 182)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        ' Pressing Enter answers Yes.
        Me.AcceptButton = Me.btnYes
        Me.CancelButton = Me.btnCancel
        VeltaLiaGlobals.SetFormIconToStudioIcon(Me)
    End Sub

    ''' <summary>
    ''' The node's file fileExisting is to be replaced by the file strNewFileSpec.
    ''' </summary>
    Public Sub Initialize(ByVal fileExisting As VeltaLiaFileNode, ByVal strNewFileSpec As String, ByVal boolMultipleFiles As Boolean)
        ' A path that does not exist gives size 0 and Date.MinValue. FileText then shows "0 bytes,
        ' modified (unknown)".
        Dim fi As New System.IO.FileInfo(strNewFileSpec)
        ShowFiles(fileExisting, If(fi.Exists, fi.Length, 0), If(fi.Exists, fi.LastWriteTime, Date.MinValue), boolMultipleFiles)
    End Sub

    ''' <summary>
    ''' The node's file fileExisting is to be replaced by another node's file fileNew.
    ''' </summary>
    Public Sub Initialize(ByVal fileExisting As VeltaLiaFileNode, ByVal fileNew As VeltaLiaFileNode, ByVal boolMultipleFiles As Boolean)
        ' Here both size and date come from the other node's file rather than from the disk path.
        ShowFiles(fileExisting, fileNew.GetFileSize(), fileNew.GetFileLastModifiedDate(), boolMultipleFiles)
    End Sub

    Private Sub ShowFiles(ByVal fileExisting As VeltaLiaFileNode, ByVal lngNewSize As Long, ByVal dtNewModified As Date, ByVal boolMultipleFiles As Boolean)
        Me.lblMessage.Text = "This folder already contains a file named '" & fileExisting.GetFileName() & "'." & vbCrLf & vbCrLf &
            "Would you like to replace the existing file" & vbCrLf &
            vbTab & FileText(fileExisting.GetFileSize(), fileExisting.GetFileLastModifiedDate()) & vbCrLf & vbCrLf &
            "with this one?" & vbCrLf &
            vbTab & FileText(lngNewSize, dtNewModified)
        ' Yes to All is hidden unless boolMultipleFiles is set, so in a single-file copy the
        ' answer can only be Yes, No or Abort.
        Me.btnYesToAll.Visible = boolMultipleFiles
    End Sub

    Private Shared Function FileText(ByVal lngSize As Long, ByVal dtModified As Date) As String
        ' N0 adds digit grouping for the current culture, so 1234567 is written as "1,234,567"
        ' under US settings. Date.MinValue is the marker the first Initialize passes for a missing
        ' file.
        Return lngSize.ToString("N0") & " bytes, modified " & If(dtModified = Date.MinValue, "(unknown)", dtModified.ToString())
    End Function

    Private Sub btnYes_Click(sender As Object, e As EventArgs) Handles btnYes.Click
        Me.Result = OverwriteResult.Yes
        Me.Close()
    End Sub

    Private Sub btnYesToAll_Click(sender As Object, e As EventArgs) Handles btnYesToAll.Click
        Me.Result = OverwriteResult.YesToAll
        Me.Close()
    End Sub

    Private Sub btnNo_Click(sender As Object, e As EventArgs) Handles btnNo.Click
        Me.Result = OverwriteResult.No
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Result = OverwriteResult.Abort
        Me.Close()
    End Sub

End Class
