' Handles the studio form's developer, view and help menu commands, and loads a project into the
' form. Most menu handlers create a tool form, initialize it, show it, and report any collected
' error text through the message box helpers. A project is opened through the public
' LoadProject(qtProject), which hooks the project's name and reload events, stores the project,
' then calls the private LoadProject. That method builds the tree managers, title, trees, panel
' visibility and saved node expansion, in that order. SetTitleBarText runs again whenever the root
' project name changes, and Project_Reloading closes the tabs and trees before a reload.
Imports Aldenor.Qt
Imports Aldenor.Qt.VeltaLiaGlobals
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Configuration
Imports Aldenor.Windows.Forms

Partial Public Class frmStudio
    Inherits System.Windows.Forms.Form
    Implements IVeltaLiaStudioForm

#Region "Dev-Project Node Code"

    Private Sub mnuDeveloperActuatorShapeUtilities_Click(sender As Object, e As EventArgs) Handles mnuDeveloperActuatorShapeUtilities.Click
        ' Shown modelessly, so the form lives on after this handler returns and is disposed when
        ' the user closes it.
        Dim frmAU As New VeltaLiaDsActuatorShapeUtilities()
        frmAU.Initialize()
        frmAU.Show()
    End Sub

    Private Sub mnuDeveloperConstellationShapeUtilities_Click(sender As Object, e As EventArgs) Handles mnuDeveloperConstellationShapeUtilities.Click
        Dim frmCU As New VeltaLiaDsConstellationShapeUtilities()
        frmCU.Initialize()
        frmCU.Show()
    End Sub

    Private Sub mnuDeveloperQtUtilities_Click(sender As Object, e As EventArgs) Handles mnuDeveloperQtUtilities.Click
        Dim frmQTU As New frmDxPropertyUtilities()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed right
        ' after the dialog returns.
        frmQTU.ShowDialog()
        frmQTU.Dispose()
    End Sub

    Private Sub mnuDevGcCollect_Click(sender As Object, e As EventArgs) Handles mnuDevGcCollect.Click
        GC.Collect()
    End Sub

    Private Sub mnuDeveloperControllerUtilities_Click(sender As Object, e As EventArgs) Handles mnuDeveloperControllerUtilities.Click
        Dim frmCPU As New frmControllerUtilities()
        frmCPU.ShowDialog()
        frmCPU.Dispose()
    End Sub

    Private Sub mnuDeveloperClearTreeHistory_Click(sender As Object, e As EventArgs) Handles mnuDeveloperClearTreeHistory.Click
        Current.IStudioForm.TreeHistoryManager.Clear()
    End Sub

    Private Sub mnuDeveloperJesseTest_Click(sender As Object, e As EventArgs) Handles mnuDeveloperJesseTest.Click
        Dim strErrMsg As String = String.Empty
        Dim fsc As New VeltaLiaFormServiceConfigurationMultiServer
        ' HourglassOn returns the previous cursor state, and the Finally hands it back, so the
        ' cursor is restored even if Initialize throws.
        Dim boolCurrentCursor = SwForm.HourglassOn(Me)
        Try
            fsc.Initialize(tnilImages, strErrMsg)
        Finally
            SwForm.HourglassOff(Me, boolCurrentCursor)
        End Try
        fsc.ShowDialog()
        ' Reached once the dialog has closed, with whatever error text Initialize put in
        ' strErrMsg.
        VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")

    End Sub

    Private Sub ScheduleColumnSetupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ScheduleColumnSetupToolStripMenuItem.Click
    End Sub

    Private Sub TestToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestToolStripMenuItem.Click
        ' The Using block disposes the modal form however the dialog is closed.
        Using frmJes As New frmJesse()
            frmJes.ShowDialog()
        End Using
    End Sub

    Private Sub mnuDeveloperRyanTest_Click(sender As Object, e As EventArgs) Handles mnuDeveloperRyanTest.Click
        Using frmRyanTest As New frmRyan

            frmRyanTest.Initialize()
            frmRyanTest.ShowDialog()
        End Using
    End Sub

    Private Sub mnuDeveloperJonTest_Click(sender As Object, e As EventArgs) Handles mnuDeveloperJonTest.Click
        Dim frmJonTest As New frmJon
        frmJonTest.Initialize()
        frmJonTest.Show()
    End Sub

    Private Sub mnuDeveloperJonBrowseActuators2_Click(sender As Object, e As EventArgs) Handles mnuDeveloperJonBrowseActuators2.Click
        Dim qtFormDpf = New VeltaLiaFormDsPartFindActuator2()
        qtFormDpf.Initialize(New VeltaLiaDsContext())
        qtFormDpf.Show()
    End Sub

    Private Sub mnuDeveloperJohnVSTProject_Click(sender As Object, e As EventArgs) Handles mnuDeveloperJohnVSTProject.Click
        Dim frm As New frmJohn()
        frm.Initialize()
        frm.Show()
    End Sub

