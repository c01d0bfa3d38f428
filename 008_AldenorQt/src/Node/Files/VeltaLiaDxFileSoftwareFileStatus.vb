Namespace Node.Files

  ''' <summary>
  ''' Adds no members; it only fixes VeltaLiaDxEnum's type argument to VeltaLiaFileSoftwareFileStatus.
  ''' </summary>
  Public Class VeltaLiaDxFileSoftwareFileStatus
    Inherits Aldenor.Qt.Dx.VeltaLiaDxEnum(Of Aldenor.Qt.Node.Files.VeltaLiaFileSoftwareFileStatus)

  End Class

End Namespace
