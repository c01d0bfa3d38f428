''' <summary>
''' Terminal side where Top or Bottom makes DsUcTerminalSet measure along X and Left or Right along
''' Y, while Unknown matches neither case.
''' </summary>
Public Enum DsUcTerminalSide
  Unknown
  Left
  Right
  Top
  Bottom
End Enum
