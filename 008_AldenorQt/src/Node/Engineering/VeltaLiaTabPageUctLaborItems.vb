' Property page for viewing and editing the labor items of an engineering node. LoadPageFromNode
' loads the parts data tables once per control instance, then binds the labor grid and summary to
' the current node and shows the first split panel only for system nodes. The typical-of spinner
' and the node's TypicalOf value are kept in step both ways. HideControl detaches the node handler
' that LoadPageFromNode attaches. The add button creates a line-item labor node and passes it to
' the node's labor item manager.
Imports Aldenor.Qt.Node.Labor
Imports Aldenor.Qt.Pz
Imports Aldenor.Qt.Dx
Imports Aldenor.Windows.Forms
Imports Aldenor.Data

Namespace Node.Engineering
Public Class VeltaLiaTabPageUctLaborItems
	Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

	''' <summary>
	''' Set only after the data tables load with no error, so a failed load is retried on the next
	''' call.
	''' </summary>
	Private boolInitialized As Boolean = False
	Private listHandledPointManagers As List(Of VeltaLiaEngineeringPointManager)

	Public Sub New()
		Me.listHandledPointManagers = New List(Of VeltaLiaEngineeringPointManager)
		InitializeComponent()
	End Sub

	Public Overloads Property QtNode() As VeltaLiaEngineeringNode
		Get
			Return MyBase.QtNode
		End Get
		Set(ByVal value As VeltaLiaEngineeringNode)
			MyBase.QtNode = value
		End Set
	End Property

	Public Function PzConnection() As SwDbConnection
		Return New SwDbConnection("IC", "Pz", True)
	End Function

	Public Overrides Function LoadPageFromNode() As String
		Dim strBuffer As String = String.Empty

		If (Not Me.boolInitialized) Then
			SwForm.HourglassOn(Me.ParentForm)

			strBuffer = VeltaLiaPzDataTables.Initialize(Me.PzConnection(), VeltaLiaPzDataTables.InitializeFlags.PartsEng, False)
			' A non-empty error skips all binding and is returned to the caller.
			If (strBuffer <> String.Empty) Then GoTo L0

			SwForm.HourglassOff(Me.ParentForm)
			Me.boolInitialized = True
		End If

		Me.uctLaborDgv.Initialize(Me.QtNode)

		Me.nudTypicalOf.Value = Me.QtNode.TypicalOf.Value
		' Removing before adding keeps repeated loads from stacking duplicate handlers on the same
		' node.
		RemoveHandler Me.QtNode.TypicalOf.ValueChanged, AddressOf Me.QtNode_TypicalOf_ValueChanged
		AddHandler Me.QtNode.TypicalOf.ValueChanged, AddressOf Me.QtNode_TypicalOf_ValueChanged
		Me.scLabor.Panel1Collapsed = Not TypeOf Me.QtNode Is VeltaLiaSystemNode

		Me.uctLaborSummary.Initialize(Me.QtNode)

		' Nothing here enables the button again.
		If Not VeltaLiaGlobals.Current.HasModuleSsEstimator Then
			Me.btnAddLaborItem.Enabled = False
		End If
L0:
		SwForm.HourglassOff(Me.ParentForm)
		Return strBuffer
	End Function

	Private Sub QtNode_TypicalOf_ValueChanged(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
		Me.nudTypicalOf.Value = Me.QtNode.TypicalOf.Value
	End Sub

	Private Sub nudTypicalOf_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudTypicalOf.ValueChanged
		' The spinner can change before any node has been assigned.
		If Me.QtNode Is Nothing Then Return
		Me.QtNode.TypicalOf.Value = Convert.ToInt32(Me.nudTypicalOf.Value)
	End Sub

	Public Overrides Sub HideControl()
		MyBase.HideControl()

		' Stops a hidden page from reacting to changes in the node's TypicalOf value.
		RemoveHandler Me.QtNode.TypicalOf.ValueChanged, AddressOf Me.QtNode_TypicalOf_ValueChanged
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

	Private Sub btnAddLaborItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddLaborItem.Click
		Dim laborItemNode As New VeltaLiaLaborItemNode

		laborItemNode.LaborItemType.Value = VeltaLiaLaborItemType.LineItemLabor
		Me.QtNode.LaborItemManager.AddLaborItem(laborItemNode, True)
	End Sub
End Class
End Namespace
