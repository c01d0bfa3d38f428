' Lists the synchronization states of a part. Uknown comes first, so it is the default value.
Namespace Node.Parts

    Public Enum VeltaLiaPartSynchStatus
        Uknown
        NewPart
        Normal
        Deleted
    End Enum

End Namespace
