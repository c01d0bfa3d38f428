' Installs bundled content into an existing Designer Suite 2005 installation. On load the form
' reads the suite's INI file in the Windows directory to get the install path and up to four PDF
' folders, then fills the folder controls. The Install button extracts three zip archives found in
' the application's own folder. DbManager files go into a subfolder of the chosen suite folder,
' and reports go under the INI install path. PDFs can also be installed into a chosen folder,
' which is then registered in the INI file. Every step's error message jumps to one shared label,
' and on success the read-me PDF opens and Cancel becomes Close.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Drawing
Imports Aldenor.IO
Imports C1.C1Zip

Public Class frmMain

#Region " Constants, etc. "

    Public Const APP_NAME As String = "Jalnobex for Designer Suite 2005"
    Public Const DBMANAGER_NAME As String = "Jalnobex"

    Public Const ZIPFILE_DBMANAGER As String = "Jalnobex-DbManager.zip"
    Public Const ZIPFILE_REPORTS As String = "Jalnobex-Reports.zip"
    Public Const ZIPFILE_PDF As String = "Jalnobex-PDFs.zip"

    Public Const README_PDF As String = "Jalnobex for Designer Suite 2005.pdf"

    ''' <summary>
    ''' Kept for the form's lifetime because btnInstall_Click later reads and writes the same pdf
    ''' section that the load handler read.
    ''' </summary>
    Private giniFile As SwIniFile
    Private gstrDsAppPath As String
    ''' <summary>
    ''' Recomputed whenever the suite folder picker changes; the install creates this folder and
    ''' fills it from the DbManager archive.
    ''' </summary>
    Private gstrDbManagerSubDirPath As String

#End Region

