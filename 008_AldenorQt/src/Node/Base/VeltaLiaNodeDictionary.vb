' Maps integer keys to nodes, adding nothing to the generic dictionary.
Namespace Node.Base
    Public Class VeltaLiaNodeDictionary
        Inherits Dictionary(Of Integer, VeltaLiaNode)

    End Class
End Namespace
