' Shows an information dialog for an estimate file. Initialize has to run before the dialog is
' shown, because it stores the file node that the Open handler later reads and builds the label
' text from the file name and the node name. Open passes the file's full path to Process.Start, so
' the shell opens it with the associated program. The dialog closes only if that call succeeds.
' Close and Escape end the dialog with Cancel.
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Files

''' <summary>
''' Shown for a Concerto Suite (SOCC) estimate file: it belongs to Concerto Suite, and an estimate
''' node imports it with "Import SOCC Estimate". Open hands the file to the program registered
''' for it.
''' </summary>
Public Class VeltaLiaFormConcertoOpenInfo
    Inherits Form

    Friend WithEvents lblMessage As Label
    Friend WithEvents btnOpen As Button
    Friend WithEvents btnClose As Button

    ''' <summary>
    ''' Set only by Initialize. btnOpen_Click uses it both to open the file and in its error
    ''' message.
    ''' </summary>
    Private mvarFile As VeltaLiaFileNode

    Public Sub New()
        Me.lblMessage = New Label With {.Location = New Point(12, 12), .Size = New Size(416, 90)}
        Me.btnOpen = New Button With {.Text = "&Open", .Location = New Point(252, 112), .Size = New Size(84, 26)}
        ' Close has no click handler. Its DialogResult.Cancel ends a modal dialog on its own, and
        ' because it is also the CancelButton, Escape does the same.
        Me.btnClose = New Button With {.Text = "Close", .Location = New Point(344, 112), .Size = New Size(84, 26), .DialogResult = DialogResult.Cancel}
        Me.Controls.AddRange(New Control() {Me.lblMessage, Me.btnOpen, Me.btnClose})
        Me.Text = "Concerto Suite Estimate"
        Me.ClientSize = New Size(440, 150)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.CancelButton = Me.btnClose
        VeltaLiaGlobals.SetFormIconToStudioIcon(Me)
    End Sub

    Public Sub Initialize(ByVal qtNode As VeltaLiaNode, ByVal qtFile As VeltaLiaFileNode)
        mvarFile = qtFile
        Me.lblMessage.Text = "'" & qtFile.GetFileName() & "' is a Concerto Suite estimate of '" & qtNode.Name.Value & "'." & vbCrLf & vbCrLf &
            "It opens in Concerto Suite. To bring it into an estimate, use 'Import SOCC Estimate' on an estimate node."
    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        Try
            ' Process.Start is given a document path rather than a program, so the shell picks the
            ' program. Me.Close runs only if Start does not throw.
            Process.Start(mvarFile.FileFullPath)
            Me.Close()
        Catch ex As Exception
            ' After a failure the dialog stays open, so the user can try Open again or choose
            ' Close.
            UI.Application.VeltaLiaMessageBox.ShowError("Unable to open '" & mvarFile.FileFullPath & "': " & ex.Message)
        End Try
    End Sub

End Class
