' Background shades numbered 0 to 3, from White through Gray and DarkGray to Black.
Namespace Node.Devices.Signal
Public Enum VeltaLiaSignalBackgroundColor
    White
    Gray
    DarkGray
    Black
End Enum
End Namespace
