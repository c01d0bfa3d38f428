Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.UI.Node.Compiler
Imports Aldenor.Qt.UI.PropertyTabs

Public Class VeltaLiaTabPageUctChildDevices

#Region "Constructors"
   Public Sub New()
      InitializeComponent()
   End Sub
#End Region

#Region "Public Properties"
   ''' <summary>
   ''' Shadows re-declares the base QtNode with the VeltaLiaGraphNode type, and reads and writes go
   ''' straight to the base property.
   ''' </summary>
   Public Shadows Property QtNode() As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode
      Get
         Return MyBase.QtNode
      End Get
      Set(ByVal Value As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode)
         MyBase.QtNode = Value
      End Set
   End Property

   Private mvarDataGridMgr As VeltaLiaDataGridViewManager
   ''' <summary>
   ''' The page only holds this reference. Nothing here creates, fills or disposes the manager.
   ''' </summary>
   Public Property DataGridViewManager() As VeltaLiaDataGridViewManager
      Get
         DataGridViewManager = mvarDataGridMgr
      End Get
      Set(ByVal value As VeltaLiaDataGridViewManager)
         mvarDataGridMgr = value
      End Set
   End Property

#End Region

#Region "Page Level Methods"

   Public Overrides Function IsPageDirty() As Boolean
      'dgvDevices is handled internally and its parent node is already saved before 
      'this tab is loaded.
      Return False
   End Function

   Public Overrides Function SavePageToNode() As String
      'no other controls are represented on the page, just the dgvDevices
      Return String.Empty
   End Function

   ''' <summary>
   ''' Nothing on this page needs checking, so validation always passes.
   ''' </summary>
   Public Overrides Function ValidatePage() As Boolean
      Return True
   End Function

#End Region

End Class
