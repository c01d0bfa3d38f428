''' <summary>
''' Enumeration lists terminals that are drawn in up/down configurations
''' </summary>
Public Enum DsUcTerminalType

  ''' <summary>
  ''' Characters representing the terminal type in the name
  ''' </summary>
  Common = 11

  ''' <summary>
  ''' Characters representing the terminal type in the name
  ''' </summary>
  Standard = 12

    ''' <summary>
    ''' Characters representing the terminal High Pressure in the name
    ''' </summary>
    PressureHigh = 22

    ''' <summary>
    ''' Characters representing the terminal Low Pressure in the name
    ''' </summary>
    PressureLow = 23

  ''' <summary>
  ''' Characters representing the terminal Hot in the name
  ''' </summary>
  Hot = 31

  ''' <summary>
  ''' Characters representing the terminal Neutral in the name
  ''' </summary>
  Neutral = 32

  ''' <summary>
  ''' Characters representing the terminal Ground in the name
  ''' </summary>
  Ground = 33

  ''' <summary>
  ''' Characters representing a cable set drop in the name
  ''' </summary>
  Cable = 41

  ''' <summary>
  ''' Characters representing the terminal network in the name
  ''' </summary>
  Network = 51

  ''' <summary>
  ''' Characters representing the terminal network shield in the name
  ''' </summary>
  NetworkShld = 52
  Common5V = 13
  Power = 34

End Enum
