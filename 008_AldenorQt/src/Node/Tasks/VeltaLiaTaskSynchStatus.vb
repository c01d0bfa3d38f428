' Task sync states, from Uknown (0) through Deleted (3).
Namespace Node.Tasks
Public Enum VeltaLiaTaskSynchStatus
    Uknown
    NewTask
    Normal
    Deleted
End Enum
End Namespace
