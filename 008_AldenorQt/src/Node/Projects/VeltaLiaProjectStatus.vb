' Holds the two status strings a project can carry: normal or deleted.
Namespace Node.Projects
Public Class VeltaLiaProjectStatus
    Public Const Normal As String = "Normal"
    Public Const Deleted As String = "Deleted"
End Class
End Namespace
