''' <summary>
''' Point wire kind with Standard as 0, so Standard is the default.
''' </summary>
Public Enum DsUcPointWireType
  Standard
  Analog
  Multiple
  Impulse
End Enum