#End Region

#Region "User Menu Item Clicks"

#Region "View Menu Item Menu Item Clicks"

    ''' <summary>
    ''' Flips the menu check first, then copies it to the global setting before LoadTrees, so the
    ''' rebuilt trees already use the new value.
    ''' </summary>
    Private Sub mnuViewCustomScheduleRowNodes_Click(sender As Object, e As EventArgs) Handles mnuViewCustomScheduleRowNodes.Click
        mnuViewCustomScheduleRowNodes.Checked = Not mnuViewCustomScheduleRowNodes.Checked
        Current.ShowCustomScheduleRowsInTreeView = mnuViewCustomScheduleRowNodes.Checked
        LoadTrees()
    End Sub

#End Region

#Region "Developer Menu Item Clicks"

    Private Sub mnuDeveloperWebServerTestBench_Click(sender As Object, e As EventArgs) Handles mnuDeveloperWebServerTestBench.Click
        Using frm As New VeltaLiaFormWebServerTestBench()
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub mnuDeveloperJonBrowseActuators_Click(sender As Object, e As EventArgs) Handles mnuDeveloperJonBrowseActuators.Click
        Dim strErrMsg As String = String.Empty
        ' Checks for the local parts cache file first; without it the browse form is never created
        ' and only a warning appears.
        If Not IO.SwFile.FileExists(Pz.VeltaLiaPz.PzCache.PzCacheLocalFullPath()) Then
            VeltaLiaMessageBox.ShowWarning("The Parts Database has not yet been fully set up on your server.  Please contact your local Administrator or Aldenor Technologies.", False, "")
            Return
        End If
        ' The wait cursor is set on the form directly and covers only the Initialize call; it is
        ' reset before the form is shown.
        Cursor = Cursors.WaitCursor
        Dim fdp As New VeltaLiaFormDsPartFindExtProps()
        fdp.ExtPropsCategoryName = "Actuator"
        Dim qtCtx = New VeltaLiaDsContext(String.Empty, 0)
        ' Initialize reports failure through its returned text instead of an exception, and that
        ' text is passed to ShowError once the form is shown.
        strErrMsg = fdp.Initialize(qtCtx)
        fdp.Text = "Browse Actuators"
        fdp.BrowsePartsOnly = True
        Cursor = Cursors.Default
        fdp.Show()
        SwForm.HourglassOff(Me, False)
        VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
    End Sub
    Private Sub mnuDeveloperAustinTest_Click(sender As Object, e As EventArgs) Handles mnuDeveloperAustinTest.Click
        Dim frmAW As New frmAustin
        frmAW.Initialize()
        frmAW.Show()
    End Sub

    Private Sub mnuDeveloperDonBox_Click(sender As Object, e As EventArgs) Handles mnuDeveloperDonBox.Click
        Dim strErrMsg As String = String.Empty
        ' If Initialize fills strErrMsg, the GoTo leaves the Using block; leaving a Using block
        ' that way still disposes the form before the label is reached.
        Using fsys As New frmDonBoxFiles()
            fsys.Initialize(Server.VeltaLiaDatabase.GetConnection(), strErrMsg)
            If strErrMsg <> String.Empty Then GoTo ExitThisMethod
            fsys.ShowDialog()
        End Using
