''' <summary>
''' Input prompt. Initialize sets the title, message, an optional icon, the starting text and
''' password masking. OK and Cancel set DialogResult and close the form. Value returns the text box
''' contents for the caller to read afterwards.
''' </summary>
Public Class frmInputBox

    Sub Initialize(strTitle As String,
                   strMessage As String,
                   icon As System.Drawing.Icon,
                   strInitialValue As String,
                   boolPassword As Boolean)
        Me.Text = strTitle
        Me.lblMessage.Text = strMessage
        If (icon IsNot Nothing) Then
            Me.Icon = icon
        End If
        Me.txtValue.Text = strInitialValue
        Me.txtValue.UseSystemPasswordChar = boolPassword
    End Sub

    Public Function [Value]() As String
        Return Me.txtValue.Text
    End Function

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
