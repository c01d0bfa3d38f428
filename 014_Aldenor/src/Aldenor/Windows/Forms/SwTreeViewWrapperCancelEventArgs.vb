' Event arguments that add only a constructor passing the node to the base type.
Namespace Aldenor.Windows.Forms


Public Class SwTreeViewWrapperCancelEventArgs
    Inherits SwTreeViewWrapperEventArgs

    Public Sub New(ByVal node As System.Windows.Forms.TreeNode)
        MyBase.New(node)
    End Sub

End Class

End Namespace
