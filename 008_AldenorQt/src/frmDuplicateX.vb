''' <summary>
''' Asks how many copies of the selected node to paste.
''' </summary>
Public Class frmDuplicateX
    Inherits Form

    Friend WithEvents lblDuplicates As Label
    Friend WithEvents nudDuplicates As NumericUpDown
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button

    Public Sub New()
        Me.lblDuplicates = New Label With {.Text = "Number of copies:", .Location = New Point(12, 16), .AutoSize = True}
        ' Limits the count to 1 through 100, so a caller that reads Value after OK gets a whole
        ' number in that range.
        Me.nudDuplicates = New NumericUpDown With {.Location = New Point(130, 12), .Size = New Size(70, 20), .Minimum = 1, .Maximum = 100, .Value = 1}
        ' Setting DialogResult on the buttons closes a dialog shown with ShowDialog and returns
        ' that result, so neither button needs a Click handler.
        Me.btnOk = New Button With {.Text = "OK", .Location = New Point(44, 48), .Size = New Size(75, 26), .DialogResult = DialogResult.OK}
        Me.btnCancel = New Button With {.Text = "Cancel", .Location = New Point(125, 48), .Size = New Size(75, 26), .DialogResult = DialogResult.Cancel}
        Me.Controls.AddRange(New Control() {Me.lblDuplicates, Me.nudDuplicates, Me.btnOk, Me.btnCancel})
        Me.Text = "Duplicate"
        Me.ClientSize = New Size(214, 86)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        ' Enter presses OK and Escape presses Cancel.
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
    End Sub

End Class
