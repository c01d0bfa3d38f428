''' <summary>
''' Report preview: shows the HTML schedule report in WebBrowser1; Print opens the browser's print
''' dialog.
''' </summary>
Public Class frmReportPreview
    Inherits System.Windows.Forms.Form

    Friend WithEvents WebBrowser1 As New WebBrowser
    Friend WithEvents btnPrint As New Button

    Public Sub New()
        Me.Text = "Print Preview"
        Me.ClientSize = New Size(800, 600)
        btnPrint.Name = "btnPrint"
        btnPrint.Text = "Print"
        btnPrint.Dock = DockStyle.Top
        WebBrowser1.Dock = DockStyle.Fill
        Me.Controls.Add(WebBrowser1)
        Me.Controls.Add(btnPrint)
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        WebBrowser1.ShowPrintDialog()
    End Sub
End Class
