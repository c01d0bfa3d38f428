' Serial baud rates whose integer values equal the rate, so a member casts straight to its speed;
' for example, Baud9600 gives 9600.
Option Explicit On

Imports Aldenor.Types

Namespace Node.Devices.PcNet
Public Enum VeltaLiaPcNetCommPortBaudRate
    ''' <summary>
    ''' Unknown is 0 with an empty description, so an unset rate shows nothing.
    ''' </summary>
    <VeltaLiaEnumDescriptionAttribute("")> _
    Unknown = 0
    <VeltaLiaEnumDescriptionAttribute("300")> _
    Baud300 = 300
    <VeltaLiaEnumDescriptionAttribute("1200")> _
    Baud1200 = 1200
    <VeltaLiaEnumDescriptionAttribute("2400")> _
    Baud2400 = 2400
    <VeltaLiaEnumDescriptionAttribute("4800")> _
    Baud4800 = 4800
    <VeltaLiaEnumDescriptionAttribute("9600")> _
    Baud9600 = 9600
    <VeltaLiaEnumDescriptionAttribute("19200")> _
    Baud19200 = 19200
    <VeltaLiaEnumDescriptionAttribute("38400")> _
    Baud38400 = 38400
    <VeltaLiaEnumDescriptionAttribute("57600")> _
    Baud57600 = 57600
    <VeltaLiaEnumDescriptionAttribute("115200")> _
    Baud115200 = 115200
End Enum
End Namespace