' Both the normal path and the early exit end here, so any error text is reported exactly once.
ExitThisMethod:
        VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
    End Sub

    Private Sub mnuDonTestCloudServerFunctions_Click(sender As Object, e As EventArgs) Handles mnuDonTestCloudServerFunctions.Click
        Dim strErrMsg As String = String.Empty
        Using frm As New frmDonCloudObjectsForServiceTest()
            ' Follows the same pattern as the handler above: initialize against the server
            ' connection, jump out on error text, and show the dialog otherwise.
            frm.Initialize(Server.VeltaLiaDatabase.GetConnection(), strErrMsg)
            If strErrMsg <> String.Empty Then GoTo ExitThisMethod
            frm.ShowDialog()
        End Using
ExitThisMethod:
        VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
    End Sub

    Private Sub mnuDeveloperPzMgrAddCustomUserPart_Click(sender As Object, e As EventArgs) Handles mnuDeveloperPzMgrAddCustomUserPart.Click
        ' Loads the company list from the Custom-locale parts connection before the estimate model
        ' is built. Nothing is shown to the user here.
        Pz.VeltaLiaPzCacheData.Companies.Initialize(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.Custom), False)
        Dim mdl As New VeltaLiaEstimateModel()
        mdl.Initialize(False)
    End Sub

    Private Sub mnuDeveloperPzMgrExportToExcel_Click(sender As Object, e As EventArgs) Handles mnuDeveloperPzMgrExportToExcel.Click
        ' Everything is handled in the form
        Dim strErrMsg As String = String.Empty
        Dim frmMgr As New VeltaLiaFormPzMgrDevExportToExcel
        ' The form's Initialize returns error text. An empty result is the only case in which the
        ' form is shown; otherwise the text goes to an error box and the form is never shown.
        strErrMsg = frmMgr.Initialize(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.US))
        If strErrMsg <> String.Empty Then
            VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
        Else
            frmMgr.Show()
        End If
    End Sub

    Private Sub mnuDeveloperPzMgrAddSubRecords_Click(sender As Object, e As EventArgs) Handles mnuDeveloperPzMgrAddSubRecords.Click
        ' Everything is handled in the form
        Dim strErrMsg As String = String.Empty
        Dim frmMgr As New VeltaLiaFormPzMgrAddRecords
        ' Same initialize-then-show pattern as the handler above, against the US-locale parts
        ' connection.
        strErrMsg = frmMgr.Initialize(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.US))
        If strErrMsg <> String.Empty Then
            VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
        Else
            frmMgr.Show()
        End If
    End Sub

    Private Sub mnuDeveloperPzMgrUpdateFromExcel_Click(sender As Object, e As EventArgs) Handles mnuDeveloperPzMgrUpdateFromExcel.Click
        ' Everything is handled in the form
        Dim strErrMsg As String = String.Empty
        Dim frmMgr As New VeltaLiaFormPzMgrDevUpdateFromExcel
        ' The form opens only when Initialize against the US-locale parts connection returns no
        ' error text.
        strErrMsg = frmMgr.Initialize(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.US))
        If strErrMsg <> String.Empty Then
            VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
        Else
            frmMgr.Show()
        End If
    End Sub

    Private Sub mnuDeveloperPzMgrCacheToMdb_Click(sender As Object, e As EventArgs) Handles mnuDeveloperPzMgrCacheToMdb.Click
        ' Everything is handled in the form
        Dim strErrMsg As String = String.Empty
        Dim frmMgr As New VeltaLiaFormPzMgrCacheToPzMdb
        ' The form opens only when Initialize against the US-locale parts connection returns no
        ' error text.
        strErrMsg = frmMgr.Initialize(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.US))
        If strErrMsg <> String.Empty Then
            VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
        Else
            frmMgr.Show()
        End If
    End Sub

    Private Sub mnuDeveloperPzMgrCacheToDs_Click(sender As Object, e As EventArgs) Handles mnuDeveloperPzMgrCacheToDs.Click
        ' Everything is handled in the form
        Dim strErrMsg As String = String.Empty
        Dim frmMgr As New VeltaLiaFormPzMgrCacheToDsMdb
        ' The form opens only when Initialize against the US-locale parts connection returns no
        ' error text.
        strErrMsg = frmMgr.Initialize(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.US))
        If strErrMsg <> String.Empty Then
            VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
        Else
            frmMgr.Show()
        End If
    End Sub

    Private Sub mnuDeveloperPzMgrValidateSchema_Click(sender As Object, e As EventArgs) Handles mnuDeveloperPzMgrValidateSchema.Click
        ' Everything is handled in the form
        Dim strErrMsg As String = String.Empty
        Dim frmMgr As New VeltaLiaFormPzMgrValveParts
        ' The form opens only when Initialize against the US-locale parts connection returns no
        ' error text.
        strErrMsg = frmMgr.Initialize(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.US))
        If strErrMsg <> String.Empty Then
            VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
        Else
            frmMgr.Show()
        End If
    End Sub

    Private Sub mnuDeveloperPzMgrImportTac_Click(sender As Object, e As EventArgs) Handles mnuDeveloperPzMgrImportTac.Click
        ' Everything is handled in the form
        Dim strErrMsg As String = String.Empty
        Dim frmMgr As New VeltaLiaFormPzMgrImportTac
        ' The form opens only when Initialize against the US-locale parts connection returns no
        ' error text.
        strErrMsg = frmMgr.Initialize(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.US))
        If strErrMsg <> String.Empty Then
            VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
        Else
            frmMgr.Show()
        End If
    End Sub

    Private Sub mnuDevClearPzCache_Click(sender As Object, e As EventArgs) Handles mnuDeveloperClearPzCache.Click
        Pz.VeltaLiaPzCacheData.ClearCache()
    End Sub

    Private Sub mnuDeveloperPzMgrBob_Click(sender As Object, e As EventArgs) Handles mnuDeveloperPzMgrBob.Click
        Dim qtFrmBob As New VeltaLiaPzFormBobImport()
        qtFrmBob.Initialize()
        qtFrmBob.Show()
    End Sub

