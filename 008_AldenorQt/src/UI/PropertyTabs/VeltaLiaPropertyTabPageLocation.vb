' Tab page location: Unknown (0), Top or Bottom.
Namespace UI.PropertyTabs
Public Enum VeltaLiaPropertyTabPageLocation
    Unknown
    Top
    Bottom
End Enum
End Namespace
