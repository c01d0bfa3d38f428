''' <summary>
''' The start-up window, with one line of status text.
''' </summary>
Public Class VeltaLiaFormSplashScreen
    Inherits Form

    Friend WithEvents lblStatus As Label

    Public Sub New()
        Me.lblStatus = New Label With {.Dock = DockStyle.Bottom, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft}
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.Size = New Size(420, 240)
        Me.Text = "Aldenor Studio"
        Me.Controls.Add(Me.lblStatus)
    End Sub

    ''' <summary>
    ''' Shows strMessage on the open splash screen; does nothing when none is open.
    ''' </summary>
    Public Shared Sub SetStatusMessage(ByVal strMessage As String)
        VeltaLiaGlobals.WriteLine(strMessage, 1)
        If VeltaLiaGlobals.Current Is Nothing Then Return
        Dim frm As VeltaLiaFormSplashScreen = VeltaLiaGlobals.Current.SplashScreenForm
        If frm Is Nothing OrElse frm.IsDisposed Then Return
        frm.lblStatus.Text = strMessage
        frm.lblStatus.Refresh()
    End Sub

End Class
