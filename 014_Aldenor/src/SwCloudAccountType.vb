' Cloud account kinds; numbering starts at 1, so zero matches no member.
Imports System.ComponentModel

<TypeConverter(GetType(SwPropertyGrid.SwEnumDescriptionTypeConverter))>
Public Enum SwCloudAccountType

    <Description("Unknown")>
    Unknown = 1

    <Description("Box")>
    Box = 2

End Enum
