' Dialog that lets the user pick a database provider, fill in that provider's fields and get back
' a connection object built from them. Initialize loads the provider list, fills the list box and
' copies an existing connection into the controls. After that, each selection change or edit calls
' UpdateConnectionString, which rebuilds a connection through GetConnectionFromParameters and
' shows its string. SetConnectionParameters and GetConnectionFromParameters are mirror images over
' the same provider families, so a field added to one must be added to the other. OK stores the
' rebuilt connection in NewConnection, and Cancel clears it.
Imports Aldenor.Data

Public Class frmSwDbConnectionSelect

    Private mvarNewConnection As SwDbConnection
    ''' <summary>
    ''' Provider descriptions, indexed by the numeric value of a connection's NetProvider;
    ''' SetConnectionParameters looks entries up by that value.
    ''' </summary>
    Private mvarProviderInfoArray As SwDbNetProviderInfo()

    Public Property ProviderInfoArray() As SwDbNetProviderInfo()
        Get
            Return mvarProviderInfoArray
        End Get
        Set(ByVal Value As SwDbNetProviderInfo())
            mvarProviderInfoArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Result of the dialog: the connection built when OK is pressed, or Nothing after Cancel or
    ''' when no provider was selected.
    ''' </summary>
    Public Property NewConnection() As SwDbConnection
        Get
            Return mvarNewConnection
        End Get
        Set(ByVal Value As SwDbConnection)
            mvarNewConnection = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string on success or the provider loader's error text; the caller should
    ''' not show the dialog if text comes back. The order matters: the list box must hold the
    ''' providers before SetConnectionParameters can select one of them.
    ''' </summary>
    Public Function Initialize(ByVal conn As SwDbConnection) As String
        Dim strError As String = String.Empty

        '-- Initialize the Provider Info Array if that hasn't been happened
        ProviderInfoArray = SwDbNetProviderInfo.GetProviderInfoArray(strError)
        ' On error the list box stays empty and the conn fields are not applied.
        If strError <> "" Then Return strError

        '-- Now populate the .NET Provider Listbox with all possible providers
        PopulateProviderListbox()

        '-- Set the parameters from the conn object
        SetConnectionParameters(conn)

        Return ""
    End Function

    ''' <summary>
    ''' Copies conn into the controls of its provider family. A Nothing conn, or one whose provider
    ''' has no entry, leaves the fields alone and hides every panel.
    ''' </summary>
    Private Sub SetConnectionParameters(ByVal conn As SwDbConnection)
        Dim objProviderInfo As SwDbNetProviderInfo = Nothing

        If Not conn Is Nothing Then
            '-- Set Provider of Listbox
            objProviderInfo = Me.ProviderInfoArray(conn.NetProvider)
            Me.lbxNetProvider.SelectedItem = objProviderInfo
        End If

        If Not objProviderInfo Is Nothing Then
            ' Every text assignment below raises a TextChanged handler that rebuilds the preview
            ' from half-filled fields. The final UpdateConnectionString call in this method leaves
            ' the preview complete.
            Me.txtConnectionStringExtra.Text = conn.ConnectionStringExtra

            Select Case objProviderInfo.BaseNetProvider
                Case SwDbBaseNetProvider.None
                    '-- No data to event set

                Case SwDbBaseNetProvider.Odbc
                    Me.txtOdbcDsn.Text = conn.Dsn

                Case SwDbBaseNetProvider.OleDb
                    Select Case objProviderInfo.NetProvider
                        Case SwDbNetProvider.AccessOleDb
                            Me.txtAccessFilename.Text = conn.FileName
                            Me.txtAccessMdwFile.Text = conn.MdwFile
                            Me.txtAccessUserID.Text = conn.UserID
                            Me.txtAccessPassword.Text = conn.Password

                        Case Else
                            Me.txtOleDbDataSource.Text = conn.DataSource
                            Me.txtOleDbDatabase.Text = conn.Database
                            Me.txtOleDbUserID.Text = conn.UserID
                            Me.txtOleDbPassword.Text = conn.Password
                            '-- Only Set the Provider if the text box isn't readonly
                            If Not Me.txtOleDbProvider.ReadOnly Then
                                Me.txtOleDbProvider.Text = conn.OleDbCustomProvider
                            End If
                    End Select

                Case SwDbBaseNetProvider.Sql
                    ' A server name wins over an IP address. If both are empty, neither option
                    ' button is changed and the panel keeps its previous mode.
                    If conn.DataSource <> "" Then
                        Me.optSqlServerName.Checked = True
                        Me.txtSqlServerName.Text = conn.DataSource
                    ElseIf conn.ServerIpAddress <> "" Then
                        Me.optSqlIPAdresss.Checked = True
                        Me.txtSqlIPAddress.Text = conn.ServerIpAddress
                        Me.txtSqlPortNumber.Text = CStr(conn.PortNumber)
                    End If
                    Me.txtSqlDatabase.Text = conn.Database
                    Me.chkSqlIntegratedSecurity.Checked = conn.IntegratedSecurity
                    Me.txtSqlUserID.Text = conn.UserID
                    Me.txtSqlPassword.Text = conn.Password

                Case SwDbBaseNetProvider.MySqlByteFx
                    '-- No data to event set

                Case Else
                    ' Flags a provider family this method does not handle. Debug.Assert only fires
                    ' in debug builds, so release builds silently skip the fields.
                    Debug.Assert(False)
            End Select
        End If

        '-- Turn on the appropriate panel
        If Not objProviderInfo Is Nothing Then
            ' The selection handler already did this when the selection changed. Calling it here
            ' also covers the case where the selection stayed the same or conn was Nothing.
            SetProviderPanel(objProviderInfo.Panel)
        Else
            SetProviderPanel("")
        End If

        '-- Make any special Sql control settings
        PanelSqlEnableControls()

        '-- Update the last Connection string
        Call UpdateConnectionString()
    End Sub

    ''' <summary>
    ''' Builds a new connection from the controls of the selected provider's family only, leaving
    ''' fields of other families at their defaults. Returns Nothing when no provider is selected,
    ''' and callers use that to disable testing and to return no connection.
    ''' </summary>
    Private Function GetConnectionFromParameters() As SwDbConnection
        Dim conn As New SwDbConnection
        Dim objProviderInfo As SwDbNetProviderInfo


        objProviderInfo = CType(Me.lbxNetProvider.SelectedItem, SwDbNetProviderInfo)
        If objProviderInfo Is Nothing Then Return Nothing

        conn.NetProvider = objProviderInfo.NetProvider
        conn.ConnectionStringExtra = Me.txtConnectionStringExtra.Text


        Select Case objProviderInfo.BaseNetProvider
            Case SwDbBaseNetProvider.None
                '-- No data to event set

            Case SwDbBaseNetProvider.Odbc
                conn.Dsn = Me.txtOdbcDsn.Text

            Case SwDbBaseNetProvider.OleDb
                Select Case objProviderInfo.NetProvider
                    Case SwDbNetProvider.AccessOleDb
                        conn.FileName = Me.txtAccessFilename.Text
                        conn.MdwFile = Me.txtAccessMdwFile.Text
                        conn.UserID = Me.txtAccessUserID.Text
                        conn.Password = Me.txtAccessPassword.Text

                    Case Else
                        conn.DataSource = Me.txtOleDbDataSource.Text
                        conn.Database = Me.txtOleDbDatabase.Text
                        conn.UserID = Me.txtOleDbUserID.Text
                        conn.Password = Me.txtOleDbPassword.Text
                        '-- Only Set the Provider if the text box isn't readonly
                        If Not Me.txtOleDbProvider.ReadOnly Then
                            ' When the box is read-only, it shows the provider's fixed string, so
                            ' nothing is stored. Only a user-typed custom provider is copied.
                            conn.OleDbCustomProvider = Me.txtOleDbProvider.Text
                        End If
                End Select

            Case SwDbBaseNetProvider.Sql
                If Me.optSqlServerName.Checked Then
                    conn.DataSource = Me.txtSqlServerName.Text
                Else
                    conn.ServerIpAddress = Me.txtSqlIPAddress.Text
                    ' Only the IP mode reads the port. The second argument here is -1, while
                    ' PanelSqlUpdateDataSource passes 1433 for the same text box, so keep both
                    ' calls in mind when changing port handling.
                    conn.PortNumber = Aldenor.Types.SwInteger.Parse(Me.txtSqlPortNumber.Text, -1, "")
                End If

                conn.Database = Me.txtSqlDatabase.Text
                conn.IntegratedSecurity = Me.chkSqlIntegratedSecurity.Checked
                conn.UserID = Me.txtSqlUserID.Text
                conn.Password = Me.txtSqlPassword.Text

            Case SwDbBaseNetProvider.MySqlByteFx
                '-- No data to event set

            Case Else
                ' Same guard as in SetConnectionParameters; it only fires in debug builds.
                Debug.Assert(False)
        End Select

        Return conn
    End Function

    ''' <summary>
    ''' Central refresh called by every input handler. It also enables the test button only while a
    ''' provider is selected.
    ''' </summary>
    Private Sub UpdateConnectionString()
        Dim conn As SwDbConnection
        '-- Create a connection from the parameters that the user chose
        conn = GetConnectionFromParameters()
        Me.btnTestConnection.Enabled = (Not conn Is Nothing)
        If conn Is Nothing Then Exit Sub
        Me.txtConnectionString.Text = conn.ConnectionString
    End Sub

    ''' <summary>
    ''' NewConnection can be Nothing here when no provider was picked. Hiding instead of closing
    ''' keeps the form and its NewConnection property available to the caller.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        NewConnection = GetConnectionFromParameters()
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        NewConnection = Nothing
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The loop starts at index 1, so element 0 of the array is never offered. Empty slots and
    ''' read-only entries are skipped, which means not every enum value has a list entry.
    ''' </summary>
    Private Sub PopulateProviderListbox()
        Dim colProviderInfo As SwDbNetProviderInfo()
        Dim I As Integer
        Dim objProviderInfo As SwDbNetProviderInfo

        colProviderInfo = Me.ProviderInfoArray()
        For I = 1 To colProviderInfo.Length - 1
            objProviderInfo = colProviderInfo(I)
            If Not (objProviderInfo Is Nothing) Then
                '-- Don't let the user pick a fake provider that's just a marker
                If Not objProviderInfo.IsReadOnly Then
                    Me.lbxNetProvider.Items.Add(objProviderInfo)
                End If
            End If
        Next I
    End Sub

    ''' <summary>
    ''' Shows the chosen provider's description and panel and relabels that panel's fields from the
    ''' provider's property info. With nothing selected, it hides all panels and refreshes, which
    ''' disables the test button.
    ''' </summary>
    Private Sub lbxNetProvider_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles lbxNetProvider.SelectedIndexChanged
        Dim objProviderInfo As SwDbNetProviderInfo
        Dim strProvider As String

        objProviderInfo = CType(Me.lbxNetProvider.SelectedItem, SwDbNetProviderInfo)
        If objProviderInfo Is Nothing Then
            Me.lblProviderDescription.Text = "Select a Database Provider"
            SetProviderPanel("")
            Call UpdateConnectionString()
            Exit Sub
        Else
            Me.lblProviderDescription.Text = objProviderInfo.Description
        End If

        SetProviderPanel(objProviderInfo.Panel)

        Select Case objProviderInfo.Panel
            Case "panOleDb"
                Me.lblOleDbDataSource.Text = Aldenor.Types.SwString.StrEither(objProviderInfo.DataSourcePropertyInfo.Caption, "Data Source")
                Me.lblOleDbDataSourceHelpText.Text = objProviderInfo.DataSourcePropertyInfo.HelpText
                ' Both branches set the same label; only the help text differs, marking the field
                ' as rarely needed.
                If objProviderInfo.DatabasePropertyInfo.IsUsed Then
                    Me.lblOleDbDatabase.Text = Aldenor.Types.SwString.StrEither(objProviderInfo.DatabasePropertyInfo.Caption, "Initial Catalog")
                    Me.lblOleDbDatabaseHelpText.Text = objProviderInfo.DatabasePropertyInfo.HelpText
                Else
                    Me.lblOleDbDatabase.Text = Aldenor.Types.SwString.StrEither(objProviderInfo.DatabasePropertyInfo.Caption, "Initial Catalog")
                    Me.lblOleDbDatabaseHelpText.Text = "(Not Generally Used)"
                End If

                '-- turn on or off the provider string.  Only turn it on for custom databases
                strProvider = SwDbConnection.OleDbProvider(objProviderInfo.NetProvider)
                If strProvider <> "" Then
                    Me.txtOleDbProvider.Text = strProvider
                    Me.txtOleDbProvider.ReadOnly = True
                Else
                    Me.txtOleDbProvider.Text = ""
                    Me.txtOleDbProvider.ReadOnly = False
                End If

            Case "panSql"
                Me.lblSqlDataSourceHelpText.Text = objProviderInfo.DataSourcePropertyInfo.HelpText

        End Select

        Call UpdateConnectionString()
    End Sub

    ''' <summary>
    ''' Every direct child of grpPanels whose type is exactly Panel (subclasses do not match) is
    ''' moved to the same point, so they overlap. Only the one whose Name equals strPanel is left
    ''' visible, so passing an empty string hides them all. Panel names come from the provider info,
    ''' such as "panOleDb" or "panSql".
    ''' </summary>
    Private Sub SetProviderPanel(ByVal strPanel As String)
        Dim objControl As Control
        Dim objPanel As Panel
        For Each objControl In Me.grpPanels.Controls
            If objControl.GetType Is GetType(Panel) Then
                objPanel = CType(objControl, Panel)
                objPanel.BackColor = Me.BackColor
                objPanel.Location = New System.Drawing.Point(4, 14)
                objPanel.Visible = (objPanel.Name = strPanel)
            End If
        Next
    End Sub

    Private Sub txtConnectionStringExtra_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtConnectionStringExtra.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub btnDsnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDsnBrowse.Click
        ' Opens the Windows ODBC Data Source Administrator without waiting for it. The DSN name
        ' must still be typed into txtOdbcDsn by the user.
        Shell("odbcad32.exe", AppWinStyle.NormalFocus)
    End Sub

    Private Sub txtOdbcDsn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOdbcDsn.TextChanged
        Call UpdateConnectionString()
    End Sub

    ''' <summary>
    ''' The chosen path goes into the text box, whose TextChanged handler refreshes the preview.
    ''' </summary>
    Private Sub btnAccessFilenameBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccessFilenameBrowse.Click
        Dim objFileDialog As New System.Windows.Forms.OpenFileDialog

        objFileDialog.FileName = Me.txtAccessFilename.Text
        objFileDialog.Filter = "Microsoft Access Database (*.mdb)|*.mdb"
        If objFileDialog.ShowDialog() = DialogResult.OK Then
            Me.txtAccessFilename.Text = objFileDialog.FileName
        End If
        objFileDialog.Dispose()
    End Sub

    ''' <summary>
    ''' Creates a new Access file by copying the Blank.mdb resource embedded in this assembly to the
    ''' path the user chose. Errors from the resource lookup, a missing resource or the file save
    ''' are all collected in strError and reported in one message box.
    ''' </summary>
    Private Sub btnAccessFilenameNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccessFilenameNew.Click
        Dim objFileDialog As New System.Windows.Forms.SaveFileDialog
        Dim strError As String = String.Empty
        Dim stm As System.IO.Stream

        objFileDialog.FileName = Me.txtAccessFilename.Text
        objFileDialog.Filter = "Microsoft Access Database (*.mdb)|*.mdb"
        objFileDialog.OverwritePrompt = True
        If objFileDialog.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        ' Each step below only runs if the one before it left strError empty, so the first failure
        ' is the one reported.
        stm = Aldenor.Types.SwReflection.GetAssemblyResourceAsStream(System.Reflection.Assembly.GetExecutingAssembly, "Blank.mdb", strError)
        If strError <> "" Then
            '-- Fall through
        ElseIf stm Is Nothing Then
            strError = "Cannot find Blank.mdb"
        Else
            strError = Aldenor.IO.SwFile.BinaryFileSave(objFileDialog.FileName, stm)
            If strError <> "" Then
                '-- Fall through with a strErrror
            Else
                ' The path is stored only after the file was written, so a failed copy leaves the
                ' old file name in place.
                Me.txtAccessFilename.Text = objFileDialog.FileName
            End If
        End If

        If strError <> "" Then
            strError = "Unable to create '" & objFileDialog.FileName & "': " & strError
            MessageBox.Show(strError, "Unable to Create Database", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End If

        objFileDialog.Dispose()

    End Sub

    Private Sub btnAccessMdwFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccessMdwFileBrowse.Click
        Dim objFileDialog As New System.Windows.Forms.OpenFileDialog

        objFileDialog.FileName = Me.txtAccessMdwFile.Text
        objFileDialog.Filter = "Workgroup Information File (*.mdw)|*.mdw"
        If objFileDialog.ShowDialog() = DialogResult.OK Then
            Me.txtAccessMdwFile.Text = objFileDialog.FileName
        End If
        objFileDialog.Dispose()
    End Sub

    Private Sub txtAccessFilename_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAccessFilename.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub txtAccessMdwFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAccessMdwFile.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub txtAccessUserID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAccessUserID.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub txtAccessPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAccessPassword.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub txtOleDbDataSource_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOleDbDataSource.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub txtOleDbDatabase_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOleDbDatabase.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub txtOleDbUserID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOleDbUserID.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub txtOleDbPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOleDbPassword.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub txtOleDbProvider_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOleDbProvider.TextChanged
        Call UpdateConnectionString()
    End Sub

    ''' <summary>
    ''' Enables the server name box only in name mode, and the IP and port boxes only in IP mode.
    ''' User ID and password are disabled while integrated security is on. It then refreshes the
    ''' read-only data source display.
    ''' </summary>
    Private Sub PanelSqlEnableControls()
        Dim bEnable As Boolean

        bEnable = Me.optSqlServerName.Checked
        Me.txtSqlServerName.Enabled = bEnable

        bEnable = Me.optSqlIPAdresss.Checked
        Me.txtSqlIPAddress.Enabled = bEnable
        Me.txtSqlPortNumber.Enabled = bEnable

        bEnable = (Not Me.chkSqlIntegratedSecurity.Checked)
        Me.txtSqlUserID.Enabled = bEnable
        Me.txtSqlPassword.Enabled = bEnable

        Call PanelSqlUpdateDataSource()
    End Sub

    ''' <summary>
    ''' Builds the display-only data source text; GetConnectionFromParameters never reads
    ''' txtSqlDataSource. In IP mode, an address box of "srv" and a port of "1500" give "srv,1500",
    ''' and the port call falls back to the 1433 argument.
    ''' </summary>
    Private Sub PanelSqlUpdateDataSource()
        If Me.optSqlServerName.Checked Then
            Me.txtSqlDataSource.Text = Me.txtSqlServerName.Text
        Else
            Me.txtSqlDataSource.Text = Me.txtSqlIPAddress.Text & "," & Aldenor.Types.SwInteger.Parse(Me.txtSqlPortNumber.Text, 1433, "")
        End If
    End Sub

    ''' <summary>
    ''' Both option buttons raise CheckedChanged when the choice flips, so a switch runs this
    ''' refresh twice.
    ''' </summary>
    Private Sub optSqlServerName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSqlServerName.CheckedChanged
        Call PanelSqlEnableControls()
        Call UpdateConnectionString()
    End Sub

    Private Sub optSqlIPAdresss_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSqlIPAdresss.CheckedChanged
        Call PanelSqlEnableControls()
        Call UpdateConnectionString()
    End Sub

    Private Sub txtSqlServerName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSqlServerName.TextChanged
        Call PanelSqlUpdateDataSource()
        Call UpdateConnectionString()
    End Sub

    Private Sub txtSqlIPAddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSqlIPAddress.TextChanged
        Call PanelSqlUpdateDataSource()
        Call UpdateConnectionString()
    End Sub

    Private Sub txtSqlPortNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSqlPortNumber.TextChanged
        Call PanelSqlUpdateDataSource()
        Call UpdateConnectionString()
    End Sub

    Private Sub txtSqlDatabase_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSqlDatabase.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub chkSqlIntegratedSecurity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSqlIntegratedSecurity.CheckedChanged
        Call PanelSqlEnableControls()
        Call UpdateConnectionString()
    End Sub

    Private Sub txtSqlUserID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSqlUserID.TextChanged
        Call UpdateConnectionString()
    End Sub

    Private Sub txtSqlPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSqlPassword.TextChanged
        Call UpdateConnectionString()
    End Sub

    ''' <summary>
    ''' Refreshes the preview first, then opens a fresh connection built from the same controls.
    ''' Success is judged only by Open leaving strError empty, in which case the connection is
    ''' closed again right away.
    ''' </summary>
    Private Sub btnTestConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestConnection.Click
        Dim conn As SwDbConnection
        Dim strError As String = String.Empty

        Call UpdateConnectionString()

        conn = GetConnectionFromParameters()
        If conn Is Nothing Then
            strError = "Please Select a Database Provider"
        Else
            ' The wait cursor covers the possibly slow Open call and is reset before any message
            ' box appears.
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            conn.Open(strError)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        If strError = "" Then
            conn.Close()
            MessageBox.Show("The database connection was opened successfully", "Database Opened Successfully", System.Windows.Forms.MessageBoxButtons.OK)
        Else
            MessageBox.Show(strError, "Unable to Open Database", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End If

    End Sub
End Class