#Region " Form Events "

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' get the right path
        Dim strIniFilePath As String = SwFile.WindowsDirectory & "\Designer Suite 2005.ini"
        giniFile = New SwIniFile(strIniFilePath)
        ' An absent key yields the empty default, which is treated as the suite not being
        ' installed or never run; End then stops the whole application.
        gstrDsAppPath = SwFile.FileSpecWithoutTrailingSlash(giniFile.ReadEntry("application", "InstallPath", "", False))
        If (gstrDsAppPath = String.Empty) Then
            MessageBox.Show("Designer Suite 2005 is either not installed, or has not be run for the first time.  Please install it and launch it once before running this installer.", APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End If
        fnbDs2005.FolderName = gstrDsAppPath

        'pdf folders... only add valid entries
        Dim i As Integer = 1
        Dim strKeyValue As String
        ' Reads keys LocalPath1 through LocalPath4 and skips blanks, so combo positions need not
        ' match slot numbers. For example, if LocalPath1 is empty and LocalPath2 holds D:\Pdf,
        ' then item 0 is D:\Pdf.
        Do
            strKeyValue = SwFile.FileSpecWithoutTrailingSlash(giniFile.ReadEntry("pdf", "LocalPath" & CStr(i), "", False))
            If (strKeyValue <> String.Empty) Then cbxPdfCurrent.Items.Add(strKeyValue)
            i += 1
        Loop While i <= 4
        ' The first valid path is preselected; with no valid paths the combo stays empty.
        If (cbxPdfCurrent.Items.Count > 0) Then cbxPdfCurrent.SelectedIndex = 0

        ' Default target for the "other" PDF option, used until the user picks a different folder.
        fnbPdfOther.FolderName = gstrDsAppPath & "\PDF\Jalnobex"

        ' Called directly so the DbManager path and its text box are set before any install,
        ' whether or not the assignment above raised the event.
        fnbDs2005_FolderNameChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The trailing slash is stripped before joining, so the path never gets a doubled separator.
    ''' </summary>
    Private Sub fnbDs2005_FolderNameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fnbDs2005.FolderNameChanged
        ' For example, a chosen folder of C:\DS2005 gives C:\DS2005\DbManager\Jalnobex.
        gstrDbManagerSubDirPath = SwFile.FileSpecWithoutTrailingSlash(fnbDs2005.FolderName) & "\DbManager\" & DBMANAGER_NAME
        txtDbManagerPath.Text = gstrDbManagerSubDirPath
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' After a successful install the button reads "Close", so the app exits without asking for
        ' confirmation.
        If (Me.btnCancel.Text = "Cancel") Then
            Dim intResult As Integer = MessageBox.Show("The files have not been completely installed.  Are you sure you want to exit?", APP_NAME, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
            If (intResult = DialogResult.Cancel) Then Exit Sub
        End If
        End
    End Sub

    Private Sub btnInstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        Dim strResult As String = String.Empty

        ' The log is reset on every run, so it only shows the latest attempt.
        Me.txtOutputLog.Text = "Installation Started..." & vbCrLf

        ' verify the folder names
        If Me.optPdfInstallOther.Checked AndAlso (Me.fnbPdfOther.FolderName = String.Empty) Then
            MessageBox.Show("Please select a directory to install the PDF files.", APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' create the dbmanager path and extract the files
        If (Not SwFile.FileExists(gstrDbManagerSubDirPath)) Then
            Me.txtOutputLog.AppendText("Creating folder " & gstrDbManagerSubDirPath & vbCrLf)
            strResult = SwDirectory.DirectoryCreate(gstrDbManagerSubDirPath)
            If (strResult <> String.Empty) Then GoTo on_error
        End If

        Dim strZipFilePath As String
        Dim objZip As SwZipFile

        ' The archives must sit beside the running executable.
        strZipFilePath = SwFile.ApplicationPathWithTrailingSlash() & ZIPFILE_DBMANAGER
        objZip = New SwZipFile
        objZip.Open(strZipFilePath)
        Dim objZipEntry As C1ZipEntry
        For Each objZipEntry In objZip.Entries
            Me.txtOutputLog.AppendText("Extracting " & objZipEntry.FileName & " to " & gstrDbManagerSubDirPath & vbCrLf)
            strResult = objZip.ZipExtractFile(objZipEntry, gstrDbManagerSubDirPath & "\" & objZipEntry.FileName)
            ' The archive is closed before the jump because the code at on_error does not close
            ' it.
            If (strResult <> String.Empty) Then
                objZip.Close()
                GoTo on_error
            End If
        Next
        objZip.Close()

        ' extract the reports files
        Dim strReportsPath As String        ' full path
        ' Built from the INI install path rather than the picker, so changing the suite folder
        ' only moves the DbManager files. No folder is created here.
        strReportsPath = gstrDsAppPath & "\Reports\Dsre"
        strZipFilePath = SwFile.ApplicationPathWithTrailingSlash() & ZIPFILE_REPORTS
        objZip = New SwZipFile
        objZip.Open(strZipFilePath)
        For Each objZipEntry In objZip.Entries
            Me.txtOutputLog.AppendText("Extracting " & objZipEntry.FileName & " to " & strReportsPath & vbCrLf)
            strResult = objZip.ZipExtractFile(objZipEntry, strReportsPath & "\" & objZipEntry.FileName)
            If (strResult <> String.Empty) Then
                objZip.Close()
                GoTo on_error
            End If
        Next
        objZip.Close()

        ' extract the pdf files
        If (Me.optPdfDoNotInstall.Checked = False) Then
            Dim strPdfPath As String = String.Empty                    ' full path
            ' If neither of these options is checked, strPdfPath stays empty.
            If (Me.optPdfInstallIntoCurrent.Checked) Then
                strPdfPath = Me.cbxPdfCurrent.Text
            ElseIf (Me.optPdfInstallOther.Checked) Then
                strPdfPath = Me.fnbPdfOther.FolderName
            End If
            If (Not SwFile.FileExists(strPdfPath)) Then
                Me.txtOutputLog.AppendText("Creating folder " & strPdfPath & vbCrLf)
                strResult = SwDirectory.DirectoryCreate(strPdfPath)
                If (strResult <> String.Empty) Then GoTo on_error
            End If
            strZipFilePath = SwFile.ApplicationPathWithTrailingSlash() & ZIPFILE_PDF
            objZip = New SwZipFile
            objZip.Open(strZipFilePath)
            For Each objZipEntry In objZip.Entries
                Me.txtOutputLog.AppendText("Extracting " & objZipEntry.FileName & " to " & strPdfPath & vbCrLf)
                strResult = objZip.ZipExtractFile(objZipEntry, strPdfPath & "\" & objZipEntry.FileName)
                If (strResult <> String.Empty) Then
                    objZip.Close()
                    GoTo on_error
                End If
            Next
            objZip.Close()

            ' add it to the ini file if applicable
            If (Me.optPdfInstallOther.Checked) Then
                Dim blnFoundPath As Boolean = False
                Dim i As Integer
                Dim strLocalPathValue As String
                ' Slots are scanned in order. A slot already holding the folder (compared
                ' case-insensitively) stops the scan with no write, and the first empty slot
                ' receives the folder. For example, with slots 1 and 2 holding other paths and
                ' slot 3 empty, the folder is written to LocalPath3. If all four slots hold other
                ' paths, blnFoundPath stays False.
                For i = 1 To 4
                    strLocalPathValue = SwFile.FileSpecWithoutTrailingSlash(giniFile.ReadEntry("pdf", "LocalPath" & CStr(i), "", False))
                    If (strLocalPathValue <> String.Empty) Then
                        If (strLocalPathValue.ToLower() = Me.fnbPdfOther.FolderName.ToLower()) Then
                            blnFoundPath = True
                            Exit For
                        End If
                    Else
                        giniFile.WriteEntry("pdf", "LocalPath" & CStr(i), Me.fnbPdfOther.FolderName)
                        blnFoundPath = True
                        Exit For
                    End If
                Next i
                If (Not blnFoundPath) Then
                    MessageBox.Show("The PDF files were installed in '" & strPdfPath & "', but this folder is not one of the PDF paths specified in the Designer Suite 2005 Tools->Options dialog, and there are no blanks slots to add this path to the list.  Therefore the PDF files will not be found by Designer Suite 2005.  You may want to copy or install these files into one of the paths already specified in Designer Suite 2005.", APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        End If

' Success also falls through to this label, so strResult alone decides which branch runs.
on_error:
        If (strResult <> String.Empty) Then
            Me.txtOutputLog.AppendText("There was an error during the installation: " & strResult & vbCrLf)
            MessageBox.Show("There was an error during the installation: " & strResult, APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Dim strSuccess As String = "Installation Complete Successfully.  Please refer to the Read Me Instructions for information on adding these parts to your Designer Suite 2005 Parts Database."
            Me.txtOutputLog.AppendText(strSuccess & vbCrLf)
            MessageBox.Show(strSuccess, APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' Opens the read-me so the user can follow the instructions for adding the parts to
            ' the database.
            ShowReadMePdf()
            ' Changing the caption lets btnCancel_Click exit without its confirmation prompt.
            Me.btnCancel.Text = "Close"
        End If
    End Sub

#End Region

#Region " Private Routines "

    ''' <summary>
    ''' Each combo or picker is enabled only while its option is selected. All three option handlers
    ''' call this routine, because selecting one option unchecks another.
    ''' </summary>
    Private Sub UpdatePdfControls()
        Me.cbxPdfCurrent.Enabled = Me.optPdfInstallIntoCurrent.Checked
        Me.fnbPdfOther.Enabled = Me.optPdfInstallOther.Checked
    End Sub

    Private Sub optPdfDoNotInstall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPdfDoNotInstall.CheckedChanged
        UpdatePdfControls()
    End Sub

    Private Sub optPdfInstallIntoCurrent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPdfInstallIntoCurrent.CheckedChanged
        UpdatePdfControls()
    End Sub

    Private Sub optPdfInstallOther_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPdfInstallOther.CheckedChanged
        UpdatePdfControls()
    End Sub

    ''' <summary>
    ''' Shared by the success path and the Help button; the PDF is expected in the application
    ''' folder.
    ''' </summary>
    Private Sub ShowReadMePdf()
        SwFile.ShowPdfFile(SwFile.ApplicationPathWithTrailingSlash() & README_PDF)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ShowReadMePdf()
    End Sub

#End Region

End Class
