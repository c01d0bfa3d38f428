' Shows and edits the parts of an engineering node on a property page. On the first load it reads
' categories and labor codes once and sets up the part finder. Each later load decides whether the
' finder and add button are usable and binds the grid to the node's part manager. It also
' subscribes to change events from that manager and, when the recursive box is checked, from every
' descendant engineering node's manager, so that the grid refreshes. The TypicalOf value is
' mirrored both ways with the numeric control. HideControl undoes the subscriptions made by
' LoadPageFromNode, so calls to the two must be paired.
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Windows.Forms

Namespace Node.Parts
Public Class VeltaLiaTabPageUctParts
  Inherits VeltaLiaPropertyPageUserControl

  ''' <summary>
  ''' Guards the one-time database load and finder setup, so later calls to LoadPageFromNode skip
  ''' them.
  ''' </summary>
  Private boolInitialized As Boolean = False

  ''' <summary>
  ''' Records exactly which managers carry handlers, so they can be detached later even if the node
  ''' tree or the checkbox has changed since.
  ''' </summary>
  Private listHandledPartManagers As New List(Of VeltaLiaPartManager)

  Public Shadows Property QtNode() As VeltaLiaEngineeringNode
    Get
      Return CType(MyBase.QtNode, VeltaLiaEngineeringNode)
    End Get
    Set(ByVal value As VeltaLiaEngineeringNode)
      MyBase.QtNode = value
    End Set
  End Property

  Public  Overrides Function LoadPageFromNode() As String
    If Not boolInitialized Then
      SwForm.HourglassOn(ParentForm)
      VeltaLiaDsPartsDbInterface.LoadCategoriesAndLaborCodes()
      uctDsPartFindAny.Initialize(VeltaLiaDsPartsDbInterface.GetDsGlobals)
      SwForm.HourglassOff(ParentForm)
      boolInitialized = True
    End If

    ' The finder and add button are enabled only when the estimator module exists and the node
    ' either is not an engineering node or allows the part browser. For example, with the module
    ' present and ShowPartBrowser false, both are disabled.
    If Not ((VeltaLiaGlobals.Current.HasModuleSsEstimator) AndAlso ((Not QtNode.IsEngineeringNode) OrElse (QtNode.CastToEngineeringNode.ShowPartBrowser))) Then
      uctDsPartFindAny.Visible = False
      Me.btnAddNewPart.Enabled = False
    Else
      uctDsPartFindAny.Visible = True
      Me.btnAddNewPart.Enabled = True
    End If

    uctPartsDataGridView.Initialize(QtNode.PartManager, QtNode.EstimateModel.LaborCodes)

    AddPartManagerEventHandlers()

    Me.nudTypicalOf.Value = QtNode.TypicalOf.Value
    ' Lets changes made to TypicalOf elsewhere update the control; HideControl removes this
    ' handler.
    AddHandler QtNode.TypicalOf.ValueChanged, AddressOf QtNode_TypicalOf_ValueChanged
    Return String.Empty
  End Function


  Private Sub QtNode_TypicalOf_ValueChanged(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
    Me.nudTypicalOf.Value = QtNode.TypicalOf.Value
  End Sub

  Private Sub nudTypicalOf_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudTypicalOf.ValueChanged
    ' Skips the write-back when no node is bound, for example if the control changes before any
    ' load.
    If (QtNode Is Nothing) Then Exit Sub
    ' Convert.ToInt32 rounds the decimal, so 2.5 becomes 2 and 3.5 becomes 4.
    QtNode.TypicalOf.Value = Convert.ToInt32(nudTypicalOf.Value)
  End Sub

  Private Sub RemovePartManagerEventHandlers()
    For Each o As VeltaLiaPartManager In listHandledPartManagers
      RemoveHandler o.ListChanged, AddressOf PartManager_ListChanged
      RemoveHandler o.PartChanged, AddressOf PartManager_PartChanged
    Next
    listHandledPartManagers.Clear()
  End Sub

  Private Sub AddPartManagerEventHandlers()
    listHandledPartManagers.Clear()
    GetPartManagerList(QtNode)
    For Each o As VeltaLiaPartManager In listHandledPartManagers
      AddHandler o.ListChanged, AddressOf PartManager_ListChanged
      AddHandler o.PartChanged, AddressOf PartManager_PartChanged
    Next
  End Sub

  ''' <summary>
  ''' Works depth first: it adds this node's manager, then recurses only while chkRecursive is
  ''' checked. Children that are not engineering nodes are skipped along with their whole subtrees.
  ''' </summary>
  Private Sub GetPartManagerList(ByVal qtNode As VeltaLiaEngineeringNode)
    listHandledPartManagers.Add(qtNode.PartManager)
    If Not chkRecursive.Checked Then Exit Sub
    For Each nChild As VeltaLiaGraphNode In qtNode.GetChildNodes()
      If Not nChild.IsEngineeringNode Then Continue For
      GetPartManagerList(CType(nChild, VeltaLiaEngineeringNode))
    Next
  End Sub

  Public Overrides Sub HideControl()
    MyBase.HideControl()
    RemovePartManagerEventHandlers()


    RemoveHandler QtNode.TypicalOf.ValueChanged, AddressOf QtNode_TypicalOf_ValueChanged
  End Sub


  Protected Overrides Sub ClearControl()
    MyBase.ClearControl()
  End Sub


  Public Overrides Function ValidatePage() As Boolean
    Return MyBase.ValidatePage()
  End Function

  Public Overrides Function IsPageDirty() As Boolean
    Return MyBase.IsPageDirty()
  End Function

  Public Overrides Function SavePageToNode() As String
    Return MyBase.SavePageToNode()
  End Function

  Private Sub uctDsPartFindAny_AddPart(ByVal sender As Object, ByVal e As VeltaLiaUctDsPartFindAny.AddPartEventArgs) Handles uctDsPartFindAny.AddPart
    Dim partmanager As VeltaLiaPartManager = QtNode.PartManager

    partmanager.AddPart(e.Part, True)
  End Sub

  Public Sub PartManager_ListChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    uctPartsDataGridView.RefreshList()
  End Sub

  Public Sub PartManager_PartChanged(ByVal sender As System.Object, ByVal e As VeltaLiaPartManager.PartChangedEventArgs)
    uctPartsDataGridView.RefereshPart(e.Part)
  End Sub

  Private Sub chkRecursive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRecursive.CheckedChanged
    ' Rebuilds the subscriptions so the watched managers match the new checkbox state before the
    ' grid starts including child parts.
    RemovePartManagerEventHandlers()
    AddPartManagerEventHandlers()
    uctPartsDataGridView.IncludeChildParts = chkRecursive.Checked
  End Sub

  Private Sub btnAddNewPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewPart.Click
    Dim frmPart As New VeltaLiaFormEditPart
    Dim partmanager As VeltaLiaPartManager
    Dim part As VeltaLiaPartNode

    frmPart.Initialize(QtNode.EstimateModel.LaborCodes, VeltaLiaFormEditPart.EditMode.NewPart)
    ' A part is added only when the dialog returns OK; the form is disposed either way.
    If frmPart.ShowDialog = System.Windows.Forms.DialogResult.OK Then
      partmanager = QtNode.PartManager

      partmanager.AddPart(frmPart.QtPart, True)
    End If
    frmPart.Dispose()
  End Sub
End Class
End Namespace
