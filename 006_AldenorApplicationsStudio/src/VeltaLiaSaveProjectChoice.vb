''' <summary>
''' Lists the choices for saving a project, with zero standing for an unknown choice.
''' </summary>
Public Enum VeltaLiaSaveProjectChoice As Integer
    Uknown = 0
    LocalOnly = 1
    Network = 2
    NoSave = 3
    Cancel = 4
End Enum
