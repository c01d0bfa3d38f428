' Downloads one PDF from a configured server into the local PDF folder, showing byte progress in a
' bar and letting the user cancel. A caller sets the entry through Initialize and then calls
' DownloadFile, which builds the remote path and passes DownloadFile_Progress to the download
' routine as its callback. The callback moves the bar and pumps UI events so a Cancel click can
' run and set Abort. The callback then returns "abort" instead of an empty string. The form closes
' itself once the download returns, whatever the outcome.
Imports Aldenor
Imports System.Windows.Forms

Public Class frmPdfDownloadProgress
    Private mvarFileToDownLoad As String
    Private mvarFileSize As Integer
    Private mvarAbort As Boolean
    Private mvarPdfFile As PdfFileListEntry

    Public Property FileSize() As Integer
        Get
            Return mvarFileSize
        End Get
        Set(ByVal Value As Integer)
            mvarFileSize = Value
        End Set
    End Property

    Public Property FileToDownLoad() As String
        Get
            Return mvarFileToDownLoad
        End Get
        Set(ByVal Value As String)
            mvarFileToDownLoad = Value
        End Set
    End Property

    Public Property Abort() As Boolean
        Get
            Return mvarAbort
        End Get
        Set(ByVal Value As Boolean)
            mvarAbort = Value
        End Set
    End Property

    Public Property PdfFile() As PdfFileListEntry
        Get
            Return mvarPdfFile
        End Get
        Set(ByVal Value As PdfFileListEntry)
            mvarPdfFile = Value
        End Set
    End Property

    Public Sub Initialize(ByVal pdfFile As PdfFileListEntry)
        Me.PdfFile = pdfFile
        DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")
    End Sub

    Public Sub DownloadFile()
        lblPdfDownloadStatus.Text &= " ..."

        ' The bar counts bytes so that the byte totals passed to the progress callback map
        ' straight onto it.
        pbStatus.Maximum = CInt(PdfFile.PdfFileSize)

        Dim msg As String
        Dim strRemoteFilePath As String
        Dim strLocalFilePath As String

        ' With setting S, region-language R and file F, the path is S/Pdf Files/R/F; an unset
        ' setting yields a path starting "/Pdf Files/".
        strRemoteFilePath = IO.SwFile.AppSetting("DalvirixPdfServerUrl", "") & "/Pdf Files/" & DalvirixGlobals.Current.RegionAndLanguage() & "/" & PdfFile.PdfFileName
        strLocalFilePath = PdfFile.LocalFileFullPath()

        IO.SwDirectory.DirectoryEnsureExists(DalvirixGlobals.Current.PdfFilesFolder)

        ' Lets the label change repaint before the download starts.
        Windows.Forms.SwForm.DoEvents()
        ' The write time is taken before downloading so it can later reveal whether the download
        ' touched the file; a missing file also gets a fixed time, so a newly created file differs
        ' too.
        Dim dtmLocalFileWritten As Date = System.IO.File.GetLastWriteTime(strLocalFilePath)
        msg = Net.SwNet.DownloadBinaryFile(strRemoteFilePath, strLocalFilePath, AddressOf DownloadFile_Progress, DalvirixGlobals.Current.GetProxy())
        ' The file is deleted when Cancel was clicked, or when a failed download had begun to
        ' overwrite it; a failure before writing leaves an older local copy for the caller.
        If msg <> String.Empty Then
            If Not Abort Then
                MessageBox.Show(msg)
            End If
            If Abort OrElse System.IO.File.GetLastWriteTime(strLocalFilePath) <> dtmLocalFileWritten Then
                Call IO.SwFile.FileDelete(strLocalFilePath, False, "")
            End If
        End If

        Me.Close()
    End Sub

    Private Function DownloadFile_Progress(ByVal intBytesRead As Integer) As String
        ' Setting Value above Maximum throws, so overshoot leaves the bar at its last value.
        If pbStatus.Maximum >= intBytesRead Then
            pbStatus.Value = intBytesRead
        End If
        Windows.Forms.SwForm.DoEvents()

        If Abort Then
            Return "abort"
        Else
            Return String.Empty
        End If
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The flag is read by the progress callback on its next call.
        Me.Abort = True

        Me.Close()
    End Sub

    Private Sub frmPdfDownloadProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
