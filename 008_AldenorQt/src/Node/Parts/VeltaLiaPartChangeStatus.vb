' Lists the change states a part can be in. Unknown comes first, so it is the default value.
Namespace Node.Parts

    Public Enum VeltaLiaPartChangeStatus
        Unknown

        NewPart
        Modified
        Deleted
        NoChange

        DoesNotExist
    End Enum

End Namespace
