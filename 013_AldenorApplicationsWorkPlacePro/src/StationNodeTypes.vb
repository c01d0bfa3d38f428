''' <summary>
''' Three node kinds; None is zero and so is the default.
''' </summary>
Public Enum StationNodeTypes
    None
    Containers
    Logs
End Enum
