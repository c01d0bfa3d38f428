Imports Aldenor.Qt.Node.Base
Imports System.Collections.Generic

Namespace Node.Devices.Asd
''' <summary>
''' Node list of ASD device nodes, exposed to callers through IVeltaLiaNodeList.
''' </summary>
Public Class VeltaLiaAsdDeviceList : Inherits List(Of VeltaLiaAsdDeviceNode)
    Implements IVeltaLiaNodeList


End Class
End Namespace
