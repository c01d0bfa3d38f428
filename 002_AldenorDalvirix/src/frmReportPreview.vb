''' <summary>
''' Report preview: shows the HTML schedule report in WebBrowser1, as text (no WebBrowser control runs under
''' Mono); Print hands the report as an .htm file to the system's browser, whose print dialog prints it.
''' </summary>
Public Class frmReportPreview
    Inherits System.Windows.Forms.Form

    Friend WithEvents WebBrowser1 As New ReportView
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
        Dim strError As String = WebBrowser1.ShowPrintDialog()
        If strError <> String.Empty Then DalvirixMessageBox.ShowError(strError)
    End Sub
End Class

''' <summary>
''' The HTML report as text: each table row on a line of its own, its cells separated by tabs.
''' </summary>
Public Class ReportView
    Inherits RichTextBox

    Private mvarDocumentText As String = String.Empty

    Public Sub New()
        Me.ReadOnly = True
        Me.WordWrap = False
    End Sub

    Public Property DocumentText() As String
        Get
            Return mvarDocumentText
        End Get
        Set(ByVal value As String)
            mvarDocumentText = value
            Dim strText As String = System.Text.RegularExpressions.Regex.Replace(value, "<head.*?</head>|\r|\n", "", System.Text.RegularExpressions.RegexOptions.Singleline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            strText = System.Text.RegularExpressions.Regex.Replace(strText, "</t[dh]>", vbTab, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            strText = System.Text.RegularExpressions.Regex.Replace(strText, "</(tr|p|div|h\d|table)>|<br\s*/?>", vbLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Me.Text = System.Net.WebUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(strText, "<[^>]*>", ""))
        End Set
    End Property

    ''' <summary>
    ''' Writes the report to "Dalvirix SelectPro Report.htm" in the temp folder and opens it in the system's
    ''' browser to print. Returns an error message, or the empty string.
    ''' </summary>
    Public Function ShowPrintDialog() As String
        Dim strFile As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "Dalvirix SelectPro Report.htm")
        Dim strError As String = Aldenor.IO.SwFile.FileWriteAll(strFile, mvarDocumentText)
        If strError <> String.Empty Then Return strError
        Return Aldenor.IO.SwFile.FileLaunch(strFile, "")
    End Function
End Class
