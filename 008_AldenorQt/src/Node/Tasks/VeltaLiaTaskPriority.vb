Namespace Node.Tasks
''' <summary>
''' The values of VeltaLiaTaskNode.Priority; None (0) has no label.
''' </summary>
Public Enum VeltaLiaTaskPriority
    None = 0
    Low = 1
    Medium = 2
    High = 3
End Enum
End Namespace
