''' <summary>
''' A data structure that represents one equipment part scanned by the Schedule collection process.
''' </summary>
Public Structure DsScheduleScanPart
  ''' <summary>
  ''' Being a structure, each assignment copies it, so changing a field on a copy leaves the stored
  ''' item unchanged.
  ''' </summary>
  Public BomTag As String   '^ Equipment Bill of Material tag
  Public PartNumber As String       '^ Part number
  ''' <summary>
  ''' Double, so fractional quantities are kept.
  ''' </summary>
  Public Quantity As Double         '^ Part quantity
  Public System As String           '^ System name
  Public MfgName As String          '^ Manufacturer name
  Public Description As String
  Public ValvePipingDetail As String    '^ Valve piping detail
  Public ValvePartActuator As String
End Structure
