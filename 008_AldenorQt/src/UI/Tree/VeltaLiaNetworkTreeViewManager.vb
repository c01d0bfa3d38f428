' Extends the base tree manager so that removing a node also removes each of its descendants, one
' level at a time.
#Region "    -=<<:Namespace Imports:>>=-"

Imports System.Windows.Forms

#End Region

Namespace UI.Tree

Public Class VeltaLiaNetworkTreeViewManager
    Inherits VeltaLiaTreeViewManager

    '     INITs

    Public Sub New(ByVal tvTree As VeltaLiaTreeView)
        MyBase.New(tvTree)
    End Sub

    Protected Overrides Function RemoveNodeFromTree(ByVal tnRemoved As VeltaLiaTreeNode) As String
        ' The base class removes the node itself first, and its message is kept unless a child
        ' reports one.
        Dim strMessage As String = MyBase.RemoveNodeFromTree(tnRemoved)

        ' Recurses into each child through the override, so grandchildren are handled too; the
        ' first non-empty message replaces the parent's and stops the loop.
        For Each tnNode As VeltaLiaTreeNode In tnRemoved.Nodes
            Dim strChildMessage As String = Me.RemoveNodeFromTree(tnNode)
            If strChildMessage <> String.Empty Then
                strMessage = strChildMessage
                Exit For
            End If
        Next
        Return strMessage
    End Function

End Class
End Namespace
