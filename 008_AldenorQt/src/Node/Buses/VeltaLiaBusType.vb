' Bus kinds whose display text comes from VeltaLiaEnumDescription. Values 0 to 22 are written out,
' so reordering the lines does not change them.
Option Explicit On
Option Strict On
Option Compare Binary

Namespace Node.Buses

    ''' <summary>
    ''' Names come from VeltaLiaEnumDescription; None has no description.
    ''' </summary>
    Public Enum VeltaLiaBusType
        None = 0
        <VeltaLiaEnumDescription("BACnet IP")> BacnetIP = 1
        <VeltaLiaEnumDescription("BACnet Ethernet")> BacnetEthernet = 2
        <VeltaLiaEnumDescription("BACnet MS-TP")> BacnetMstp = 3
        <VeltaLiaEnumDescription("BACnet (Generic)")> BacnetGeneric = 4
        <VeltaLiaEnumDescription("ASD")> Asd = 5
        <VeltaLiaEnumDescription("Network 8000 Serial")> Nw8kSerial = 6
        <VeltaLiaEnumDescription("LonWorks")> LonWorks = 7
        <VeltaLiaEnumDescription("Modbus")> Modbus = 8
        <VeltaLiaEnumDescription("Modbus Ethernet TCP")> ModbusEthernetTcp = 9
        <VeltaLiaEnumDescription("Micronet")> MicronetUBus = 10
        <VeltaLiaEnumDescription("Microsmart")> Microsmart = 11
        <VeltaLiaEnumDescription("LCM")> Lcm = 12
        <VeltaLiaEnumDescription("Modem")> Modem = 13
        <VeltaLiaEnumDescription("DMS Serial")> DmsSerial = 14
        <VeltaLiaEnumDescription("Generic")> Generic = 15
        <VeltaLiaEnumDescription("USB")> Usb = 16
        <VeltaLiaEnumDescription("Parallel Port")> PcParallelPort = 17
        <VeltaLiaEnumDescription("Serial Port")> PcSerialPort = 18
        <VeltaLiaEnumDescription("Ethernet")> Ethernet = 19
        <VeltaLiaEnumDescription("Wi-Fi Ethernet")> EthernetWifi = 20
        <VeltaLiaEnumDescription("Cellular Network")> CellularNetwork = 21
        ''' <summary>
        ''' MAXIMUM shares 21 with CellularNetwork, so 21 has two names and Enum.GetName or ToString
        ''' may return either. It equals the last member that has a real description; the members
        ''' after it carry only "*".
        ''' </summary>
        MAXIMUM = 21
        <VeltaLiaEnumDescription("*")> SerialPos = 22
        ''' <summary>
        ''' Wifi1, WiFi2, Asd2 and Asd2Server continue implicitly from SerialPos as 23, 24, 25 and
        ''' 26.
        ''' </summary>
        <VeltaLiaEnumDescription("*")> Wifi1
        <VeltaLiaEnumDescription("*")> WiFi2
        <VeltaLiaEnumDescription("*")> Asd2
        <VeltaLiaEnumDescription("*")> Asd2Server
    End Enum

End Namespace
