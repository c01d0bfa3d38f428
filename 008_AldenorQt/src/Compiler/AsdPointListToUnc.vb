' Replaces the point list of a block's ASD device with the template point list that the attribute
' table supplies for that device, and does nothing when the block has no device.
Namespace Compiler
Public Class AsdPointListToUnc

  Public Shared Sub CreateAsdPointListForDeviceBlockX(ByVal pmcParams As VeltaLiaCompilerParameters, _
                                         ByVal blockDevice As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)
    ' Load with default list first, since different device types have different attributes.
    Dim qtAsdDevice As Qt.Node.Devices.Asd.VeltaLiaAsdDeviceNode = blockDevice.QtAsdDevice
    If qtAsdDevice Is Nothing Then Return
    Dim asdPointList As Qt.PmToBeMoved.AsdPointList = pmcParams.GcmBlockAttributeTable.GetTemplateAsdPointList(qtAsdDevice)
    qtAsdDevice.AsdPointList = asdPointList
  End Sub
End Class
End Namespace
