Option Explicit On 

Namespace Node.Projects
''' <summary>
''' Unknown is 0, the value of an unassigned project type.
''' </summary>
Public Enum VeltaLiaProjectType
    Unknown
    CustomerSite
    Job
    Estimate
    Library
End Enum
End Namespace
