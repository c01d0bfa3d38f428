' Queue of VeltaLiaAsdBlockNode items, with no members of its own.
Imports System.Collections.Generic

Namespace Node.Devices.Asd.AsdBlocks
    Public Class VeltaLiaAsdBlockQueue : Inherits Queue(Of VeltaLiaAsdBlockNode)

    End Class
End Namespace
