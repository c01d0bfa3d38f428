' Email item states; Unknown is 0 and the rest are numbered 1 to 4 in declared order.
Namespace Node.Communications

    Public Enum VeltaLiaEmailStatus
        Unknown = 0
        NewEmail
        Normal
        Deleted
        Shadowed
    End Enum

End Namespace
