' Panel select modes, from Unknown at 0 through AutoSelectChildControls at 4.
Namespace UI.Application
Public Enum VeltaLiaPanelSelectMode
    Unknown
    Unselected
    Selected
    ComponentSelectMode
    AutoSelectChildControls
End Enum
End Namespace
