' Declares the state enums for block-data parsing, block-list parsing and the terminal prompts,
' and handles the form's File, Options and Help menus. File New and File Open each choose a .blk
' file, set SaveFileFullPath, replace BlockLogInfo, reset or restore the three completion flags
' and then call UpdateControls. Communications options writes the serial settings to the
' Parameters table of the file at SaveFileFullPath, so it relies on New or Open having set that
' path first. Advanced options adds or removes tab pages, and the admin option is offered only
' when AdminMode is set.
Imports System.Windows.Forms

Imports Aldenor.Data
Imports Aldenor.Data.SwDbConnection
Imports System.Runtime.InteropServices

Imports System.Collections.Generic

Imports Aldenor.Qt
Imports Aldenor.Types

Partial Public Class frmCommTerminal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unknown is the first member, so it is the value 0 and the default of any field of this type,
    ''' as in the other two enums.
    ''' </summary>
    Public Enum AnalyzeBlockDataState
        Unknown
        LookingForBlockDataHeading
        LookingForDeviceNameHeading
        LookingForBlockName
        ReadingAttributes
        Done
    End Enum

    Public Enum AnalyzeBlockListState
        Unknown
        LookingForBlockListHeading
        LookingForDeviceNameHeading
        LookingForBlockCount

        ReadingBlockNames
        Done
    End Enum


    ''' <summary>
    ''' Values name the prompts and menus of the remote terminal. Unknown, as the first member, is
    ''' the default before any prompt has been recognised.
    ''' </summary>
    Public Enum TerminalStateValue
        Unknown
        UserNamePrompt
        PasswordPrompt
        MainMenu
        ReportsMenu
        SendReportPrompt
        SelectBlockToReportPrompt
        PressEscPrompt
        LoggedOff
        ModemConnected
        SystemMenu
        DataBaseMenu
        ViewEditOverrideMenu
        SelectVeoGroupPrompt
        VeoGroupAttribute
        LcmViewEditDataPrompt
        WhatPrompt
        LcmPgUpPrompt
        LcmPgDownPrompt
    End Enum

