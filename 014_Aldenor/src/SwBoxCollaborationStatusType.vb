''' <summary>
''' Indicates the status of a 'Collaboration', either accepted, pending approval, or rejected.
''' </summary>
Public Enum SwBoxCollaborationStatusType
    ''' <summary>
    ''' Zero is unknown, so an unset status reads as unknown.
    ''' </summary>
    unknown = 0
    accepted = 1
    pending = 2
    rejected = 3
End Enum