#End Region

#Region "Help Menu Item Clicks"

    Private Sub mnuHelp_DropDownOpening(sender As Object, e As EventArgs) Handles mnuHelp.DropDownOpening

    End Sub

    Private Sub mnuHelpUsersGuide_Click(sender As Object, e As EventArgs) Handles mnuHelpUsersGuide.Click
        ' The guide path is built by appending the file name straight to UserGuidesPath(True), so
        ' that path must already end in a separator.
        IO.SwFile.ShowPdfFile(Current.UserGuidesPath(True) & "Aldenor Studio - User's Guide.pdf")
    End Sub

    Private Sub mnuHelpSetupGuide_Click(sender As Object, e As EventArgs) Handles mnuHelpSetupGuide.Click
        IO.SwFile.ShowPdfFile(Current.UserGuidesPath(True) & "Aldenor Studio - Setup and Administration Guide.pdf")
    End Sub

    Private Sub mnuHelpExpressionLanguage_Click(sender As Object, e As EventArgs) Handles mnuHelpExpressionLanguage.Click
        IO.SwFile.ShowPdfFile(Current.UserGuidesPath(True) & "Aldenor Expression Language.pdf")
    End Sub

    Private Sub mnuHelpEstimatingGuide_Click(sender As Object, e As EventArgs) Handles mnuHelpEstimatingGuide.Click
        IO.SwFile.ShowPdfFile(Current.UserGuidesPath(True) & "Aldenor Studio - Estimating Module User's Guide.pdf")
    End Sub

    Private Sub mnuHelpServiceEstimating_Click(sender As Object, e As EventArgs) Handles mnuHelpServiceEstimating.Click
        IO.SwFile.ShowPdfFile(Current.UserGuidesPath(True) & "Aldenor Studio - Service Estimating User's Guide.pdf")
    End Sub

    Private Sub mnuHelpUpgradeDs2005Guide_Click(sender As Object, e As EventArgs) Handles mnuHelpUpgradeDs2005Guide.Click
        IO.SwFile.ShowPdfFile(Current.UserGuidesPath(True) & "Aldenor Studio - Upgrading from Designer Suite 2005.pdf")
    End Sub

    Private Sub mnuHelpReleaseNotes_Click(sender As Object, e As EventArgs) Handles mnuHelpReleaseNotes.Click
        IO.SwFile.ShowPdfFile(Current.UserGuidesPath(True) & "Aldenor Studio - Release Notes.pdf")
    End Sub

    Private Sub mnuHelpDesignerUsersGuide_Click(sender As Object, e As EventArgs) Handles mnuHelpDesignerUsersGuide.Click
        Dim strErrMsg As String = String.Empty
        ' This guide is not installed locally. It is fetched into the download folder the first
        ' time and reused from there on later clicks.
        Dim strGuideFileName = Current.UserGuidesDownloadPath(True) & "Aldenor Studio - Designer Module User's Guide.pdf"
        If Not IO.SwFile.FileExists(strGuideFileName) Then
            ' Counts as slow when the network quality is anything other than Good, or when the
            ' measured speed is below 1000000. Either case only adds a warning to the prompt.
            Dim boolSlowConnection As Boolean = (Current.CurrentNetworkQuality <> VeltaLiaGlobals.NetworkQuality.Good) OrElse Current.CurrentNetworkSpeed < 1000000
            Dim strMsg = "This Guide has not yet been downloaded.  The file size is about 10 MB.  Do you want to download this Guide from the Internet now?"
            If boolSlowConnection Then strMsg &= vbCrLf & vbCrLf & "Warning: You seem to have a slow connection at the moment so this could take some time."
            Dim ret = VeltaLiaMessageBox.ShowConfirmMessage(strMsg, MessageBoxButtons.YesNo, MessageBoxIcon.Question, False, "")
            ' Answering No leaves the handler before any download starts or any error box appears.
            If ret = DialogResult.No Then Exit Sub
            Dim strPdfAddress = "http://www.vendor.example/Downloads/Aldenor Studio/Aldenor Studio - Designer Module User's Guide.pdf"
            Dim reqparms As New Net.SwWebRequestParameters(strPdfAddress, String.Empty, String.Empty, 60000, strGuideFileName, Nothing, Current.GetProxy(), False)
            SwForm.HourglassOn(Me)
            ' When the download fails, the GoTo skips opening the PDF and goes straight to the
            ' error report with the text the request filled in.
            If Not Net.SwWebRequest.MakeWebRequestToBinaryFile(reqparms, strErrMsg) Then GoTo ExitThisMethod
            SwForm.HourglassOff(Me, False)
        End If
        IO.SwFile.ShowPdfFile(strGuideFileName)
