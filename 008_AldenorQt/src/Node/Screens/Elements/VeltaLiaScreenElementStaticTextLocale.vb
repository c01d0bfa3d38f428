' Where static text is placed: Default (0), InBackground or AsGxText.
Namespace Node.Screens.Elements
Public Enum VeltaLiaScreenElementStaticTextLocale
    [Default]
    InBackground
    AsGxText
End Enum
End Namespace
