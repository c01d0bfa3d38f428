''' <summary>
''' Defines the position of the common terminals
''' </summary>
Public Enum DsUcCommonPosition
  Top           '^ Terminals above the sequential terminals
  Bottom        '^ Terminals below the sequential terminals
  Middle        '^ One point connects the sequential terminals
  ''' <summary>
  ''' Left and Right are returned only when the common terminal is on a top or bottom side.
  ''' </summary>
  Left
  Right
End Enum