' Reached on both success and failure, so the hourglass is always turned off and any download
' error is reported.
ExitThisMethod:
        SwForm.HourglassOff(Me, False)
        SwMessageBox.ShowError(strErrMsg)
    End Sub

    Private Sub mnuHelpProjectBuilder_Click(sender As Object, e As EventArgs) Handles mnuHelpProjectBuilder.Click
        Dim strHelpPath As String = Current.ProjectBuilderPath(True) & "TACPB.chm"
        Try
            ' Process.Start opens the help file with whatever program the shell associates with
            ' it. Any failure, such as a missing file, is caught and shown as a message.
            System.Diagnostics.Process.Start(strHelpPath)
        Catch ex As Exception
            VeltaLiaMessageBox.ShowError("Unable to show Project Builder Help File: " & ex.Message, "", False, "")
        End Try
    End Sub

    Private Sub mnuHelpEmailAdmins_Click(sender As Object, e As EventArgs) Handles mnuHelpEmailAdmins.Click
        Dim strErrMsg As String = String.Empty
        SwForm.HourglassOn(Me)
        ' A Nothing result means the user lookup failed; strErrMsg then holds the reason and the
        ' handler jumps to the report.
        Dim users = SwtServer.VeltaLiaClientSwt.GetUsers(Current.CurrentCustomerAccountNumber, strErrMsg)
        If users Is Nothing Then GoTo ExitThisMethod
        Dim strEmailAddrs = String.Empty
        For Each user In users
            ' Only users who are both active and account managers are collected. For example, with
            ' A and B both active managers and C inactive, the result is "A;B".
            If user.IsActive.Value AndAlso user.IsAccountManager.Value Then
                If strEmailAddrs <> String.Empty Then strEmailAddrs &= ";"
                strEmailAddrs &= user.EmailAddress.Value
            End If
        Next
        ' An empty list after the loop means no active account manager exists, and this becomes an
        ' error rather than an empty mail link.
        If strEmailAddrs = String.Empty Then
            strErrMsg = "There do not seem to be any administrators defined for your office.  Please contact Aldenor Technologies."
            GoTo ExitThisMethod
        End If
        SwForm.HourglassOff(Me, False)
        Try
            ' If no mail handler can be started, the addresses are shown in a message box instead,
            ' so the user still gets them.
            Process.Start("mailto:" & strEmailAddrs)
        Catch ex As Exception
            VeltaLiaMessageBox.ShowMessage("Your administrator(s) e-mail address(es) are: " & strEmailAddrs, False, "")
        End Try