#Region "File Menu"

    ''' <summary>
    ''' Makes a new collection file from the template and starts it with no block list.
    ''' </summary>
    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        ' Cancelling the dialog exits before anything changes, so the open file and block list
        ' stay in effect.
        Dim dlg As New SaveFileDialog
        Dim strError As String

        dlg.InitialDirectory = SavePath
        dlg.Filter = "Block Files (*.blk)|*.blk"
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub

        ' The new .blk file is a copy of the template database, so it starts with the Parameters
        ' and Blocks tables that File Open later reads. An empty return string means the copy
        ' succeeded.
        strError = IO.SwFile.FileCopy(IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\PM Comm Utility Collection Template.mdb", dlg.FileName, True)
        If strError <> String.Empty Then
            MessageBox.Show("Unable to create '" & dlg.FileName & "': " & strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Form state is replaced only after the copy succeeded. A failed copy leaves the previous
        ' file in use.
        SaveFileFullPath = dlg.FileName
        ' An empty PmAsdBlockLogInfo drops any blocks from the previous file. Clearing the three
        ' flags makes the new file start a run from the beginning.
        BlockLogInfo = New PmAsdBlockLogInfo
        IsComplete = False
        IsBlocksComplete = False
        IsVeoGroupsComplete = False
        UpdateControls()
    End Sub

    ''' <summary>
    ''' Opens a collection file with its parameters and block list, so a run goes on where it stopped:
    ''' blocks already complete are not read again.
    ''' </summary>
    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        Dim dlg As New OpenFileDialog
        Dim strError As String = String.Empty
        Dim dbc As SwDbConnection
        Dim logInfo As New PmAsdBlockLogInfo
        Dim drParameters As DataRow
        Dim dtBlocks As DataTable = Nothing

        dlg.InitialDirectory = SavePath
        dlg.Filter = "Block Files (*.blk)|*.blk"
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub

        ' The connection string is left empty and the database is named through FileName instead.
        dbc = New SwDbConnection(SwDbNetProvider.AccessOleDb, String.Empty)
        dbc.FileName = dlg.FileName
        ' Errors flow through strError. The Blocks query runs only if the Parameters query left it
        ' empty, and a missing Parameters row becomes an error too, so one message box covers all
        ' three failures.
        drParameters = dbc.ExecuteDataRow("SELECT * FROM [Parameters]", strError)
        If strError = String.Empty Then dtBlocks = dbc.ExecuteDataTable("SELECT * FROM Blocks ORDER BY BlockID", strError)
        If strError = String.Empty AndAlso drParameters Is Nothing Then strError = "The Parameters table is empty"
        If strError <> String.Empty Then
            MessageBox.Show("Unable to open '" & dlg.FileName & "': " & strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' The serial settings are replaced only when the stored column is non-empty. Otherwise the
        ' settings already in memory are kept.
        If SwDataRow.GetStringValue(drParameters, "SerialPortParameters") <> String.Empty Then
            SerialPortParameters = IO.SwSerialPortParameters.FromString(SwDataRow.GetStringValue(drParameters, "SerialPortParameters"))
        End If
        logInfo.DeviceType = SwDataRow.GetStringValue(drParameters, "DeviceType")
        logInfo.DeviceNumber = SwDataRow.GetIntegerValue(drParameters, "DeviceNumber")
        logInfo.NetworkName = SwDataRow.GetStringValue(drParameters, "NetworkName")
        ' The IsComplete column is carried in LayoutFlag and counted in BlockCountScanned. For
        ' example, 5 rows with 2 marked complete give BlockCountFound 5 and BlockCountScanned 2.
        For Each drBlock As DataRow In dtBlocks.Rows
            Dim block As New Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode
            block.BlockID.Value = SwDataRow.GetIntegerValue(drBlock, "BlockID")
            block.BlockType.Value = SwDataRow.GetStringValue(drBlock, "BlockType")
            block.BlockName.Value = SwDataRow.GetStringValue(drBlock, "BlockName")
            block.LayoutFlag = SwDataRow.GetBooleanValue(drBlock, "IsComplete")
            logInfo.Blocks.Add(block)
            logInfo.BlockCountFound += 1
            If block.LayoutFlag Then logInfo.BlockCountScanned += 1
        Next
        ' The stored rows are taken as the whole list, so Expected equals Found. IsValid is False
        ' when Blocks has no rows, such as a file made by New before any list was read.
        logInfo.BlockCountExpected = logInfo.BlockCountFound
        logInfo.IsValid = (logInfo.BlockCountFound > 0)

        ' As in File New, the form's state is assigned only after both tables were read without
        ' error.
        SaveFileFullPath = dlg.FileName
        BlockLogInfo = logInfo
        IsComplete = SwDataRow.GetBooleanValue(drParameters, "IsComplete")
        IsBlocksComplete = SwDataRow.GetBooleanValue(drParameters, "IsBlocksComplete")
        IsVeoGroupsComplete = SwDataRow.GetBooleanValue(drParameters, "IsVeoGroupsComplete")
        UpdateControls()
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

#End Region

#Region "Communications Terminal Options"

    Private Sub mnuOptions_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions.DropDownOpening
        ' The admin items are offered only when Settings.ini sets AdminMode.
        mnuOptionsSepAdmin.Visible = AdminMode
        mnuOptionsAdmin.Visible = AdminMode
    End Sub

    ''' <summary>
    ''' The UPDATE below runs whether or not OK was pressed. On Cancel it writes the current
    ''' parameters back unchanged.
    ''' </summary>
    Private Sub mnuOptionsCommunications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuOptionsCommunications.Click
        Dim frm As frmSwSerialPort
        Dim strSql As String
        Dim strError As String = String.Empty
        Dim fOk As Boolean
        Dim dbc As SwDbConnection

        ' The dialog starts from the parameters now in memory, so pressing OK without edits keeps
        ' them.
        frm = New frmSwSerialPort
        frm.SerialPortParameters = SerialPortParameters

        fOk = (frm.ShowDialog() = DialogResult.OK)
        ' Memory is updated only on OK. The Close that follows runs for both outcomes.
        If fOk Then SerialPortParameters = frm.SerialPortParameters
        frm.Close()

        ' The target is the file chosen last by File New or File Open.
        dbc = New SwDbConnection(SwDbNetProvider.AccessOleDb, String.Empty)
        dbc.FileName = SaveFileFullPath
        ' There is no WHERE clause, so every row of Parameters receives the value.
        strSql = "UPDATE [Parameters] SET SerialPortParameters = " _
                 & SwString.StrSql(SerialPortParameters.ToString)

        ' Success or failure is read from strError afterwards rather than from a return value.
        dbc.ExecuteNonQuery(strSql, strError)

        ' Here fOk means failure: it is True when the error text is non-empty.
        fOk = (strError <> String.Empty)
        If fOk = True Then
            strError = SwString.StrSqlErrorMsg("Unable to Update Project Parameters", _
                                               strError, strSql)
            MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ' Runs after the save attempt, even if it failed, so the controls reflect the parameters
        ' now in memory.
        UpdateControls()
    End Sub

    Private Sub mnuOptionsAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuOptionsAdvanced.Click
        ' The dialog decides only which of the three tab pages are visible. Nothing is written to
        ' the file.
        Dim frm As New frmCommTerminalAdvOptions

        ' Each checkbox starts from whether its page is currently in the tab control, so an
        ' unchanged OK leaves the layout unchanged.
        frm.chkShowHexDump.Checked = TabControl1.TabPages.Contains(tbpHexDump)
        frm.chkShowActionLog.Checked = TabControl1.TabPages.Contains(tbpActionLog)
        frm.chkShowTerminalLog.Checked = TabControl1.TabPages.Contains(tbpTerminal)

        If frm.ShowDialog() = DialogResult.OK Then
            ' Contains guards keep a page from being added twice or removed when absent. Add
            ' appends, so a re-shown page moves to the end of the tab order.
            If frm.chkShowHexDump.Checked Then
                If Not TabControl1.TabPages.Contains(tbpHexDump) Then
                    TabControl1.TabPages.Add(tbpHexDump)
                End If
            Else
                If TabControl1.TabPages.Contains(tbpHexDump) Then
                    TabControl1.TabPages.Remove(tbpHexDump)
                End If
            End If


            ' The action log page follows the same add-or-remove rule as the hex dump page.
            If frm.chkShowActionLog.Checked Then
                If Not TabControl1.TabPages.Contains(tbpActionLog) Then
                    TabControl1.TabPages.Add(tbpActionLog)
                End If
            Else
                If TabControl1.TabPages.Contains(tbpActionLog) Then
                    TabControl1.TabPages.Remove(tbpActionLog)
                End If
            End If

            ' Removing the terminal page only takes it out of the tab control, and the form keeps
            ' its reference, so the page can be re-added later.
            If frm.chkShowTerminalLog.Checked Then
                If Not TabControl1.TabPages.Contains(tbpTerminal) Then
                    TabControl1.TabPages.Add(tbpTerminal)
                End If
            Else
                If TabControl1.TabPages.Contains(tbpTerminal) Then
                    TabControl1.TabPages.Remove(tbpTerminal)
                End If
            End If

        End If
        ' Close runs after both OK and Cancel.
        frm.Close()
    End Sub

    Private Sub mnuOptionsAdmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuOptionsAdmin.Click
        Dim frm As New frmCommTerminalAdminOptions

        ' The checkbox starts from the current setting, so an unchanged OK keeps it.
        frm.chkCollectOnlyLabelBlocks.Checked = AdminCollectOnlyLabelBlocks

        ' The option changes only on OK. Cancel keeps the previous value.
        If frm.ShowDialog() = DialogResult.OK Then
            AdminCollectOnlyLabelBlocks = frm.chkCollectOnlyLabelBlocks.Checked
        End If
        frm.Close()
    End Sub


#End Region

#Region "View Menu"

#End Region

#Region "Help Menu"

    Private Sub mnuHelp_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp.DropDownOpening
        ' About is offered only when a HelpAboutForm has been supplied.
        mnuHelpAbout.Enabled = (HelpAboutForm IsNot Nothing)
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuHelpAbout.Click
        ' The same check guards the click, so the handler does nothing when no form is set.
        If HelpAboutForm IsNot Nothing Then HelpAboutForm.ShowDialog()
    End Sub

    Private Sub mnuHelpUsersGuide_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles mnuHelpUsersGuide.Click
        Dim strError As String

        ' The guide is looked for in the Resources folder under the application path.
        strError = IO.SwFile.ShowPdfFile(IO.SwFile.ApplicationPathWithTrailingSlash _
                                         & "Resources\Aldenor Automated Services - User's Guide.pdf")

        ' Any non-empty return from ShowPdfFile counts as failure.
        If strError <> String.Empty Then
            ' The message gives no detail from strError, only that the guide could not be shown.
            MessageBox.Show("Unable to Show User's Guide", ApplicationName, MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
        End If
    End Sub

#End Region

End Class
