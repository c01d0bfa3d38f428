''' <summary>
''' Line bend direction with Unknown as the zero default, then Left and Right.
''' </summary>
Public Enum DsUcPointLineBend
Unknown
Left
Right
End Enum
