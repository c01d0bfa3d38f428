' Poll modes: Default (0), PollAlways and PollOnDemand.
Namespace Types
Public Enum VeltaLiaPollType
    [Default]
    PollAlways
    PollOnDemand
End Enum
End Namespace