ExitThisMethod:
        SwForm.HourglassOff(Me, False)
        VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
    End Sub

    Private Sub mnuHelpEmailPartSupport_Click(sender As Object, e As EventArgs) Handles mnuHelpEmailPartSupport.Click
        Dim strErrMsg As String = String.Empty
        Try
            Process.Start("mailto:PartSupport@vendor.example")
        Catch ex As Exception
            VeltaLiaMessageBox.ShowMessage("Please e-mail PartSupport@vendor.example regarding any Part Database Issues", False, "")
        End Try
        VeltaLiaMessageBox.ShowError(strErrMsg, "", False, "")
    End Sub

    Private Sub mnuHelpTeamviewer_Click(sender As Object, e As EventArgs) Handles mnuHelpTeamviewer.Click
        Dim strErrMsg As String = String.Empty
        ' Ensures the target folder exists before the download, because the file is written
        ' straight to this path.
        Dim strTvFileName = Current.AppDataPath(True) & "Other\" & "Aldenor TeamViewer.exe"
        IO.SwDirectory.DirectoryEnsureExists(IO.SwFile.FileSpecPath(strTvFileName, True))
        If Not IO.SwFile.FileExists(strTvFileName) Then
            ' Uses the same slow-connection test as the guide download: quality other than Good,
            ' or speed below 1000000.
            Dim boolSlowConnection As Boolean = (Current.CurrentNetworkQuality <> VeltaLiaGlobals.NetworkQuality.Good) OrElse Current.CurrentNetworkSpeed < 1000000
            Dim strMsg = "TeamViewer has not yet been downloaded.  The file size is about 5 MB.  Do you want to download this file from the Internet now?"
            If boolSlowConnection Then strMsg &= vbCrLf & vbCrLf & "Warning: You seem to have a slow connection at the moment so this could take some time."
            Dim ret = VeltaLiaMessageBox.ShowConfirmMessage(strMsg, MessageBoxButtons.YesNo, MessageBoxIcon.Question, False, "")
            If ret = DialogResult.No Then Exit Sub
            Dim strPdfAddress = "https://www.vendor.example/Downloads/Aldenor Studio/Aldenor TeamViewer.exe"
            Dim reqparms As New Net.SwWebRequestParameters(strPdfAddress, String.Empty, String.Empty, 60000, strTvFileName, Nothing, Current.GetProxy(), False)
            SwForm.HourglassOn(Me)
            ' A failed download jumps past opening the file and reports the error text.
            If Not Net.SwWebRequest.MakeWebRequestToBinaryFile(reqparms, strErrMsg) Then GoTo ExitThisMethod
            SwForm.HourglassOff(Me, False)
        End If
        IO.SwFile.ShowPdfFile(strTvFileName)
ExitThisMethod:
        SwForm.HourglassOff(Me, False)
        SwMessageBox.ShowError(strErrMsg)
    End Sub

#End Region

    Public Sub ShowAboutBox()
        ' Uses the form's default instance through its type name, so every call works on the same
        ' About form.
        frmAbout.Show()
    End Sub

    Private Sub mnuHelpAbout_Click(sender As Object, e As EventArgs) Handles mnuHelpAbout.Click
        ShowAboutBox()
    End Sub

#End Region


