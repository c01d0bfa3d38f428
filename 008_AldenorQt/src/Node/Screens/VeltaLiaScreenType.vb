' Records where a screen came from: a shadowed or imported Signal Monitor File, a custom screen,
' or a shadowed GxPage. None is described as "*".
Imports Aldenor.Types
Namespace Node.Screens
Public Enum VeltaLiaScreenType
    <VeltaLiaEnumDescriptionAttribute("*")> None
    <VeltaLiaEnumDescriptionAttribute("Shadows a Signal Monitor File")> SignalMonitorFileShadow
    <VeltaLiaEnumDescriptionAttribute("Imported from a Signal Monitor File")> SignalMonitorFileImport
    <VeltaLiaEnumDescriptionAttribute("Custom")> Custom
    <VeltaLiaEnumDescriptionAttribute("Shadows a Niagara GxPage")> GxPageShadow
End Enum
End Namespace
