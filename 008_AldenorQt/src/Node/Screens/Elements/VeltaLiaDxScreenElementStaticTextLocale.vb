Namespace Node.Screens.Elements

    ''' <summary>
    ''' Dx wrapper for the VeltaLiaScreenElementStaticTextLocale enum; all behaviour comes from
    ''' VeltaLiaDxEnum.
    ''' </summary>
    Public Class VeltaLiaDxScreenElementStaticTextLocale : Inherits Dx.VeltaLiaDxEnum(Of VeltaLiaScreenElementStaticTextLocale) : End Class

End Namespace
