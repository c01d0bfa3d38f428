Namespace Node.Projects
''' <summary>
''' CheckedOutMe and CheckedOutOther split a checkout by who holds it.
''' </summary>
Public Enum VeltaLiaProjectCheckoutStatus
    Unknown
    NotCheckedOut
    CheckedOutOther
    CheckedOutMe
End Enum
End Namespace
