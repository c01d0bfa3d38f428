''' <summary>
''' Values are distinct powers of two and can be ORed: Analog Or Boolean = 10.
''' </summary>
Public Enum LogType
    None = 0
    [Integer] = 1
    Analog = 2
    [String] = 4
    [Boolean] = 8
    Multistate = 16
    [Error] = 32
    Audit = 64
    [Event] = 128
    Alert = 256
    App = 512
    Binary = 1024
End Enum
