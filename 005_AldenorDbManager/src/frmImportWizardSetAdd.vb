' Dialog that collects a name, a database name and a template folder for a new import set.
' Initialize must be called before the dialog is shown: it stores the wizard, copies the wizard's
' icon, fills in default text and lists the subfolders of the wizard's template path. Each change
' to the text or the selection rechecks whether OK may be enabled. OK rejects a set name that is
' not a valid directory name. Both buttons hide the form rather than close it, so the caller can
' still read TemplateName, ImportSetName and DatabaseName after the dialog returns.
Imports Aldenor.IO

Public Class frmImportWizardSetAdd

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Property ImportWizard() As ImportWizard

    Public Sub Initialize(ByVal impWizard As ImportWizard)
        Me.ImportWizard = impWizard
        Me.Icon = impWizard.ApplicationIcon
        txtImportSetName.Text = "New Import Set"
        txtDatabaseName.Text = "CUSTOM"
        PopulateTemplateSetsListView()
    End Sub

    Private Sub PopulateTemplateSetsListView()
        Dim folderName As String

        ' Only each folder's own name is added, not its full path; the list is not cleared first,
        ' so calling this twice would list the folders twice.
        For Each folderName In SwDirectory.DirectoryGetDirectories(Me.ImportWizard.DbManagerTemplatePath(), "*.")
            lbxTemplateName.Items.Add(SwFile.FileSpecFileName(folderName))
        Next
    End Sub

    Public ReadOnly Property TemplateName() As String
        Get
            ' With nothing selected this returns an empty string rather than Nothing.
            If (lbxTemplateName.SelectedItems.Count = 0) Then
                Return String.Empty
            Else
                Return CStr(lbxTemplateName.SelectedItem)
            End If
        End Get
    End Property

    Public ReadOnly Property ImportSetName() As String
        Get
            Return txtImportSetName.Text
        End Get
    End Property

    Public ReadOnly Property DatabaseName() As String
        Get
            Return txtDatabaseName.Text
        End Get
    End Property

    Private Sub EnableDisableOkButton()
        ' OK is enabled only while both text boxes are non-empty and a template is selected; the
        ' defaults set by Initialize meet the first two, so selecting a template alone is enough
        ' to enable it.
        btnOK.Enabled = (txtImportSetName.Text.Length > 0 AndAlso txtDatabaseName.Text.Length > 0 AndAlso lbxTemplateName.SelectedIndices.Count > 0)
    End Sub

    Private Sub txtImportSetName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImportSetName.TextChanged
        EnableDisableOkButton()
    End Sub

    Private Sub txtDatabaseName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDatabaseName.TextChanged
        EnableDisableOkButton()
    End Sub

    Private Sub lbxImportSetTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxTemplateName.SelectedIndexChanged
        EnableDisableOkButton()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim invalidCharacters As String = String.Empty

        ' If the check fails, the dialog stays open and DialogResult is left unset, so the user
        ' can correct the name and press OK again.
        If (Not SwDirectory.DirectoryNameIsValid(txtImportSetName.Text, invalidCharacters)) Then
            MessageBox.Show("The Import Set Name cannot contain the following characters: " + invalidCharacters)
            Return
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
End Class
