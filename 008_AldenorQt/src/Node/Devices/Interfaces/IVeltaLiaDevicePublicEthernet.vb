Option Explicit On
Imports Aldenor.Types
Imports Aldenor.Qt.Dx
Namespace Node.Devices.Interfaces
''' <summary>
''' Same settings as the private interface, plus PublicEthernetShow. Every member here,
''' PublicHostName included, has an InterfaceProperty line. PublicEthernetShow's line alone has no
''' prompt.
''' </summary>
Public Interface IVeltaLiaDevicePublicEthernet
    ' These are generally populated from the information on a building drawing
    'InterfaceProperty PublicEthernetShow [VeltaLiaBoolean]
    'InterfaceProperty PublicIpAddress [VeltaLiaIpAddress] prompt "Static IP address"
    'InterfaceProperty PublicPortNumber [VeltaLiaInteger] prompt "Port number"
    'InterfaceProperty PublicDhcp [VeltaLiaBoolean] prompt "Use assigned IP address"
    'InterfaceProperty PublicSubnetMask [VeltaLiaIpAddress] prompt "Subnet mask"
    'InterfaceProperty PublicDefaultGateway [VeltaLiaIpAddress] prompt "Default gateway (router)"
    'InterfaceProperty PublicHostName [VeltaLiaString] prompt "Hostname"
    ReadOnly Property DevicePublicEthernetInterface() As VeltaLiaDevicePublicEthernetInterface
    ReadOnly Property PublicEthernetShow() As VeltaLiaDxBoolean
    ReadOnly Property PublicHostName() As VeltaLiaDxString
    ReadOnly Property PublicDhcp() As VeltaLiaDxBoolean
    ReadOnly Property PublicIpAddress() As VeltaLiaDxIpAddress
    ReadOnly Property PublicPortNumber() As VeltaLiaDxInteger
    ReadOnly Property PublicSubnetMask() As VeltaLiaDxIpAddress
    ReadOnly Property PublicDefaultGateway() As VeltaLiaDxIpAddress
End Interface
End Namespace
