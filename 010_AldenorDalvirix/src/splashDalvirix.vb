''' <summary>
''' Start-up splash: shows the program title and version while Main prepares the sizing window.
''' </summary>
Public Class splashDalvirix
    Inherits System.Windows.Forms.Form

    Private lblTitle As New Label

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(360, 120)
        lblTitle.Dock = DockStyle.Fill
        lblTitle.TextAlign = ContentAlignment.MiddleCenter
        lblTitle.Font = New Font(Me.Font.FontFamily, 14, FontStyle.Bold)
        lblTitle.Text = DalvirixGlobals.Current.ApplicationTitle & vbCrLf & "Version " & DalvirixGlobals.VERSION_NUMBER
        Me.Controls.Add(lblTitle)
    End Sub
End Class
