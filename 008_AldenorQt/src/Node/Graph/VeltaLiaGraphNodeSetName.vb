' Names sets of graph nodes. All through Systems carry display descriptions, and the five members
' after them have none.
Imports Aldenor.Types
Namespace Node.Graph
Public Enum VeltaLiaGraphNodeSetName
    Unknown = 0

    <VeltaLiaEnumDescriptionAttribute("All Items")> All
    <VeltaLiaEnumDescriptionAttribute("Folders")> Folders
    <VeltaLiaEnumDescriptionAttribute("Devices")> Devices
    <VeltaLiaEnumDescriptionAttribute("Asd Devices")> AsdDevices
    <VeltaLiaEnumDescriptionAttribute("BACnet Devices")> BacnetDevices
    <VeltaLiaEnumDescriptionAttribute("Lon Nodes")> LonNodes
    <VeltaLiaEnumDescriptionAttribute("Lon Devices")> LonDevices
    <VeltaLiaEnumDescriptionAttribute("Screens")> Screens
    <VeltaLiaEnumDescriptionAttribute("Buses")> Buses
    <VeltaLiaEnumDescriptionAttribute("Schedules")> Schedules
    <VeltaLiaEnumDescriptionAttribute("Compiler Devices")> CompilerDevices
    <VeltaLiaEnumDescriptionAttribute("Ethernet Devices")> EthernetDevices
    <VeltaLiaEnumDescriptionAttribute("GCM Devices")> GcmDevices
    <VeltaLiaEnumDescriptionAttribute("Systems")> Systems

    ''' <summary>
    ''' DeviceOrScreens takes 15, right after Systems at 14, so inserting a member anywhere above
    ''' moves the value of every member below it.
    ''' </summary>
    DeviceOrScreens
    PublicEthernet
    Programs
    Networks
    Projects
End Enum
End Namespace
