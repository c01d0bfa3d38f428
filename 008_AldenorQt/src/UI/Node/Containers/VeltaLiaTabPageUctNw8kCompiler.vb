' Provides a property page for a graph node that has no editable fields of its own. Its one action
' opens a compiler window that is stored on the container node. The window is created and
' initialized on the first click and reused on later clicks. The same window is then shown,
' restored and raised.
Option Explicit On

Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Compiler

Namespace UI.Node.Containers

Public Class VeltaLiaTabPageUctNw8kCompiler
   Inherits VeltaLiaPropertyPageUserControl


   ''' <summary>
   ''' Overloads narrows the base QtNode to VeltaLiaGraphNode, so the getter's CType throws if the
   ''' base holds a node of another type.
   ''' </summary>
   Public Overloads Property QtNode() As VeltaLiaGraphNode
      Get
         Return CType(MyBase.QtNode, VeltaLiaGraphNode)
      End Get
      Set(ByVal Value As VeltaLiaGraphNode)
         MyBase.QtNode = Value
      End Set
   End Property

   ''' <summary>
   ''' The page stores nothing, so it never reports changes, loads and saves nothing, returns empty
   ''' text and always validates.
   ''' </summary>
   Public Overrides Function IsPageDirty() As Boolean
      Return False
   End Function

   Public Overrides Function LoadPageFromNode() As String
      Return String.Empty
   End Function

   Public Overrides Function SavePageToNode() As String
      Return String.Empty
   End Function

   Public Overrides Function ValidatePage() As Boolean
      Return True
   End Function

   Private Sub btnOpenNw8kCompiler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenNw8kCompiler.Click
      ' The cast fails on click unless the page's node is a VeltaLiaPmcContainerNode.
      Dim qtMainSystem As VeltaLiaPmcContainerNode = CType(QtNode, VeltaLiaPmcContainerNode)

      Dim frmCompiler As VeltaLiaFormCompilerNw8k = qtMainSystem.FormNw8kCompiler
      ' Caching the form on the container keeps one compiler window per container, initialized
      ' once with this page's node.
      If frmCompiler Is Nothing Then
         frmCompiler = New VeltaLiaFormCompilerNw8k
         frmCompiler.Initialize(QtNode)

         qtMainSystem.FormNw8kCompiler = frmCompiler
      End If

      frmCompiler.Show()
      ' Resetting WindowState restores a reused window the user had minimized.
      frmCompiler.WindowState = FormWindowState.Normal
      frmCompiler.BringToFront()

   End Sub
End Class

End Namespace
