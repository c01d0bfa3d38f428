Imports System.Windows.Forms
Imports System.Threading
Imports Aldenor
Imports Aldenor.Windows.Forms
Imports Aldenor.IO
Imports Aldenor.Media
Imports Aldenor.Data
Imports Aldenor.Types
Imports System.Net.Mail
Module modMain
	Public Sub Main(ByVal args() As String)
		Dim strErrMsg As String = String.Empty
        Application.EnableVisualStyles()
		SwFile.ApplicationPathSet(SwFile.ApplicationPath(1))

		'Create the dalvirix global object
        Dim conn As New SwDbConnection(SwFile.ApplicationPathWithTrailingSlash & "Resources\Dalvirix.mdb")
		DalvirixGlobals.Current = New DalvirixGlobals(DalvirixGlobals.ApplicationLocale.Windows, True, "Dalvirix PSST.ini", conn)
        SwMessageBox.Title = "Dalvirix SelectPro"

		'----------------------------------------------------------------
		' Create, show the splash form so customer knows something is happening
		'----------------------------------------------------------------
		Dim splash As New splashDalvirix
		' No message loop runs until Application.Run, so Refresh is needed to paint the splash
		' now.
		splash.Show()
		splash.Refresh()

		Dim bEULAAccepted As Boolean = False
        '----------------------------------------------------------------
        ' Register the file extension .BEL on this machine if not already
        '----------------------------------------------------------------
        If Not DalvirixGlobals.Current.IniFile.ReadBoolean("Application", "FileTypeRegistered", False) Then
            Try
                Using key As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(".bel")
                    key.SetValue(String.Empty, "bel", Microsoft.Win32.RegistryValueKind.String)
                End Using
                ' The executable path and %1 are quoted so paths with spaces arrive as one
                ' argument, which Main reads as args(0).
                Using key As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey("bel\shell\open\command")
                    key.SetValue(String.Empty, """" & Application.ExecutablePath & """ ""%1"" ", Microsoft.Win32.RegistryValueKind.String)
                End Using
                DalvirixGlobals.Current.IniFile.WriteEntry("Application", "FileTypeRegistered", "true")
            Catch ex As Exception

            End Try
            ' This is written outside the Try, so the flag is set whether or not the registry
            ' writes succeeded. Registration is attempted at most once per ini file.
            DalvirixGlobals.Current.IniFile.WriteEntry("Application", "FileTypeRegistered", "true")
        End If

        '----------------------------------------------------------------
        ' Check for the region to see if this is first invocation
        '----------------------------------------------------------------
        If DalvirixGlobals.Current.Region = DalvirixRegion.Unknown Then
            ' First run after installation -- select region
            Dim fRegion As New frmSelectRegionLanguage
            fRegion.Initialize(False)
            fRegion.ShowDialog()
        End If

		'----------------------------------------------------------------
		' Accept EULA from the United States
		'----------------------------------------------------------------
		If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
			' Only North America without a stored acceptance reaches the disclaimer. Every other
			' case jumps straight to EULA_ACCEPTED.
			If Not DalvirixGlobals.Current.IniFile.ReadBoolean("Application", "EULAAccepted", False) Then GoTo EULA_NOT_ACCEPTED
		End If
		GoTo EULA_ACCEPTED

EULA_NOT_ACCEPTED:
		Dim disclaimer As New frmDisclaimer
		If disclaimer.ShowDialog() = DialogResult.OK Then
			' This is true only when the agreement was accepted in this run. The readme check
			' below is skipped in that case.
			bEULAAccepted = True
			DalvirixGlobals.Current.IniFile.WriteEntry("Application", "EULAAccepted", "True")
			splash.Refresh()
		Else
			' Declining ends Main before the update check and before the main window is created.
			Exit Sub
		End If

EULA_ACCEPTED:

        '----------------------------------------------------------------
        ' Check for a newer version of the application
        '----------------------------------------------------------------
        Dim dlgDownload As New frmDownloadLatestVersion
        If dlgDownload.CheckForUpdates Then
            If dlgDownload.ShowDialog = DialogResult.OK Then
                ' Confirming the download ends Main without starting the sizing window.
                Exit Sub
            End If
        Else
            dlgDownload.UpdateUpdater()
        End If

        '----------------------------------------------------------------
        ' Display the readme
        '----------------------------------------------------------------
        If DalvirixGlobals.Current.Region = DalvirixRegion.AM AndAlso Not bEULAAccepted Then
            ' LastVersionRun is written only after the main window is initialised, so this reads
            ' the previous run's value.
            Dim strPrevRunVersion As String = DalvirixGlobals.Current.IniFile.ReadEntry("Application", "LastVersionRun", "", False)
            If Not SwString.StrVersionNumberIsSameOrLater("1.0.144", strPrevRunVersion) Then
                Dim strFilePath As String = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Help\AM SelectProUpdate.pdf"
                SwFile.FileLaunch(strFilePath, "")
            End If
        End If

        '----------------------------------------------------------------
        ' Copy the original parts db over the current
        '----------------------------------------------------------------
        ResynchPartsDatabase()

        '----------------------------------------------------------------
        ' Check for latest PDFs
        '----------------------------------------------------------------
        Dim frmUpdate As New frmPdfDownload
        If DalvirixGlobals.Current.IniFile.ReadBoolean("PDF Downloads", "CheckForPdfs", True) AndAlso _
           frmUpdate.Initialize("CheckAfterDate", "Download PDF Cutsheets", strErrMsg, False) Then

            ' The splash is hidden so it cannot cover the modal dialog, then it is shown again
            ' afterwards.
            splash.Hide()
            frmUpdate.ShowDialog()
            frmUpdate.Dispose()
            splash.Show()
            splash.Refresh()
        End If

        '----------------------------------------------------------------
        ' All set. Let's go.
        '----------------------------------------------------------------
        Dim valveSizer As New frmValveSizer
        valveSizer.Initialize()

        ' Only the first argument is used. A path that does not exist is ignored without a
        ' message.
        If args.Length > 0 Then
            Dim strFile As String = args(0)
            If SwFile.FileExists(strFile) Then valveSizer.LoadBelFile(strFile)
        End If
        DalvirixGlobals.Current.IniFile.WriteEntry("Application", "LastVersionRun", DalvirixGlobals.VERSION_NUMBER)

        '----------------------------------------------------------------
        ' If we are not trapping errors, run without the handler
        '----------------------------------------------------------------
        If DalvirixGlobals.Current.TrapExceptions Then
            Try
                valveSizer.Show()
                ' The splash closes only after the main window is shown, so some window is always
                ' visible.
                splash.Close()
                ' This is added only in trap mode. Exceptions on the UI thread during Run come
                ' here, and others reach the Catch below.
                AddHandler Application.ThreadException, AddressOf UnhandledThreadException
                Application.Run(valveSizer)
            Catch ex As Exception
                HandleException(ex)
            End Try
        Else
            valveSizer.Show()
            splash.Close()

            Application.Run(valveSizer)

        End If
    End Sub
    ''' <summary>
    ''' This copies Dalvirix_Original.mdb over Dalvirix.mdb when the target is missing, no sync time
    ''' is recorded, or the recorded time differs from the source file's. If the source is absent,
    ''' nothing happens.
    ''' </summary>
    Public Sub ResynchPartsDatabase()
        Dim strSourceFile As String = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Dalvirix_Original.mdb"
        Dim strTargetFile As String = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Dalvirix.mdb"

        '----------------------------------------------------------------
        ' This function checks to see if an updated (original) parts database
        ' exists. If so, the current database will be replaced with the updated
        ' copy of the parts database.
        '----------------------------------------------------------------

        'Check if replacement file exists
        If SwFile.FileExists(strSourceFile) Then

            Dim dtSource As DateTime = SwFile.FileGetLastWriteTime(strSourceFile)
            Dim bNeedToCopy As Boolean = False

            If Not SwFile.FileExists(strTargetFile) Then
                bNeedToCopy = True
            ElseIf Not DalvirixGlobals.Current.IniFile.EntryExists("FileSynch", "Dalvirix_Original.mdb") Then
                bNeedToCopy = True
            Else

                'Get last synchedtime
                Dim dtSynchTime As DateTime = DalvirixGlobals.Current.IniFile.ReadDate("FileSynch", "Dalvirix_Original.mdb", Date.MinValue)
                ' The absolute value is used, so a recorded time either earlier or later than the
                ' source file's time triggers a copy.
                Dim ts As TimeSpan = dtSynchTime.Subtract(dtSource)
                ' The time is stored with dtSource.ToString, which drops fractions of a second, so
                ' a small tolerance is needed. For example, a source written at 10:00:00.7 is
                ' stored as 10:00:00; the difference is 0.7 s, which is not over 2, so no copy is
                ' made.
                bNeedToCopy = Math.Abs(ts.TotalSeconds) > 2

            End If

            ' The source's own write time is stored, not the current time, so the next run
            ' compares against the same value.
            If bNeedToCopy Then
                'Replace the existing mdb with the updated original
                SwFile.FileCopy(strSourceFile, strTargetFile, True)

                'Update the synch time in case something happens while online.
                DalvirixGlobals.Current.IniFile.WriteEntry("FileSynch", "Dalvirix_Original.mdb", dtSource.ToString)
            End If
        End If
    End Sub
    Public Sub UnhandledThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        HandleException(e.Exception)
    End Sub

    Public Sub HandleException(ByVal ex As Exception)
        Dim dlg As New frmApplicationException
        dlg.ShowDialog()
        dlg.Dispose()

        '----------------------------------------------------------------
        ' Send an email to support to give them a heads up
        '----------------------------------------------------------------
        Dim email As String = SwFile.AppSetting("AdminEmailAddress", "")

        ' With no address configured, only the dialog is shown and Application.Exit is not called.
        If email = String.Empty Then
            'We don't have an email address to send to
        Else

            Dim Message As New MailMessage
            ' The setting holds a semicolon-separated list of recipients.
            For Each strEmailAddress As String In email.Split(";"c)
                If strEmailAddress.Trim() <> String.Empty Then Message.To.Add(strEmailAddress.Trim())
            Next
            Message.From = New MailAddress("support@vendor.example")
            Message.Subject = "Dalvirix SelectPro Unhandled exception"
            Dim strMessage As String = String.Empty

            ' Current is Nothing if the exception came before the globals object was created.
            If Not DalvirixGlobals.Current Is Nothing Then
                strMessage &= "Region = " & DalvirixGlobals.Current.Region.ToString & vbNewLine
                strMessage &= "Language = " & DalvirixGlobals.Current.Language.ToString & vbNewLine
                strMessage &= "Company = " & DalvirixGlobals.Current.CustomerInformationField("DalvirixCompany") & vbNewLine
                strMessage &= "Contact = " & DalvirixGlobals.Current.CustomerInformationField("DalvirixContact") & vbNewLine
                strMessage &= "Email = " & DalvirixGlobals.Current.CustomerInformationField("DalvirixEmail") & vbNewLine
            End If

            strMessage &= String.Format("An unhandled exception occurred:{0}Message: {1}{0}{0} Stack Trace:{0}{2}", _
                                        Environment.NewLine, ex.Message, ex.StackTrace)
            Message.Body = strMessage
            Message.IsBodyHtml = False

            Dim client As New SmtpClient
            ' If Send throws, no email is sent, but ErrDetails.txt is still written.
            Try
                client.Send(Message)
            Catch ex_send As Exception

            End Try
            ' The relative name writes to the current working directory.
            SwFile.FileWriteAll("ErrDetails.txt", String.Format("An unhandled exception occurred:{0}Message: {1}{0}{0} Stack Trace:{0}{2}", _
                                Environment.NewLine, ex.Message, ex.StackTrace))
            Try
                Application.Exit()
            Catch ex_crash As Exception

            End Try
        End If
    End Sub

End Module
