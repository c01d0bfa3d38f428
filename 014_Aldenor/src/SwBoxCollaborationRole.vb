''' <summary>
''' Roles of collaboration
''' </summary>
Public Enum SwBoxCollaborationRole
    ''' <summary>
    ''' Zero is unknown, so an unset role reads as unknown.
    ''' </summary>
    unknown = 0
    editor = 1
    viewer = 2
    previewer = 3
    uploader = 4
    owner = 5 ' only for the person creating the collaboration
End Enum
