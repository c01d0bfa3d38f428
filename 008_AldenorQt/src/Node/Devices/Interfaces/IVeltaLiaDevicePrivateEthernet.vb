Option Explicit On
Imports Aldenor.Types
Imports Aldenor.Qt.Dx
Namespace Node.Devices.Interfaces
''' <summary>
''' Read-only private Ethernet settings. PrivateHostName has no InterfaceProperty line above, unlike
''' the other five members, and so has no prompt text here.
''' </summary>
Public Interface IVeltaLiaDevicePrivateEthernet
    'InterfaceProperty PrivateIpAddress [VeltaLiaIpAddress] prompt "Static IP address"
    'InterfaceProperty PrivatePortNumber [VeltaLiaInteger] prompt "Port number"
    'InterfaceProperty PrivateDhcp [VeltaLiaBoolean] prompt "Use assigned IP address"
    'InterfaceProperty PrivateSubnetMask [VeltaLiaIpAddress] prompt "Subnet mask"
    'InterfaceProperty PrivateDefaultGateway [VeltaLiaIpAddress] prompt "Default gateway (router)"
    ReadOnly Property DevicePrivateEthernetInterface() As VeltaLiaDevicePrivateEthernetInterface
    ReadOnly Property PrivateHostName() As VeltaLiaDxString
    ReadOnly Property PrivateDhcp() As VeltaLiaDxBoolean
    ReadOnly Property PrivateIpAddress() As VeltaLiaDxIpAddress
    ReadOnly Property PrivatePortNumber() As VeltaLiaDxInteger
    ReadOnly Property PrivateSubnetMask() As VeltaLiaDxIpAddress
    ReadOnly Property PrivateDefaultGateway() As VeltaLiaDxIpAddress
End Interface
End Namespace