#Region "Form Member Functions and subs"

    ''' <summary>
    ''' Builds the title from the project name, then the job number in brackets, or the quote number
    ''' if there is no job number. The order of name and number follows the
    ''' TitleBarJobQuoteNumberFirst setting. For example, project Tower with job 1234 and the
    ''' setting off gives "Tower [1234]", then " {Checked Out}" when checked out, then the launch
    ''' temp-title text, then " - " and the studio title.
    ''' </summary>
    Private Sub SetTitleBarText()
        Dim strTitle As String = String.Empty
        If Not Project Is Nothing Then
            Dim strNumberText = String.Empty
            If Project.JobNumber <> String.Empty Then
                strNumberText = "[" & Project.JobNumber & "]"
            ElseIf Project.QuoteNumber <> String.Empty Then
                strNumberText = "[" & Project.QuoteNumber & "]"
            End If
            If strNumberText <> String.Empty Then
                If Current.IniFile.ReadBoolean("Application", "TitleBarJobQuoteNumberFirst", False) Then
                    strTitle &= strNumberText & " " & Project.ProjectName
                Else
                    strTitle &= Project.ProjectName & " " & strNumberText
                End If
            Else
                strTitle = Project.ProjectName
            End If
            If Project.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOut Then strTitle &= " {Checked Out}"
            strTitle &= VeltaLiaGlobals.Current.LaunchCommands.TempProjectTitleText
            strTitle &= " - " & VeltaLiaGlobals.Current.StudioTitle
        Else
            ' With no project loaded, the title is just the studio title.
            strTitle = VeltaLiaGlobals.Current.StudioTitle
        End If
        Me.Text = strTitle
    End Sub

    Private Sub LoadProject()
        ' Must run first: the title, the trees and the expansion below all rely on the project and
        ' tree managers it creates.
        CreateProjectAndTreeManagers()
        SetTitleBarText()
        LoadTrees()
        Project.NodeImageList = Me.Images
        TabManager.Clear()
        Current.CurrentProject = Project
        mnuFileSaveProject.Enabled = True
        mnuViewRecycledItems.Enabled = True
        tsbRecycledItems.Enabled = True
        Dim strSection As String
        Dim strSetting As String
        ' Panel visibility is stored per project. Network and toolbox default to hidden when the
        ' key is missing, and the three flags must be set before TogglePanels reads them.
        boolProjectHidden = Project.IniFile.ReadBoolean("Settings", "SystemHidden")
        boolNetworkHidden = Project.IniFile.ReadBoolean("Settings", "NetworkHidden", True)
        boolToolboxHidden = Project.IniFile.ReadBoolean("Settings", "ToolboxHidden", True)
        TogglePanels()
        mnuViewProjectView.Checked = Not boolProjectHidden
        mnuViewNetworkView.Checked = Not boolNetworkHidden
        Project.WorkPlaceTechController.OnProjectOpen("")

        ' Read in and expand nodes based on settings in ini file.
        strSection = "Studio Form"
        strSetting = "ProjectTree"
        ' The saved IDs name expanded nodes as comma-separated QTNID values. They can be applied
        ' only now, after LoadTrees has built the nodes.
        Dim strOpenProjectNodeIds As String = Project.ReadIniEntry(strSection, strSetting, "")
        ExpandTrees(mvarProjectViewManager.ManagedTree, strOpenProjectNodeIds)

        strSetting = "NetworkTree"
        Dim strOpenNetworkNodeIds As String = Project.ReadIniEntry(strSection, strSetting, "")
        ExpandTrees(mvarNetworkViewManager.ManagedTree, strOpenNetworkNodeIds)

        ' Called only after the trees are built and expanded. Selecting the first root node comes
        ' after it, and autosave is started last, once the project is fully loaded.
        Project.OnProjectLoadedIntoStudio()
        If mvarProjectViewManager.ManagedTree.Nodes.Count > 0 Then mvarProjectViewManager.ManagedTree.SelectedNode = mvarProjectViewManager.ManagedTree.Nodes(0)
        Project.AutoSaveStart()

        pnlPropertyTabs.Visible = True
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Expands the trees based on the open project and network nodes passed in
    ' as a comma delimited string.
    ' --------------------------------------------------------------------------------------------------
    Private Sub ExpandTrees(ByVal qtTreeView As VeltaLiaTreeView, ByVal strOpenNodeIds As String)
        ' An empty ID string or an empty tree leaves everything collapsed. Only the first root
        ' node is searched.
        If strOpenNodeIds <> String.Empty Then
            If qtTreeView.Nodes.Count > 0 Then
                Dim arrTreeNodes = strOpenNodeIds.Split(","c)
                Dim qtTreeNodeRoot = DirectCast(qtTreeView.Nodes(0), VeltaLiaTreeNode)
                ExpandNodeByIds(qtTreeNodeRoot, arrTreeNodes)
            End If
        End If
    End Sub

    Private Sub ExpandNodeByIds(ByVal qtTreeNode As VeltaLiaTreeNode, ByVal strIds() As String)
        ' A node is expanded only if its QTNID appears in the list, and only the children of an
        ' expanded node are visited. With IDs "1,5,9", root 1 expands and its child 5 expands, but
        ' node 9 stays collapsed if it sits under an unlisted node 7. If the root itself is not
        ' listed, nothing expands.
        Dim strQTNId As String = qtTreeNode.DataNode.QTNID.ToString()
        For Each strId In strIds
            If strId = strQTNId Then
                qtTreeNode.Expand()
                For Each qtChildNodeTree As VeltaLiaTreeNode In qtTreeNode.Nodes
                    ExpandNodeByIds(qtChildNodeTree, strIds)
                Next
                ' Stops after the first match, so a duplicate ID in the list does not expand the
                ' same subtree twice.
                Exit Sub
            End If
        Next
    End Sub

    ' Implements the simple interface
    Public Sub LoadProject(ByVal qtProject As VeltaLiaProject) Implements IVeltaLiaStudioForm.Open
        ' Any missing link between the project and its root project makes the call do nothing,
        ' leaving the current project loaded.
        If qtProject Is Nothing Then Exit Sub
        If qtProject.ProjectGraph Is Nothing Then Exit Sub
        If qtProject.ProjectGraph.RootProject Is Nothing Then Exit Sub
        Dim qtTreeName As VeltaLiaDxString = Nothing
        qtTreeName = qtProject.ProjectGraph.RootProject.Name
        ' Removing before adding keeps exactly one subscription, so reopening the same project
        ' does not make the title update run twice.
        RemoveHandler qtTreeName.ValueChanged, AddressOf ProjectName_Changed
        AddHandler qtTreeName.ValueChanged, AddressOf ProjectName_Changed
        RemoveHandler qtProject.ProjectReloading, AddressOf Project_Reloading
        RemoveHandler qtProject.ProjectReloaded, AddressOf Project_Reloaded
        AddHandler qtProject.ProjectReloading, AddressOf Project_Reloading
        AddHandler qtProject.ProjectReloaded, AddressOf Project_Reloaded
        ' History is cleared before the new project is assigned, so no tree history from the
        ' previous project is kept.
        TreeHistoryManager.Clear()
        Project = qtProject
        LoadProject()
    End Sub

    Private Sub ProjectName_Changed(sender As Object, e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        SetTitleBarText()
    End Sub

    Private Sub Project_Reloading(sender As System.Object, e As EventArgs)
        ' Unhooks the name handler from the current root project before the reload. The null
        ' checks let this run even when part of the project graph is missing.
        Dim qtTreeName As VeltaLiaDxString = Nothing
        If Not (Project Is Nothing) Then
            If Not (Project.ProjectGraph Is Nothing) Then
                If Not (Project.ProjectGraph.RootProject Is Nothing) Then
                    qtTreeName = Project.ProjectGraph.RootProject.Name
                    RemoveHandler qtTreeName.ValueChanged, AddressOf ProjectName_Changed
                End If
            End If
        End If
        ' Clears the tabs and closes both trees so nothing keeps pointing at nodes that the reload
        ' replaces.
        TabManager.Clear()
        mvarNetworkViewManager.CloseTree()
        mvarProjectViewManager.CloseTree()
    End Sub

#End Region

End Class
