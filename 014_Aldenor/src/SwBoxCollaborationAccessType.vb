''' <summary>
''' Collaboration type
''' </summary>
Public Enum SwBoxCollaborationAccessType

    ''' <summary>
    ''' Zero is unknown, so an unset field reads as unknown.
    ''' </summary>
    unknown = 0

    ''' <summary>
    ''' A user-managed collaboration.
    ''' </summary>
    user = 1

    ''' <summary>
    ''' A collaboration that is managed through groups.
    ''' </summary>
    group = 2

End Enum
