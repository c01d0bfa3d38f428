''' <summary>
''' Terminal add-on kind where Text, not None, is 0, so an unset value reads as Text.
''' </summary>
Public Enum DsUcPointTerminalAddOn
    Text
    None
    DoublePowerBlock
    GroundInCircle
    GroundWithShield
End Enum
