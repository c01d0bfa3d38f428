' Project checkout states. Every name after NotCheckedOutNeedsUpdate reuses an earlier value,
' apart from SPR_CS_ADMIN_CHECKIN, which is fixed at 10.
Namespace Node.Projects
Public Enum VeltaLiaProjectCheckoutStatus
    Unknown
    NotCheckedOut
    CheckedOutOther
    CheckedOutMe
    NotCheckedOutNeedsUpdate
    CheckedOut = CheckedOutMe
    CheckedOutToMe = CheckedOutMe
    CheckedOutBySelf = CheckedOutMe
    CheckedOutByCurrentUser = CheckedOutMe
    CheckedOutByOtherUser = CheckedOutOther
    CheckedInLatest = NotCheckedOut
    SPR_CS_CHECKED_IN = NotCheckedOut
    SPR_CS_CHECKED_OUT = CheckedOutOther
    SPR_CS_ADMIN_CHECKIN = 10
End Enum
End Namespace
