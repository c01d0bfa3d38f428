Imports Aldenor.QLib
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.IO

Partial Public Class frmImportWizardActionLLT
  Inherits frmImportWizardAction

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Public mvartxtLookupTableNameWrapper As SwTextboxWrapper

  Public Overrides Sub Initialize(ByVal frmImportWizard As frmImportWizardSet, ByVal action As ImportWizardAction)
    MyBase.Initialize(frmImportWizard, action)

    Me.mvartxtLookupTableNameWrapper = New SwTextboxWrapper(Me.txtLookupTableName.TextBox, SwTextboxWrapper.SwTextboxValidationType.FreeForm, -1)

    ' The base-initialized Me.Action is read here.
    Me.txtLookupTableName.Text = Me.Action.LookupTableName
  End Sub

  Public Overloads Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
    ' Only the lookup table name is written back on OK.
    Me.Action.LookupTableName = Me.txtLookupTableName.Text
  End Sub

End Class
