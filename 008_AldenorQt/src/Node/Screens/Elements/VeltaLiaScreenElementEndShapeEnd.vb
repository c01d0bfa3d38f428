' Which end of a shape: None (0), Top or Bottom.
Namespace Node.Screens.Elements
Public Enum VeltaLiaScreenElementEndShapeEnd
    None
    Top
    Bottom
End Enum
End Namespace
