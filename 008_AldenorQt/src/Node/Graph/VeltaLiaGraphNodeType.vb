' Defines node kinds as an enumeration whose members count up from zero in declaration order,
' except that System is fixed at 14.
Imports Aldenor.Types

Namespace Node.Graph
Public Enum VeltaLiaGraphNodeType
    Unknown
    ''' <summary>
    ''' Only Folder and DeviceContainer carry a VeltaLiaEnumDescriptionAttribute; no other member
    ''' has one.
    ''' </summary>
    <VeltaLiaEnumDescriptionAttribute("Folder")> Folder
    <VeltaLiaEnumDescriptionAttribute("Device Container")> DeviceContainer
    Device
    Bus
    Screen
    ScreenContainer
    ProjectContainer
    Schedule
    ScheduleContainer
    Calendar
    CalendarContainer
    CompilerExtensionContainer
    ''' <summary>
    ''' Value 13 is unused. CompilerExtensionContainer is 12 and System is set to 14, so FileFolder
    ''' is 15.
    ''' </summary>
    System = 14
    FileFolder
    Area
    Estimate
    Library
    Shortcut
    Pump
    Valve
    Assembly
    SystemContainer
    Calculation
    Computer
    Form
    Controller
    DrawingDirectory
    ProgramDirectory
    Variable
    ElementType
    LogicBlock
    AboutText
    ''' <summary>
    ''' Service ends the list at 34, and inserting a member above it would shift every later value.
    ''' </summary>
    Service
End Enum
End Namespace
