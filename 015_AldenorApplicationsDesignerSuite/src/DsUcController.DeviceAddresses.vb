''' <summary>The device address cells of a controller shape (cell, and the name written into it).</summary>
Partial Public Class DsUcController
    Public Property DeviceAddresses As New List(Of DsUcDeviceAddress)
End Class

Public Class DsUcDeviceAddress
    Public Property CellID As String = String.Empty
    Public Property Name As String = String.Empty
End Class
