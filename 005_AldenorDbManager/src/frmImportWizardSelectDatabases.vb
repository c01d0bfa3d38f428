''' <summary>
''' Lets the user choose whether imported updates go straight into a database or into a copy, and
''' which files fill each role. Initialize must run before the form is shown. It stores the wizard
''' and a shared parameters object, fills the display and browse controls from the wizard's current
''' database file, and sets every radio pair from the parameters. Each radio change reruns
''' EnableDisableControls, so only the chosen branch and its file controls stay active. OK validates
''' the choices, writes all of them back into the same parameters object and hides the form with an
''' OK result, while Cancel hides it without writing anything back.
''' </summary>
Public Class frmImportWizardSelectDatabases

#Region " Properties "

    Private mvarImportWizard As ImportWizard
    Public Overridable Property ImportWizard() As ImportWizard
        Get
            ImportWizard = Me.mvarImportWizard
        End Get
        Set(ByVal Value As ImportWizard)
            Me.mvarImportWizard = Value
        End Set
    End Property

    Private mvarParameters As ImportWizardApplyDatabaseParameters
    Public Overridable Property Parameters() As ImportWizardApplyDatabaseParameters
        Get
            Parameters = Me.mvarParameters
        End Get
        Set(ByVal Value As ImportWizardApplyDatabaseParameters)
            Me.mvarParameters = Value
        End Set
    End Property

#End Region

#Region " Form Events "

    ''' <summary>
    ''' All eight radio buttons share one handler, so any change recomputes the whole enabled state
    ''' from scratch.
    ''' </summary>
    Private Sub frmImportWizardSelectDatabases_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AddHandler optApplyDirectly.CheckedChanged, AddressOf OnRadioButtonChanged
        AddHandler optApplyToCopy.CheckedChanged, AddressOf OnRadioButtonChanged
        AddHandler optApplyDirectlyCurrent.CheckedChanged, AddressOf OnRadioButtonChanged
        AddHandler optApplyDirectlyAnother.CheckedChanged, AddressOf OnRadioButtonChanged
        AddHandler optApplyToCopyStartCurrent.CheckedChanged, AddressOf OnRadioButtonChanged
        AddHandler optApplyToCopyStartAnother.CheckedChanged, AddressOf OnRadioButtonChanged
        AddHandler optApplyToCopySaveCurrent.CheckedChanged, AddressOf OnRadioButtonChanged
        AddHandler optApplyToCopySaveAnother.CheckedChanged, AddressOf OnRadioButtonChanged
    End Sub

#End Region

#Region " Public Methods "

    Public Sub Initialize(ByVal impWizard As ImportWizard, ByVal params As ImportWizardApplyDatabaseParameters)
        Me.ImportWizard = impWizard
        Me.Parameters = params
        Me.Icon = impWizard.ApplicationIcon
        ' The same current file path is shortened to fit each of the three text boxes' widths
        ' separately.
        Me.txtApplyDirectlyCurrent.Text = Aldenor.IO.SwFile.FileSpecFitControlWidth(impWizard.CurrentDatabaseFile, Me.txtApplyDirectlyCurrent, "", -1)
        Me.txtApplyToCopyStartCurrent.Text = Aldenor.IO.SwFile.FileSpecFitControlWidth(impWizard.CurrentDatabaseFile, Me.txtApplyToCopyStartCurrent, "", -1)
        Me.txtApplyToCopySaveCurrent.Text = Aldenor.IO.SwFile.FileSpecFitControlWidth(impWizard.CurrentDatabaseFile, Me.txtApplyToCopySaveCurrent, "", -1)
        ' The current database's folder becomes the starting folder of all three browse controls.
        Dim strFolder As String = Aldenor.IO.SwFile.FileSpecPath(Me.ImportWizard.CurrentDatabaseFile, True)
        Me.fnbApplyDirectlyAnother.FolderName = strFolder
        Me.fnbApplyToCopyStartAnother.FolderName = strFolder
        Me.fnbApplyToCopySaveAnother.FolderName = strFolder
        ' Each pair is set as a complement, so any value other than the "current" or "direct" one
        ' selects the other button; for example, an ApplyHow other than ApplyToDirect selects the
        ' copy option.
        Me.optApplyDirectly.Checked = (params.ApplyHow = ImportWizardApplyHowType.ApplyToDirect)
        Me.optApplyToCopy.Checked = Not Me.optApplyDirectly.Checked
        Me.optApplyDirectlyCurrent.Checked = (params.ApplyDirectTo = ImportWizardApplyWhichType.ApplyToCurrent)
        Me.optApplyDirectlyAnother.Checked = Not Me.optApplyDirectlyCurrent.Checked
        Me.optApplyToCopyStartCurrent.Checked = (params.ApplyToCopyStart = ImportWizardApplyWhichType.ApplyToCurrent)
        Me.optApplyToCopyStartAnother.Checked = Not Me.optApplyToCopyStartCurrent.Checked
        Me.optApplyToCopySaveCurrent.Checked = (params.ApplyToCopySave = ImportWizardApplyWhichType.ApplyToCurrent)
        Me.optApplyToCopySaveAnother.Checked = Not Me.optApplyToCopySaveCurrent.Checked
        Me.fnbApplyDirectlyAnother.FileName = params.ApplyDirectToAnotherFileName
        Me.fnbApplyToCopyStartAnother.FileName = params.ApplyToCopyStartFileName
        Me.fnbApplyToCopySaveAnother.FileName = params.ApplyToCopySaveFileName
        ' Called directly because the Checked changes above may happen before Load attaches the
        ' radio handlers.
        Me.EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Enables the group for the top-level choice and, inside each group, only the control that
    ''' matches its radio. For example, with Apply Directly plus Another chosen, grpApplyToCopy and
    ''' txtApplyDirectlyCurrent are disabled and fnbApplyDirectlyAnother is enabled.
    ''' </summary>
    Private Sub EnableDisableControls()
        Me.grpApplyDirectly.Enabled = Me.optApplyDirectly.Checked
        Me.grpApplyToCopy.Enabled = Me.optApplyToCopy.Checked
        Me.fnbApplyDirectlyAnother.Enabled = Me.optApplyDirectlyAnother.Checked
        Me.fnbApplyToCopyStartAnother.Enabled = Me.optApplyToCopyStartAnother.Checked
        Me.fnbApplyToCopySaveAnother.Enabled = Me.optApplyToCopySaveAnother.Checked
        Me.txtApplyDirectlyCurrent.Enabled = Me.optApplyDirectlyCurrent.Checked
        Me.txtApplyToCopyStartCurrent.Enabled = Me.optApplyToCopyStartCurrent.Checked
        Me.txtApplyToCopySaveCurrent.Enabled = Me.optApplyToCopySaveCurrent.Checked
    End Sub

    Private Sub OnRadioButtonChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Only the branch that will actually be used is checked, and a file name is required only
    ''' where "Another" is chosen. The first empty one returns False with its message placed in
    ''' strError. Files are not checked for existence.
    ''' </summary>
    Public Function ValidateItems(ByRef strError As String) As Boolean
        If Me.optApplyDirectly.Checked Then
            If Me.optApplyDirectlyAnother.Checked Then
                If Me.fnbApplyDirectlyAnother.FileName = "" Then
                    strError = "Please select a Database File to which to apply the updates"
                    Return False
                End If
            End If
        End If
        If Me.optApplyToCopy.Checked Then
            If Me.optApplyToCopyStartAnother.Checked Then
                If Me.fnbApplyToCopyStartAnother.FileName = "" Then
                    strError = "Please select a Database File to use as a Starting Copy"
                    Return False
                End If
            End If
            ' The starting file is tested before the save file, so its message wins when both are
            ' empty.
            If Me.optApplyToCopySaveAnother.Checked Then
                If Me.fnbApplyToCopySaveAnother.FileName = "" Then
                    strError = "Please select a Database File to which to Save"
                    Return False
                End If
            End If
        End If
        Return True
    End Function

#End Region

#Region " OK/Cancel "

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim strError As String = String.Empty
        If Not Me.ValidateItems(strError) Then
            MessageBox.Show(strError, Me.ImportWizard.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' Both branches' sub-choices are saved even when unused, so reopening the form restores
        ' what the user last picked.
        If Me.optApplyDirectly.Checked Then
            Me.Parameters.ApplyHow = ImportWizardApplyHowType.ApplyToDirect
        Else
            Me.Parameters.ApplyHow = ImportWizardApplyHowType.ApplyToCopy
        End If
        If Me.optApplyDirectlyCurrent.Checked Then
            Me.Parameters.ApplyDirectTo = ImportWizardApplyWhichType.ApplyToCurrent
        Else
            Me.Parameters.ApplyDirectTo = ImportWizardApplyWhichType.ApplyToAnother
        End If
        If Me.optApplyToCopyStartCurrent.Checked Then
            Me.Parameters.ApplyToCopyStart = ImportWizardApplyWhichType.ApplyToCurrent
        Else
            Me.Parameters.ApplyToCopyStart = ImportWizardApplyWhichType.ApplyToAnother
        End If
        If Me.optApplyToCopySaveCurrent.Checked Then
            Me.Parameters.ApplyToCopySave = ImportWizardApplyWhichType.ApplyToCurrent
        Else
            Me.Parameters.ApplyToCopySave = ImportWizardApplyWhichType.ApplyToAnother
        End If
        ' File names are copied whether or not they apply, so readers of Parameters must consult
        ' ApplyHow and the Which values to know which names matter.
        Me.Parameters.ApplyDirectToAnotherFileName = Me.fnbApplyDirectlyAnother.FileName
        Me.Parameters.ApplyToCopyStartFileName = Me.fnbApplyToCopyStartAnother.FileName
        Me.Parameters.ApplyToCopySaveFileName = Me.fnbApplyToCopySaveAnother.FileName
        ' Hide ends a modal ShowDialog without disposing the form, so the caller can read the
        ' result and show it again.
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Nothing is written to Parameters here, so the values from Initialize or an earlier OK
    ''' remain.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

#End Region

End Class
