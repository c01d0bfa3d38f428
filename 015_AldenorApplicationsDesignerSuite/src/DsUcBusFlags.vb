'^ Communication bus type flags. Since the name of several of these begin with numbers they are assigned
'^ a value instead to ensure that they map to the related registry values
Public Enum DsUcBusFlags
  None
  ''' <summary>
  ''' Each value is a separate power of two, so values can be combined bitwise; None is 0.
  ''' </summary>
  ASD = 8
  LON = 16
  BACnet = 1024
  Modbus = 32768
  Infinet = 2048
  INet = 8192
End Enum
