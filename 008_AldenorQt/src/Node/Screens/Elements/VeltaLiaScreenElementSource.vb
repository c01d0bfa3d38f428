' Records where a screen element came from. None (0) and Custom have no description attribute,
' while the other three do.
Imports Aldenor.Types
Namespace Node.Screens.Elements
Public Enum VeltaLiaScreenElementSource
    None
    <VeltaLiaEnumDescriptionAttribute("Shadows a Signal Monitor File Block")> _
    SignalMonitorFileBlockShadow
    <VeltaLiaEnumDescriptionAttribute("Imported from a Signal Monitor File Block")> _
    SignalMonitorFileBlockImport
    Custom
    <VeltaLiaEnumDescriptionAttribute("Generated Sub-Element")> _
    GeneratedSubElement
End Enum
End Namespace
