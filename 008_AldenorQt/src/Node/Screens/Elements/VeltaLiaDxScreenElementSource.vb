Namespace Node.Screens.Elements

    ''' <summary>
    ''' Dx wrapper for the VeltaLiaScreenElementSource enum; all behaviour comes from VeltaLiaDxEnum.
    ''' </summary>
    Public Class VeltaLiaDxScreenElementSource : Inherits Dx.VeltaLiaDxEnum(Of VeltaLiaScreenElementSource) : End Class

End Namespace
