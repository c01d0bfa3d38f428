' Base tree manager unchanged; the constructor only forwards the tree.
#Region "    -=<<:Namespace Imports:>>=-"

#End Region

Namespace UI.Tree

Public Class VeltaLiaProjectTreeViewManager
    Inherits VeltaLiaTreeViewManager

    '     INITs

    Public Sub New(ByVal tvTree As VeltaLiaTreeView)
        MyBase.New(tvTree)
    End Sub

End Class
End Namespace
