Namespace Types
Public Enum VeltaLiaEngineeringPointDataType
    ''' <summary>
    ''' Indeterminate is -1, below Unknown at 0. Analog starts at 1.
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
End Enum
End Namespace
