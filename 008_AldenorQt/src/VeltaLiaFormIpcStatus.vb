''' <summary>
''' A small window that another running Studio asks this one to show (IPC), with one message.
''' </summary>
Public Class VeltaLiaFormIpcStatus
    Inherits Form

    Friend WithEvents lblMessage As Label

    Public Sub New()
        Me.lblMessage = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
        Me.Controls.Add(Me.lblMessage)
        Me.Text = "Status"
        Me.ClientSize = New Size(360, 90)
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
    End Sub

    ''' <summary>
    ''' Shows the window with strMessage.
    ''' </summary>
    Public Sub Initialize(ByVal strMessage As String)
        Me.lblMessage.Text = strMessage
        Me.Show()
        Me.Refresh()
    End Sub

End Class
