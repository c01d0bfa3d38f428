Namespace Node.Devices.Asd.AsdBlocks
''' <summary>
''' None is 0. Formats run from Gcm at 1 to Lcm at 4.
''' </summary>
Public Enum VeltaLiaAsdBlockFormat
    None
    Gcm
    Microzone
    Pem
    Lcm
End Enum
End Namespace
