' Entry point that reads up to three positional arguments, namely the file to download, its
' expected size and the destination folder. Missing arguments become empty strings or 0, and the
' update then runs on the updater form.
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Module modMain
    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        SwFile.ApplicationPathSet(SwFile.ApplicationPath(1))
        SwMessageBox.Title = "Dalvirix SelectPro"
        Dim strFileToDownload As String = String.Empty
        If args.Length > 0 Then strFileToDownload = args(0)
        Dim intFileSize As Integer = 0
        If args.Length > 1 Then
            ' The second argument holds the expected size in bytes that DownloadFile compares with
            ' the downloaded file.
            intFileSize = SwInteger.Parse(args(1), 0, "")
        End If
        Dim strDestinationFolder As String = String.Empty
        If args.Length > 2 Then strDestinationFolder = args(2)

        Dim objForm As New frmSelectProUpdater
        ' Show comes before DownloadFile so the status label and progress bar are visible while
        ' the update runs.
        objForm.Show()
        objForm.DownloadFile(strFileToDownload, intFileSize, strDestinationFolder)
    End Sub

End Module
