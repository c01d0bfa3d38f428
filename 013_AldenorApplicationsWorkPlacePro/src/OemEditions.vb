' Two edition codes numbered from 1, so zero matches neither.
Imports System
Public Enum OemEditions
    AldenorWpu = 1
    IxvotoIASmart = 2
End Enum
