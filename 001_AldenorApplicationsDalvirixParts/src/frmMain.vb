' Installs a parts package for Designer Suite 2005. On load, the form reads the suite's ini file
' in the Windows directory to find the install folder and the Database Manager folder, and keeps
' both in fields. The Install button then creates a Dalvirix subfolder, extracts two zip archives
' stored beside the executable, and copies the PDF manifest into the Db folder. Any failure jumps
' to one ExitInstall block that reports the error. On success the same block shows the Read Me PDF
' and relabels the Cancel button, which changes how that button exits.
Imports Aldenor.IO
Imports C1.C1Zip

Public Class frmMain
    Public Const APP_NAME As String = "Dalvirix for Designer Suite 2005"
    Public Const DBMANAGER_NAME As String = "Dalvirix"

    Public Const ZIPFILE_DBMANAGER As String = "Dalvirix-DbManager.zip"
    Public Const ZIPFILE_REPORTS As String = "Dalvirix-Reports.zip"

    Public Const PDF_MANIFEST As String = "PDF Manifest-Dalvirix.csv"
    ''' <summary>
    ''' This resolves to "Dalvirix for Designer Suite 2005.pdf".
    ''' </summary>
    Public Const README_PDF As String = APP_NAME & ".pdf"

    ''' <summary>
    ''' These fields are set once in frmMain_Load and read by btnInstall_Click, so Load must finish
    ''' before an install can run.
    ''' </summary>
    Private giniFile As SwIniFile
    Private gstrDsAppPath As String
    Private gstrDbManagerSubDirPath As String
    '-------------------------------------------------------------------------------
    ' Initialize the form
    '-------------------------------------------------------------------------------
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strPath As String
        Dim strDbManagerPath As String
        '
        ' Find the application information using the ini file
        '
        strPath = SwFile.WindowsDirectory & "\Designer Suite 2005.ini"
        giniFile = New SwIniFile(strPath)
        '
        ' Read the location of the application install folder from the ini file
        '
        gstrDsAppPath = SwFile.FileSpecWithoutTrailingSlash(giniFile.ReadEntry("application", "InstallPath", "", False))
        ' An empty InstallPath means the entry is missing, so End stops the whole process before
        ' the form is shown.
        If gstrDsAppPath = String.Empty Then
            MessageBox.Show("Designer Suite 2005 is either not installed, or has not be run for the first time.  Please install it and launch it once before running this installer.", APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End
        End If
        '
        ' Read the location of the Database Manager files from the ini file
        '
        strDbManagerPath = SwFile.FileSpecWithoutTrailingSlash(giniFile.ReadEntry("application", "DbManagerPath", "", False))
        ' For example, DbManagerPath "C:\DS\DbMgr\" has its trailing slash removed and becomes
        ' "C:\DS\DbMgr\Dalvirix".
        gstrDbManagerSubDirPath = strDbManagerPath & "\" & DBMANAGER_NAME
        txtDbManagerPath.Text = gstrDbManagerSubDirPath
    End Sub
    '-------------------------------------------------------------------------------
    ' Cancel button
    '-------------------------------------------------------------------------------
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The button caption also records state: it reads "Close" only after a successful install,
        ' and then the program exits without asking. Otherwise OK falls through to End, and Cancel
        ' returns to the form.
        If btnCancel.Text = "Cancel" Then
            If MessageBox.Show("The files have not been completely installed.  Are you sure you want to exit?", APP_NAME, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End If
        End
    End Sub
    '-------------------------------------------------------------------------------
    ' Main body of program where copies are made
    '-------------------------------------------------------------------------------
    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        ' Only the folder creation and the extractions assign strError, and ExitInstall treats an
        ' empty value as success.
        Dim strError As String = String.Empty
        Dim strReadMeText As String
        '
        ' write to the output log screen
        '
        txtOutputLog.Text = "Installation Started..." & vbCrLf
        '
        ' Create DbManagerPath\DBMANAGER directory
        '
        If Not SwFile.FileExists(gstrDbManagerSubDirPath) Then
            txtOutputLog.AppendText("Creating folder " & gstrDbManagerSubDirPath & vbCrLf)
            ' A non-empty result is the error text, which is passed to ExitInstall unchanged.
            strError = SwDirectory.DirectoryCreate(gstrDbManagerSubDirPath)
            If strError <> String.Empty Then
                GoTo ExitInstall
            End If
        End If
        '
        ' Unzip the manager Files Zip File in this folder
        '
        Dim strZipPathName As String
        Dim entry As C1ZipEntry

        ' Both archives and the manifest are read from the executable's own folder, not from the
        ' Designer Suite folders.
        strZipPathName = SwFile.ApplicationPathWithTrailingSlash & ZIPFILE_DBMANAGER
        Dim zFile As New SwZipFile
        With zFile
            .Open(strZipPathName)
            For Each entry In zFile.Entries
                txtOutputLog.AppendText("Extracting " & entry.FileName & " to " & gstrDbManagerSubDirPath & vbCrLf)
                ' Each entry goes to the target folder plus its stored name, so a name such as
                ' "Sub\File.dat" lands in a subfolder of the target.
                strError = zFile.ZipExtractFile(entry, gstrDbManagerSubDirPath & "\" & entry.FileName)
                If strError <> String.Empty Then
                    ' Close is called here because the GoTo skips the Close after the loop, which
                    ' would leave the archive open.
                    .Close()
                    GoTo ExitInstall
                End If
            Next
            .Close()
        End With
        '
        ' Unzip the Reports Zip File - specifically to the REPORTS\DSRE folder
        ' 
        Dim strReportsPath As String

        ' This is built from the install path with its trailing slash removed, so "C:\DS" becomes
        ' "C:\DS\Reports\Dsre".
        strReportsPath = gstrDsAppPath & "\Reports\Dsre"
        strZipPathName = SwFile.ApplicationPathWithTrailingSlash & ZIPFILE_REPORTS
        ' A new SwZipFile is created for the second archive after the first one has been closed.
        zFile = New SwZipFile
        With zFile
            .Open(strZipPathName)
            For Each entry In zFile.Entries
                txtOutputLog.AppendText("Extracting " & entry.FileName & " to " & strReportsPath & vbCrLf)
                strError = zFile.ZipExtractFile(entry, strReportsPath & "\" & entry.FileName)
                If strError <> String.Empty Then
                    .Close()
                    GoTo ExitInstall
                End If
            Next
            .Close()
        End With
        '
        ' Copy PDF Manifest-xxxx.csv from the application path to the Db folder
        '
        Dim strSourcePath As String
        Dim strDestinationPath As String

        strSourcePath = SwFile.ApplicationPathWithTrailingSlash & PDF_MANIFEST
        strDestinationPath = gstrDsAppPath & "\Db\" & PDF_MANIFEST
        ' The result of this copy is not stored in strError, so the success message is shown
        ' whether or not the copy worked.
        SwFile.FileCopy(strSourcePath, strDestinationPath, True)
        txtOutputLog.AppendText("Installed PDF Manifest to " & strDestinationPath & vbCrLf)
        '
        ' Report the result, then display the Read Me file
        '
ExitInstall:
        ' This block is reached by falling through after the manifest copy, or by GoTo from the
        ' first failed step, which skips every later step.
        If strError <> String.Empty Then
            txtOutputLog.AppendText(vbCrLf & "There was an error during the installation: " & strError & vbCrLf)
            MessageBox.Show("There was an error during the installation: " & strError, APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            strReadMeText = "Installation Complete Successfully.  Please refer to the Read Me Instructions for information on adding these parts to your Designer Suite 2005 Parts Database."
            txtOutputLog.AppendText(vbCrLf & strReadMeText & vbCrLf)
            MessageBox.Show(strReadMeText, APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information)
            '
            ' Show the ReadMe.PDF File
            '
            ShowReadMePdf()
            ' After this, clicking the button exits at once, because btnCancel_Click asks for
            ' confirmation only while the caption is "Cancel".
            btnCancel.Text = "Close"
        End If
    End Sub

    Private Sub ShowReadMePdf()
        ' The PDF is opened from the executable's folder, and its name is derived from APP_NAME.
        Aldenor.IO.SwFile.ShowPdfFile(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & README_PDF)
    End Sub

    ''' <summary>
    ''' It opens the same Read Me PDF that is shown after a successful install.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowReadMePdf()
    End Sub

End Class
