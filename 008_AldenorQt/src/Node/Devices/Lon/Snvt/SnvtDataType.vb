' Names SNVT data types. STRUCT and Enumeration reuse the values of Structure and Enum.
Namespace Node.Devices.Lon.Snvt
Public Enum SnvtDataType
    Unknown
    [Float]
    [Integer]
    [Boolean]
    [Enum]
    [Structure]
    [DateTime]
    [String]
    STRUCT = [Structure]
    Enumeration = [Enum]
    NUMERIC
    FlexAnalog
    IntegerMinusOneToPlusOneSigned16bit
    Bitwise
End Enum
End Namespace
