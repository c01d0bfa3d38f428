''' <summary>
''' Decoration choice with values Unknown, A and B numbered 0, 1 and 2, so an unset field reads as
''' Unknown.
''' </summary>
Public Enum DsUcDecorationAB
Unknown
A
B
End Enum
