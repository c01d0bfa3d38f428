' Holds three enums: logic block kinds, the list a block belongs to, and a member's role.
Option Explicit On

Imports Aldenor.Types

Namespace PmToBeMoved
Public Enum PmLogicBlockType
    Unknown
    LocalAnalogSetpoint
    LocalBinarySetpoint
    GcmTstat
    MathAverage
    Nr2ConversionFsToFp
    Nr2ConversionBsToBp
    ''' <summary>
    ''' Set to 8 explicitly, so no member has the value 7.
    ''' </summary>
    Nr2BinaryOverride = 8
End Enum

Public Enum PmLogicBlockListContext
    Unknown
    [Global]  ' Global block library property
    Device  ' Block in device library
End Enum

Public Enum PmLogicBlockMemberType
    Unknown
    Parameter
    Input
    Output
End Enum

End Namespace
