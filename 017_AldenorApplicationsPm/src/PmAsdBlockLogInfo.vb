' Builds log info whose block list (in network format) and VeoInfo, built with 10, are never left
' Nothing.
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks

Public Class PmAsdBlockLogInfo
    Inherits PmAsdBlockLogInfoGeneratedBase

    Public Sub New()
        MyBase.New()
        Me.Blocks = New VeltaLiaAsdBlockList(VeltaLiaAsdBlockFormat.Network)
        Me.VeoInfo = New VeoInfo(10)
    End Sub
End Class
