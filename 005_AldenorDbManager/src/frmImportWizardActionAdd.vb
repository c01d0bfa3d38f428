' Dialog that collects a name and a type for a new import wizard action. The caller runs
' Initialize with the owning set form. Initialize proposes an unused name and fills the group
' list. Selecting the first group raises the change event that loads that group's action types.
' The OK button stays enabled only while a name and a type are both chosen. OK builds the action,
' stores it for the caller to read through Action, and hides the form.
Imports Aldenor.QLib
Imports Aldenor.Windows.Forms
Imports Aldenor.Types

Partial Public Class frmImportWizardActionAdd
  Inherits System.Windows.Forms.Form

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  ' The selected action object
  Private mvarAction As ImportWizardAction

  Public Property Action() As ImportWizardAction
    Get
      Return mvarAction
    End Get
    Set(ByVal Value As ImportWizardAction)
      mvarAction = Value
    End Set
  End Property

  Public ReadOnly Property ActionType() As ImportWizardActionType
    Get
      ' With no selection this returns None. Otherwise it casts the first selected item's integer
      ' value back to the enum.
      If lbxActionTypes.SelectedIndices.Count = 0 Then
        Return ImportWizardActionType.None
      Else
        Return CType(CType(lbxActionTypes.SelectedItems(0), SwListBoxItem).ValueInteger, ImportWizardActionType)
      End If
    End Get
  End Property

  Public ReadOnly Property ActionName() As String
    Get
      Return Me.txtActionName.Text
    End Get
  End Property

  Public Sub Initialize(ByVal frmActionSet As frmImportWizardSet)
    Me.Icon = frmActionSet.Icon

    Dim acts As ImportWizardActionCollection = frmActionSet.Actions

    Dim i As Integer
    Dim actName As String
    ' Proposes the first free name. If "New Action" and "New Action 2" are both taken, the loop
    ' settles on "New Action 3". If every suffix up to 1000 is taken, the text box keeps whatever
    ' it already held.
    If acts.FindByActionName("New Action") Is Nothing Then
      Me.txtActionName.Text = "New Action"
    Else
      For i = 2 To 1000
        actName = "New Action " & i.ToString
        If acts.FindByActionName(actName) Is Nothing Then
          Me.txtActionName.Text = actName
          Exit For
        End If
      Next
    End If

    PopulateActionTypeGroupListView()
    ' Changing the index from none to 0 raises SelectedIndexChanged, which fills the action type
    ' list for that group.
    lbxActionTypeGroups.SelectedIndex = 0
  End Sub

  Private Sub frmImportWizardAddAction_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    PopulateActionTypeListView()
  End Sub

  Private Sub PopulateActionTypeGroupListView()
    ' Load the Action Type Group ListBox with the various action groups that can be
    ' chosen.
    Dim g As ImportWizardActionTypeGroup
    For Each g In [Enum].GetValues(GetType(ImportWizardActionTypeGroup))
      ' None is never offered as a group choice.
      If g <> ImportWizardActionTypeGroup.None Then
        lbxActionTypeGroups.Items.Add(New SwListBoxItem(SwString.StrUncram(g.ToString), CInt(g)))
      End If
    Next
  End Sub

  Private Sub PopulateActionTypeListView()
    Dim groupType As Integer = SwListBox.GetSelectedSwListBoxItemIntegerValue(lbxActionTypeGroups)

    ' Clearing first keeps the list limited to the currently selected group's types.
    lbxActionTypes.Items.Clear()

    Dim a As ImportWizardActionType
    For Each a In ImportWizard.ActionListByGroup(CType(groupType, ImportWizardActionTypeGroup))
      If a <> ImportWizardActionType.None Then
        lbxActionTypes.Items.Add(New SwListBoxItem(SwString.StrUncram(a.ToString), CInt(a)))
      End If
    Next
  End Sub

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    ' Create new Action
    Dim vAct As New ImportWizardAction
    vAct.ActionType = Me.ActionType
    vAct.ActionName = Me.ActionName
    vAct.Fields = ImportWizard.GetFieldList(Me.ActionType, vAct.DatabaseClass)

    ' The form is only hidden, so the caller can still read the new action through Action
    ' afterwards.
    mvarAction = vAct

    Me.Hide()
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    ' Cancel leaves mvarAction unchanged.
    Me.Hide()
  End Sub


#Region " User Control Validation "

  Private Sub EnableDisableOkButton()
    ' Called from all three change handlers so the button state always follows the latest name and
    ' type selection.
    Me.btnOK.Enabled = (Me.txtActionName.Text.Length > 0) AndAlso _
                       (Me.lbxActionTypes.SelectedIndices.Count > 0)
  End Sub

  Private Sub txtActionName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtActionName.TextChanged
    EnableDisableOkButton()
  End Sub

  Private Sub lbxActionTypeGroups_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxActionTypeGroups.SelectedIndexChanged
    ' Repopulating empties the type selection, so OK is disabled until a new type is picked.
    PopulateActionTypeListView()
    EnableDisableOkButton()
  End Sub

  Private Sub lbxActionTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxActionTypes.SelectedIndexChanged
    EnableDisableOkButton()
  End Sub

#End Region

End Class
