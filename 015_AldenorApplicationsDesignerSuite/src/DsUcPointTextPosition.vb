''' <summary>
''' Point text placement with Center as 0, so Center is the default.
''' </summary>
Public Enum DsUcPointTextPosition
    Center
    Top
    Bottom
End Enum
