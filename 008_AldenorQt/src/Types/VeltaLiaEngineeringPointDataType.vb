Namespace Types
Public Enum VeltaLiaEngineeringPointDataType
    ''' <summary>
    ''' Indeterminate is -1, below Unknown at 0. Analog starts at 1. The names after [Enum] are
    ''' other names for the same values.
    ''' </summary>
    Indeterminate = -1
    Unknown = 0
    Analog
    Digital
    Multistate
    Trigger
    Time
    [Date]
    [Enum]
    Binary = Digital
    DigitalStatus = Digital
    TypeBinary = Digital
    DGN_BinaryPoint = Digital
    AnalogPoint = Analog
    AnalogIOEngineeringValue = Analog
    TypeAnalog = Analog
    DGN_AnalogPoint = Analog
    TypeIndex = Multistate
    UtcTime = Time
    TimeString = Time
    DGN_DatePoint = [Date]
    DigitalPoint = Digital
    Null = Unknown
End Enum
End Namespace
