' Holds BACnet device nodes and finds one by MAC address with a linear scan.
Namespace Node.Devices.Bacnet
Public Class VeltaLiaBacnetDeviceList
    Inherits List(Of VeltaLiaBacnetDeviceNode)

    Public Function FindByMacAddress(ByVal strMacAddress As String) As VeltaLiaBacnetDeviceNode

        For Each qtBacnetDeviceNode As VeltaLiaBacnetDeviceNode In Me
            ' The first equal match is returned, so later duplicates are never reached; Nothing
            ' means no match.
            If qtBacnetDeviceNode.MacAddress.Value = strMacAddress Then
                Return qtBacnetDeviceNode
            End If
        Next

        Return Nothing

    End Function

End Class
End Namespace
