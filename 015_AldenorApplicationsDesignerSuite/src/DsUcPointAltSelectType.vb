''' <summary>
''' Point selection mode with SingleSelect as 0, so an unset value reads as SingleSelect.
''' </summary>
Public Enum DsUcPointAltSelectType
  SingleSelect
  MultiSelect
  NotMultipleWireType
End Enum
