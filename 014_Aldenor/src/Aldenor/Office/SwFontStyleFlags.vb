Namespace Aldenor.Office

    ''' <summary>
    ''' Bits of a Visio text style (Char.Style); they combine with Or.
    ''' </summary>
    <Flags()>
    Public Enum SwFontStyleFlags
        None = 0
        Bold = 1
        Italic = 2
        Underline = 4
        SmallCaps = 8
    End Enum

End Namespace
