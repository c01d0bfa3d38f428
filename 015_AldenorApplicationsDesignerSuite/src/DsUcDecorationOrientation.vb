''' <summary>
''' Decoration orientation where Unknown is 0 and the default, then Horizontal and Vertical.
''' </summary>
Public Enum DsUcDecorationOrientation
Unknown
Horizontal
Vertical
End Enum
