''' <summary>
''' Tree node that carries its reflection class. The label drops the "VeltaLia" prefix.
''' </summary>
Public Class VeltaLiaReflectionClassTreeViewNode
    Inherits TreeNode

    Public ReflectionClass As VeltaLiaReflectionClass

    Public Sub New(ByVal c As VeltaLiaReflectionClass)
        MyBase.New()
        ReflectionClass = c
        Text = Global.Aldenor.Types.SwString.StrEnsureNoPrefix(c.Type.Name, "VeltaLia")
    End Sub

End Class
