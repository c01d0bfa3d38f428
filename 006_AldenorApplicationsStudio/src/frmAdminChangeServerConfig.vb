''' <summary>
''' Points this workstation at another company server: the file server root (the site.ini beside the
''' program) and the SQL connection string (the site.ini in that root).
''' </summary>
Public Class frmAdminChangeServerConfig
    Inherits frmDeveloperTestForm

    ''' <summary>
    ''' The controls are created with their fields and placed at fixed coordinates in the
    ''' constructor, with no designer layout.
    ''' </summary>
    Private WithEvents lblNetworkRoot As New Label
    Private WithEvents txtNetworkRoot As New TextBox
    Private WithEvents btnBrowse As New Button
    Private WithEvents lblConnectionString As New Label
    Private WithEvents txtConnectionString As New TextBox
    Private WithEvents lblStatus As New Label
    Private WithEvents btnTest As New Button
    Private WithEvents btnSave As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New()
        MyBase.New("Change Server")
        Me.Size = New Size(560, 230)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        lblNetworkRoot.Text = "File server root folder:"
        lblNetworkRoot.SetBounds(12, 12, 300, 16)
        txtNetworkRoot.SetBounds(12, 30, 440, 20)
        btnBrowse.Text = "..."
        btnBrowse.SetBounds(460, 29, 75, 23)
        lblConnectionString.Text = "SQL Server connection string:"
        lblConnectionString.SetBounds(12, 60, 300, 16)
        txtConnectionString.SetBounds(12, 78, 523, 20)
        lblStatus.SetBounds(12, 108, 523, 32)
        btnTest.Text = "Test"
        btnTest.SetBounds(298, 150, 75, 23)
        btnSave.Text = "Save"
        btnSave.SetBounds(379, 150, 75, 23)
        btnCancel.Text = "Cancel"
        ' Setting DialogResult on the button ends a modal showing with Cancel when it is clicked,
        ' without a Click handler.
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(460, 150, 75, 23)
        Me.Controls.AddRange(New Control() {lblNetworkRoot, txtNetworkRoot, btnBrowse, lblConnectionString, txtConnectionString, lblStatus, btnTest, btnSave, btnCancel})
        ' Enter runs btnSave_Click, which saves only after TestSettings passes; Escape triggers
        ' btnCancel.
        Me.AcceptButton = btnSave
        Me.CancelButton = btnCancel
        ' The fields start from the settings in use, so saving unchanged text writes the same
        ' values back.
        txtNetworkRoot.Text = Aldenor.Qt.VeltaLiaGlobals.Current.NetworkRootPath(False)
        txtConnectionString.Text = Aldenor.Qt.VeltaLiaGlobals.Current.SqlServerConnectionString
    End Sub

    ''' <summary>Empty when the folder exists and the database answers; else what is wrong.</summary>
    Public Function TestSettings() As String
        ' Empty means success; the checks run in order and stop at the first failure, so the
        ' database is not tried when the folder is missing.
        Dim strReason As String = String.Empty
        If Not Aldenor.IO.SwDirectory.DirectoryExists(txtNetworkRoot.Text) Then
            strReason = "The folder " & txtNetworkRoot.Text & " was not found."
        ElseIf Not Aldenor.Qt.Server.VeltaLiaDatabase.DatabaseAccessable(txtConnectionString.Text, strReason) Then
            ' When the database check returns False but leaves strReason empty, this generic text
            ' fills in, so a failure never returns an empty string.
            If strReason = String.Empty Then strReason = "The database does not answer."
        End If
        ' The label shows the same text that is returned, so Test and Save report alike.
        lblStatus.Text = If(strReason = String.Empty, "Both the file server and the database answer.", strReason)
        Return strReason
    End Function

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using dlg As New FolderBrowserDialog
            ' The browser opens at the folder already typed.
            dlg.SelectedPath = txtNetworkRoot.Text
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtNetworkRoot.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        TestSettings()
    End Sub

    ''' <summary>The root is set first, since the connection string is kept in the new root's site.ini.</summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' On failure the dialog stays open, with the reason already shown in lblStatus.
        If TestSettings() <> String.Empty Then Exit Sub
        Aldenor.Qt.VeltaLiaGlobals.Current.SetNetworkRoot(txtNetworkRoot.Text)
        Aldenor.Qt.VeltaLiaGlobals.Current.SetSqlConnectionString(txtConnectionString.Text)
        ' Setting DialogResult already ends a modal ShowDialog; Close also ends a modeless Show.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
